#Region " Imports "

Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports System.Resources

#End Region

''' <summary>
''' Base for one connector per virtualization platform. Batch methods here switch the connection per
''' machine and call the MustOverride single-machine operations that each platform implements.
''' </summary>
Public MustInherit Class VEConnector
  Implements IDisposable

#Region " Fields "

  ''' <summary>
  ''' Batch methods compare each machine's server address with this value to decide whether to
  ''' reconnect. If it does not match the live connection, every machine causes a reconnect.
  ''' </summary>
  Public ConnectedAddress As String = String.Empty
  Private m_resMain As ResourceManager
  Private m_resESX As ResourceManager
  Private m_resCXS As ResourceManager
  Private m_resMSH As ResourceManager

#End Region

#Region " Events "

  Public Event CancelTaskComplete(ByVal TaskIdentifier As String)
  Public Event CancelTaskErrorOccurred(ByVal ErrorMessage As String, ByVal TaskIdentifier As String)
  ''' <summary>
  ''' Shared events are raised for every connector instance. A handler receives notifications from
  ''' all connectors, and the subscriber stays referenced until the handler is removed.
  ''' </summary>
  Public Shared Event CloneVMTaskIdentifier(ByVal TaskIdentifier As String)
  Public Shared Event CloneVMTaskComplete(ByVal CreatedVM As VirtualMachine)
  Public Event CreateVMTaskIdentifier(ByVal VirtualMachineName As String, ByVal TaskIdentifier As String)
  Public Shared Event CreateVMTaskComplete(ByVal CreatedVM As VirtualMachine)
  Public Event PermissionMissing(ByVal PermissionName As String)
  Public Shared Event RefreshChildProperties(ByVal VM As VirtualMachine)
  Public Shared Event RefreshVMPowerStatus(ByVal VM As VirtualMachine)
  Public Event StepReadObjectChilds()
  Public Shared Event ObjectChildCount(ByVal ChildCount As Integer)
  Public Shared Event ObjectChildDeleted(ByVal Identifier As String)
  Public Shared Event TaskErrorOccurred(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal TaskIdentifier As String, ByVal EnvironmentIdentifier As String)

#End Region

#Region " Properties "

  ''' <summary>
  ''' Stores the caller's dictionary reference, so later changes the caller makes to it are seen
  ''' here.
  ''' </summary>
  Public WriteOnly Property ChildList() As Dictionary(Of String, VirtualMachine)
    Set(ByVal value As Dictionary(Of String, VirtualMachine))
      m_ChildList = value
    End Set
  End Property
  Public Property ConnectedVersion() As VirtualEnvironmentVersion
    Get
      Return m_intVersion
    End Get
    Set(ByVal value As VirtualEnvironmentVersion)
      m_intVersion = value
    End Set
  End Property

  ''' <summary>
  ''' Resources are loaded on first use for each platform. Platforms other than VMware and
  ''' Microsoft, Citrix included, use the main string resources.
  ''' </summary>
  Protected ReadOnly Property EnvironmentSpecificStrings() As ResourceManager
    Get
      Select Case MyType
        Case VirtualEnvironmentType.VMware
          If m_resESX Is Nothing Then m_resESX = New ResourceManager("prileno.vVEResources.ESXStringResources", System.Reflection.Assembly.Load("vVEResources"))
          Return m_resESX
        Case VirtualEnvironmentType.Microsoft
          If m_resMSH Is Nothing Then m_resMSH = New ResourceManager("prileno.vVEResources.MSHStringResources", System.Reflection.Assembly.Load("vVEResources"))
          Return m_resMSH
        Case Else
          If m_resMain Is Nothing Then m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
          Return m_resMain
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Created on first access, so this never returns Nothing unless an override does. Callers get
  ''' the same list instance every time.
  ''' </summary>
  Public Overridable ReadOnly Property NotSupportedVEFunctions() As List(Of VEFunctions)
    Get
      If m_lstNoSupFunctions Is Nothing Then m_lstNoSupFunctions = New List(Of VEFunctions)
      Return m_lstNoSupFunctions
    End Get
  End Property
  ''' <summary>
  ''' Created on first access and shared across calls, like NotSupportedVEFunctions.
  ''' </summary>
  Public Overridable ReadOnly Property NotSupportedVEProperties() As List(Of String)
    Get
      If m_lstNoSupProps Is Nothing Then m_lstNoSupProps = New List(Of String)
      Return m_lstNoSupProps
    End Get
  End Property

#End Region

#Region " Attributes "

  Public MustOverride ReadOnly Property MyType() As VirtualEnvironmentType
  ''' <summary>
  ''' Shared across all connector instances, so one connector's error can overwrite another's.
  ''' </summary>
  Public Shared LastErrorDescription As String = String.Empty
  ''' <summary>
  ''' Shared, so a change affects every connector instance.
  ''' </summary>
  Protected Shared s_bSendEvents As Boolean = True
  Protected m_intVersion As VirtualEnvironmentVersion
  Protected m_disposedValue As Boolean = False
  Protected m_clsEnvironment As VirtualEnvironment
  Protected m_lstNoSupProps As List(Of String)
  Protected m_lstNoSupFunctions As List(Of VEFunctions)
  Protected m_ChildList As Dictionary(Of String, VirtualMachine)

#End Region

#Region " Constructors "

  ''' <summary>
  ''' Starts with a new, empty environment, so there is always an object for ConnectEnvironment() to
  ''' read.
  ''' </summary>
  Protected Sub New()
    m_clsEnvironment = New VirtualEnvironment
  End Sub
  ''' <summary>
  ''' The passed object is stored as given. If it is Nothing, ConnectEnvironment() throws when it
  ''' reads the server address.
  ''' </summary>
  Protected Sub New(ByVal EnvironmentClass As VirtualEnvironment)
    m_clsEnvironment = EnvironmentClass
  End Sub

#End Region

#Region " Disposing "

  ''' <summary>
  ''' Disconnects only when called through Dispose, not from a finalizer. The flag is set in both
  ''' cases, so later calls do nothing.
  ''' </summary>
  Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    If Not Me.m_disposedValue Then
      If disposing Then
        DisconnectEnvironment()
      End If
    End If
    Me.m_disposedValue = True
  End Sub

  Public Overloads Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    ' This class declares no Finalize; suppressing it matters only when a derived class adds one.
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#Region " Functions "

  ''' <summary>
  ''' Returns True when at least one machine produced a complete template, and False for Nothing, an
  ''' empty list, or when none completed. Sources is reused and changed for every machine, so after
  ''' the call it holds the last machine's item.
  ''' </summary>
  Public Function CloneVMsToTemplate(ByVal VMList As List(Of VirtualMachine), ByVal Sources As PropertiesToCommit, Optional ByVal NameSuffix As String = " Template") As Boolean
    If VMList Is Nothing Then Return False
    Dim blRes As Boolean
    For Each CurrentVM As VirtualMachine In VMList
      ' Reconnects only when the machine is on a different server than ConnectedAddress, so
      ' consecutive machines on one server share a connection. The result of ConnectEnvironment is
      ' not checked; the operation below still runs and gives the outcome for that machine.
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      ' Must be set before CloneToTemplate, which reads the source machine from Sources.
      Sources.VirtualMachineItem = New VEStructureItem(CurrentVM.Name, CurrentVM.Identifier, VEStructureTypes.VirtualMachine)
      ' The template name is the machine name plus a suffix, e.g. "Web01" becomes "Web01
      ' Template".
      If CloneToTemplate(Sources, CurrentVM.Name & NameSuffix) = CloneCreateResults.Complete Then
        blRes = True
      End If
    Next
    Return blRes
  End Function
  ''' <summary>
  ''' Returns False without trying to connect when the stored environment has no server address.
  ''' </summary>
  Protected Function ConnectEnvironment() As Boolean
    If String.IsNullOrEmpty(m_clsEnvironment.ServerAddress) Then Return False
    Return ConnectEnvironment(m_clsEnvironment.ServerAddress, m_clsEnvironment.Username, m_clsEnvironment.Password, m_clsEnvironment.Port)
  End Function
  ''' <summary>
  ''' The stored environment is replaced before connecting, so it stays replaced even if the
  ''' connection fails.
  ''' </summary>
  Public Function ConnectEnvironment(ByVal EnvironmentClass As VirtualEnvironment) As Boolean
    If EnvironmentClass Is Nothing Then Return False
    m_clsEnvironment = EnvironmentClass
    Return ConnectEnvironment(EnvironmentClass.ServerAddress, EnvironmentClass.Username, EnvironmentClass.Password, EnvironmentClass.Port)
  End Function
  ''' <summary>
  ''' Exceptions from the derived connect are logged and swallowed, and blRet then keeps its default
  ''' False. The message comes from the main string resources whatever MyType is.
  ''' </summary>
  Public Function ConnectEnvironment(ByVal EnvironmentAddress As String, ByVal Username As String, ByVal Password As String, ByVal Port As Integer) As Boolean
    Dim blRet As Boolean
    Try
      blRet = ConnectTheEnvironment(EnvironmentAddress, Username, Password, Port)
    Catch ex As Exception
      vCCException.LogError(vCCExceptionType.ERRORMESSAGE, ex, GetExceptionSource, String.Format(New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources")).GetString("ErrorConnectEnvironment"), MyType.ToString, EnvironmentAddress), True)
    End Try
    Return blRet
  End Function
  ''' <summary>
  ''' Unlike ConnectEnvironment, there is no Nothing check and no exception handling here. A Nothing
  ''' environment or a failing connect throws to the caller.
  ''' </summary>
  Public Function ConnectEnvironment4Job(ByVal EnvironmentClass As VirtualEnvironment) As Boolean
    m_clsEnvironment = EnvironmentClass
    Return ConnectTheEnvironment(EnvironmentClass.ServerAddress, EnvironmentClass.Username, EnvironmentClass.Password, EnvironmentClass.Port)
  End Function
  ''' <summary>
  ''' True if at least one conversion succeeded; False for Nothing, an empty list or when all fail.
  ''' </summary>
  Public Function ConvertVMsInTemplates(ByVal VMList As List(Of VirtualMachine)) As Boolean
    If VMList Is Nothing Then Return False
    Dim blTemp As Boolean
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      If ConvertVMInTemplate(CurrentVM) Then blTemp = True
    Next
    Return blTemp
  End Function
  ''' <summary>
  ''' True if at least one template was converted; StructureItems is passed unchanged to every
  ''' conversion.
  ''' </summary>
  Public Function ConvertTemplatesInVMs(ByVal StructureItems As PropertiesToCommit, ByVal VMList As List(Of VirtualMachine)) As Boolean
    If VMList Is Nothing Then Return False
    Dim blTemp As Boolean
    For Each Template As VirtualMachine In VMList
      If Template.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then ConnectEnvironment(Template.VMVirtualEnvironment)
      If ConvertTemplateInVM(StructureItems, Template) Then blTemp = True
    Next
    Return blTemp
  End Function
  ''' <summary>
  ''' True if at least one deletion succeeded; False for Nothing, an empty list or when all fail.
  ''' </summary>
  Public Function DeleteVMs(ByVal VMList As List(Of VirtualMachine)) As Boolean
    If VMList Is Nothing Then Return False
    Dim blTemp As Boolean
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> Me.ConnectedAddress Then ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      If DeleteVM(CurrentVM) Then blTemp = True
    Next
    Return blTemp
  End Function
  ''' <summary>
  ''' Nothing as start object is passed straight through; what it selects is up to GetObjectChilds
  ''' in the derived class.
  ''' </summary>
  Public Function GetTemplates() As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.Templates)
  End Function
  Public Function GetTemplates(ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.Templates, AllProperties)
  End Function
  Public Function GetTemplates(ByVal StartObject As VEStructureItem) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.Templates)
  End Function
  Public Function GetTemplates(ByVal StartObject As VEStructureItem, ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.Templates, AllProperties)
  End Function
  Public Function GetVirtualMachines() As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.VirtualMachines)
  End Function
  Public Function GetVirtualMachines(ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.VirtualMachines, AllProperties)
  End Function
  Public Function GetVirtualMachines(ByVal StartObject As VEStructureItem) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.VirtualMachines)
  End Function
  Public Function GetVirtualMachines(ByVal StartObject As VEStructureItem, ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.VirtualMachines, AllProperties)
  End Function
  Public Function GetVirtualMachinesAndTemplates() As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.All)
  End Function
  Public Function GetVirtualMachinesAndTemplates(ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(Nothing, ObjectTypes.All, AllProperties)
  End Function
  Public Function GetVirtualMachinesAndTemplates(ByVal StartObject As VEStructureItem) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.All)
  End Function
  Public Function GetVirtualMachinesAndTemplates(ByVal StartObject As VEStructureItem, ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
    Return GetObjectChilds(StartObject, ObjectTypes.All, AllProperties)
  End Function
  ''' <summary>
  ''' Groups the machines by outcome. Only outcomes that occurred become keys, so a Nothing or empty
  ''' list gives an empty dictionary, never Nothing.
  ''' </summary>
  Public Function GuestSystemReboots(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = GuestSystemReboot(CurrentVM)
      ' ConnectionFailed is reported as Unknown, so callers never find a ConnectionFailed key in
      ' the result.
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      ' Stores CurrentVM.Clone rather than the caller's object.
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function
  ''' <summary>
  ''' Same grouping as GuestSystemReboots: keys only for outcomes that occurred, and
  ''' ConnectionFailed is merged into Unknown.
  ''' </summary>
  Public Function GuestSystemShutdowns(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = GuestSystemShutdown(CurrentVM)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function
  ''' <summary>
  ''' True if at least one machine migrated; the same Target is used for every machine.
  ''' </summary>
  Public Function MigrateVMs(ByVal VMList As List(Of VirtualMachine), ByVal Target As PropertiesToCommit) As Boolean
    If VMList Is Nothing Then Return False
    Dim blTemp As Boolean
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> Me.ConnectedAddress Then ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      If MigrateVM(CurrentVM, Target) Then blTemp = True
    Next
    Return blTemp
  End Function
  ''' <summary>
  ''' Same grouping rules as the other batch methods: empty dictionary for Nothing, and
  ''' ConnectionFailed is counted as Unknown.
  ''' </summary>
  Public Function PauseVMs(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = PauseVM(CurrentVM)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function
  Public Function ResetVMs(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = ResetVM(CurrentVM)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function
  ''' <summary>
  ''' This overload always starts asynchronously.
  ''' </summary>
  Public Function StartVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
    Return StartVM(VMObject, True)
  End Function
  ''' <summary>
  ''' Starts every machine asynchronously. Results are grouped by outcome, with ConnectionFailed
  ''' merged into Unknown.
  ''' </summary>
  Public Function StartVMs(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = StartVM(CurrentVM, True)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function
  ''' <summary>
  ''' Same grouping rules as StartVMs.
  ''' </summary>
  Public Function StopVMs(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = StopVM(CurrentVM)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function

#End Region

#Region "FrameWork"

  Protected Sub EventCancelTaskComplete(ByVal TaskIdentifier As String)
    RaiseEvent CancelTaskComplete(TaskIdentifier)
  End Sub
  Protected Shared Sub EventCloneVMTaskComplete(ByVal VMCreated As VirtualMachine)
    RaiseEvent CloneVMTaskComplete(VMCreated)
  End Sub
  Protected Shared Sub EventCloneVMTaskIdentifier(ByVal TaskIdentifier As String)
    RaiseEvent CloneVMTaskIdentifier(TaskIdentifier)
  End Sub
  Protected Sub EventCreateVMTaskIdentifier(ByVal VirtualMachineName As String, ByVal TaskIdentifier As String)
    RaiseEvent CreateVMTaskIdentifier(VirtualMachineName, TaskIdentifier)
  End Sub
  Protected Shared Sub EventCreateVMTaskComplete(ByVal VMCreated As VirtualMachine)
    RaiseEvent CreateVMTaskComplete(VMCreated)
  End Sub
  Protected Sub EventPermissionMissing(ByVal PermissionName As String)
    RaiseEvent PermissionMissing(PermissionName)
  End Sub
  Protected Shared Sub EventObjectChildCount(ByVal ChildCount As Integer)
    RaiseEvent ObjectChildCount(ChildCount)
  End Sub
  Protected Shared Sub EventObjectChildDeleted(ByVal Identifier As String)
    RaiseEvent ObjectChildDeleted(Identifier)
  End Sub
  Protected Shared Sub EventRefreshChildProperties(ByVal VM As VirtualMachine)
    RaiseEvent RefreshChildProperties(VM)
  End Sub
  Protected Shared Sub EventRefreshVMPowerStatus(ByVal VM As VirtualMachine)
    RaiseEvent RefreshVMPowerStatus(VM)
  End Sub
  Protected Sub EventStepReadObjectChilds()
    RaiseEvent StepReadObjectChilds()
  End Sub
  Protected Sub EventCancelTaskErrorOccurred(ByVal ErrorMessage As String, ByVal TaskIdentifier As String)
    RaiseEvent CancelTaskErrorOccurred(ErrorMessage, TaskIdentifier)
  End Sub
  Protected Shared Sub EventTaskErrorOccurred(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal TaskIdentifier As String, ByVal EnvironmentIdentifier As String)
    RaiseEvent TaskErrorOccurred(ErrorTitle, ErrorMessage, Identifier, TaskIdentifier, EnvironmentIdentifier)
  End Sub

#End Region

#Region " VMRepair "

  ''' <summary>
  ''' The base version does nothing and reports Complete; platforms that can repair override it.
  ''' </summary>
  Public Overridable Function RepairVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
    Return VEFunctionsResult.Complete
  End Function

  ''' <summary>
  ''' Same grouping rules as the other batch methods, using whichever RepairVM override is in
  ''' effect.
  ''' </summary>
  Public Function RepairVMs(ByVal VMList As List(Of VirtualMachine)) As Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    Dim diRet As New Dictionary(Of VEFunctionsResult, List(Of VirtualMachine))
    If VMList Is Nothing Then Return diRet
    For Each CurrentVM As VirtualMachine In VMList
      If CurrentVM.VMVirtualEnvironment.ServerAddress <> ConnectedAddress Then
        ConnectEnvironment(CurrentVM.VMVirtualEnvironment)
      End If
      Dim res As VEFunctionsResult = RepairVM(CurrentVM)
      If res = VEFunctionsResult.ConnectionFailed Then res = VEFunctionsResult.Unknown
      If diRet.ContainsKey(res) = False Then diRet.Add(res, New List(Of VirtualMachine))
      diRet.Item(res).Add(CurrentVM.Clone)
    Next
    Return diRet
  End Function

#End Region

#Region "abstract methods"

  ''' <summary>
  ''' Maps the platform type to the source used when logging errors; unknown types log as vUnknown.
  ''' </summary>
  Private ReadOnly Property GetExceptionSource() As vCCExceptionSource
    Get
      Select Case MyType
        Case VirtualEnvironmentType.VMware
          Return vCCExceptionSource.vVE_VMware
        Case VirtualEnvironmentType.Citrix
          Return vCCExceptionSource.vVE_Citrix
        Case VirtualEnvironmentType.Microsoft
          Return vCCExceptionSource.vVE_Microsoft
        Case Else
          Return vCCExceptionSource.vUnknown
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Cancels a running task
  ''' </summary>
  ''' <param name="TaskIdentifier">The identifier of the task to cancel</param>
  ''' <param name="TaskOwnerObject">TaskOwnerObject</param>
  ''' <returns>An enumeration value which indicates the operation result</returns>
  ''' <remarks>TaskIdentifier is not used in Microsoft environments</remarks>
  Public MustOverride Function CancelTask(ByVal TaskIdentifier As String, ByVal TaskOwnerObject As VEStructureItem) As VEFunctionsResult

  ''' <summary>
  ''' Tells whether the storage DRS recommendation of a datastore cluster can be used for the machines
  ''' </summary>
  Public MustOverride Function CanUseStorageDrsRecommendation(ByVal virtualMachines As List(Of VirtualMachine), ByVal datastoreCluster As VEStructureItem) As Boolean

  Public MustOverride Function CheckEnvironmentSettings(ByVal EnvironmentAddress As String, ByVal Username As String, ByVal Password As String, ByVal Port As Integer) As Boolean
  Protected MustOverride Function CheckEntityPermissions(ByVal PermissionName As String, ByVal Entity As VEStructureItem) As Boolean
  ''' <summary>
  ''' Creates a new virtual machine based on an other
  ''' </summary>
  Public MustOverride Function CloneVM(ByVal Sources As PropertiesToCommit, ByRef CloneTaskIdentifier As String) As CloneCreateResults

  ''' <summary>
  ''' Creates a new template from a existing virtual machine
  ''' </summary>
  Public MustOverride Function CloneToTemplate(ByVal Sources As PropertiesToCommit, ByVal NameOfTemplate As String) As CloneCreateResults

  Protected MustOverride Function ConnectTheEnvironment(ByVal EnvironmentAddress As String, ByVal Username As String, ByVal Password As String, ByVal Port As Integer) As Boolean

  ''' <summary>
  ''' Converts a virtual machine in a template
  ''' </summary>
  ''' <param name="VMObject">The virtual machine which should be converted into a template</param>
  ''' <returns>True - Operation complete, False - Not able to convert</returns>
  Public MustOverride Function ConvertVMInTemplate(ByVal VMObject As VirtualMachine) As Boolean

  ''' <summary>
  ''' Converts a virtual machine in a template synchron
  ''' </summary>
  ''' <param name="VMObject">The virtual machine which should be converted into a template</param>
  ''' <returns>True - Operation complete, False - Not able to convert</returns>
  Public MustOverride Function ConvertVMInTemplateSynchron(ByVal VMObject As VirtualMachine) As Boolean

  ''' <summary>
  ''' Creates a new virtual machine based on a template
  ''' </summary>
  ''' <param name="VMObject">The template object which should be used for the conversion</param>
  ''' <returns>True - Operation complete, False - Not able to convert</returns>
  Public MustOverride Function ConvertTemplateInVM(ByVal ParentStructureItems As PropertiesToCommit, ByVal VMObject As VirtualMachine) As Boolean

  ''' <summary>
  ''' Creates a copy of a template
  ''' </summary>
  ''' <param name="NewName">The name of the new template</param>
  ''' <param name="NewDescription">The description of the new template</param>
  ''' <param name="SourceIdentifier">The identifier of the source template</param>
  ''' <param name="Asynchron">True - The method returns instantly, The copy runs on a asynchronous process</param>
  ''' <returns>The success of the creation</returns>
  Public MustOverride Function CopyVMTemplate(ByVal NewName As String, ByVal NewDescription As String, ByVal SourceIdentifier As String, ByVal Asynchron As Boolean) As CopyResult

  ''' <summary>
  ''' Creates a new virtual machine
  ''' </summary>
  ''' <param name="CreateProperties">Contains the parameters for the creation process</param>
  ''' <returns>Return value indicates the success of the method call, if the creation is asynchronous the value is always true!</returns>
  Public MustOverride Function CreateVM(ByVal CreateProperties As CreatePropertiesToCommit) As Boolean
  ''' <summary>
  ''' Creates a new virtual machine and returns the identifier of the creation task
  ''' </summary>
  Public Overridable Function CreateVM(ByVal CreateProperties As CreatePropertiesToCommit, ByRef CreateTaskIdentifier As String) As Boolean
    Return CreateVM(CreateProperties)
  End Function

  Public MustOverride Function DeleteVM(ByVal VMObject As VirtualMachine) As Boolean

  Public MustOverride Sub DisconnectEnvironment()

  ''' <summary>
  ''' Returns the Alarm for within a root object
  ''' </summary>
  ''' <param name="Filter">A collection of filters to use. (This should always be AlarmFilters)</param>
  ''' <returns>The list of Alarm</returns>
  Public MustOverride Function GetAlerts(ByVal Filter As Dictionary(Of SearchOptions, String)) As SortedList(Of Integer, VEAlarm)
  ''' <summary>
  ''' Returns all datastore objects within a environment or datacenter object
  ''' </summary>
  ''' <param name="ParentIdentifier">The parent identifier to retrieve the child objects for (optional)</param>
  Public MustOverride Function GetDatastores(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)
  ''' <summary>
  ''' Splits a folder path on a datastore of a host into its parts
  ''' </summary>
  Public MustOverride Function GetDatastoreFolderPathParts(ByVal hostItem As VEStructureItem, ByVal dataStoreItem As VEStructureItem, ByRef folderPath As String, ByRef errorMessage As String, ByRef ex As Exception) As VEFilePathPart
  ''' <summary>
  ''' Returns the sub folders of a folder path on a host
  ''' </summary>
  Public MustOverride Function GetDatastoreSubFolders(ByVal host As VEStructureItem, ByVal folderPath As String) As List(Of String)
  Public MustOverride Function GetEnvironmentInfrastructure() As SortedList(Of String, VEStructureItem)
  ''' <summary>
  ''' Returns the infrastructure within a start object
  ''' </summary>
  ''' <param name="StartObject">The object to retrieve child objects for (optional)</param>
  Public MustOverride Function GetInfrastructureChilds(ByVal StartObject As VEStructureItem) As VEStructureItem
  ''' <summary>
  ''' Returns a host object
  ''' </summary>
  Public MustOverride Function GetHost(ByVal hostIdentifier As String, ByVal hostType As VEStructureTypes) As VEStructureItem
  ''' <summary>
  ''' Returns the structure items from the environment down to a host or a virtual machine
  ''' </summary>
  Public MustOverride Function GetInventoryPath(ByVal host As VEHost) As List(Of VEStructureItem)
  Public MustOverride Function GetInventoryPath(ByVal virtualMachine As VirtualMachine) As List(Of VEStructureItem)
  ''' <summary>
  ''' Returns all network objects within a environment or datacenter object
  ''' </summary>
  ''' <param name="ParentIdentifier">The parent identifier to retrieve the child objects for (optional)</param>
  Public MustOverride Function GetNetworks(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)
  Public Overridable Function GetNetworks(ByVal ParentIdentifier As String, ByVal ParentObjectType As VEStructureTypes) As SortedList(Of String, VEStructureItem)
    Return GetNetworks(ParentIdentifier)
  End Function
  ''' <summary>
  ''' Both overloads back the Get methods above. Each overload only calls the matching one, so the
  ''' overload without AllProperties chooses its own default.
  ''' </summary>
  Protected MustOverride Function GetObjectChilds(ByVal StartObject As VEStructureItem, ByVal ChildType As ObjectTypes) As Dictionary(Of String, VirtualMachine)
  Protected MustOverride Function GetObjectChilds(ByVal StartObject As VEStructureItem, ByVal ChildType As ObjectTypes, ByVal AllProperties As Boolean) As Dictionary(Of String, VirtualMachine)
  Public MustOverride Function GetObjectCluster(ByVal ChildObject As VEStructureItem) As VEStructureItem
  Public MustOverride Function GetObjectDatacenter(ByVal ChildObject As VEStructureItem) As VEStructureItem
  ''' <summary>
  ''' Returns the recent Tasks for within a root object
  ''' </summary>
  Public MustOverride Function GetTasks(ByVal Filter As Dictionary(Of SearchOptions, String)) As SortedList(Of Integer, TaskItemComplete)
  ''' <summary>
  ''' Returns the recent events of a VCenter object
  ''' </summary>
  ''' <param name="Filter">The filters to be used as a sql like clause</param>
  ''' <returns>A key value pair of events where the key is an enumeration value indicating the event type and the value a detailed message</returns>
  Public MustOverride Function GetEvents(ByVal Filter As Dictionary(Of SearchOptions, String)) As SortedList(Of Integer, VEEvent)
  ''' <summary>
  ''' Returns the objects currently activity status
  ''' </summary>
  Public MustOverride Function GetTaskStatus(ByVal TaskIdentifier As String, ByVal ObjectIdentifier As String, ByVal ObjectType As VEStructureTypes) As TaskItem
  ''' <summary>
  ''' Returns a virtual machine object (which could also be a template)
  ''' </summary>
  ''' <param name="VMIdentifier">The identifier of the machine to retrieve</param>
  Public MustOverride Function GetVirtualMachineOrTemplate(ByVal VMIdentifier As String, ByVal AllProperties As Boolean) As VirtualMachine
  ''' <summary>
  ''' Returns a virtual machine object (which could also be a template)
  ''' </summary>
  ''' <param name="VMName">The name of the machine to retrieve possibly within a given folder structure</param>
  Public MustOverride Function GetVirtualMachineOrTemplateByName(ByVal VMName As String, ByVal AllProperties As Boolean) As VirtualMachine
  ''' <summary>
  ''' Returns all folder objects within a environment object
  ''' </summary>
  ''' <param name="ParentIdentifier">The parent identifier to retrieve the child objects for (optional)</param>
  Public MustOverride Function GetVMFolders(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)
  ''' <summary>
  ''' Returns the tree of folders, virtual machines and templates within a start object
  ''' </summary>
  Public MustOverride Function GetVmAndTemplatesView(ByVal StartObject As VEStructureItem, ByVal AllProperties As Boolean) As VEStructureItem

  ''' <summary>
  ''' Reboots the guest system in cooperation with tools (ESX) or integration services (Microsoft)
  ''' </summary>
  Public MustOverride Function GuestSystemReboot(ByVal VMObject As VirtualMachine) As VEFunctionsResult
  Public Overridable Function GuestSystemReboot(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
    Return GuestSystemReboot(VMObject)
  End Function
  ''' <summary>
  ''' Shutdown the guest system in cooperation with tools (ESX) or integration services (Microsoft)
  ''' </summary>
  Public MustOverride Function GuestSystemShutdown(ByVal VMObject As VirtualMachine) As VEFunctionsResult
  Public Overridable Function GuestSystemShutdown(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
    Return GuestSystemShutdown(VMObject)
  End Function

  ''' <summary>
  ''' Checks if a structure item still exists in the environment
  ''' </summary>
  Public MustOverride Function IsExistingItem(ByVal item As VEStructureItem, ByRef message As String) As Boolean

  ''' <summary>
  ''' Checks if a specified virtual machine or template exists.
  ''' </summary>
  ''' <param name="Name">The name of the machine to search for</param>
  ''' <returns>True - machine exists, False - machine or template not found</returns>
  Public MustOverride Function IsExistsVMOrTemplate(ByVal Name As String) As Boolean

  ''' <summary>
  ''' Migrates a virtual machine to an other host server
  ''' </summary>
  Public MustOverride Function MigrateVM(ByVal VMObject As VirtualMachine, ByVal Target As PropertiesToCommit) As Boolean

  Public MustOverride Function PauseVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
  Public Overridable Function PauseVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
    Return PauseVM(VMObject)
  End Function

  Public MustOverride Function ResetVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
  Public Overridable Function ResetVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
    Return ResetVM(VMObject)
  End Function
  ''' <summary>
  ''' Starts a virtual machine
  ''' </summary>
  Public MustOverride Function StartVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult

  ''' <summary>
  ''' Stops a virtual machine
  ''' </summary>
  Public MustOverride Function StopVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
  Public Overridable Function StopVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
    Return StopVM(VMObject)
  End Function

  ''' <summary>
  ''' MustOverride without a body here; Dispose does not call it, only DisconnectEnvironment.
  ''' </summary>
  Public MustOverride Sub StopThreads()

#End Region

End Class
