' A Windows Forms user control that manages one virtual machine tree node: it starts VM creation
' through a create wizard and a VEConnector, either by cloning or by direct creation, and resets
' its state when the node changes. CreateDirectly reads its input from m_CreateWizard, looks up
' the target environment in m_lstEnvironments, connects through m_clsVEConnector and writes the
' result into m_lstSettings and m_clsVM. Clear undoes that state, cancels both background workers
' and detaches the connector event handlers. The connector, wizard and environment list must be
' assigned before CreateDirectly, GetExceptionSource or GetModuleType run, because each
' dereferences them without a check.
Imports System.Globalization
Imports System.Resources
Imports System.ComponentModel
Imports System.Reflection
Imports prileno.WinCommonLib.Controls
Imports prileno.WinCommonLib.Networking
Imports prileno.vVE.Dialogs
Imports prileno.vVE.Helper
Imports prileno.vVE.DataBase
Imports prileno.vVE.Logic


Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler

Namespace Controls
Partial Public Class ServerClientUI
    Inherits System.Windows.Forms.UserControl


    Private m_clsExecute As ExecuteFunctions

    ''' <summary>
    ''' Busy workers are only asked to cancel in Clear, and CancelAsync just sets
    ''' CancellationPending, so the work loop has to check it and stop on its own.
    ''' </summary>
    Private m_bgwMyWorker As BackgroundWorker
    Private m_bgwCreate As BackgroundWorker

    Private m_bCreated As Boolean
    Private m_bChanged As Boolean
    Private m_bLoaded As Boolean
    Private m_bLocked As Boolean
    ''' <summary>
    ''' These flags are set and read by worker code in the rest of the class. Clear does not reset
    ''' them.
    ''' </summary>
    Private m_bRestartWorker As Boolean
    Private m_bRestartCreateWorker As Boolean
    ''' <summary>
    ''' Chooses the clone branch in CreateDirectly instead of the direct-creation branch.
    ''' </summary>
    Private m_bIsCreatebyClone As Boolean
    ''' <summary>
    ''' Set to True just before the connector is asked to create a VM. It is set back to False when
    ''' CreateVM returns False or throws.
    ''' </summary>
    Private m_bWait As Boolean

    Private m_clsTreenodeItem As vCCAPI.ITreeNodeItem
    Private m_resMain As ResourceManager


    ''' <summary>
    ''' Per-node settings keyed by VESettings. After a successful clone, CreateDirectly adds the
    ''' Environment and TaskIdentifier keys if they are missing and then overwrites their values.
    ''' </summary>
    Private m_lstSettings As Dictionary(Of VESettings, String)
    Private m_clsVEConnector As VEConnector
    ''' <summary>
    ''' Environments keyed by their integer ID. For a clone, CreateDirectly parses the key from the
    ''' clone environment's Identifier string. For direct creation it uses
    ''' Properties4Create.EnvironmentID.
    ''' </summary>
    Private m_lstEnvironments As Dictionary(Of Integer, VirtualEnvironment)

    Private m_clsVM As VirtualMachine
    Private m_clsMyEnv As VirtualEnvironment
    ''' <summary>
    ''' Supplies Properties4Clone or Properties4Create to CreateDirectly and is started with the
    ''' connector before any VM is created.
    ''' </summary>
    Private m_CreateWizard As CreateVMWizard
    Private m_UICulture As CultureInfo

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panControl As System.Windows.Forms.Panel
    Friend WithEvents panSeparator2 As System.Windows.Forms.Panel
    Friend WithEvents tspHost As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Toolbar buttons (tsb) and context menu items (tsm or cm) mirror each other. The shown code
    ''' enables and disables them in pairs, for example tsbEdit with cmEdit, so a new action should
    ''' be added to both.
    ''' </summary>
    Friend WithEvents tsbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssUno As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssQuattro As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmsServerClient As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmPause As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmGuestShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmGuestReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmConvertInVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssThree As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssFour As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tspBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tslMessage As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tpbLoader As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tsbAssign As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmAssign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grbStatus As System.Windows.Forms.GroupBox
    Friend WithEvents panStatus As System.Windows.Forms.Panel
    Friend WithEvents panStatusbox As System.Windows.Forms.Panel
    Friend WithEvents lblVMStatus As System.Windows.Forms.Label
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents picStatus As System.Windows.Forms.PictureBox
    Friend WithEvents tssCinque As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssSei As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbProtokoll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssFive As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssSix As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmMigrate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCloneToTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmProtokoll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbOperation As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tssDue As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssTre As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssSette As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tssSeven As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRemoveAssign As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmRemoveAssign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssOtto As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbDeleteVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssEight As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmDeleteVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGuestShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGuestReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbConvertInVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbConvertInTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbMigrate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCloneToTemplate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCreateVMs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCreateDirectly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmCreateNewConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCreateViaClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCreateVMs As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbCreateDirectly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCreateNewConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCreateViaClone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssEdit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssCMEdit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tssConsole As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbConsole As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssCMConsole As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmConsole As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbRepairVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmRepairVM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbCopyTemplate As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmCopyTemplate As System.Windows.Forms.ToolStripMenuItem

#Region "Events"
    Public Event OpenConsole As OpenConsoleEventHandler
    ''' <summary>
    ''' Raised with an environment whose Username is empty, so a handler can complete the
    ''' environment before the connector uses it.
    ''' </summary>
    Public Event FillEnvironmentClass As FillEnvironmentClassEventHandler
    Public Event VMNotFound As VMNotFoundEventHandler
    Public Event CloneTaskFinish As CloneTaskFinishEventHandler
    ''' <summary>
    ''' CreateDirectly reads the flag back after raising this event and treats True as a successful
    ''' save.
    ''' </summary>
    Public Event SaveDatas As SaveDatasEventHandler
    ''' <summary>
    ''' Raised only after CloneVM reports NoError, with the target environment and the task ID that
    ''' was stored in the settings.
    ''' </summary>
    Public Event VMOnCreate As VMOnCreateEventHandler
    Public Event GetFollowUpTaskInfo As GetFollowUpTaskInfoEventHandler
    Public Event CloningStarted As CloningStartedEventHandler
    Public Event VmPropertiesRefreshed As VmPropertiesRefreshedEventHandler
#End Region


#Region "Properties"

    Public Property EnvironmentList() As Dictionary(Of Integer, VirtualEnvironment)
        Get
            Return m_lstEnvironments
        End Get
        Set(ByVal Value As Dictionary(Of Integer, VirtualEnvironment))
            m_lstEnvironments = Value
        End Set
    End Property

    Private ReadOnly Property GetExceptionSource() As vCCCommonLib.ExceptionHandler.vCCExceptionSource
        Get
            ' Maps the connector's environment type to the exception source passed to
            ' vCCException.LogError. Any type not listed falls back to SourceUnknown.
            Select Case m_clsVEConnector.MyType
                Case VirtualEnvironmentType.Vmware
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.SourceModule26
                Case VirtualEnvironmentType.XenServer
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.SourceModule27
                Case VirtualEnvironmentType.HyperV
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.SourceModule28
                Case Else
                    Return vCCCommonLib.ExceptionHandler.vCCExceptionSource.SourceUnknown
            End Select

        End Get
    End Property

    Private ReadOnly Property GetModuleType() As vCCAPI.Modules.ModuleTypes
        Get
            ' Uses the same three-way mapping as GetExceptionSource, with UnknownModuleType as the
            ' fallback.
            Select Case m_clsVEConnector.MyType
                Case VirtualEnvironmentType.Vmware
                    Return vCCAPI.Modules.ModuleTypes.ModuleType26
                Case VirtualEnvironmentType.XenServer
                    Return vCCAPI.Modules.ModuleTypes.ModuleType27
                Case VirtualEnvironmentType.HyperV
                    Return vCCAPI.Modules.ModuleTypes.ModuleType28
                Case Else
                    Return vCCAPI.Modules.ModuleTypes.UnknownModuleType
            End Select

        End Get
    End Property

    Property IsLoaded() As Boolean
        Get
            Return m_bLoaded
        End Get
        Set(ByVal Value As Boolean)
            m_bLoaded = Value
        End Set
    End Property


    Private Property MainResources() As ResourceManager
        Get
            ' Created lazily on first access. Assembly.Load resolves the resource assembly by name
            ' and throws if it cannot be found. After that, every call reuses the cached manager
            ' until the setter replaces it.
            If m_resMain Is Nothing Then
                m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", [Assembly].Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal Value As ResourceManager)
            m_resMain = Value
        End Set
    End Property

#End Region

#Region "Worker Functions"

#Region "Shared Functions"
    ''' <summary>
    ''' Resets the control to an empty state. Any exception is swallowed, so the steps after a
    ''' failing one are skipped without notice.
    ''' </summary>
    Public Sub Clear()
        Try
            m_clsVM = Nothing
            m_strTaskID = String.Empty
            m_bCreated = False
            m_bChanged = False
            m_strVMIdentifier = String.Empty
            ' Checking IsBusy first limits cancellation requests to workers that are running.
            If m_bgwMyWorker IsNot Nothing AndAlso m_bgwMyWorker.IsBusy Then
                m_bgwMyWorker.CancelAsync()
            End If
            If m_bgwCreate IsNot Nothing AndAlso m_bgwCreate.IsBusy Then
                m_bgwCreate.CancelAsync()
            End If
            panControl.Controls.Clear()
            ' Passes Nothing so the embedded client UI drops whatever data it is showing.
            m_objClientUI.LoadDatas(Nothing)
            If m_clsVEConnector IsNot Nothing Then
                ' CreateVMTaskIdentifier is an instance event and needs a connector. The three
                ' events below are raised through the VEConnector type itself and hold a reference
                ' to this control until the handlers are removed. Removing a handler that was
                ' never added has no effect.
                RemoveHandler m_clsVEConnector.CreateVMTaskIdentifier, AddressOf m_clsVEConnector_CreateVMTaskIdentifier
            End If
            RemoveHandler VEConnector.RefreshChildProperties, AddressOf m_clsVEConnector_RefreshChildProperties_RefreshVMPowerStatus
            RemoveHandler VEConnector.RefreshVMPowerStatus, AddressOf m_clsVEConnector_RefreshChildProperties_RefreshVMPowerStatus
            RemoveHandler VEConnector.TaskErrorOccurred, AddressOf m_clsVEConnector_TaskErrorOccurred
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Create Functions"

    ''' <summary>
    ''' Starts VM creation for the current node. It first settles unsaved changes, then either
    ''' clones a VM or creates one through the wizard's job list. The flag bCancel works inverted
    ''' here: True means go ahead, and at the end True keeps the create controls disabled.
    ''' </summary>
    Private Sub CreateDirectly()

        Dim bCancel As Boolean
        Dim objProperties4Clone As PropertiesToCommit
        Dim lEnvironmentID As Integer = -1
        Dim eNewCloneResult As CloneCreateResults
        Dim nLocalCount As Integer = 0
        Dim nicSettings As SortedList(Of Integer, NetworkAdapter)
        Dim uc As NetworkAdapterOptions

        Try
            Dim MyState As String = String.Empty
            ' If unsaved changes exist, the user is asked to save. Creation continues only if they
            ' answer Yes and the SaveDatas handler reports True. With no pending changes, creation
            ' continues at once.
            If IsChanged(MyState) = vCCAPI.TabPage.SaveValidateResults.NoSave Then
                'Ask user to save Configuration
                If MessageBox.Show(String.Format(vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.ViaSaveNode), m_clsTreenodeItem.Text), vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.Question), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    RaiseEvent SaveDatas(bCancel)
                    If bCancel = True Then
                        m_bChanged = False
                    End If
                End If
            Else
                bCancel = True
            End If

            ' Exit Sub still runs the Finally block, which re-enables the controls and restores
            ' the cursor.
            If bCancel = False Then Exit Sub

            Cursor = Cursors.WaitCursor
            tsbAssign.Enabled = False
            tsmAssign.Enabled = False
            tsbCreateVMs.Enabled = False
            tsmCreateVMs.Enabled = False
            tsbEdit.Enabled = False
            cmEdit.Enabled = False
            tsbCopyTemplate.Enabled = False
            tsmCopyTemplate.Enabled = False


            ' Cleared so an environment from an earlier call is never reused when the lookup below
            ' fails.
            m_clsMyEnv = Nothing

            If m_bIsCreatebyClone = True Then
                objProperties4Clone = m_CreateWizard.Properties4Clone
                ' Without a usable environment identifier, lEnvironmentID stays -1. The lookup
                ' then normally misses, and m_clsMyEnv stays Nothing when it is passed to
                ' ConnectEnvironment. A non-numeric identifier makes Convert.ToInt32 throw, which
                ' is caught and logged below.
                If (objProperties4Clone IsNot Nothing) AndAlso (objProperties4Clone.Environment IsNot Nothing) AndAlso String.IsNullOrEmpty(objProperties4Clone.Environment.Identifier) = False Then
                    lEnvironmentID = System.Convert.ToInt32(objProperties4Clone.Environment.Identifier)
                Else
                    tsbCreateDirectly.Enabled = False
                End If

                'Search MyEnvironment
                If m_lstEnvironments.ContainsKey(lEnvironmentID) Then
                    m_clsMyEnv = m_lstEnvironments(lEnvironmentID)
                    If m_clsMyEnv.Username.Length = 0 Then
                        RaiseEvent FillEnvironmentClass(m_clsMyEnv)
                    End If
                End If

                'Connect to MyEnvironment
                If m_clsVEConnector.ConnectEnvironment(m_clsMyEnv) = False Then
                    ' Resetting bCancel to False makes Finally re-enable the controls after a
                    ' failed connection.
                    bCancel = False
                    Exit Sub
                End If

                'Create VM
                bCancel = False
                m_CreateWizard.Start(m_clsVEConnector)

                'Add Settings
                If String.IsNullOrEmpty(objProperties4Clone.VMName) Then
                    objProperties4Clone.VMName = m_clsTreenodeItem.Text
                End If

                ' Reset so that, when network validation fails, CloneVM is skipped and the Select
                ' below only sees the default value.
                eNewCloneResult = 0

                If m_CreateWizard.AddAndValidateNetworkSettings(objProperties4Clone, False) Then
                    eNewCloneResult = m_clsVEConnector.CloneVM(objProperties4Clone, m_strTaskID)
                End If


                Select Case eNewCloneResult
                    Case CloneCreateResults.NoError

                        If m_clsVM Is Nothing Then
                            m_clsVM = New VirtualMachine(objProperties4Clone.VMName)
                        End If

                        If (Not m_lstSettings.ContainsKey(VESettings.Environment)) Then
                            m_lstSettings.Add(VESettings.Environment, String.Empty)
                        End If
                        ' The "d" format writes the index as a plain decimal integer, for example
                        ' DBIndex 42 becomes "42".
                        m_lstSettings(VESettings.Environment) = m_clsMyEnv.DBIndex.ToString("d")
                        If (Not m_lstSettings.ContainsKey(VESettings.TaskIdentifier)) Then
                            m_lstSettings.Add(VESettings.TaskIdentifier, String.Empty)
                        End If
                        m_lstSettings(VESettings.TaskIdentifier) = m_strTaskID

                        ' The task ID from the clone call is stored in three places (the settings,
                        ' the VM and the VMOnCreate event) before the create worker is started.
                        m_clsVM.TaskIdentifier = m_strTaskID
                        m_clsVM.DBIndex = m_clsTreenodeItem.Id
                        m_clsVM.VMVirtualEnvironment = m_clsMyEnv
                        RaiseEvent VMOnCreate(m_clsMyEnv, m_strTaskID)
                        RunWorkerCreate()
                    Case CloneCreateResults.NoConnection, CloneCreateResults.NoHostConnection, CloneCreateResults.NoVMAvailable, CloneCreateResults.NoStorage, CloneCreateResults.NotValidateError
                        ' The message text is looked up by the enum member's name, so NoStorage
                        ' reads the resource string "NoStorage". Any result not listed shows no
                        ' message.
                        MessageBox.Show(MainResources.GetString(eNewCloneResult.ToString), vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.Caution), MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Select
                Exit Sub
            End If

            'Connect to Environment
            If m_lstEnvironments.ContainsKey(m_CreateWizard.Properties4Create.EnvironmentID) Then
                m_clsMyEnv = m_lstEnvironments(m_CreateWizard.Properties4Create.EnvironmentID)
                If m_clsMyEnv.Username.Length = 0 Then
                    RaiseEvent FillEnvironmentClass(m_clsMyEnv)
                End If
            End If

            'Connect to MyEnvironment
            If m_clsVEConnector.ConnectEnvironment(m_clsMyEnv) = False Then
                bCancel = False
                Exit Sub
            End If

            'Create VM
            bCancel = False
            With m_CreateWizard
                If Me.ParentForm IsNot Nothing Then
                    ' Gives the wizard the hosting form as owner when this control is placed on
                    ' one.
                    m_CreateWizard.Owner = Me.ParentForm
                End If

                .Start(m_clsVEConnector)
                .CurrentEnvironment = m_clsMyEnv

                If String.IsNullOrEmpty(.Properties4Create.VMName) Then
                    .Properties4Create.VMName = m_clsTreenodeItem.Text
                End If

                'Check Network-Settings
                If .Properties4Create.Networks IsNot Nothing Then
                    nicSettings = .GetSavedNetworkAdapter()
                    ' Adapters are matched to saved adapters by position. The counter advances for
                    ' every adapter, so an adapter only takes the MAC address of the saved entry
                    ' at its own index, counted in sorted-key order. Example: with three adapters
                    ' and two saved entries, the third adapter gets no MAC because the count of 2
                    ' is not greater than 2.
                    For Each uc In .Properties4Create.Networks.Values
                        If uc.UseMACAddress AndAlso _
                           String.IsNullOrEmpty(uc.MACAddress) AndAlso _
                           nicSettings.Count > nLocalCount Then

                            uc.MACAddress = nicSettings(nicSettings.Keys(nLocalCount)).MACAddress
                        End If
                        nLocalCount += 1
                    Next
                End If

                ' The jobs are registered under the VM name before CreateVM runs.
                ' Properties4Create.VMName has already defaulted to the node text by this point.
                .InsertJobs(.Properties4Create.VMName, .Properties4Create)
            End With


            m_bWait = True
            ' On success bCancel becomes True, so Finally leaves the create-related controls
            ' disabled.
            If m_clsVEConnector.CreateVM(m_CreateWizard.Properties4Create) Then
                bCancel = True
            Else
                m_bWait = False
            End If

        Catch ex As Exception
            ' Any exception clears the wait flag and re-enables the controls. The error is then
            ' logged with the connector-specific source and the ErrorCreateVM message.
            m_bWait = False
            bCancel = False
            vCCException.LogError(vCCExceptionType.ErrorMessage, ex, GetExceptionSource, MainResources.GetString("ErrorCreateVM"), True)
        Finally
            ' Re-enables exactly the eight controls disabled at the start. The cursor is restored
            ' in every case.
            If bCancel = False Then
                tsbAssign.Enabled = True
                tsmAssign.Enabled = True
                tsbCreateVMs.Enabled = True
                tsmCreateVMs.Enabled = True
                tsbEdit.Enabled = True
                cmEdit.Enabled = True
                tsbCopyTemplate.Enabled = True
                tsmCopyTemplate.Enabled = True
            End If
            Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Disables every item in the toolbar and the context menu through CHelpTools. When
    ''' ActivateRefreshFunction is True, refresh is re-enabled, but only while a VM is loaded. The
    ''' context menu item copies the button's state, so both stay in sync.
    ''' </summary>
    Private Sub DisableMenus(ByVal ActivateRefreshFunction As Boolean)

        CHelpTools.DisableAllToolstripItems(tspHost.Items)
        CHelpTools.DisableAllToolstripItems(cmsServerClient.Items)

        If ActivateRefreshFunction Then
            tsbRefresh.Enabled = Not m_clsVM Is Nothing
            tsmRefresh.Enabled = tsbRefresh.Enabled
        End If

    End Sub

End Class
End Namespace
