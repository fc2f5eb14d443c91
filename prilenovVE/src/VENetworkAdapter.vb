' Extends the shared NetworkAdapter with settings for virtual network controllers, VLANs and VM
' networks. An adapter is built either empty, through Clear, or from NetworkAdapterOptions, which
' reads the chosen network, its logical network and its first subnet. Clone copies this class's
' own fields and the inherited ones into a fresh instance, and Copy gives the same result typed as
' VENetworkAdapter.
Imports prileno.WinCommonLib.Networking

<Serializable()> _
Public Class VENetworkAdapter
  Inherits NetworkAdapter
  Implements ICloneable
  Public NetWorkControllerType As NetworkControllerTypes
  Public StartConnected As Boolean
  Public WakeOnLanEnabled As Boolean
  Public UseManualMacAddress As Boolean
  Public NetworkName As String
  Public NetworkId As String
  Public NetworkType As VEStructureTypes
  Public VEAdapterID As String
  Public VLanEnabled As Boolean
  Public VLanID As Integer
  Public LogicalNetworkName As String
  Public VMNetworkName As String
  Public VMSubnetName As String
  Public IPv4AddressType As String
  Public IPv6AddressType As String
  ''' <summary>
  ''' These three are nullable, so Nothing means "not set", which is different from an explicit
  ''' False.
  ''' </summary>
  Public VMNetworkOptimizationEnabled As Nullable(Of Boolean)
  Public MACAddressSpoofingEnabled As Nullable(Of Boolean)
  Public GuestIPNetworkVirtualizationUpdatesEnabled As Nullable(Of Boolean)

  Public Sub New()
    Me.Clear()
  End Sub
  ''' <summary>
  ''' This constructor does not call Clear, so any field the options do not supply keeps its .NET
  ''' default: strings stay Nothing rather than String.Empty.
  ''' </summary>
  Public Sub New(adapterOptions As NetworkAdapterOptions)
    Me.NetWorkControllerType = adapterOptions.AdapterType
    Me.MACAddress = adapterOptions.MACAddress
    Me.UseManualMacAddress = adapterOptions.UseMACAddress
    ' When Network is Nothing, only the controller type and the MAC settings are taken from the
    ' options.
    If adapterOptions.Network IsNot Nothing Then
      With adapterOptions.Network
        Me.NetworkName = .Name
        ' The network name fills both NetworkName and VMNetworkName.
        Me.VMNetworkName = .Name
        Me.NetworkId = .Identifier
        Me.NetworkType = .MyType
        If .LogicalNetwork IsNot Nothing Then
          With .LogicalNetwork
            If Not String.IsNullOrEmpty(.Name) Then
              Me.LogicalNetworkName = .Name
            End If
            ' Only the first VLAN entry of the logical network is read.
            If .SubnetVLans IsNot Nothing AndAlso .SubnetVLans.Count > 0 Then
              With .SubnetVLans(0)
                Me.VLanEnabled = .IsVLanEnabled
                Me.VLanID = .VLanID
              End With
            End If
          End With
        End If
        ' The subnet is read after the logical network, so its VLAN settings win when both have
        ' entries; for example, logical VLAN 10 and subnet VLAN 20 leave VLanID at 20.
        If .Subnets IsNot Nothing AndAlso .Subnets.Count > 0 Then
          ' Takes the first value in the Subnets collection's own ordering and ignores the rest.
          With .Subnets.Values.Item(0)
            If Not String.IsNullOrEmpty(.Name) Then
              Me.VMSubnetName = .Name
            End If
            If .SubnetVLans IsNot Nothing AndAlso .SubnetVLans.Count > 0 Then
              With .SubnetVLans(0)
                Me.VLanEnabled = .IsVLanEnabled
                Me.VLanID = .VLanID
              End With
            End If
          End With
        End If
      End With
    End If
  End Sub
  ''' <summary>
  ''' Shadows only hides the base Clear, so a call made through a NetworkAdapter reference resets
  ''' only the base fields. This method resets its own fields first and then calls the base Clear.
  ''' </summary>
  Public Shadows Sub Clear()
    Me.NetWorkControllerType = NetworkControllerTypes.None
    Me.StartConnected = False
    Me.WakeOnLanEnabled = False
    Me.UseManualMacAddress = False
    Me.NetworkName = String.Empty
    Me.NetworkId = String.Empty
    Me.NetworkType = VEStructureTypes.Network
    Me.VEAdapterID = String.Empty
    Me.VLanEnabled = False
    Me.VLanID = 0
    Me.LogicalNetworkName = String.Empty
    Me.VMNetworkName = String.Empty
    Me.VMSubnetName = String.Empty
    Me.IPv4AddressType = String.Empty
    Me.IPv6AddressType = String.Empty
    Me.VMNetworkOptimizationEnabled = Nothing
    Me.MACAddressSpoofingEnabled = Nothing
    Me.GuestIPNetworkVirtualizationUpdatesEnabled = Nothing
    MyBase.Clear()
  End Sub

  ''' <summary>
  ''' Fields are copied one by one, including the inherited ones, so any field added to this class
  ''' or to the base class must also be added here or the copy will silently lack it.
  ''' </summary>
  Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
    Dim adapter As New VENetworkAdapter
    With adapter
      .NetWorkControllerType = Me.NetWorkControllerType
      .StartConnected = Me.StartConnected
      .WakeOnLanEnabled = Me.WakeOnLanEnabled
      .UseManualMacAddress = Me.UseManualMacAddress
      .NetworkName = Me.NetworkName
      .NetworkId = Me.NetworkId
      .NetworkType = Me.NetworkType
      .DeleteAdapter = Me.DeleteAdapter
      .Description = Me.Description
      .Gateway_v4 = Me.Gateway_v4
      .Gateway_v6 = Me.Gateway_v6
      .Identifier = Me.Identifier
      .IP_v4 = Me.IP_v4
      .IP_v6 = Me.IP_v6
      .MACAddress = Me.MACAddress
      .ObjectID = Me.ObjectID
      .Order = Me.Order
      .Primary = Me.Primary
      .PXE = Me.PXE
      .Status = Me.Status
      .Subnetmask_v4 = Me.Subnetmask_v4
      .Subnetmask_v6 = Me.Subnetmask_v6
      .VEAdapterID = Me.VEAdapterID
      .VLanEnabled = Me.VLanEnabled
      .VLanID = Me.VLanID
      .LogicalNetworkName = Me.LogicalNetworkName
      .VMNetworkName = Me.VMNetworkName
      .VMSubnetName = Me.VMSubnetName
      .IPv4AddressType = Me.IPv4AddressType
      .IPv6AddressType = Me.IPv6AddressType
      .VMNetworkOptimizationEnabled = Me.VMNetworkOptimizationEnabled
      .MACAddressSpoofingEnabled = Me.MACAddressSpoofingEnabled
      .GuestIPNetworkVirtualizationUpdatesEnabled = Me.GuestIPNetworkVirtualizationUpdatesEnabled
    End With
    Return adapter
  End Function
  ''' <summary>
  ''' DirectCast always succeeds here, because Clone always returns a new VENetworkAdapter.
  ''' </summary>
  Public Function Copy() As VENetworkAdapter
    Return DirectCast(Me.Clone, VENetworkAdapter)
  End Function

End Class
