' Models a VM network by name, ID and isolation type, and owns the list of its VM subnets. Two
' shared functions convert between the isolation enum and its text names. For the three mapped
' members the conversions are inverses, so
' GetVmNetworkIsolationType(GetHypervVmNetworkIsolationType(x)) returns x.
Imports System.Collections.Generic

Public Class MSHVMNetwork
	'Property
	Public Property Name As String
	Public Property ID As String
	Public Property IsolationType As NetworkIsolationTypes
	Public Property IsPrivateVLan As Boolean

	Public Property LogicalNetwork As MSHLogicalNetwork

	''' <summary>
	''' Created once in the constructor and exposed through a read-only property. Callers add or
	''' remove subnets on this same list but cannot replace it.
	''' </summary>
	Private m_VMSubnets As List(Of MSHVMSubnet)
	Public ReadOnly Property VMSubnets As List(Of MSHVMSubnet)
		Get
			Return Me.m_VMSubnets
		End Get
	End Property

	'Konstruktoren
	Public Sub New()
		' Passing Nothing for the enum gives its zero value.
		MyClass.New(String.Empty, String.Empty, Nothing)
	End Sub

	Public Sub New(Name As String, ID As String)
		MyClass.New(Name, ID, Nothing)
	End Sub

	Public Sub New(Name As String, ID As String, IsolationType As NetworkIsolationTypes)
		Me.Name = Name
		Me.ID = ID
		Me.IsolationType = IsolationType
	
		Me.LogicalNetwork = Nothing
	
		Me.m_VMSubnets = New List(Of MSHVMSubnet)()
	End Sub

	'Methoden
	Public Shared Function GetVmNetworkIsolationType(hypervVmNetworkIsolationType As String) As NetworkIsolationTypes
		' Any string that matches no case returns this zero value of the enum.
		Dim retVmNetworkIsolationType As NetworkIsolationTypes = Nothing

		' Both sides are lowercased, so the match ignores case: "vlannetwork" and "VLANNETWORK"
		' both give VmNetwork. The argument must not be Nothing, because ToLower is called on it.
		Select Case hypervVmNetworkIsolationType.ToLower() 'Aus Kompatibilitätsgründen ToLower notwendig! 
			Case "NoIsolation".ToLower() 'Aus Kompatibilitätsgründen ToLower notwenig! 
				retVmNetworkIsolationType = NetworkIsolationTypes.None
			Case "VLANNetwork".ToLower() 'Aus Kompatibilitätsgründen ToLower notwenig! 
				retVmNetworkIsolationType = NetworkIsolationTypes.VmNetwork

			Case "WindowsNetworkVirtualization".ToLower() 'Aus Kompatibilitätsgründen ToLower notwenig!
				retVmNetworkIsolationType = NetworkIsolationTypes.HyperVNetwork
		End Select
		
		Return retVmNetworkIsolationType
	End Function

	''' <summary>
	''' Any enum value other than the three handled returns Nothing rather than a string.
	''' </summary>
	Public Shared Function GetHypervVmNetworkIsolationType(vmNetworkIsolationType As NetworkIsolationTypes) As String
		Dim retHypervVmNetworkIsolationType As String = Nothing

		Select Case vmNetworkIsolationType
			Case NetworkIsolationTypes.None
				retHypervVmNetworkIsolationType = "NoIsolation"
			Case NetworkIsolationTypes.VmNetwork
				retHypervVmNetworkIsolationType = "VLANNetwork"

			Case NetworkIsolationTypes.HyperVNetwork
				retHypervVmNetworkIsolationType = "WindowsNetworkVirtualization"
		End Select
		
		Return retHypervVmNetworkIsolationType
	End Function
End Class
