' Models a VM subnet that points back to its VMNetwork and owns a list of VLAN entries.
' LogicalNetwork and IsolationType are read through VMNetwork on every get, so they follow later
' changes to that network.
Imports System.Collections.Generic

Public Class MSHVMSubnet
	'Property
	Public Property Name As String
	Public Property ID As String
	Public Property LogicalNetworkDefinition As MSHLogicalNetworkDefinition

	Public Property VMNetwork As MSHVMNetwork

	Public Property VMSubnetID As UInteger

	Private m_SubnetVLans As List(Of VESubnetVLan)
	Public ReadOnly Property SubnetVLans As List(Of VESubnetVLan)
		Get
			Return m_SubnetVLans
		End Get
	End Property

	Public ReadOnly Property LogicalNetwork As MSHLogicalNetwork
		Get
			If Me.VMNetwork IsNot Nothing Then
				Return Me.VMNetwork.LogicalNetwork
			End If
			Return Nothing
		End Get
	End Property

	Public ReadOnly Property IsolationType As NetworkIsolationTypes
		Get
			If Me.VMNetwork IsNot Nothing Then
				Return Me.VMNetwork.IsolationType
			End If
			' A subnet with no VMNetwork reports the enum's zero value.
			Return Nothing
		End Get
	End Property

	'Konstruktoren
	Public Sub New()
		MyClass.New(String.Empty, String.Empty)
	End Sub

	Public Sub New(ByVal Name As String, ByVal ID As String)
		Me.Name = Name
		Me.ID = ID

		Me.LogicalNetworkDefinition = Nothing
		Me.VMNetwork = Nothing
		' Nothing converts to 0 for UInteger.
		Me.VMSubnetID = Nothing
		Me.m_SubnetVLans = New List(Of VESubnetVLan)
	End Sub
End Class
