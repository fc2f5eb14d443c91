' Connects the program to a Hyper-V environment, as MyType reports, and holds the comma-separated
' property lists used to pick columns for virtual machines, templates, hosts and jobs. Each
' extended list begins with its base list, so base columns come first and in the same order. The
' resource managers and the list of unsupported functions are built lazily on first read and then
' reused. CheckEnvironmentSettings stores the connection settings and snapshots them in
' m_ConnectedEnvironment. It then creates or reinitializes the shared PowerShell helper and may
' open its runspace pool, so it must run before the helper is used.
Imports System.ComponentModel
Imports System.Management
Imports System.Management.Automation
Imports System.Text
Imports prileno.allShared
Imports prileno.vVE.Miscellaneous
Imports prileno.vVE.vMSH.Builder

Imports prileno.vVE.allShared

Partial Public Class MSHEnvironment
    Inherits VEConnector

#Region "Constants"
    Private Const HOST_IDENTIFIER As String = "MICROSOFT HOSTING COMPUTER SYSTEM"
    Private Const DEBUG_VERBOSE_LOCAL As Boolean = False

    ''' <summary>
    ''' Names are joined with commas, which PowerShell reads as an array separator. Any change to
    ''' this list also changes c_VmPropertyNamesExtended, which embeds it.
    ''' </summary>
    Private Const c_VmPropertyNamesBase As String = _
"ComputerName" & "," & _
"CPUCount" & "," & _
"Description" & "," & _
"Generation" & "," & _
"HasVMAdditions" & "," & _
"HostId" & "," & _
"HostName" & "," & _
"HostType" & "," & _
"ID" & "," & _
"Location" & "," & _
"Memory" & "," & _
"Name" & "," & _
"ObjectType" & "," & _
"OperatingSystem" & "," & _
"PerfMemory" & "," & _
"Status" & "," & _
"TotalSize" & "," & _
"VirtualNetworkAdapters" & "," & _
"VMAddition" & "," & _
"VMId"

    ''' <summary>
    ''' Entries written as @{Name=...; Expression={...}} are PowerShell calculated properties. Each
    ''' one exposes a nested value, such as $_.ServerConnection.Name, under a flat column name.
    ''' Inside the hashtable the parts are separated by semicolons, so no extra commas enter the
    ''' list.
    ''' </summary>
    Private Const c_VmPropertyNamesExtended As String = _
c_VmPropertyNamesBase & "," & _
"@{Name=""VMNetwork""; Expression = {$_.VirtualNetworkAdapters.VMNetwork}}" & "," & _
"PerfCPUUtilization" & "," & _
"VirtualHardDisks" & "," & _
"@{Name=""VMMServer""; Expression = {$_.ServerConnection.Name}}" & "," & _
"BootOrder" & "," & _
"CapabilityProfile" & "," & _
"CPUMax" & "," & _
"CPUPerVirtualNumaNodeMaximum" & "," & _
"CPUReserve" & "," & _
"CPUType" & "," & _
"DiskIO" & "," & _
"DynamicMemoryBufferPercentage" & "," & _
"DynamicMemoryEnabled" & "," & _
"DynamicMemoryMaximumMB" & "," & _
"DynamicMemoryMinimumMB" & "," & _
"ExpectedCPUUtilization" & "," & _
"FirstBootDevice" & "," & _
"HAVMPriority" & "," & _
"IsDRProtectionRequired" & "," & _
"IsHighlyAvailable" & "," & _
"LimitCPUForMigration" & "," & _
"LimitCPUFunctionality" & "," & _
"MemoryPerVirtualNumaNodeMaximumMB" & "," & _
"MemoryWeight" & "," & _
"MonitorMaximumCount" & "," & _
"MonitorResolutionMaximum" & "," & _
"NetworkUtilization" & "," & _
"NumaIsolationRequired" & "," & _
"NumLockEnabled" & "," & _
"Owner" & "," & _
"RecoveryPointObjective" & "," & _
"RelativeWeight" & "," & _
"SecureBootEnabled" & "," & _
"ServerConnection" & "," & _
"UserRole" & "," & _
"UserRoleID" & "," & _
"VirtualNumaNodesPerSocketMaximum" & "," & _
"VirtualVideoAdapterEnabled"

    ''' <summary>
    ''' This is the template counterpart of c_VmPropertyNamesBase. It has IsCustomizable but lacks
    ''' the host and performance columns of the VM list.
    ''' </summary>
    Private Const c_VMTemplatePropertyNamesBase As String = _
"ComputerName" & "," & _
"CPUCount" & "," & _
"Description" & "," & _
"Generation" & "," & _
"HasVMAdditions" & "," & _
"ID" & "," & _
"IsCustomizable" & "," & _
"Memory" & "," & _
"Name" & "," & _
"ObjectType" & "," & _
"OperatingSystem" & "," & _
"Status" & "," & _
"VirtualNetworkAdapters" & "," & _
"VMAddition"

    ''' <summary>
    ''' This list adds the template's hardware collections and its guest OS customization columns.
    ''' It reuses the VMNetwork and VMMServer calculated properties from the VM list, plus a
    ''' VirtualFloppyDisk column read through VirtualFloppyDrive.
    ''' </summary>
    Private Const c_VMTemplatePropertyNamesExtended As String = _
c_VMTemplatePropertyNamesBase & "," & _
"@{Name=""VMNetwork""; Expression = {$_.VirtualNetworkAdapters.VMNetwork}}" & "," & _
"VirtualHardDisks" & "," & _
"VirtualDiskDrives" & "," & _
"VirtualCOMPorts" & "," & _
"VirtualSCSIAdapters" & "," & _
"VirtualDVDDrives" & "," & _
"VirtualFloppyDrive" & "," & _
"@{Name=""VirtualFloppyDisk""; Expression = {$_.VirtualFloppyDrive.VirtualFloppyDisk}}" & "," & _
"@{Name=""VMMServer""; Expression = {$_.ServerConnection.Name}}" & "," & _
"Admin" & "," & _
"AdminPasswordHasValue" & "," & _
"AdminPasswordRunAsAccount" & "," & _
"AutoLogonCount" & "," & _
"AutoLogonCredential" & "," & _
"DNSDomainName" & "," & _
"DomainAdmin" & "," & _
"DomainAdminPasswordHasValue" & "," & _
"DomainJoinOrganizationalUnit" & "," & _
"FullName" & "," & _
"GuiRunOnceCommands" & "," & _
"JoinDomain" & "," & _
"JoinDomainRunAsAccount" & "," & _
"JoinWorkgroup" & "," & _
"KeyFile" & "," & _
"KeyString" & "," & _
"MergeAnswerFile" & "," & _
"OrgName" & "," & _
"OSType" & "," & _
"ProductKey" & "," & _
"ProductKeyHasValue" & "," & _
"ServerFeatures" & "," & _
"SysprepScript" & "," & _
"TimeZone" & "," & _
"UnattendSettings" & "," & _
"BootOrder" & "," & _
"CapabilityProfile" & "," & _
"CPUMax" & "," & _
"CPUPerVirtualNumaNodeMaximum" & "," & _
"CPUReserve" & "," & _
"CPUType" & "," & _
"DiskIO" & "," & _
"DynamicMemoryBufferPercentage" & "," & _
"DynamicMemoryEnabled" & "," & _
"DynamicMemoryMaximumMB" & "," & _
"DynamicMemoryMinimumMB" & "," & _
"ExpectedCPUUtilization" & "," & _
"FirstBootDevice" & "," & _
"IsDRProtectionRequired" & "," & _
"IsHighlyAvailable" & "," & _
"MemoryPerVirtualNumaNodeMaximumMB" & "," & _
"MemoryWeight" & "," & _
"MonitorMaximumCount" & "," & _
"MonitorResolutionMaximum" & "," & _
"NetworkUtilization" & "," & _
"NumaIsolationRequired" & "," & _
"NumLockEnabled" & "," & _
"Owner" & "," & _
"RecoveryPointObjective" & "," & _
"RelativeWeight" & "," & _
"SecureBootEnabled" & "," & _
"ServerConnection" & "," & _
"VirtualNumaNodesPerSocketMaximum" & "," & _
"VirtualVideoAdapterEnabled"

    ''' <summary>
    ''' Host columns cover identity, the virtualization platform, storage capacity figures and
    ''' per-VM memory limits.
    ''' </summary>
    Private Const c_HostPropertyNamesBase As String = _
"OverallState" & "," & _
"Name" & "," & _
"FullyQualifiedDomainName" & "," & _
"ComputerName" & "," & _
"VMPaths" & "," & _
"VirtualizationPlatform" & "," & _
"SupportsLiveMigration" & "," & _
"VMHostGroup" & "," & _
"HostCluster" & "," & _
"VMs" & "," & _
"DiskVolumes" & "," & _
"RemoteStorageTotalCapacity" & "," & _
"RemoteStorageAvailableCapacity" & "," & _
"LocalStorageTotalCapacity" & "," & _
"LocalStorageAvailableCapacity" & "," & _
"TotalStorageCapacity" & "," & _
"AvailableStorageCapacity" & "," & _
"UsedStorageCapacity" & "," & _
"ID" & "," & _
"ObjectType" & "," & _
"VirtualServerState" & "," & _
"MinimumMemoryPerVM" & "," & _
"MaximumMemoryPerVM" & "," & _
"SuggestedMaximumMemoryPerVM"


    ''' <summary>
    ''' This holds a separate two-name list, VirtualizationPlatform then Name. Both names also
    ''' appear in c_HostPropertyNamesBase.
    ''' </summary>
    Private Const c_HostPropertyNamesSort As String = _
"VirtualizationPlatform" & "," & _
"Name"

    ''' <summary>
    ''' Job columns cover the cmdlet, progress, timing, result and target of a job.
    ''' </summary>
    Private Const c_JobPropertyNamesBase As String = _
"CmdletName" & "," & _
"CurrentStep" & "," & _
"Description" & "," & _
"EndTime" & "," & _
"ErrorInfo" & "," & _
"ID" & "," & _
"Name" & "," & _
"ObjectType" & "," & _
"Owner" & "," & _
"OwnerIdentifier" & "," & _
"Progress" & "," & _
"ProgressValue" & "," & _
"ResultName" & "," & _
"ResultObjectID" & "," & _
"ResultObjectType" & "," & _
"ResultObjectTypeName" & "," & _
"StartTime" & "," & _
"Status" & "," & _
"StatusString" & "," & _
"Target" & "," & _
"TargetObjectID" & "," & _
"TargetObjectType"

    ''' <summary>
    ''' The extended job list appends state flags, steps and ownership columns to the base list.
    ''' </summary>
    Private Const c_JobPropertyNamesExtended As String = _
c_JobPropertyNamesBase & "," & _
"AdditionalMessages" & "," & _
"IsCompleted" & "," & _
"IsFullyCached" & "," & _
"IsRestartable" & "," & _
"IsStoppable" & "," & _
"IsViewOnly" & "," & _
"IsVisible" & "," & _
"MarkedForDeletion" & "," & _
"RootStep" & "," & _
"ServerConnection" & "," & _
"SessionOwner" & "," & _
"Source" & "," & _
"Steps" & "," & _
"StepsLoaded" & "," & _
"WasNotifiedOfCancel"

#End Region
#Region "Variables"
    ''' <summary>
    ''' Shared fields belong to the type, so every MSHEnvironment instance sees the same worker,
    ''' heartbeat and task list.
    ''' </summary>
    Private Shared m_bgwMonitoringJob As BackgroundWorker
    Private Shared m_Heartbeat As DateTime
    Private Shared m_resMSH As Resources.ResourceManager
    Private Shared m_resMain As Resources.ResourceManager

    ''' <summary>
    ''' These are per-instance System.Management objects. Unlike the shared fields above, they are
    ''' not shared between connectors.
    ''' </summary>
    Private m_objScope As ManagementScope
    Private m_objSearcher As ManagementObjectSearcher

    '*** Task Entry List
    Private Shared m_lstTasks As Generic.List(Of TaskEntry)
    ''' <summary>
    ''' This field is created when the type initializes, so it is never Nothing, even before
    ''' m_lstTasks is set.
    ''' </summary>
    Private Shared m_lstTasksSyncObject As New Object
#End Region
#Region "Properties"
    ''' <summary>
    ''' The helper is created on the first CheckEnvironmentSettings call. Later calls reuse it and
    ''' call Init only when the connection settings changed.
    ''' </summary>
    Private m_PowerShellHelper As CPowershellHelper

    ''' <summary>
    ''' This holds the Copy of m_clsEnvironment taken at the end of the last
    ''' CheckEnvironmentSettings call. The next call compares its arguments against it field by
    ''' field.
    ''' </summary>
    Private m_ConnectedEnvironment As VirtualEnvironment

    Public Overrides ReadOnly Property MyType() As VirtualEnvironmentType
        Get
            Return VirtualEnvironmentType.Microsoft_Hyper_V
        End Get
    End Property

    ''' <summary>
    ''' Access to resource files
    ''' </summary>
    Public Shared Property MSHResources() As Resources.ResourceManager
        Get
            ' The manager is created on the first read, loading the vVEResources assembly by name.
            ' Setting the property to Nothing makes the next read build a fresh manager.
            If IsNothing(m_resMSH) Then
                m_resMSH = New Resources.ResourceManager("prileno.vVEResources.MSHStringResources", Reflection.Assembly.Load("vVEResources"))
            End If

            Return m_resMSH
        End Get

        Set(ByVal value As Resources.ResourceManager)
            m_resMSH = value
        End Set
    End Property

    Friend Shared Property MainResources() As Resources.ResourceManager
        Get
            ' This works like MSHResources, but reads the main string table of the same resource
            ' assembly.
            If IsNothing(m_resMain) Then
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources"))
            End If

            Return m_resMain
        End Get

        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a List of not supported Functions for a specific environment
    ''' </summary>
    Public Overrides ReadOnly Property NotSupportedVEFunctions() As Generic.List(Of VEFunctions)
        Get
            ' The list is built once with eleven entries. Later reads return the same list object,
            ' so changes made by a caller persist.
            If IsNothing(m_lstNoSupFunctions) Then
                m_lstNoSupFunctions = New Generic.List(Of VEFunctions)
                m_lstNoSupFunctions.Add(VEFunctions.LunMapping)
                m_lstNoSupFunctions.Add(VEFunctions.AttachDetachVHD)
                m_lstNoSupFunctions.Add(VEFunctions.Clone)
                m_lstNoSupFunctions.Add(VEFunctions.Convert)
                m_lstNoSupFunctions.Add(VEFunctions.CreateVHD)
                m_lstNoSupFunctions.Add(VEFunctions.DeleteTemplate)
                m_lstNoSupFunctions.Add(VEFunctions.Export)
                m_lstNoSupFunctions.Add(VEFunctions.ExportTemplate)
                m_lstNoSupFunctions.Add(VEFunctions.GetVMsByDeviceMapping)
                m_lstNoSupFunctions.Add(VEFunctions.DeleteVHD)
                m_lstNoSupFunctions.Add(VEFunctions.VDS)
            End If

            Return m_lstNoSupFunctions
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
    End Sub

    Public Sub New(ByVal HostClass As VirtualEnvironment)
        MyBase.New(HostClass)
    End Sub
#End Region

#Region "Public Functions"
    Public Overrides Function CheckEnvironmentSettings(ByVal Host As String, ByVal Username As String, ByVal Password As String, ByVal Port As Integer) As Boolean
        Dim bCredentialsUsed, bRegisterEvent As Boolean

        bCredentialsUsed = False
        bRegisterEvent = False

        ' An empty or Nothing username means the caller wants to keep the stored credentials. Both
        ' username and password are then taken from the current environment.
        If String.IsNullOrEmpty(Username) Then
            Username = MyBase.m_clsEnvironment.Username
            Password = MyBase.m_clsEnvironment.Password
        End If

        ' Re-registration is skipped only when host, username, password and port all match the
        ' stored environment and also match the last snapshot. A different host, or a different
        ' port with the same host, leaves the If blocks and falls through to
        ' RegisterNewEnvironment.
        If MyBase.m_clsEnvironment.ServerAddress = Host Then
            If MyBase.m_clsEnvironment.Username <> Username Then GoTo RegisterNewEnvironment
            If MyBase.m_clsEnvironment.Password <> Password Then GoTo RegisterNewEnvironment
            If MyBase.m_clsEnvironment.Port = Port Then
                ' On the first call there is no snapshot yet, so the settings always count as new.
                If m_ConnectedEnvironment Is Nothing Then GoTo RegisterNewEnvironment
                If Not m_ConnectedEnvironment.ServerAddress = Host Then GoTo RegisterNewEnvironment
                If Not m_ConnectedEnvironment.Username = Username Then GoTo RegisterNewEnvironment
                If Not m_ConnectedEnvironment.Password = Password Then GoTo RegisterNewEnvironment
                If Not m_ConnectedEnvironment.Port = Port Then GoTo RegisterNewEnvironment

                GoTo SkipRegisteringNewEnvironment
            End If
        End If

' The flag only decides whether an existing helper is reinitialized. The settings below are
' written back in both cases.
RegisterNewEnvironment:
        bRegisterEvent = True


SkipRegisteringNewEnvironment:
        With MyBase.m_clsEnvironment
            .Password = Password
            .Username = Username
            .ServerAddress = Host
            .Port = Port
        End With

        ' The snapshot is taken after the write-back, so the next call compares against exactly
        ' these values.
        m_ConnectedEnvironment = MyBase.m_clsEnvironment.Copy

        '*** Initialize PowerShell
        If m_PowerShellHelper Is Nothing Then
            ' A newly created helper leaves bCredentialsUsed False, so its runspace pool is opened
            ' below.
            m_PowerShellHelper = New CPowershellHelper(MyBase.m_clsEnvironment)
        Else
            If bRegisterEvent Then
                m_PowerShellHelper.Init(MyBase.m_clsEnvironment)
            End If

            ' For an existing helper, the pool is opened again only when IsPowerShellAvailable
            ' returns False. For example, if a second call with identical settings finds
            ' PowerShell available, there is no Init and no OpenRunspacePool.
            If m_PowerShellHelper.IsPowerShellAvailable() Then bCredentialsUsed = True
        End If

        If Not bCredentialsUsed Then
            m_PowerShellHelper.OpenRunspacePool()
        End If

        ' The result is True on every path through this method. A failure can only surface as an
        ' exception from the helper calls.
        Return True
    End Function
#End Region
End Class
