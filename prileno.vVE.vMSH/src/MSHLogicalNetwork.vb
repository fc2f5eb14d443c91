' Describes a logical network by name and ID plus two flags. Its definitions list is created with
' the object and filled in place. The flags are plain Booleans, so they default to False rather
' than unset.
Option Strict On
Option Explicit On

Public Class MSHLogicalNetwork

#Region "Properties"
    Public Property Name As String
    Public Property ID As String
    Public Property NetworkVirtualizationEnabled As Boolean
    Public Property IsLogicalNetworkDefinitionIsolated As Boolean
    Public ReadOnly Property LogicalNetworkDefinitions As New List(Of MSHLogicalNetworkDefinition)
#End Region

#Region "Constructors"
    Public Sub New()
        Me.New(String.Empty, String.Empty, False, False)
    End Sub

    Public Sub New(ByVal Name As String, ByVal ID As String)
        Me.New(Name, ID, False, False)
    End Sub

    ''' <summary>
    ''' Both shorter constructors end here, passing False for both flags when none are given.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ID As String, ByVal NetworkVirtualizationEnabled As Boolean, ByVal IsLogicalNetworkDefinitionIsolated As Boolean)
        Me.Name = Name
        Me.ID = ID
        Me.NetworkVirtualizationEnabled = NetworkVirtualizationEnabled
        Me.IsLogicalNetworkDefinitionIsolated = IsLogicalNetworkDefinitionIsolated
    End Sub
#End Region
End Class
