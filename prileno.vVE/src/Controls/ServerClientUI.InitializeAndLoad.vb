' Sets up and loads a user control that shows either a not-yet-created VM or an existing VM and
' the toolbar and context menu commands that act on it. Initialize must run first: it stores the
' connector, creation wizard and tree item, subscribes to connector events, gives every toolbar
' button its text and image, copies each onto its matching menu item, and then applies role and
' feature based visibility. LoadDatas uses the fields set there and picks one of two views
' depending on whether the settings carry a parent VM identifier. The create view shows a summary
' and may start a task-tracking worker; the existing-VM view hosts the client UI and starts a
' data-loading worker. Both workers are created lazily and shared through fields, and both take
' the resolved VirtualEnvironment as their argument.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Reporting
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.Resources
Imports prileno.vVE.Helper
Imports prileno.vVE.Dialogs


Namespace Controls
    Partial Public Class ServerClientUI
        Inherits System.Windows.Forms.UserControl

#Region "Methods"

        ''' <summary>
        ''' Enables or disables the assign, create, edit and copy-template commands (button and menu
        ''' item alike) from m_bLocked, so a True value enables them. It covers the same controls
        ''' LoadDatas sets from its local flag. Any exception is swallowed, so a failure leaves some
        ''' controls changed and others not.
        ''' </summary>
        Private Sub EnableAssignCreate()
            Try
                tsbAssign.Enabled = m_bLocked
                tsmAssign.Enabled = m_bLocked
                tsbCreateVMs.Enabled = m_bLocked
                tsmCreateVMs.Enabled = m_bLocked
                tsbEdit.Enabled = m_bLocked
                cmEdit.Enabled = m_bLocked

                tsbCopyTemplate.Enabled = m_bLocked
                tsmCopyTemplate.Enabled = m_bLocked
            Catch exception As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Starts a direct creation, then blocks the calling thread until the creation flow clears
        ''' m_bWait. After that it writes history, command and alert entries to reporting for the
        ''' current tree item and announces the clone.
        ''' </summary>
        Public Sub ExecuteCreateDirectly()
            CreateDirectly()
            ' Polls once per second with no timeout, so the loop ends only when other code sets
            ' m_bWait to False. On the UI thread this freezes the control for the whole wait.
            While m_bWait = True
                Thread.Sleep(1000)
            End While
            ' All reporting calls and the CloningStarted event share one Try, so if any reporting
            ' call throws, the later calls and the event are skipped without notice.
            Try
                ReportingAccessor.Report.UpdateHistoryValue(m_clsTreenodeItem.Text)
                ReportingAccessor.Report.InsertPreviewCommand(m_clsTreenodeItem.Id, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, 16000, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, Now.ToUniversalTime)
                ReportingAccessor.Report.UpdateCommand(m_clsTreenodeItem.Text, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, 1, 16000, 0, "", Now.ToUniversalTime, 1, 5)
                ' The existing alert for this tree item Id is deleted before a new one is inserted
                ' for the same Id.
                ReportingAccessor.Report.DeleteAlert(m_clsTreenodeItem.Id)
                ReportingAccessor.Report.InsertAlert(m_clsTreenodeItem.Id)
                RaiseEvent CloningStarted(m_clsTreenodeItem.Id, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Forwards the expert-mode change to the hosted client UI. When no client UI has been
        ''' assigned yet, the call does nothing.
        ''' </summary>
        Public Sub ExpertModusChanged()
            If (Not m_objClientUI Is Nothing) Then
                m_objClientUI.ExpertModusChanged()
            End If
        End Sub

        ''' <summary>
        ''' CurrentVE is passed ByRef, so an event handler can fill in the caller's environment or
        ''' replace it with another instance.
        ''' </summary>
        Private Sub FireFillEvent(ByRef CurrentVE As VirtualEnvironment)
            RaiseEvent FillEnvironmentClass(CurrentVE)
        End Sub

        ''' <summary>
        ''' Must be called before LoadDatas, because LoadDatas reads m_CreateWizard and
        ''' m_clsVEConnector. Each call adds the event handlers again, so calling it twice
        ''' subscribes twice.
        ''' </summary>
        Public Sub Initialize(ByVal ObjectEnvironment As VEConnector, ByVal CreateWizard As prileno.vVE.Dialogs.CreateVMWizard, ByVal TreeItem As ITreeNodeItem)
            m_clsTreenodeItem = TreeItem
            m_clsVEConnector = ObjectEnvironment
            m_CreateWizard = CreateWizard
            m_clsExecute = New prileno.vVE.Helper.ExecuteFunctions(Me.MainResources)
            ' The UI culture is taken from whichever thread calls Initialize.
            m_UICulture = System.Threading.Thread.CurrentThread.CurrentUICulture

            ' CreateVMTaskIdentifier is subscribed on this connector instance. The next three
            ' events are reached through the VEConnector type name, not through the instance.
            AddHandler m_clsVEConnector.CreateVMTaskIdentifier, New VEConnector.CreateVMTaskIdentifierEventHandler(AddressOf m_clsVEConnector_CreateVMTaskIdentifier)
            ' RefreshChildProperties and RefreshVMPowerStatus both go to the same handler.
            AddHandler VEConnector.RefreshChildProperties, New VEConnector.RefreshChildPropertiesEventHandler(AddressOf m_clsVEConnector_RefreshChildProperties_RefreshVMPowerStatus)
            AddHandler VEConnector.RefreshVMPowerStatus, New VEConnector.RefreshVMPowerStatusEventHandler(AddressOf m_clsVEConnector_RefreshChildProperties_RefreshVMPowerStatus)
            AddHandler VEConnector.TaskErrorOccurred, New VEConnector.TaskErrorOccurredEventHandler(AddressOf m_clsVEConnector_TaskErrorOccurred)

            tspBottom.Visible = False

            Me.grbStatus.Text = MainResources.GetString("Status")
            lblVMStatus.Text = MainResources.GetString("VMStatusLabel")


            Me.tslMessage.Text = MainResources.GetString("GenerateVM")

            tsbStart.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.PowerOn)
            ' Standard strings can carry a mnemonic ampersand; stripping it turns text such as
            ' "&Start" into "Start" for the toolbar label.
            tsbStart.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StartButtonText).Replace("&", String.Empty)
            ' The menu item reuses the button's image and final text so both entries stay
            ' identical. The same button-then-menu pattern repeats for the other commands below.
            tsmStart.Image = tsbStart.Image
            tsmStart.Text = tsbStart.Text
            tsbStop.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.PowerOff)
            tsbStop.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.StopButtonText).Replace("&", String.Empty)
            tsmStop.Image = tsbStop.Image
            tsmStop.Text = tsbStop.Text
            tsbPause.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Pause)
            tsbPause.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.PauseButtonText).Replace("&", String.Empty)
            tsmPause.Image = tsbPause.Image
            tsmPause.Text = tsbPause.Text
            tsbReset.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.ResetToolStrip)
            tsbReset.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ResetButtonText).Replace("&", String.Empty)
            tsmReset.Image = tsbReset.Image
            tsmReset.Text = tsbReset.Text
            ' Images that are not standard are loaded from a resource DLL by embedded resource
            ' name at size 16.
            tsbGuestReboot.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.guestreboot.ico", 16)
            tsbGuestReboot.Text = MainResources.GetString("GuestReboot")
            tsmGuestReboot.Image = tsbGuestReboot.Image
            tsmGuestReboot.Text = tsbGuestReboot.Text
            tsbGuestShutdown.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.guestshutdown.ico", 16)
            tsbGuestShutdown.Text = MainResources.GetString("GuestShutdown")
            tsmGuestShutdown.Image = tsbGuestShutdown.Image
            tsmGuestShutdown.Text = tsbGuestShutdown.Text

            tsbConvertInTemplate.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.convertinvm.ico", 16)
            tsbConvertInTemplate.Text = MainResources.GetString("ConvertVMInTemplate")
            tsmConvertInTemplate.Image = tsbConvertInTemplate.Image
            tsmConvertInTemplate.Text = tsbConvertInTemplate.Text

            tsbConvertInVM.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.convertintemplate.ico", 16)
            tsbConvertInVM.Text = MainResources.GetString("ConvertTemplateInVM")
            tsmConvertInVM.Image = tsbConvertInVM.Image
            tsmConvertInVM.Text = tsbConvertInVM.Text

            tsbRefresh.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Refresh)
            tsbRefresh.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.RefreshButtonText).Replace("&", String.Empty)
            tsmRefresh.Image = tsbRefresh.Image
            tsmRefresh.Text = tsbRefresh.Text
            tsbCreateVMs.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.New)
            tsbCreateVMs.Text = MainResources.GetString("CreateNow")
            tsmCreateVMs.Image = tsbCreateVMs.Image
            tsmCreateVMs.Text = tsbCreateVMs.Text

            tsbCreateDirectly.Text = MainResources.GetString("CreateDirectly")
            tsbCreateDirectly.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.createdirectly.ico", 16)
            tsmCreateDirectly.Text = tsbCreateDirectly.Text
            tsmCreateDirectly.Image = tsbCreateDirectly.Image

            tsbCreateNewConfig.Text = MainResources.GetString("CreateWithNewConfiguration")
            tsbCreateNewConfig.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.createnewconfig.ico", 16)
            tsmCreateNewConfig.Text = tsbCreateNewConfig.Text
            tsmCreateNewConfig.Image = tsbCreateNewConfig.Image

            tsbCreateViaClone.Text = MainResources.GetString("CreateViaClone")
            tsbCreateViaClone.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.createclone.ico", 16)
            ' The clone-create command is mirrored onto a context menu item prefixed cm rather
            ' than tsm.
            cmCreateViaClone.Text = tsbCreateViaClone.Text
            cmCreateViaClone.Image = tsbCreateViaClone.Image

            tsbAssign.Text = MainResources.GetString("AssignVM")
            tsbAssign.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.assignvm.ico", 16)
            tsmAssign.Text = tsbAssign.Text
            tsmAssign.Image = tsbAssign.Image

            tsbRemoveAssign.Text = MainResources.GetString("RemoveAssignment")
            tsbRemoveAssign.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.removeassign.ico", 16)
            tsmRemoveAssign.Text = tsbRemoveAssign.Text
            tsmRemoveAssign.Image = tsbRemoveAssign.Image

            ' Only the buttons get text and image here; their menu items are copied from them
            ' further down, after all the related buttons are set.
            tsbClone.Text = MainResources.GetString("CloneVM")
            tsbClone.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.clonevm.ico", 16)

            tsbCloneToTemplate.Text = MainResources.GetString("CloneVMToTemplate")
            tsbCloneToTemplate.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.clonetotemplate.ico", 16)

            tsbMigrate.Text = MainResources.GetString("MigrateVM")
            tsbMigrate.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.migrate.ico", 16)

            tsbRepairVM.Text = MainResources.GetString("RepairVM")
            tsbRepairVM.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.repair.ico", 16)

            tsbProtokoll.Text = MainResources.GetString("TasksEventsAlarms")
            ' Connectors of type XenServer get a different resource string for the tasks/events
            ' button, overriding the value just assigned.
            If m_clsVEConnector.MyType = VirtualEnvironmentType.XenServer Then
                tsbProtokoll.Text = MainResources.GetString("TasksEventsAlarmsMSH")
            End If
            tsbProtokoll.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.tasksevents.ico", 16)

            tsbConsole.Text = MainResources.GetString("Console")
            tsbConsole.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.console.ico", 16)

            tsmClone.Text = tsbClone.Text
            tsmClone.Image = tsbClone.Image

            tsmCloneToTemplate.Text = tsbCloneToTemplate.Text
            tsmCloneToTemplate.Image = tsbCloneToTemplate.Image

            tsmMigrate.Text = tsbMigrate.Text
            tsmMigrate.Image = tsbMigrate.Image

            tsmRepairVM.Text = tsbRepairVM.Text
            tsmRepairVM.Image = tsbRepairVM.Image

            tsmProtokoll.Text = tsbProtokoll.Text
            tsmProtokoll.Image = tsbProtokoll.Image

            tsmConsole.Text = tsbConsole.Text
            tsmConsole.Image = tsbConsole.Image

            tsbOperation.Text = MainResources.GetString("Operation")
            tsbOperation.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.operation.ico", 16)

            tsbDeleteVM.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Remove)
            ' The delete button keeps any ampersand in its standard text. Only the menu copy
            ' strips it.
            tsbDeleteVM.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.DeleteDirectoryMenuText)

            tsmDeleteVM.Image = tsbDeleteVM.Image
            tsmDeleteVM.Text = tsbDeleteVM.Text.Replace("&", String.Empty)

            tsbEdit.Text = Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.EditMenuText)
            tsbEdit.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.Edit)
            ' For edit, the button keeps the raw standard text and only the context menu copy has
            ' the ampersand removed.
            cmEdit.Text = tsbEdit.Text.Replace("&", String.Empty)
            cmEdit.Image = tsbEdit.Image

            tsbCopyTemplate.Text = MainResources.GetString("CopyTemplate")
            tsbCopyTemplate.Image = ModuleAccess.ModuleAccessor.GetImageFromDll("vVEResources.dll", "prileno.vVEResources.copy.ico", 16)
            tsmCopyTemplate.Text = tsbCopyTemplate.Text.Replace("&", String.Empty)
            tsmCopyTemplate.Image = tsbCopyTemplate.Image

            ' Visibility is applied last, after all texts and images are in place.
            SetPermissions()
        End Sub

        ''' <summary>
        ''' Decides which commands are visible from two role rights of the current principal and
        ''' from the connector's list of unsupported functions. The desktop right governs power and
        ''' guest operations, and the admin right governs create, assign, convert, clone, migrate
        ''' and repair.
        ''' </summary>
        Private Sub SetPermissions()
            Dim pSecurityDesktopFunction As Boolean
            Dim pSecurityAdminFunction As Boolean
            ' Thread.CurrentPrincipal is converted implicitly to vCCPrincipal, so a principal of
            ' another type makes this line throw.
            Dim principal As vCCCommonLib.User.vCCPrincipal = System.Threading.Thread.CurrentPrincipal
            ' Role rights are looked up by the enum member's name as a string.
            pSecurityDesktopFunction = principal.CurrentRole.IsAllowedForFunction(Factory.Security.SecurityFunctionTypes.VirtualEnvironmentDesktop.ToString)
            pSecurityAdminFunction = principal.CurrentRole.IsAllowedForFunction(Factory.Security.SecurityFunctionTypes.VirtualEnvironmentAdmin.ToString)

            tsbStart.Visible = pSecurityDesktopFunction
            tsbStop.Visible = pSecurityDesktopFunction
            tsmStop.Visible = pSecurityDesktopFunction
            tsmStart.Visible = pSecurityDesktopFunction
            tsbPause.Visible = pSecurityDesktopFunction
            tsmPause.Visible = pSecurityDesktopFunction
            tsbReset.Visible = pSecurityDesktopFunction
            tsmReset.Visible = pSecurityDesktopFunction
            ' Separators are toggled together with the commands around them so no empty separator
            ' groups are left.
            tssUno.Visible = pSecurityDesktopFunction
            tssOne.Visible = pSecurityDesktopFunction
            tsbGuestShutdown.Visible = pSecurityDesktopFunction
            tsmGuestShutdown.Visible = pSecurityDesktopFunction
            tssSei.Visible = pSecurityDesktopFunction
            tssSix.Visible = pSecurityDesktopFunction

            tsbCreateVMs.Visible = pSecurityAdminFunction
            tsmCreateVMs.Visible = pSecurityAdminFunction

            tsbAssign.Visible = pSecurityAdminFunction
            ' The menu item copies the button's computed visibility, which equals the admin right.
            tsmAssign.Visible = tsbAssign.Visible

            tsbRemoveAssign.Visible = pSecurityAdminFunction
            tsmRemoveAssign.Visible = pSecurityAdminFunction

            tssQuattro.Visible = pSecurityAdminFunction
            tssFour.Visible = tssQuattro.Visible

            ' Every rule inside this block needs the connector. Without one, these items keep
            ' whatever visibility they already had.
            If Not m_clsVEConnector Is Nothing Then

                ' A command shows only when the role allows it and the connector does not list it
                ' as unsupported.
                tsbGuestReboot.Visible = pSecurityDesktopFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.GuestReboot)
                tsmGuestReboot.Visible = pSecurityDesktopFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.GuestReboot)

                tsbConvertInTemplate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.ConvertToTemplate)
                tsmConvertInTemplate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.ConvertToTemplate)

                tsbConvertInVM.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.ConvertToVM)
                tsmConvertInVM.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.ConvertToVM)

                ' This separator shows only with the desktop right and at least one convert item
                ' visible. For example, with both rights and only ConvertToVM unsupported,
                ' tsbConvertInTemplate is visible, so tssDue is visible.
                tssDue.Visible = pSecurityDesktopFunction And (tsbConvertInTemplate.Visible Or tsbConvertInVM.Visible)
                tssTwo.Visible = pSecurityDesktopFunction And (tsmConvertInTemplate.Visible Or tsmConvertInVM.Visible)

                tsbProtokoll.Visible = pSecurityDesktopFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Tasks)
                tsmProtokoll.Visible = pSecurityDesktopFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Tasks)

                tssCinque.Visible = tsbProtokoll.Visible
                tssFive.Visible = tsmProtokoll.Visible

                tsbClone.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Clone)
                tsmClone.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Clone)

                tsbCloneToTemplate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.CloneToTemplate)
                tsmCloneToTemplate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.CloneToTemplate)

                tssSette.Visible = tsbCloneToTemplate.Visible Or tsbClone.Visible
                tssSeven.Visible = tsmCloneToTemplate.Visible Or tsmClone.Visible

                ' This rule can only hide the new-configuration commands, never show them, and no
                ' role is checked.
                If m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.CreateNewConfiguration) Then
                    tsbCreateNewConfig.Visible = False
                    tsmCreateNewConfig.Visible = False
                End If

                ' Console and copy-template visibility depends only on connector support, not on
                ' either role right.
                tsbConsole.Visible = Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Console)
                tsmConsole.Visible = Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Console)
                tssConsole.Visible = tsbConsole.Visible
                tssCMConsole.Visible = tsmConsole.Visible

                tsbMigrate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Migrate)
                tsmMigrate.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Migrate)
                tssTre.Visible = tsbMigrate.Visible
                tssThree.Visible = tsmMigrate.Visible

                tsbCopyTemplate.Visible = Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.CopyTemplate)
                tsmCopyTemplate.Visible = Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.CopyTemplate)

                tsbRepairVM.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Repair)
                tsmRepairVM.Visible = pSecurityAdminFunction And Not m_clsVEConnector.NotSupportedVEFunctions.Contains(VEFunctions.Repair)
            End If
        End Sub

        ''' <summary>
        ''' Reports whether the page may be left without losing data. A created VM always reports
        ''' Success. An uncreated one reports Failed only when m_bChanged is True; for example,
        ''' m_bCreated False and m_bChanged True gives Failed. ErrorMessage is never assigned.
        ''' </summary>
        Public Function IsChanged(ByRef ErrorMessage As String) As TabPage.SaveValidateResults
            If m_bCreated = True Then
                Return TabPage.SaveValidateResults.Success
            Else
                If m_bChanged = True Then
                    Return TabPage.SaveValidateResults.Failed
                Else
                    Return TabPage.SaveValidateResults.Success
                End If
            End If
        End Function

        ''' <summary>
        ''' Raises FillEnvironmentClass so a handler can supply missing account data. The argument
        ''' is ByRef, so the handler can replace the caller's instance, and any exception from a
        ''' handler is ignored.
        ''' </summary>
        Private Sub GetVEAccount(ByRef FillVE As VirtualEnvironment)
            Try
                RaiseEvent FillEnvironmentClass(FillVE)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Stores the settings and lock state, then builds one of two views. With no parent VM
        ''' identifier it shows the creation summary, and possibly tracks a running creation task;
        ''' with an identifier it shows the client UI for an existing VM and loads its data in the
        ''' background. IsLoaded is set at the end in both cases.
        ''' </summary>
        Public Sub LoadDatas(ByVal ObjectSettings As Dictionary(Of VESettings, String), ByVal UIIsLocked As Boolean)

            'Load UI UC
            m_bLocked = UIIsLocked
            m_lstSettings = ObjectSettings
            ' A fresh load starts unchanged, so IsChanged reports Success until something sets
            ' m_bChanged again.
            m_bChanged = False
            SetMenus()

            ' If the key is missing, m_strVMIdentifier keeps its value from any earlier load.
            If ObjectSettings.ContainsKey(VESettings.Parent_VM_ID) Then
                m_strVMIdentifier = ObjectSettings.Item(VESettings.Parent_VM_ID)
            End If
            'Check visibility
            If String.IsNullOrEmpty(m_strVMIdentifier) Then
                'Create UI
                m_bCreated = False
                ' Settings without Copy_Params are treated as a creation by clone; their presence
                ' selects plain creation.
                m_bIsCreatebyClone = Not ObjectSettings.ContainsKey(VESettings.Copy_Params)

                ' A task id is stored only when it is non-empty; otherwise m_strTaskID keeps its
                ' previous value. m_strTaskID must not be Nothing, because its Length is read
                ' further down.
                If ObjectSettings.ContainsKey(VESettings.Tooling_TaskID) Then

                    If ObjectSettings.Item(VESettings.Tooling_TaskID).Length > 0 Then
                        m_strTaskID = ObjectSettings.Item(VESettings.Tooling_TaskID)
                    End If
                End If

                ' The old summary control is removed and disposed before a new one is built, so
                ' repeated loads do not pile up controls.
                Me.panControl.Controls.Clear()
                If Not m_ctlSummit Is Nothing Then
                    m_ctlSummit.Dispose()
                    m_ctlSummit = Nothing
                End If

                m_ctlSummit = New SummitControl
                With m_ctlSummit
                    .Dock = System.Windows.Forms.DockStyle.Fill
                    .Initialize(Me.MainResources)
                    If m_bIsCreatebyClone Then
                        ' The summary text comes from the wizard, using its clone or create
                        ' variant to match the mode chosen above.
                        .ShowSummitData(m_CreateWizard.GetCloneSummitStrings())
                    Else
                        .ShowSummitData(m_CreateWizard.GetCreateSummitStrings())
                    End If
                End With
                Me.panControl.Controls.Add(m_ctlSummit)
                Me.txtStatus.Text = MainResources.GetString("VMStatusUnknown")
                If m_strTaskID.Length = 0 Then

                    Me.picStatus.Image = Resources.ResourcesAccessor.StandardImages.GetStandardImage16(StandardImageTypes.VMStatusUnknown)
                Else
                    ' When a creation task is already known, the local lock flag is forced to
                    ' False. That disables assign, create, edit and copy-template while the create
                    ' worker tracks the task.
                    UIIsLocked = False
                    Me.RunWorkerCreate()
                End If

                ' The local flag, possibly overridden above, sets these commands' Enabled state;
                ' m_bLocked keeps the value passed in.
                Me.tsbAssign.Enabled = UIIsLocked
                Me.tsmAssign.Enabled = UIIsLocked
                Me.tsbCreateVMs.Enabled = UIIsLocked
                Me.tsmCreateVMs.Enabled = UIIsLocked
                Me.tsbEdit.Enabled = UIIsLocked
                Me.cmEdit.Enabled = UIIsLocked

                Me.tsbCopyTemplate.Enabled = UIIsLocked
                Me.tsmCopyTemplate.Enabled = UIIsLocked

                ' Direct creation needs a target environment: for clone a non-empty environment
                ' identifier, for create a non-zero EnvironmentID. When the flag is False, the
                ' create-directly items keep their previous Enabled state.
                If UIIsLocked = True Then
                    If m_bIsCreatebyClone Then
                        Me.tsbCreateDirectly.Enabled = Not String.IsNullOrEmpty(m_CreateWizard.Properties4Clone.Environment.Identifier)
                    Else
                        Me.tsbCreateDirectly.Enabled = Not (m_CreateWizard.Properties4Create.EnvironmentID = 0)
                    End If
                    Me.tsmCreateDirectly.Enabled = Me.tsbCreateDirectly.Enabled
                End If
            Else
                'Existing VM
                'Refresh UI
                m_bCreated = True

                ' In this branch the client UI is expected to exist already; it is docked,
                ' initialized with the connector type and added to the panel.
                With m_objClientUI
                    .Dock = System.Windows.Forms.DockStyle.Fill
                    .Initialize(MainResources, m_clsVEConnector.MyType)
                End With
                Me.panControl.Controls.Add(m_objClientUI)
                ' Refresh is enabled only for an existing VM; the create branch leaves it
                ' unchanged.
                Me.tsbRefresh.Enabled = True
                Me.tsmRefresh.Enabled = True

                'Set the vm disks etc.
                Me.RunWorker()
            End If
            IsLoaded = True
        End Sub

        ''' <summary>
        ''' Resolves the VM's environment and starts the shared worker that loads the existing VM's
        ''' data. Without a VM identifier there is nothing to load, so it returns at once.
        ''' </summary>
        Private Sub RunWorker()
            If String.IsNullOrEmpty(m_strVMIdentifier) Then
                Exit Sub
            End If

            Dim nCounter As Integer
            ' Reading Control.Handle creates the window handle if needed, so this loop normally
            ' does not iterate. If it does, nCounter runs 0 to 20 with a 500 ms sleep each time,
            ' so it gives up silently after 21 sleeps, about 10.5 seconds.
            While Me.Handle.ToInt32 = 0
                If nCounter > 20 Then
                    Exit Sub
                End If
                Threading.Thread.Sleep(500)
                nCounter += 1
            End While
            Dim m_myEnv As VirtualEnvironment

            Try
                ' The environment comes from EnvironmentList by the id in the settings. A missing
                ' key, an id that will not convert to Integer, or a lookup that fails raises
                ' VMNotFound and stops here.
                m_clsMyEnv = EnvironmentList(Convert.ToInt32(m_lstSettings.Item(VESettings.VirtualEnvironmentsId)))
            Catch ex As Exception
                RaiseEvent VMNotFound()
                Exit Sub
            End Try
            ' The worker is created only once. CompareExchange stores the new instance only if the
            ' field is still Nothing; if another thread stored one first, the local instance is
            ' disposed and the stored one is used.
            Dim m_bgwMyWorker1 As BackgroundWorker = m_bgwMyWorker
            If m_bgwMyWorker1 Is Nothing Then
                m_bgwMyWorker1 = New BackgroundWorker()
                m_bgwMyWorker1.WorkerReportsProgress = True
                ' Tell the user how the process went
                m_bgwMyWorker1.WorkerSupportsCancellation = True
                'Tell the user if the Job has been cancelled
                Dim tmpm_bgwMyWorker1 As BackgroundWorker = System.Threading.Interlocked.CompareExchange(m_bgwMyWorker, m_bgwMyWorker1, Nothing)
                If (tmpm_bgwMyWorker1 IsNot Nothing) Then
                    'another thread was faster, so there is no need to update
                    m_bgwMyWorker1.Dispose()
                    m_bgwMyWorker1 = tmpm_bgwMyWorker1
                End If
            End If
            m_myEnv = m_clsMyEnv
            ' When the environment has no user name, the host is asked to fill in the account
            ' before the worker starts.
            If m_myEnv.Username.Length = 0 Then
                GetVEAccount(m_myEnv)
            End If
            With m_bgwMyWorker1
                ' If a run is still in progress, no second run starts; the request is only
                ' recorded in m_bRestartWorker.
                If .IsBusy = True Then
                    m_bRestartWorker = True
                Else
                    AddHandler .DoWork, AddressOf m_bgwMyWorker_DoWork
                    AddHandler .ProgressChanged, AddressOf m_bgwMyWorker_ProgressChanged
                    AddHandler .RunWorkerCompleted, AddressOf m_bgwMyWorker_RunWorkerCompleted
                    ' The resolved environment is passed to DoWork as its argument.
                    .RunWorkerAsync(m_myEnv)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Same start-up pattern as RunWorker, but it uses the create worker, its handlers and
        ''' m_bRestartCreateWorker. There is no VM identifier check, because it is called from the
        ''' create branch of LoadDatas, where that identifier is empty.
        ''' </summary>
        Private Sub RunWorkerCreate()

            Dim nCounter As Integer
            ' Waits for the window handle the same way as RunWorker, giving up after about 10.5
            ' seconds.
            While Me.Handle.ToInt32 = 0
                If nCounter > 20 Then
                    Exit Sub
                End If
                Threading.Thread.Sleep(500)
                nCounter += 1
            End While
            Dim m_myEnv As VirtualEnvironment
            Try
                ' A failed environment lookup raises VMNotFound and stops the tracking attempt.
                m_clsMyEnv = EnvironmentList(Convert.ToInt32(m_lstSettings.Item(VESettings.VirtualEnvironmentsId)))
            Catch ex As Exception
                RaiseEvent VMNotFound()
                Exit Sub
            End Try
            ' Lazily creates the shared create worker; as in RunWorker, the instance that loses
            ' the CompareExchange is disposed.
            Dim m_bgwCreate1 As BackgroundWorker = m_bgwCreate
            If m_bgwCreate1 Is Nothing Then
                m_bgwCreate1 = New BackgroundWorker()
                m_bgwCreate1.WorkerReportsProgress = True
                ' Tell the user how the process went
                m_bgwCreate1.WorkerSupportsCancellation = True
                'Tell the user if the Job has been cancelled

                Dim tmpm_bgwCreate1 As BackgroundWorker = System.Threading.Interlocked.CompareExchange(m_bgwCreate, m_bgwCreate1, Nothing)
                If (tmpm_bgwCreate1 IsNot Nothing) Then
                    'another thread was faster, so there is no need to update
                    m_bgwCreate1.Dispose()
                    m_bgwCreate1 = tmpm_bgwCreate1
                End If
            End If
            m_myEnv = m_clsMyEnv
            If m_myEnv.Username.Length = 0 Then
                GetVEAccount(m_myEnv)
            End If
            With m_bgwCreate1
                ' A busy create worker only records a restart request.
                If .IsBusy = True Then
                    m_bRestartCreateWorker = True
                Else
                    AddHandler .DoWork, AddressOf m_bgwCreate_DoWork
                    AddHandler .ProgressChanged, AddressOf m_bgwCreate_ProgressChanged
                    AddHandler .RunWorkerCompleted, AddressOf m_bgwCreateTask_RunWorkerCompleted
                    .RunWorkerAsync(m_myEnv)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Sets the control's cursor; any exception from the assignment is ignored, so a failed
        ''' cursor change never reaches the caller.
        ''' </summary>
        Private Sub SetCursor(ByVal NewCursor As Cursor)
            Try
                Me.Cursor = NewCursor
            Catch ex As Exception

            End Try
        End Sub

#End Region


    End Class
End Namespace
