Imports prileno.vCCAPI

#Region " Structures "


#Region " Task Items "
Public Class TaskEntry
    Public SuccessEvent As TaskSuccessEvent

    Public TaskIdentifier As String
    Public VMIdentifier As String
    Public VMName As String
    ''' <summary>
    ''' -1 marks no database index; only the six-argument constructor sets it.
    ''' </summary>
    Public VMDBIndex As Integer = -1
    ''' <summary>
    ''' No constructor sets this, so it stays 0 until a caller assigns it.
    ''' </summary>
    Public TimeStamp As Integer
    Public VirtualEnvironment As VirtualEnvironment

    Sub New()

    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM

    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal Name As String, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM
        VMName = Name
    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal Name As String, ByVal DBIndex As Integer, ByVal p_VirtualEnvironment As VirtualEnvironment, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM
        VMName = Name
        VMDBIndex = DBIndex
        Me.VirtualEnvironment = p_VirtualEnvironment
    End Sub


    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append("VMName:")
        buffer.Append(VMName)
        buffer.Append(",TaskIdentifier:")
        buffer.Append(TaskIdentifier)
        buffer.Append(",VMIdentifier:")
        buffer.Append(VMIdentifier)
        buffer.Append(",SuccessEvent:")
        buffer.Append(Me.SuccessEvent.ToString)
        buffer.Append(",VirtualEnvironment:")
        ' With no environment the label is still written, followed by nothing.
        If Me.VirtualEnvironment IsNot Nothing Then
            buffer.Append(Me.VirtualEnvironment.ToString)
        End If
        buffer.Append(",VMDBIndex:")
        buffer.Append(Me.VMDBIndex.ToString)
        buffer.Append(",TimeStamp:")
        buffer.Append(TimeStamp)

        Return buffer.ToString

    End Function
End Class

Public Class TaskItem
    Public Progress As Integer
    Public TaskIdentifier As String
    Public ErrorMessage As String
    Public EntityIdentifier As String
    Public EntityObjectToString As String
    Public State As vVE.TaskStatus

    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Protected so subclasses can reset the shared fields. Strings become empty rather than
    ''' Nothing so ToString and callers need no null checks.
    ''' </summary>
    Protected Sub Clear()
        Me.Progress = 0
        Me.ErrorMessage = String.Empty
        Me.TaskIdentifier = String.Empty
        Me.EntityObjectToString = String.Empty
        Me.EntityIdentifier = String.Empty
        ' Unknown is the starting state until a real status is assigned.
        Me.State = vVE.TaskStatus.Unknown
    End Sub

    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append("EntityIdentifier:")
        buffer.Append(Me.EntityIdentifier)
        buffer.Append(",State:")
        buffer.Append(Me.State.ToString)
        buffer.Append(",Progress:")
        buffer.Append(Me.Progress.ToString)
        buffer.Append(",EntityObjectToString:")
        buffer.Append(Me.EntityObjectToString)
        buffer.Append(",TaskIdentifier:")
        buffer.Append(Me.TaskIdentifier)
        buffer.Append(",ErrorMessage:")
        buffer.Append(Me.ErrorMessage)

        Return buffer.ToString
    End Function
End Class

Public Class TaskItemComplete
    Inherits vVE.TaskItem
    Implements ICloneable

    Public TaskDescription As String
    Public EntityName As String
    Public ReasonUsername As String
    Public StateDescription As String

    Public StartTime As Date
    Public EndTime As Date
    Public QueuedTime As Date

    ''' <summary>
    ''' The base constructor has already run Clear; the fields of this class stay Nothing and
    ''' the dates stay at Date.MinValue.
    ''' </summary>
    Public Sub New()
        Me.Clear()
    End Sub

#Region "ICloneable Members"
    ''' <summary>
    ''' Copies every field of TaskItem and this class one by one; a new field must be added here
    ''' or clones will lose it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New TaskItemComplete
        With ret
            .EndTime = Me.EndTime
            .EntityIdentifier = Me.EntityIdentifier
            .EntityName = Me.EntityName
            .EntityObjectToString = Me.EntityObjectToString
            .ErrorMessage = Me.ErrorMessage
            .Progress = Me.Progress
            .QueuedTime = Me.QueuedTime
            .ReasonUsername = Me.ReasonUsername
            .StartTime = Me.StartTime
            .State = Me.State
            .StateDescription = Me.StateDescription
            .TaskIdentifier = Me.TaskIdentifier
            .TaskDescription = Me.TaskDescription
        End With

        Return ret
    End Function
    ''' <summary>
    ''' Typed wrapper over Clone so callers need no cast.
    ''' </summary>
    Public Function Copy() As TaskItemComplete
        Return CType(Me.Clone, vVE.TaskItemComplete)
    End Function

#End Region

    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append(MyBase.ToString)
        buffer.Append("EntityName:")
        buffer.Append(Me.EntityName)
        buffer.Append(",StateDescription:")
        buffer.Append(Me.StateDescription)
        buffer.Append(",TaskDescription:")
        buffer.Append(Me.TaskDescription)
        buffer.Append(",StartTime:")
        buffer.Append(Me.StartTime.ToString)
        buffer.Append(",QueuedTime:")
        buffer.Append(Me.QueuedTime.ToString)
        buffer.Append(",EndTime:")
        buffer.Append(Me.EndTime.ToString)
        buffer.Append("ReasonUsername:")
        buffer.Append(Me.ReasonUsername)

        Return buffer.ToString
    End Function
End Class
#End Region

#Region " LastEvents / LastAlarms / PropertiesToCommit "
Public Class VEAlarm
    Implements System.ICloneable

    Public AlarmName As String
    Public AlarmDescription As String
    Public Username As String
    Public Target As String
    Public AlarmTime As Date
#Region "ICloneable"
    ''' <summary>
    ''' Field-by-field copy; strings and Date are immutable, so sharing them between the copies
    ''' is harmless.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New VEAlarm
        With ret
            .AlarmName = Me.AlarmName
            .AlarmDescription = Me.AlarmDescription
            .AlarmTime = Me.AlarmTime
            .Target = Me.Target
            .Username = Me.Username
        End With
        Return ret
    End Function
#End Region

End Class

Public Class VEEvent
    Implements System.ICloneable

    Public EventDescription As String
    Public Username As String
    Public Target As String
    Public TaskDescription As String
    Public EventTime As Date

#Region "ICloneable"

    ''' <summary>
    ''' Field-by-field copy; a new field must be added here to survive cloning.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New VEEvent
        With ret
            .EventDescription = Me.EventDescription
            .EventTime = Me.EventTime
            .Target = Me.Target
            .TaskDescription = Me.TaskDescription
            .Username = Me.Username
        End With
        Return ret
    End Function

#End Region

End Class

Public Class VEHost
    Implements System.ICloneable, System.IDisposable

    Public Name As String
    Public HostIdentifier As String
    Public CPUCount As Integer
    Public CPUMhz As Integer
    Public Memory As Long
    Public ExtendedProperties As Generic.Dictionary(Of String, String)


    ''' <summary>
    ''' With CPUCount 4 and CPUMhz 2600 this gives "4x 2600". A count of zero or less gives an
    ''' empty string, whatever CPUMhz holds.
    ''' </summary>
    Public ReadOnly Property HostCPUsDisplayString As String
        Get
            If CPUCount > 0 Then
                Return CPUCount.ToString & "x " & CPUMhz.ToString
            Else
                Return String.Empty
            End If
        End Get
    End Property


    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' ExtendedProperties is not touched here, so it survives Clear and Dispose.
    ''' </summary>
    Public Sub Clear()
        Name = String.Empty
        Memory = 0
        CPUCount = 0
        CPUMhz = 0
        HostIdentifier = String.Empty
    End Sub

#Region "ICloneable members"
    ''' <summary>
    ''' The copy carries the five scalar fields; ExtendedProperties stays Nothing on it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New VEHost

        With ret
            .Name = Me.Name
            .HostIdentifier = Me.HostIdentifier
            .CPUCount = Me.CPUCount
            .CPUMhz = Me.CPUMhz
            .Memory = Me.Memory
        End With

        Return ret
    End Function
    Public Function Copy() As VEHost
        Return CType(Me.Clone, vVE.VEHost)
    End Function

#End Region

#Region "IDisposable Members"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only resets the fields through Clear; the object can still be read and
        ' filled again afterwards.
        If Not Me.disposedValue Then
            If disposing Then
                Me.Clear()
            End If
        End If
        ' Set on every call, so later calls skip the Clear.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class

Public Class NetworkAdapterOptions
    ''' <summary>
    ''' No field written by ToString may contain this character, or FromString will see the
    ''' wrong field count.
    ''' </summary>
    Private Const PROPERTIES_SEPARATOR As Char = CChar("µ")
    Public AdapterType As vVE.NetworkControllerTypes
    Public ConnectAtPowerOn As Boolean
    Public WakeOnLanEnabled As Boolean
    Public UseMACAddress As Boolean
    Public MACAddress As String
    Public Network As vVE.VEStructureItem

    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' An empty string gives a cleared adapter, and a malformed one gives a partly cleared
    ''' adapter rather than an exception, except for a bad first field.
    ''' </summary>
    Public Sub New(ByVal SerializedClass As String)
        Me.FromString(SerializedClass)
    End Sub


    Public Sub FromString(ByVal SerializedClass As String)
        Me.Clear()

        If String.IsNullOrEmpty(SerializedClass) Then
            Exit Sub
        End If

        ' Exactly eight fields are required. Any other count, including one caused by a µ
        ' inside a value, leaves the object in its cleared state with Network as Nothing.
        Dim arr() As String = SerializedClass.Split(PROPERTIES_SEPARATOR)
        If arr.Length <> 8 Then
            Exit Sub
        End If

        ' Field 0 is the numeric enum value written by ToString("d"). Convert.ToByte throws on
        ' text or on a number above 255, so a bad first field fails the constructor.
        Me.AdapterType = CType(Convert.ToByte(arr(0)), vVE.NetworkControllerTypes)
        Me.ConnectAtPowerOn = VEHelperClass.StringToBoolean(arr(1))
        Me.WakeOnLanEnabled = VEHelperClass.StringToBoolean(arr(2))
        Me.UseMACAddress = VEHelperClass.StringToBoolean(arr(3))
        Me.MACAddress = arr(4)

        ' Fields 5 to 7 are the network's Name, Identifier and DisplayName, in the same order
        ' ToString writes them.
        Me.Network = New vVE.VEStructureItem(arr(5), arr(6), VEStructureTypes.Network)
        Me.Network.DisplayName = arr(7)

    End Sub

    Public Sub Clear()
        Me.AdapterType = vVE.NetworkControllerTypes.None
        Me.ConnectAtPowerOn = False
        Me.MACAddress = String.Empty
        Me.Network = Nothing
        Me.UseMACAddress = False
        Me.WakeOnLanEnabled = False
    End Sub

    ''' <summary>
    ''' A Network of Nothing stays Nothing in the copy; otherwise the copy gets its own Network
    ''' from Network.Copy.
    ''' </summary>
    Public Function Copy() As NetworkAdapterOptions
        Dim retVal As New NetworkAdapterOptions
        With retVal
            .AdapterType = Me.AdapterType
            .ConnectAtPowerOn = Me.ConnectAtPowerOn
            .MACAddress = Me.MACAddress
            If Me.Network IsNot Nothing Then
                .Network = Me.Network.Copy
            End If
            .UseMACAddress = Me.UseMACAddress
            .WakeOnLanEnabled = Me.WakeOnLanEnabled
        End With
        Return retVal
    End Function
    ''' <summary>
    ''' Field order must match FromString: type, connect, wake-on-LAN, use MAC, MAC, network
    ''' name, identifier, display name. An adapter of type value 3 begins with "3µ". Network
    ''' must not be Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        ' The "d" format writes the underlying number rather than the member name, which is
        ' what Convert.ToByte reads back.
        buffer.Append(Me.AdapterType.ToString("d"))
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(VEHelperClass.BooleanToString(Me.ConnectAtPowerOn))
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(VEHelperClass.BooleanToString(Me.WakeOnLanEnabled))
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(VEHelperClass.BooleanToString(Me.UseMACAddress))
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(Me.MACAddress)
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(Me.Network.Name)
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(Me.Network.Identifier)
        buffer.Append(PROPERTIES_SEPARATOR)

        buffer.Append(Me.Network.DisplayName)
        Return buffer.ToString

    End Function
End Class

Public Class PropertiesToCommit
    Implements System.ICloneable

    Public Environment As vVE.VEStructureItem = Nothing
    Public Datacenter As vVE.VEStructureItem = Nothing
    Public Datastore As vVE.VEStructureItem = Nothing
    Public Cluster As vVE.VEStructureItem = Nothing
    Public Host As vVE.VEStructureItem = Nothing
    Public ResourcePool As vVE.VEStructureItem = Nothing
    Public VMFolder As vVE.VEStructureItem = Nothing
    Public VirtualMachineItem As vVE.VEStructureItem = Nothing
    ''' <summary>
    ''' -1 means no disk format chosen; it is saved as "-1" and read back by Convert.ToInt32.
    ''' </summary>
    Public HardDiskFormat As Integer = -1
    Public PowerOn As Boolean
    Public VMDescription As String
    Public VMName As String
    Public Networks As Generic.SortedList(Of Integer, vVE.NetworkAdapterOptions)
    Public TreenodeItemID As Integer

    'SCVMM specific
    Public SCVMMStoreInLibrary As Boolean = False
    Public SCVMMFilePath As String = Nothing
    Public SCVMMAddPathToList As Boolean = False
    Public SCVMMPinToPath As Boolean = False

    Public Sub New()
        Me.Clear()
    End Sub
    ''' <summary>
    ''' Networks has no field initializer and Initialize does not create it, so after this
    ''' constructor it is Nothing.
    ''' </summary>
    Public Sub New(ByVal VEType As VirtualEnvironmentType)
        Me.Clear(VEType)
    End Sub
    ''' <summary>
    ''' Resets the slots to Nothing and gives a fresh empty Networks list. VMName and
    ''' TreenodeItemID are left as they are.
    ''' </summary>
    Public Sub Clear()
        Environment = Nothing
        Datacenter = Nothing
        Datastore = Nothing
        Cluster = Nothing
        Host = Nothing
        ResourcePool = Nothing
        VMFolder = Nothing
        VirtualMachineItem = Nothing
        HardDiskFormat = -1

        PowerOn = False
        VMDescription = String.Empty
        Networks = New Generic.SortedList(Of Integer, NetworkAdapterOptions)
        SCVMMStoreInLibrary = False
        SCVMMFilePath = Nothing
        SCVMMAddPathToList = False
        SCVMMPinToPath = False

    End Sub
    ''' <summary>
    ''' Despite the name, this builds empty typed structure items instead of setting them to
    ''' Nothing.
    ''' </summary>
    Public Sub Clear(ByVal VEType As VirtualEnvironmentType)
        Me.Initialize(VEType)
    End Sub

    ''' <summary>
    ''' Every structure slot starts from the same VEType template and then gets its own MyType.
    ''' </summary>
    Public Sub Initialize(ByVal VEType As VirtualEnvironmentType)
        Dim OSMItem As New VEStructureItem With {.VEType = VEType}
        Environment = OSMItem.Copy
        Environment.MyType = VEStructureTypes.VirtualEnvironment
        Datacenter = OSMItem.Copy
        Datacenter.MyType = VEStructureTypes.Datacenter
        Datastore = OSMItem.Copy
        Datastore.MyType = VEStructureTypes.Datastore
        Cluster = OSMItem.Copy
        Cluster.MyType = VEStructureTypes.Cluster
        Host = OSMItem.Copy
        Host.MyType = VEStructureTypes.HostSystem
        ResourcePool = OSMItem.Copy
        ResourcePool.MyType = VEStructureTypes.ResourcePool
        VMFolder = OSMItem.Copy
        VMFolder.MyType = VEStructureTypes.VMFolder
        VirtualMachineItem = OSMItem.Copy
        VirtualMachineItem.MyType = VEStructureTypes.VirtualMachine

        ' HardDiskFormat is reset only for VMware; other types keep whatever value the field
        ' already holds, which starts at -1.
        If VEType = VirtualEnvironmentType.VMware Then
            'default to undefined for ESX3
            HardDiskFormat = -1
        End If
        PowerOn = False
        VMDescription = String.Empty
        VMName = String.Empty

        ' Networks is emptied only when a list already exists; this method never creates one.
        If Networks IsNot Nothing Then
            Networks.Clear()
        End If

        'create SCVMM specific properties
        SCVMMStoreInLibrary = False
        SCVMMFilePath = Nothing
        SCVMMAddPathToList = False
        SCVMMPinToPath = False
    End Sub

    ''' <summary>
    ''' Networks are re-keyed 0, 1, 2 and so on in ascending key order, so keys 1 and 4 in the
    ''' source become 0 and 1 in the clone. Structure items that are Nothing stay Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New PropertiesToCommit
        With ret

            If Me.Cluster IsNot Nothing Then
                .Cluster = Me.Cluster.Copy
            End If

            If Me.Datacenter IsNot Nothing Then
                .Datacenter = Me.Datacenter.Copy
            End If

            If Me.Datastore IsNot Nothing Then
                .Datastore = Me.Datastore.Copy
            End If

            If Me.Environment IsNot Nothing Then
                .Environment = Me.Environment.Copy
            End If

            If Me.Host IsNot Nothing Then
                .Host = Me.Host.Copy
            End If

            If Me.ResourcePool IsNot Nothing Then
                .ResourcePool = Me.ResourcePool.Copy
            End If

            If Me.VirtualMachineItem IsNot Nothing Then
                .VirtualMachineItem = Me.VirtualMachineItem.Copy
            End If

            If Me.VMFolder IsNot Nothing Then
                .VMFolder = Me.VMFolder.Copy
            End If

            .HardDiskFormat = Me.HardDiskFormat
            .PowerOn = Me.PowerOn
            .VMDescription = Me.VMDescription
            .VMName = Me.VMName
            If Me.Networks IsNot Nothing Then
                .Networks = New Generic.SortedList(Of Integer, NetworkAdapterOptions)
                Dim Item As vVE.NetworkAdapterOptions
                For Each Item In Me.Networks.Values
                    ' Count is read before Add, so each new key is the next free position.
                    .Networks.Add(.Networks.Count, Item.Copy)
                Next
            End If

            .TreenodeItemID = Me.TreenodeItemID

            .SCVMMStoreInLibrary = Me.SCVMMStoreInLibrary
            .SCVMMFilePath = Me.SCVMMFilePath
            .SCVMMAddPathToList = Me.SCVMMAddPathToList
            .SCVMMPinToPath = Me.SCVMMPinToPath

        End With
        Return ret
    End Function
    ''' <summary>
    ''' Typed wrapper over Clone; see the Networks re-keying note there.
    ''' </summary>
    Public Function Copy() As PropertiesToCommit
        Return CType(Me.Clone, PropertiesToCommit)
    End Function

    ''' <summary>
    ''' Expects Environment, the other structure items and Networks to be non-Nothing before the
    ''' call. Nothing is cleared first, so settings absent from the rows keep their current
    ''' values and Networks keeps its existing entries.
    ''' </summary>
    Public Sub LoadProperties(ByVal Settings() As DataRow)
        If Settings Is Nothing Then
            Exit Sub
        End If
        Dim SetRow As DataRow
        Dim AddNetworkController As Boolean
        Dim NetCtrl As New NetworkAdapterOptions
        ' Starts with an empty network so the identifier and name rows can be assigned in
        ' either order.
        NetCtrl.Network = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Network)

        With Me
            For Each SetRow In Settings
                ' SettingID values not listed below are ignored. Convert.ToInt32 throws on a
                ' DBNull or non-numeric SettingID.
                Select Case Convert.ToInt32(SetRow.Item("SettingID"))
                    Case VESettings.TemplateEnvironmentID
                        .Environment.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateEnvironmentName
                        .Environment.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateVMIdentifier
                        .VirtualMachineItem.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateVMName
                        .VirtualMachineItem.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateDatacenterIdentifier
                        .Datacenter.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateDatacenterName
                        .Datacenter.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateVMFolderIdentifier
                        .VMFolder.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateVMFolderName
                        .VMFolder.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateClusterIdentifier
                        .Cluster.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateClusterName
                        .Cluster.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateHostIdentifier
                        .Host.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateHostName
                        .Host.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateDatastoreIdentifier
                        .Datastore.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateDatastoreName
                        .Datastore.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateResourcePoolIdentifier
                        .ResourcePool.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateResourcePoolName
                        .ResourcePool.Name = SetRow.Item("SettingValue").ToString

                    ' The loose network rows build a single adapter that is stored under key 0
                    ' after the loop, so it never collides with the serialized controllers 1
                    ' to 4.
                    Case VESettings.TemplateNetworkIdentifier
                        AddNetworkController = True
                        NetCtrl.Network.Identifier = SetRow.Item("SettingValue").ToString
                    Case VESettings.TemplateNetworkName
                        AddNetworkController = True
                        NetCtrl.Network.Name = SetRow.Item("SettingValue").ToString

                    Case VESettings.TemplateHardDiskFormatID
                        ' Convert.ToInt32 throws on an empty or non-numeric value; ToString on
                        ' the other settings turns DBNull into an empty string instead.
                        .HardDiskFormat = Convert.ToInt32(SetRow.Item("SettingValue"))
                    Case VESettings.TemplatePowerOnByCreate
                        .PowerOn = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)

                    Case VESettings.CloneTemplateNetworkController1UseMACAddress
                        NetCtrl.UseMACAddress = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)
                    Case VESettings.CloneTemplateNetworkController1WakeOnLanEnabled
                        NetCtrl.WakeOnLanEnabled = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)

                    ' SortedList.Add throws ArgumentException if the same controller key
                    ' already exists, whether from a repeated row or from an earlier load into
                    ' the same object.
                    Case VESettings.CloneTemplateNetworkController1
                        .Networks.Add(1, New NetworkAdapterOptions(SetRow.Item("SettingValue").ToString))
                    Case VESettings.CloneTemplateNetworkController2
                        .Networks.Add(2, New NetworkAdapterOptions(SetRow.Item("SettingValue").ToString))
                    Case VESettings.CloneTemplateNetworkController3
                        .Networks.Add(3, New NetworkAdapterOptions(SetRow.Item("SettingValue").ToString))
                    Case VESettings.CloneTemplateNetworkController4
                        .Networks.Add(4, New NetworkAdapterOptions(SetRow.Item("SettingValue").ToString))

                        'SCVMM specific
                    Case VESettings.SCVMMStoreInLibrary
                        .SCVMMStoreInLibrary = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)
                    Case VESettings.SCVMMAddPathToList
                        .SCVMMAddPathToList = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)
                    Case VESettings.SCVMMPinToPath
                        .SCVMMPinToPath = VEHelperClass.StringToBoolean(SetRow.Item("SettingValue").ToString)
                    Case VESettings.SCVMMFilePath
                        .SCVMMFilePath = SetRow.Item("SettingValue").ToString

                End Select
            Next

            ' Added only if a network identifier or name row was seen. UseMACAddress or
            ' WakeOnLan rows on their own do not create the adapter.
            If AddNetworkController Then
                .Networks.Add(0, NetCtrl.Copy)
            End If

        End With
    End Sub
    ''' <summary>
    ''' Writes one row per setting with negative temporary IDs counting up from -700000.
    ''' Seventeen fixed rows come first, so with no adapters the IDs run from -700000 to
    ''' -699999+21 = -699979, 22 rows in all. Every adapter inserts one row before the PowerOn
    ''' row and shifts the later IDs by one.
    ''' </summary>
    Public Sub PropertiesInDataTable(ByRef Table As DataTable, ByVal ObjectID As Integer, ByVal VEType As VirtualEnvironmentType)
        If Table Is Nothing Then
            Exit Sub
        End If
        Dim DRow As DataRow
        ' Assigned only to the new rows, so the IDs stay apart from each other within one
        ' call; calling twice on the same table repeats the same IDs.
        Dim RowID As Integer = -700000
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateEnvironmentID
        DRow.Item("SettingValue") = Me.Environment.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateEnvironmentName
        DRow.Item("SettingValue") = Me.Environment.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateVMIdentifier
        DRow.Item("SettingValue") = Me.VirtualMachineItem.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateVMName
        DRow.Item("SettingValue") = Me.VirtualMachineItem.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateDatacenterIdentifier
        DRow.Item("SettingValue") = Me.Datacenter.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateDatacenterName
        DRow.Item("SettingValue") = Me.Datacenter.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateVMFolderIdentifier
        DRow.Item("SettingValue") = Me.VMFolder.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateVMFolderName
        DRow.Item("SettingValue") = Me.VMFolder.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateClusterIdentifier
        DRow.Item("SettingValue") = Me.Cluster.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateClusterName
        DRow.Item("SettingValue") = Me.Cluster.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateHostIdentifier
        DRow.Item("SettingValue") = Me.Host.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateHostName
        DRow.Item("SettingValue") = Me.Host.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateDatastoreIdentifier
        DRow.Item("SettingValue") = Me.Datastore.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateDatastoreName
        DRow.Item("SettingValue") = Me.Datastore.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateResourcePoolIdentifier
        DRow.Item("SettingValue") = Me.ResourcePool.Identifier
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateResourcePoolName
        DRow.Item("SettingValue") = Me.ResourcePool.Name
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)
        RowID += 1

        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplateHardDiskFormatID
        DRow.Item("SettingValue") = Me.HardDiskFormat.ToString
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)

        ' Adapters are written in ascending key order and numbered by position, not by key.
        ' Keys 0 and 3 are saved as controllers 1 and 2, so on reload they come back under
        ' keys 1 and 2.
        If Me.Networks IsNot Nothing Then
            Dim Count As Integer = 0
            Dim Item As NetworkAdapterOptions
            For Each Item In Me.Networks.Values
                Count += 1
                RowID += 1
                DRow = Table.NewRow
                DRow.Item("ID") = RowID
                DRow.Item("VEType") = VEType
                DRow.Item("ObjectID") = ObjectID
                ' Only the first four adapters get a SettingID here; a fifth or later entry
                ' leaves that column as the row was created.
                Select Case Count
                    Case 1
                        DRow.Item("SettingID") = VESettings.CloneTemplateNetworkController1
                    Case 2
                        DRow.Item("SettingID") = VESettings.CloneTemplateNetworkController2
                    Case 3
                        DRow.Item("SettingID") = VESettings.CloneTemplateNetworkController3
                    Case 4
                        DRow.Item("SettingID") = VESettings.CloneTemplateNetworkController4
                End Select
                ' The value is the µ-delimited string from NetworkAdapterOptions.ToString,
                ' which needs Network to be set on every entry.
                DRow.Item("SettingValue") = Item.ToString
                DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
                Table.Rows.Add(DRow)
            Next
        End If

        RowID += 1
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.TemplatePowerOnByCreate
        DRow.Item("SettingValue") = VEHelperClass.BooleanToString(Me.PowerOn)
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)

        RowID += 1
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.SCVMMAddPathToList
        DRow.Item("SettingValue") = VEHelperClass.BooleanToString(Me.SCVMMAddPathToList)
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)

        RowID += 1
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.SCVMMFilePath
        DRow.Item("SettingValue") = Me.SCVMMFilePath
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)

        RowID += 1
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.SCVMMPinToPath
        DRow.Item("SettingValue") = VEHelperClass.BooleanToString(Me.SCVMMPinToPath)
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)

        RowID += 1
        DRow = Table.NewRow
        DRow.Item("ID") = RowID
        DRow.Item("VEType") = VEType
        DRow.Item("ObjectID") = ObjectID
        DRow.Item("SettingID") = VESettings.SCVMMStoreInLibrary
        DRow.Item("SettingValue") = VEHelperClass.BooleanToString(Me.SCVMMStoreInLibrary)
        DRow.Item("ModifiedFrom") = User.vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(DRow)


    End Sub
End Class

#End Region

#End Region
