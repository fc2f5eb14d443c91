' Describes one logical network definition. The LogicalNetwork back-reference stays Nothing until
' set. The host group path and subnet/VLAN lists always exist and are filled in place.
Option Strict On
Option Explicit On

Public Class MSHLogicalNetworkDefinition

#Region "Properties"
    Public Property Name As String
    Public Property ID As String
    Public Property LogicalNetwork As MSHLogicalNetwork
    Public ReadOnly Property HostGroupPaths As New List(Of String)
    Public ReadOnly Property SubnetVLans As New List(Of VESubnetVLan)
#End Region

#Region "Constructors"
    Public Sub New()
        Me.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(ByVal Name As String, ByVal ID As String)
        Me.Name = Name
        Me.ID = ID
        Me.LogicalNetwork = Nothing
    End Sub
#End Region
End Class
