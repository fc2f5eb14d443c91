#Region "Imports"
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports prileno.WinCommonLib.Networking
Imports prileno.vVE.StringHelper
#End Region


#Region "VirtualMachine"
''' <summary>
''' Virtual machine with its hardware, storage and location. After Clear, NetworkAdapter,
''' VMVirtualEnvironment and VMHost are never Nothing. Clone and TakeProperties use them without
''' checking.
''' </summary>
Public Class VirtualMachine
  Implements ICloneable

#Region "Properties"
#Region "VirtualCenter"

  ''' <summary>
  ''' Clear creates this only when it is Nothing and otherwise resets the existing object. Clone and
  ''' TakeProperties both store the result of VirtualEnvironment.Clone, so after either call each
  ''' machine holds its own environment object.
  ''' </summary>
  Public VMVirtualEnvironment As VirtualEnvironment
  Public VMHost As VEHost

#End Region
#Region "Normal properties"

  Public UsedCPUMhz As Integer
  Public DBIndex As Integer
  ''' <summary>
  ''' Clear does not reset vCPU, ToolsVersion, HardwareVersion, HardwareProfile, GuestOSProfile,
  ''' IsCustomizable, GuestCustomizationProperties, VirtualDisks or the three VEStructureTypes
  ''' fields. They keep their earlier values after Clear and start at the type's default on a new
  ''' instance.
  ''' </summary>
  Public vCPU As Integer
  Public Memory As Long
  Public GuestMemory As Long
  Public IsTemplate As Boolean
  Public AllProperties As Boolean
  Public RoleAssigned As Boolean
  Public DatastoreCapacity As Decimal
  Public DatastoreFreeSpace As Decimal
  Public UsedStorage As Decimal
  Public NotSharedStorage As Decimal
  Public ProvisionedStorage As Decimal
  Public ToolsStatus As VMToolsStatus

  Public Identifier As String
  Public Name As String
  Public Description As String
  Public FolderPath As String
  Public ConsoleIdentifier As String
  Public OSSystemname As String
  Public OSHostName As String
  Public UUID As String
  Public HostCPUMhz As String
  Public vName As String
  Public DatacenterName As String
  Public DatacenterIdentifier As String
  Public ClusterName As String
  Public ClusterIdentifier As String
  Public DatastoreIdentifier As String
  Public DatastoreName As String
  Public ParentFolderIdentifier As String
  Public ParentFolderName As String
  Public ResourcePoolIdentifier As String
  Public ResourcePoolName As String
  Public TaskIdentifier As String

  Public PowerStatus As PowerState
  ''' <summary>
  ''' The keys depend on how the list was filled. Clone keys each adapter by its Order.
  ''' TakeProperties keys them by position 0 to n-1.
  ''' </summary>
  Public NetworkAdapter As SortedList(Of Integer, NetworkAdapter)
  Public VEObject As Object
  Public ToolsVersion As String
  Public HardwareVersion As VirtualHardwareVersion
  Public HardwareProfile As Object
  Public GuestOSProfile As Object
  Public IsCustomizable As Boolean
  Public GuestCustomizationProperties As GuestCustomization.GuestCustomizationProperties
  ''' <summary>
  ''' Clone and TakeProperties both copy this reference, so the two machines share one dictionary of
  ''' disks. A disk added through one machine shows up in the other.
  ''' </summary>
  Public VirtualDisks As SortedList(Of String, VEVirtualDisk)
  Public ClusterType As VEStructureTypes
  Public DatastoreType As VEStructureTypes
  Public ResourcePoolType As VEStructureTypes
#End Region

#End Region

#Region "Constructors"
  ''' <summary>
  ''' Each constructor calls Clear first, so the adapter list, environment and host exist before any
  ''' other field is touched.
  ''' </summary>
  Public Sub New()
    Clear()
  End Sub
  ''' <summary>
  ''' The flag is set after Clear because Clear resets IsTemplate to False.
  ''' </summary>
  Public Sub New(ByVal Template As Boolean)
    Clear()
    IsTemplate = Template
  End Sub
  ''' <summary>
  ''' The name is set after Clear because Clear resets Name to String.Empty.
  ''' </summary>
  Public Sub New(ByVal MachineName As String)
    Clear()
    Name = MachineName
  End Sub
  Public Sub New(ByVal MachineName As String, ByVal Template As Boolean)
    Clear()
    Name = MachineName
    IsTemplate = Template
  End Sub

#End Region

#Region "Methods"
  ''' <summary>
  ''' Strings become String.Empty, counters and sizes become zero, and the power and tools status
  ''' become Unknown. The fields noted on vCPU are left as they are.
  ''' </summary>
  Public Sub Clear()
    Me.RoleAssigned = False
    Me.DatacenterName = String.Empty
    Me.DatacenterIdentifier = String.Empty
    Me.ClusterIdentifier = String.Empty
    Me.ClusterName = String.Empty
    Me.AllProperties = False
    Me.DBIndex = 0
    Me.DatastoreCapacity = Decimal.Zero
    Me.DatastoreFreeSpace = Decimal.Zero
    Me.UsedStorage = Decimal.Zero
    Me.NotSharedStorage = Decimal.Zero
    Me.ProvisionedStorage = Decimal.Zero
    Me.Description = String.Empty
    Me.GuestMemory = 0
    Me.HostCPUMhz = String.Empty
    Me.IsTemplate = False
    Me.ToolsStatus = VMToolsStatus.Unknown
    Me.Memory = 0
    Me.Name = String.Empty
    ' A new empty list replaces the old one rather than emptying it. Code still holding the
    ' previous list keeps its adapters.
    Me.NetworkAdapter = New SortedList(Of Integer, NetworkAdapter)
    Me.vName = String.Empty
    Me.FolderPath = String.Empty
    Me.OSSystemname = String.Empty
    Me.PowerStatus = PowerState.Unknown
    Me.UsedCPUMhz = 0
    Me.UUID = String.Empty
    ' Existing environment and host objects are reset in place, so any other holder of the same
    ' instances sees them cleared as well.
    If VMVirtualEnvironment Is Nothing Then
      VMVirtualEnvironment = New VirtualEnvironment
    Else
      VMVirtualEnvironment.Clear()
    End If

    Me.Identifier = String.Empty
    Me.DatastoreIdentifier = String.Empty
    Me.DatastoreName = String.Empty
    Me.ParentFolderIdentifier = String.Empty
    Me.ParentFolderName = String.Empty
    Me.ResourcePoolIdentifier = String.Empty
    Me.ResourcePoolName = String.Empty
    Me.ConsoleIdentifier = String.Empty
    Me.TaskIdentifier = String.Empty

    If VMHost Is Nothing Then
      VMHost = New VEHost
    Else
      VMHost.Clear()
    End If
    ' Only the reference is dropped, so the object itself is not changed.
    Me.VEObject = Nothing
  End Sub
  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' The parameterless constructor runs Clear, so newVM starts with an empty adapter list and a
    ' fresh environment and host. Those are overwritten further down.
    Dim newVM As New VirtualMachine
    With newVM
      .DBIndex = Me.DBIndex
      .RoleAssigned = Me.RoleAssigned
      .AllProperties = Me.AllProperties
      .DatacenterName = Me.DatacenterName
      .ClusterIdentifier = Me.ClusterIdentifier
      .ClusterName = Me.ClusterName
      .DatastoreCapacity = Me.DatastoreCapacity
      .DatastoreFreeSpace = Me.DatastoreFreeSpace
      .Identifier = Me.Identifier
      .HostCPUMhz = Me.HostCPUMhz
      .Description = Me.Description
      .GuestMemory = Me.GuestMemory
      .IsTemplate = Me.IsTemplate
      .ToolsStatus = Me.ToolsStatus
      .Memory = Me.Memory
      .Name = Me.Name
      ' The list was created by the constructor just above, so it is already empty at this point.
      .NetworkAdapter.Clear()
      ' Adapters are keyed by their Order. Two adapters with the same Order make SortedList.Add
      ' throw an ArgumentException. TakeProperties renumbers the keys instead.
      For Each TmpItem As NetworkAdapter In Me.NetworkAdapter.Values
        ' Each adapter is stored as the result of its own Copy method, not as the source's
        ' reference.
        .NetworkAdapter.Add(TmpItem.Order, TmpItem.Copy)
      Next
      .vName = Me.vName
      .FolderPath = Me.FolderPath
      .OSSystemname = Me.OSSystemname
      .PowerStatus = Me.PowerStatus
      .UsedCPUMhz = Me.UsedCPUMhz
      .vCPU = Me.vCPU
      .UUID = Me.UUID
      ' DirectCast throws an InvalidCastException if VirtualEnvironment.Clone returns something
      ' other than a VirtualEnvironment.
      .VMVirtualEnvironment = DirectCast(Me.VMVirtualEnvironment.Clone(), VirtualEnvironment)
      .VMHost = DirectCast(Me.VMHost.Clone, VEHost)
      .ConsoleIdentifier = Me.ConsoleIdentifier
      .DatastoreIdentifier = Me.DatastoreIdentifier
      .DatastoreName = Me.DatastoreName
      .ParentFolderIdentifier = Me.ParentFolderIdentifier
      .ParentFolderName = Me.ParentFolderName
      .ResourcePoolIdentifier = Me.ResourcePoolIdentifier
      .TaskIdentifier = Me.TaskIdentifier
      .DatacenterIdentifier = Me.DatacenterIdentifier
      .UsedStorage = Me.UsedStorage
      .NotSharedStorage = Me.NotSharedStorage
      .ProvisionedStorage = Me.ProvisionedStorage
      .ResourcePoolName = Me.ResourcePoolName
      ' A cloneable VEObject gets its own copy. Any other object is shared between both
      ' machines.
      If TypeOf (Me.VEObject) Is ICloneable Then
        ' TypeOf Nothing Is ICloneable is False. A Nothing VEObject therefore takes the else
        ' branch and the copy also gets Nothing.
        .VEObject = DirectCast(Me.VEObject, ICloneable).Clone()
      Else
        .VEObject = Me.VEObject
      End If
      .ToolsVersion = Me.ToolsVersion
      .HardwareVersion = Me.HardwareVersion
      ' Like VirtualDisks below, the profile and customization objects are copied by reference, so
      ' both machines point at the same instances.
      .HardwareProfile = Me.HardwareProfile
      .GuestOSProfile = Me.GuestOSProfile
      .IsCustomizable = Me.IsCustomizable
      .GuestCustomizationProperties = Me.GuestCustomizationProperties
      .VirtualDisks = Me.VirtualDisks
      .ClusterType = Me.ClusterType
      .DatastoreType = Me.DatastoreType
      .ResourcePoolType = Me.ResourcePoolType
    End With

    Return newVM
  End Function
  ''' <summary>
  ''' Typed shortcut for Clone. The cast cannot fail because Clone always returns a new
  ''' VirtualMachine.
  ''' </summary>
  Public Function Copy() As VirtualMachine
    Return DirectCast(Clone, VirtualMachine)
  End Function
  ''' <summary>
  ''' Overwrites this machine with the values of SourceVM. SourceVM and its VMVirtualEnvironment
  ''' and VMHost must not be Nothing. Environment and host are replaced by fresh clones, so code
  ''' that still holds the old instances keeps the old values. VEObject is always shared here,
  ''' unlike in Clone.
  ''' </summary>
  Public Sub TakeProperties(ByVal SourceVM As VirtualMachine)
    With SourceVM
      Me.RoleAssigned = .RoleAssigned
      Me.AllProperties = .AllProperties
      Me.DatacenterName = .DatacenterName
      Me.ClusterIdentifier = .ClusterIdentifier
      Me.ClusterName = .ClusterName
      Me.DatastoreCapacity = .DatastoreCapacity
      Me.DatastoreFreeSpace = .DatastoreFreeSpace
      Me.Identifier = .Identifier
      Me.HostCPUMhz = .HostCPUMhz
      Me.Description = .Description
      Me.GuestMemory = .GuestMemory
      Me.IsTemplate = .IsTemplate
      Me.ToolsStatus = .ToolsStatus
      Me.Memory = .Memory
      Me.Name = .Name
      ' Adapters are renumbered 0, 1, 2 in the source's key order. For example, source keys 3
      ' and 7 become 0 and 1, so a key may differ from the adapter's Order.
      Dim NetworkAdapters As New SortedList(Of Integer, NetworkAdapter)
      ' An empty source skips the loop and leaves this machine with a new, empty list.
      If .NetworkAdapter.Count > 0 Then
        For Each TmpItem As NetworkAdapter In .NetworkAdapter.Values
          ' Count is read before Add, so the first adapter gets key 0, the second key 1, and so
          ' on.
          NetworkAdapters.Add(NetworkAdapters.Count, TmpItem.Copy)
        Next
      End If
      Me.NetworkAdapter = NetworkAdapters
      Me.vName = .vName
      Me.FolderPath = .FolderPath
      Me.OSSystemname = .OSSystemname
      Me.PowerStatus = .PowerStatus
      Me.UsedCPUMhz = .UsedCPUMhz
      Me.vCPU = .vCPU
      Me.UUID = .UUID
      ' Assigning new clones replaces the references. The previous environment and host objects
      ' are not cleared, unlike in Clear.
      Me.VMVirtualEnvironment = DirectCast(.VMVirtualEnvironment.Clone(), VirtualEnvironment)
      Me.VMHost = DirectCast(.VMHost.Clone, VEHost)
      Me.ConsoleIdentifier = .ConsoleIdentifier
      Me.DatastoreIdentifier = .DatastoreIdentifier
      Me.ParentFolderName = .ParentFolderName
      Me.ParentFolderIdentifier = .ParentFolderIdentifier
      Me.ResourcePoolIdentifier = .ResourcePoolIdentifier
      Me.ResourcePoolName = .ResourcePoolName
      Me.TaskIdentifier = .TaskIdentifier
      Me.DatacenterIdentifier = .DatacenterIdentifier
      Me.DBIndex = .DBIndex
      Me.UsedStorage = .UsedStorage
      Me.NotSharedStorage = .NotSharedStorage
      Me.ProvisionedStorage = .ProvisionedStorage
      Me.DatastoreName = .DatastoreName
      ' Both machines now reference the same VEObject, whether or not it implements ICloneable.
      Me.VEObject = .VEObject
      Me.ToolsVersion = .ToolsVersion
      Me.HardwareVersion = .HardwareVersion
      Me.HardwareProfile = .HardwareProfile
      Me.GuestOSProfile = .GuestOSProfile
      Me.IsCustomizable = .IsCustomizable
      Me.GuestCustomizationProperties = .GuestCustomizationProperties
      Me.VirtualDisks = .VirtualDisks
      Me.ClusterType = .ClusterType
      Me.DatastoreType = .DatastoreType
      Me.ResourcePoolType = .ResourcePoolType
    End With
  End Sub
#End Region


End Class
#End Region

#Region "StringHelper"
''' <summary>
''' Nothing and an empty string both come back as String.Empty. Any other text is returned
''' unchanged, so callers can concatenate or compare without a null check.
''' </summary>
Public Class StringHelper
  ''' <summary>
  ''' Only Nothing and a zero-length string are replaced. Whitespace such as "  " is not empty and
  ''' is returned as it is.
  ''' </summary>
  Public Shared Function ThisOrEmptyString(ByVal CheckForNothing As String) As String
    If String.IsNullOrEmpty(CheckForNothing) Then Return String.Empty
    Return CheckForNothing
  End Function
End Class
#End Region
