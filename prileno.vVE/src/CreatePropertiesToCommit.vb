' Holds the settings used to create a virtual machine or template, and moves them between object
' fields and a generic ID/value settings table. A constructor calls Clear or Initialize4VEType,
' which set the defaults: generic ones first, then ones specific to the environment type. Clone
' builds a deep copy of the structure items and of the network and disk lists.
' PropertiesInDataTable writes one row per setting. LoadProperties reads those rows back, sorted
' by SettingID. VEType must be set before LoadProperties runs, because disk entries are parsed
' using Me.VEType, and the rows never restore VEType.
Imports prileno.WinCommonLib.Helper
Imports prileno.vCCAPI.User

Public Class CreatePropertiesToCommit
    Implements ICloneable

    Public AlternateGuestName As String
    Public EnvironmentName As String
    Public GuestID As String
    Public VMDescription As String
    Public VMName As String
    Public SaveAsTemplateName As String
    Public vQARouterName As String
    Public GuestOsFamilyID As String

    ''' <summary>
    ''' Placement targets. Nothing means "not chosen". For each one, PropertiesInDataTable writes an
    ''' identifier row and a name row (Cluster also gets a type row), using empty strings when the
    ''' item is Nothing. LoadProperties creates an item lazily from whichever of its rows arrives
    ''' first.
    ''' </summary>
    Public Cluster As VEStructureItem
    Public Datacenter As VEStructureItem
    Public Datastore As VEStructureItem
    Public Host As VEStructureItem
    Public ResourcePool As VEStructureItem
    Public VMFolder As VEStructureItem

    ''' <summary>
    ''' Flags are persisted through DataHelper.BooleanToString. Most are read back with
    ''' DataHelper.StringToBoolean, but ConvertToTemplateAfterCreate uses
    ''' VELogicHelperClass.StringToBoolean.
    ''' </summary>
    Public IsCustomConfiguration As Boolean
    Public PowerOnAfterCreate As Boolean
    Public ConvertToTemplateAfterCreate As Boolean
    Public UseDefaultNetworkController As Boolean
    Public UseDefaultVideoCardSettings As Boolean
    Public VideoCardUseAutoDetect As Boolean
    Public AttachFloppy As Boolean
    Public AddSCSIController As Boolean

    ''' <summary>
    ''' VirtualProcessors and CoresPerSocket are stored as decimal strings and read back with CInt.
    ''' Clear sets VirtualProcessors to 1 and CoresPerSocket to -1, and the VMware defaults leave
    ''' CoresPerSocket unchanged.
    ''' </summary>
    Public VirtualProcessors As Integer
    Public CoresPerSocket As Integer
    Public EnvironmentID As Integer
    Public vQARouterIndex As Integer

    ''' <summary>
    ''' Each enum is stored as its numeric value through ToString("d") and read back through CByte.
    ''' The underlying value must therefore fit 0–255, or loading throws OverflowException.
    ''' </summary>
    Public VirtualDiskOption As VirtualDiskOptions
    Public SCSIControllerType As SCSIControllerTypes

    ''' <summary>
    ''' Clear sets MemoryinMB to 512 and VideoRAM to 0. The VMware defaults raise these to 1024 and
    ''' 4.
    ''' </summary>
    Public MemoryinMB As Long
    Public VideoRAM As Long


    ''' <summary>
    ''' Both lists stay Nothing until the first entry is added. Clone and LoadProperties key the
    ''' entries 0, 1, 2… in the order they are inserted. PropertiesInDataTable numbers them 1 to 4
    ''' in value order when choosing their setting IDs.
    ''' </summary>
    Public Networks As SortedList(Of Integer, NetworkAdapterOptions)
    Public Disks As SortedList(Of Integer, CreateDiskOptions)
    Public CDRomType As CDRomTypes
    ''' <summary>
    ''' Clear never assigns VEType; only Initialize4VEType and Clone set it. The VEType written into
    ''' table rows is the method parameter, not this field.
    ''' </summary>
    Public VEType As VirtualEnvironmentType
    ''' <summary>
    ''' The SCVMM fields are reset by Clear and copied by Clone. LoadProperties fills them from the
    ''' SCVMM_ setting IDs.
    ''' </summary>
    Public SCVMMStoreInLibrary As Boolean = False
    Public SCVMMFilePath As String = Nothing
    Public SCVMMAddPathToList As Boolean = False
    Public SCVMMPinToPath As Boolean = False

    ''' <summary>
    ''' Clear leaves VEType untouched, so an instance built this way keeps the default value of the
    ''' VirtualEnvironmentType enum until Initialize4VEType or Clone assigns it.
    ''' </summary>
    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Goes through Clear(VEType), so the instance gets both the generic defaults and the ones for
    ''' the given environment type.
    ''' </summary>
    Public Sub New(ByVal VEType As VirtualEnvironmentType)
        Clear(VEType)
    End Sub

    ''' <summary>
    ''' Resets every field except VEType and GuestOsFamilyID to its generic default. Structure items
    ''' and both lists become Nothing, and strings become empty. Initialize4VEType calls this first
    ''' and then overrides some values.
    ''' </summary>
    Public Sub Clear()
        Me.AddSCSIController = False
        Me.AttachFloppy = False
        Me.AlternateGuestName = String.Empty
        Me.CDRomType = CDRomTypes.NoCDRomDVDDrive
        Me.Cluster = Nothing
        Me.ConvertToTemplateAfterCreate = False
        Me.Datacenter = Nothing
        Me.Datastore = Nothing
        Me.EnvironmentID = 0
        Me.EnvironmentName = String.Empty
        Me.GuestID = String.Empty
        Me.Host = Nothing
        Me.IsCustomConfiguration = False
        Me.MemoryinMB = 512
        Me.Networks = Nothing
        Me.PowerOnAfterCreate = False
        Me.ResourcePool = Nothing
        Me.SaveAsTemplateName = String.Empty
        Me.SCSIControllerType = SCSIControllerTypes.None
        Me.UseDefaultNetworkController = False
        Me.VirtualDiskOption = VirtualDiskOptions.None
        Me.VirtualProcessors = 1
        Me.CoresPerSocket = -1
        Me.VMDescription = String.Empty
        Me.VMFolder = Nothing
        Me.VMName = String.Empty
        Me.vQARouterIndex = 0
        Me.vQARouterName = String.Empty
        Me.VideoRAM = 0
        Me.VideoCardUseAutoDetect = False
        Me.UseDefaultVideoCardSettings = False
        Me.Disks = Nothing
        Me.SCVMMStoreInLibrary = False
        Me.SCVMMFilePath = Nothing
        Me.SCVMMAddPathToList = False
        Me.SCVMMPinToPath = False
    End Sub

    ''' <summary>
    ''' Only forwards to Initialize4VEType, which clears first. The result is identical to
    ''' constructing with New(VEType).
    ''' </summary>
    Public Sub Clear(ByVal VEType As VirtualEnvironmentType)
        Initialize4VEType(VEType)
    End Sub

    ''' <summary>
    ''' The new instance starts from New(), so it has already been cleared. Any reference field that
    ''' is Nothing here stays Nothing there. Structure items and list entries are copied through
    ''' their own Copy methods rather than shared.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim F As New CreatePropertiesToCommit
        With F
            .AddSCSIController = Me.AddSCSIController
            .AlternateGuestName = Me.AlternateGuestName
            .AttachFloppy = Me.AttachFloppy
            .CDRomType = Me.CDRomType
            If Not Me.Cluster Is Nothing Then .Cluster = Me.Cluster.Copy()
            .ConvertToTemplateAfterCreate = Me.ConvertToTemplateAfterCreate
            If Not Me.Datacenter Is Nothing Then .Datacenter = Me.Datacenter.Copy()
            If Not Me.Datastore Is Nothing Then .Datastore = Me.Datastore.Copy()
            .EnvironmentID = Me.EnvironmentID
            .EnvironmentName = Me.EnvironmentName
            .GuestID = Me.GuestID
            .GuestOsFamilyID = Me.GuestOsFamilyID
            If Not Me.Host Is Nothing Then .Host = Me.Host.Copy()
            .IsCustomConfiguration = Me.IsCustomConfiguration
            .MemoryinMB = Me.MemoryinMB
            ' The list is rebuilt by appending values in the source's key order, using the running
            ' Count as the key. Source keys {2, 5, 9} therefore become {0, 1, 2} in the clone.
            If Not Me.Networks Is Nothing Then
                .Networks = New SortedList(Of Integer, NetworkAdapterOptions)
                Dim LoopVar As NetworkAdapterOptions
                For Each LoopVar In Me.Networks.Values
                    .Networks.Add(.Networks.Count, LoopVar.Copy())
                Next
            End If
            .PowerOnAfterCreate = Me.PowerOnAfterCreate
            If Not Me.ResourcePool Is Nothing Then .ResourcePool = Me.ResourcePool.Copy()
            .SaveAsTemplateName = Me.SaveAsTemplateName
            .SCSIControllerType = Me.SCSIControllerType
            .UseDefaultNetworkController = Me.UseDefaultNetworkController
            .VirtualDiskOption = Me.VirtualDiskOption
            .VirtualProcessors = Me.VirtualProcessors
            .CoresPerSocket = Me.CoresPerSocket
            .VMDescription = Me.VMDescription
            If Not Me.VMFolder Is Nothing Then .VMFolder = Me.VMFolder.Copy()
            .VMName = Me.VMName
            .vQARouterIndex = Me.vQARouterIndex
            .vQARouterName = Me.vQARouterName
            .VideoRAM = Me.VideoRAM
            .VideoCardUseAutoDetect = Me.VideoCardUseAutoDetect
            .UseDefaultVideoCardSettings = Me.UseDefaultVideoCardSettings
            If Not Me.Disks Is Nothing Then
                .Disks = New SortedList(Of Integer, CreateDiskOptions)
                Dim LoopVar As CreateDiskOptions
                For Each LoopVar In Me.Disks.Values
                    .Disks.Add(.Disks.Count, LoopVar.Copy())
                Next
            End If
            .SCVMMStoreInLibrary = Me.SCVMMStoreInLibrary
            .SCVMMFilePath = Me.SCVMMFilePath
            .SCVMMAddPathToList = Me.SCVMMAddPathToList
            .SCVMMPinToPath = Me.SCVMMPinToPath
            ' VEType must be copied explicitly, because the New() call that built F does not set
            ' it.
            .VEType = Me.VEType
        End With
        Return F
    End Function

    ''' <summary>
    ''' A typed wrapper over Clone, so callers avoid casting from Object.
    ''' </summary>
    Public Function Copy() As CreatePropertiesToCommit
        Return CType(Me.Clone, CreatePropertiesToCommit)
    End Function

    ''' <summary>
    ''' Order matters. Clear runs first, so anything not set below keeps its generic default; VEType
    ''' is set after Clear, because Clear would not touch it anyway. Environment types other than
    ''' the two listed keep only the generic defaults plus VEType.
    ''' </summary>
    Public Sub Initialize4VEType(ByVal VEType As VirtualEnvironmentType)
        Clear()
        Me.VEType = VEType
        Select Case VEType
            ' These assignments repeat values Clear has just set, so the Microsoft type currently
            ' ends up with the generic defaults.
            Case VirtualEnvironmentType.Microsoft
                Me.SCVMMStoreInLibrary = False
                Me.SCVMMFilePath = Nothing
                Me.SCVMMAddPathToList = False
                Me.SCVMMPinToPath = False
            Case VirtualEnvironmentType.VMware
                ' The VMware defaults override the Clear values for guest ID, memory, SCSI
                ' controller, disk option, video RAM, CD-ROM and SCSI-controller flag.
                ' VirtualProcessors and AttachFloppy are reassigned to the same values Clear gave
                ' them.
                Me.GuestID = "winNetStandardGuest"
                Me.MemoryinMB = 1024
                Me.SCSIControllerType = SCSIControllerTypes.LSILogicSAS
                Me.UseDefaultNetworkController = True
                Me.VirtualDiskOption = VirtualDiskOptions.CreateNewVirtualDisk
                Me.VirtualProcessors = 1
                Me.VideoRAM = 4
                Me.UseDefaultVideoCardSettings = True
                Me.CDRomType = CDRomTypes.IDE
                Me.AttachFloppy = False
                Me.AddSCSIController = True
        End Select
    End Sub

    ''' <summary>
    ''' Appends one row per setting to Table; existing rows are left in place. Table must already
    ''' have the columns ID, VEType, ObjectID, SettingID, SettingValue and ModifiedFrom. The VEType
    ''' and ObjectID parameters are stamped on every row. A Nothing table makes the method return
    ''' silently.
    ''' </summary>
    Public Sub PropertiesInDataTable(ByRef Table As DataTable, ByVal ObjectID As Integer, ByVal VEType As VirtualEnvironmentType)
        If Table Is Nothing Then Return

        Dim R As DataRow
        ' ID counter. Every row takes the current value, and it is incremented before each row
        ' after the first, giving consecutive negative IDs. There are 36 fixed rows plus one per
        ' network and disk. With 2 networks and 1 disk that is 39 rows, with IDs from -500000 up
        ' to -499962.
        Dim I As Integer = -500000

        ' The first row records SettingID CreateTemplateSettings with the value 1. LoadProperties
        ' has no case for it, so it is ignored on reading.
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateSettings
        R("SettingValue") = 1
        ' The current user's full name is fetched again for every row, not cached.
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateIsCustomConfiguration
        R("SettingValue") = DataHelper.BooleanToString(Me.IsCustomConfiguration)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateAlternateGuestName
        R("SettingValue") = Me.AlternateGuestName
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateClusterIdentifier
        ' A Nothing Cluster is written as empty strings in its identifier, type and name rows.
        ' LoadProperties would then create a Cluster item from these rows, and parsing the empty
        ' type string fails in Enum.Parse.
        If Me.Cluster Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Cluster.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateClusterType
        If Me.Cluster Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            ' The cluster type is stored as the enum name, not as a number. LoadProperties parses
            ' it back by name, ignoring case.
            R("SettingValue") = Me.Cluster.MyType.ToString
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateClusterName
        If Me.Cluster Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Cluster.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateConvertToTemplateAfterCreate
        R("SettingValue") = DataHelper.BooleanToString(Me.ConvertToTemplateAfterCreate)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateDatacenterIdentifier
        If Me.Datacenter Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Datacenter.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateDatacenterName
        If Me.Datacenter Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Datacenter.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateDatastoreIdentifier
        If Me.Datastore Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Datastore.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateDatastoreName
        If Me.Datastore Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Datastore.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateEnvironmentID
        R("SettingValue") = Me.EnvironmentID.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateEnvironmentName
        R("SettingValue") = Me.EnvironmentName
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateGuestID
        R("SettingValue") = Me.GuestID
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateGuestType
        ' The If coalesce turns a Nothing GuestOsFamilyID into an empty string, so this row always
        ' gets a string value.
        R("SettingValue") = If(Me.GuestOsFamilyID, String.Empty).ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateHostIdentifier
        If Me.Host Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Host.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateHostName
        If Me.Host Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.Host.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateMemoryinMB
        R("SettingValue") = Me.MemoryinMB.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        ' Idx counts entries in value order and picks the setting ID: the first entry gets
        ' NetworkController1, the second NetworkController2, and so on up to the fourth. Each
        ' adapter is serialized through its own ToString, which LoadProperties reverses with
        ' NetworkAdapterOptions.FromString.
        If Not Me.Networks Is Nothing Then
            Dim Idx As Integer = 0
            For Each L As NetworkAdapterOptions In Me.Networks.Values
                Idx = Idx + 1
                I = I + 1
                R = Table.NewRow
                R("ID") = I
                R("VEType") = VEType
                R("ObjectID") = ObjectID
                Select Case Idx
                    Case 1
                        R("SettingID") = VESettings.CreateTemplateNetworkController1
                    Case 2
                        R("SettingID") = VESettings.CreateTemplateNetworkController2
                    Case 3
                        R("SettingID") = VESettings.CreateTemplateNetworkController3
                    Case 4
                        R("SettingID") = VESettings.CreateTemplateNetworkController4
                End Select
                R("SettingValue") = L.ToString
                R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                Table.Rows.Add(R)
            Next
        End If

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplatePowerOnAfterCreate
        R("SettingValue") = DataHelper.BooleanToString(Me.PowerOnAfterCreate)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateResourcePoolIdentifier
        If Me.ResourcePool Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.ResourcePool.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateResourcePoolName
        If Me.ResourcePool Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.ResourcePool.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateSCSIControllerType
        ' The "d" format writes the underlying number, for example "3" instead of a member name.
        ' This matches the CByte conversion used in LoadProperties.
        R("SettingValue") = Me.SCSIControllerType.ToString("d")
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateUseDefaultNetworkController
        R("SettingValue") = DataHelper.BooleanToString(Me.UseDefaultNetworkController)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVirtualDiskOption
        R("SettingValue") = Me.VirtualDiskOption.ToString("d")
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVirtualProcessors
        R("SettingValue") = Me.VirtualProcessors.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateCoresPerSocket
        R("SettingValue") = Me.CoresPerSocket.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVMFolderIdentifier
        If Me.VMFolder Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.VMFolder.Identifier
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVMFolderName
        If Me.VMFolder Is Nothing Then
            R("SettingValue") = String.Empty
        Else
            R("SettingValue") = Me.VMFolder.Name
        End If
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplatevQARouterDBIndex
        R("SettingValue") = Me.vQARouterIndex.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplatevQARouterName
        R("SettingValue") = Me.vQARouterName
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVideoRAMIsCustomized
        ' The VideoRAMIsCustomized setting carries VideoCardUseAutoDetect. LoadProperties maps the
        ' same setting ID back to the same field, so the round trip stays consistent.
        R("SettingValue") = DataHelper.BooleanToString(Me.VideoCardUseAutoDetect)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateVideoRAM
        R("SettingValue") = Me.VideoRAM.ToString
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateUseDefaultVideoCardSettings
        R("SettingValue") = DataHelper.BooleanToString(Me.UseDefaultVideoCardSettings)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateAttachFloppy
        R("SettingValue") = DataHelper.BooleanToString(Me.AttachFloppy)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateCDRomType
        R("SettingValue") = Me.CDRomType.ToString("d")
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        I = I + 1
        R = Table.NewRow
        R("ID") = I
        R("VEType") = VEType
        R("ObjectID") = ObjectID
        R("SettingID") = VESettings.CreateTemplateAddSCSIController
        R("SettingValue") = DataHelper.BooleanToString(Me.AddSCSIController)
        R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
        Table.Rows.Add(R)

        ' Disks follow the same numbering as networks: the first to fourth entries in value order
        ' map to Disk1 to Disk4, and each is serialized through CreateDiskOptions.ToString.
        If Not Me.Disks Is Nothing Then
            Dim Idx As Integer = 0
            For Each L As CreateDiskOptions In Me.Disks.Values
                Idx = Idx + 1
                I = I + 1
                R = Table.NewRow
                R("ID") = I
                R("VEType") = VEType
                R("ObjectID") = ObjectID
                Select Case Idx
                    Case 1
                        R("SettingID") = VESettings.CreateTemplateDisk1
                    Case 2
                        R("SettingID") = VESettings.CreateTemplateDisk2
                    Case 3
                        R("SettingID") = VESettings.CreateTemplateDisk3
                    Case 4
                        R("SettingID") = VESettings.CreateTemplateDisk4
                End Select
                R("SettingValue") = L.ToString
                R("ModifiedFrom") = vCCUser.GetUserIdentity.FullName
                Table.Rows.Add(R)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills fields from the SettingID/SettingValue rows of the first table only. Fields with no
    ''' matching row keep their current values, because nothing is cleared first. Network and disk
    ''' entries are appended to any lists that already exist. Rows with setting IDs not listed below
    ''' are skipped.
    ''' </summary>
    Public Sub LoadProperties(ByVal Data As DataSet)
        If Data Is Nothing Then Return
        If Data.Tables.Count = 0 Then Return

        ' Reusable parse buffers. D is built for the current VEType, so VEType must already be
        ' set.
        Dim N As New NetworkAdapterOptions
        Dim D As New CreateDiskOptions(Me.VEType)

        Dim R As DataRow
        ' An empty filter selects every row. The sort decides the order in which network and disk
        ' rows are appended, and therefore their list keys.
        For Each R In Data.Tables(0).Select(String.Empty, "SettingID ASC") ' Result must be sorted on SettingID.
            ' CInt requires a numeric SettingID; a DBNull or non-numeric value throws.
            Select Case CInt(R("SettingID"))
                Case VESettings.CreateTemplateAlternateGuestName
                    Me.AlternateGuestName = R("SettingValue").ToString
                Case VESettings.CreateTemplateClusterIdentifier
                    ' Whichever of the Cluster rows comes first creates the item with an empty
                    ' identifier and name and type Cluster. Later rows fill in or override those
                    ' parts.
                    If Me.Cluster Is Nothing Then Me.Cluster = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Cluster)
                    Me.Cluster.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateClusterType
                    If Me.Cluster Is Nothing Then Me.Cluster = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Cluster)
                    ' Enum.Parse throws ArgumentException when the stored text, including an empty
                    ' string, is not a VEStructureTypes member name.
                    Me.Cluster.MyType = CType([Enum].Parse(GetType(VEStructureTypes), R("SettingValue").ToString, True), VEStructureTypes)
                Case VESettings.CreateTemplateClusterName
                    If Me.Cluster Is Nothing Then Me.Cluster = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Cluster)
                    Me.Cluster.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplateConvertToTemplateAfterCreate
                    ' This flag and the SCVMM flags are parsed with
                    ' VELogicHelperClass.StringToBoolean, while the other flags use
                    ' DataHelper.StringToBoolean.
                    Me.ConvertToTemplateAfterCreate = VELogicHelperClass.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateDatacenterIdentifier
                    If Me.Datacenter Is Nothing Then Me.Datacenter = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Datacenter)
                    Me.Datacenter.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateDatacenterName
                    If Me.Datacenter Is Nothing Then Me.Datacenter = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Datacenter)
                    Me.Datacenter.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplateDatastoreIdentifier
                    If Me.Datastore Is Nothing Then Me.Datastore = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Datastore)
                    Me.Datastore.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateDatastoreName
                    If Me.Datastore Is Nothing Then Me.Datastore = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.Datastore)
                    Me.Datastore.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplateEnvironmentID
                    ' CInt on the stored text throws InvalidCastException if the text is not
                    ' numeric. The same applies to the other CInt and CLng conversions here.
                    Me.EnvironmentID = CInt(R("SettingValue"))
                Case VESettings.CreateTemplateEnvironmentName
                    Me.EnvironmentName = R("SettingValue").ToString
                Case VESettings.CreateTemplateGuestID
                    Me.GuestID = R("SettingValue").ToString
                Case VESettings.CreateTemplateGuestType
                    Me.GuestOsFamilyID = R("SettingValue").ToString
                Case VESettings.CreateTemplateHostIdentifier
                    If Me.Host Is Nothing Then Me.Host = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.HostSystem)
                    Me.Host.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateHostName
                    If Me.Host Is Nothing Then Me.Host = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.HostSystem)
                    Me.Host.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplateIsCustomConfiguration
                    Me.IsCustomConfiguration = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateMemoryinMB
                    Me.MemoryinMB = CInt(R("SettingValue"))
                Case VESettings.CreateTemplateNetworkController1, VESettings.CreateTemplateNetworkController2, VESettings.CreateTemplateNetworkController3, VESettings.CreateTemplateNetworkController4
                    If Me.Networks Is Nothing Then Me.Networks = New SortedList(Of Integer, NetworkAdapterOptions)
                    ' N is cleared and refilled for every network row. Its Copy is what goes into
                    ' the list, because N itself is reused for the next row. The key is the
                    ' current Count, so entries are numbered 0, 1, 2… in sorted row order.
                    N.Clear()
                    N.FromString(R("SettingValue").ToString)
                    Me.Networks.Add(Me.Networks.Count, N.Copy)
                Case VESettings.CreateTemplatePowerOnAfterCreate
                    Me.PowerOnAfterCreate = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateResourcePoolIdentifier
                    If Me.ResourcePool Is Nothing Then Me.ResourcePool = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.ResourcePool)
                    Me.ResourcePool.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateResourcePoolName
                    If Me.ResourcePool Is Nothing Then Me.ResourcePool = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.ResourcePool)
                    Me.ResourcePool.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplateSCSIControllerType
                    ' CByte throws OverflowException for values outside 0–255 and
                    ' InvalidCastException for non-numeric text.
                    Me.SCSIControllerType = CType(CByte(R("SettingValue")), SCSIControllerTypes)
                Case VESettings.CreateTemplateUseDefaultNetworkController
                    Me.UseDefaultNetworkController = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateVirtualDiskOption
                    Me.VirtualDiskOption = CType(CByte(R("SettingValue")), VirtualDiskOptions)
                Case VESettings.CreateTemplateVirtualProcessors
                    Me.VirtualProcessors = CInt(R("SettingValue"))
                Case VESettings.CreateTemplateCoresPerSocket
                    Me.CoresPerSocket = CInt(R("SettingValue"))
                Case VESettings.CreateTemplateVMFolderIdentifier
                    If Me.VMFolder Is Nothing Then Me.VMFolder = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.VMFolder)
                    Me.VMFolder.Identifier = R("SettingValue").ToString
                Case VESettings.CreateTemplateVMFolderName
                    If Me.VMFolder Is Nothing Then Me.VMFolder = New VEStructureItem(String.Empty, String.Empty, VEStructureTypes.VMFolder)
                    Me.VMFolder.Name = R("SettingValue").ToString
                Case VESettings.CreateTemplatevQARouterDBIndex
                    Me.vQARouterIndex = CInt(R("SettingValue"))
                Case VESettings.CreateTemplatevQARouterName
                    Me.vQARouterName = R("SettingValue").ToString
                Case VESettings.CreateTemplateUseDefaultVideoCardSettings
                    Me.UseDefaultVideoCardSettings = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateVideoRAMIsCustomized
                    Me.VideoCardUseAutoDetect = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateVideoRAM
                    Me.VideoRAM = CLng(R("SettingValue"))
                Case VESettings.CreateTemplateAttachFloppy
                    Me.AttachFloppy = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateCDRomType
                    Me.CDRomType = CType(CByte(R("SettingValue")), CDRomTypes)
                Case VESettings.CreateTemplateAddSCSIController
                    Me.AddSCSIController = DataHelper.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.CreateTemplateDisk1, VESettings.CreateTemplateDisk2, VESettings.CreateTemplateDisk3, VESettings.CreateTemplateDisk4
                    If Me.Disks Is Nothing Then Me.Disks = New SortedList(Of Integer, CreateDiskOptions)
                    ' Disk parsing depends on Me.VEType. Loading before VEType is set would parse
                    ' disks with the enum's default type.
                    D.Clear(Me.VEType)
                    D.FromString(R("SettingValue").ToString, Me.VEType)
                    Me.Disks.Add(Me.Disks.Count, D.Copy)
                ' Each of the four SCVMM settings is matched here and mapped to its own field.
                Case VESettings.SCVMM_LibraryStore
                    Me.SCVMMStoreInLibrary = VELogicHelperClass.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.SCVMM_AddPath
                    Me.SCVMMAddPathToList = VELogicHelperClass.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.SCVMM_PinPathToHost
                    Me.SCVMMPinToPath = VELogicHelperClass.StringToBoolean(R("SettingValue").ToString)
                Case VESettings.SCVMM_LibraryPath
                    Me.SCVMMFilePath = R("SettingValue").ToString
            End Select
        Next
    End Sub

End Class
