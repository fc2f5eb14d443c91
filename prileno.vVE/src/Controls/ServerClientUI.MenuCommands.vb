' These handlers serve the toolbar buttons and matching context-menu items of the server-client
' control that act on one virtual machine or template, or on assigning one to the current tree
' node. SetMenus works out which actions are enabled from whether a VM is assigned, the shared
' m_bLocked flag, whether the VM is a template, its power and tools status and its host type. It
' then copies those states onto the menu items. Most operation handlers show a wait cursor,
' disable the menus, delegate to m_clsExecute with the connector, environment, VM and tree node,
' log any exception, and in Finally call SetMenus and restore the cursor. Creation, assignment,
' edit and copy handlers go through the shared wizard m_CreateWizard, write results to the
' reporting and change-log accessors, and raise events for the hosting code.
Imports System.ComponentModel
Imports prileno.vVE.BL
Imports prileno.vVE.Dialogs.HelperClass
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Reporting
Imports prileno.vCCCommonLib.vSITInterfaces
Imports prileno.vCCCommonLib.vSITExceptions
Imports prileno.WinCommonLib.Helper
Imports prileno.WinCommonLib.Networking
Imports prileno.vVE.Dialogs.vSITInterface
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Modules
Imports prileno.vCCAPI.Resources

Namespace Controls
    Partial Class ServerClientUI
        Inherits System.Windows.Forms.UserControl

#Region "private methods"

        ''' <summary>
        ''' Aktivieren oder deaktivieren der Menüpunkte.
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub SetMenus()
            ' Any exception below is caught and discarded. Items already set keep their new state,
            ' and the rest keep whatever DisableMenus left them with.
            Try

                ' The argument is True exactly when a VM is assigned. The branches below then set
                ' chosen items to m_bLocked rather than plainly to True, so while m_bLocked is
                ' False none of them ends up enabled here.
                DisableMenus(Not (m_clsVM Is Nothing))

                ' With no VM assigned, only the assign and create actions are offered, each
                ' following m_bLocked.
                If m_clsVM Is Nothing Then ' AssignPanel
                    tsbAssign.Enabled = m_bLocked
                    tsbCreateDirectly.Enabled = m_bLocked
                    tsbCreateNewConfig.Enabled = m_bLocked
                    tsbCreateViaClone.Enabled = m_bLocked
                    tsbCreateVMs.Enabled = m_bLocked
                Else
                    With m_clsVM
                        tsbOperation.Enabled = m_bLocked
                        ' The protocol is the only action enabled regardless of m_bLocked. Its
                        ' handler passes m_bLocked on to ShowProtocol instead.
                        tsbProtokoll.Enabled = True
                        tsbClone.Enabled = m_bLocked
                        ' A template only gets convert-to-VM in this branch. The console,
                        ' clone-to-template and all power-dependent actions are reserved for
                        ' ordinary VMs.
                        If .IsTemplate Then
                            tsbConvertInVM.Enabled = m_bLocked
                        Else
                            tsbConsole.Enabled = m_bLocked
                            tsbCloneToTemplate.Enabled = m_bLocked
                            ' The power status picks the extra actions. 3 or 4 allow start and
                            ' migrate. 1 allows stop, reset, pause, delete and migrate. 6 allows
                            ' delete and repair. 2 allows delete, migrate, start and convert to
                            ' template. Any other value adds nothing beyond console and
                            ' clone-to-template.
                            Select Case .PowerStatus
                                Case 3, 4
                                    tsbStart.Enabled = m_bLocked
                                    tsbMigrate.Enabled = m_bLocked
                                Case 1
                                    tsbStop.Enabled = m_bLocked
                                    tsbReset.Enabled = m_bLocked
                                    tsbPause.Enabled = m_bLocked
                                    tsbDeleteVM.Enabled = m_bLocked
                                    tsbMigrate.Enabled = m_bLocked
                                    ' Guest shutdown and reboot are offered only when the tools
                                    ' status is OK or OLD, and only in the status 1 branch.
                                    Select Case .ToolsStatus
                                        Case VMToolsStatus.ToolsOLD, VMToolsStatus.ToolsOK
                                            tsbGuestShutdown.Enabled = m_bLocked
                                            tsbGuestReboot.Enabled = m_bLocked
                                    End Select
                                Case 6
                                    tsbDeleteVM.Enabled = m_bLocked
                                    tsbRepairVM.Enabled = m_bLocked
                                Case 2
                                    tsbDeleteVM.Enabled = m_bLocked
                                    tsbMigrate.Enabled = m_bLocked
                                    tsbStart.Enabled = m_bLocked
                                    tsbConvertInTemplate.Enabled = m_bLocked
                            End Select

                            ' On a standalone server host, delete is enabled whatever the power
                            ' status. VMHost is checked for Nothing first because the host
                            ' reference may be absent.
                            If Not m_clsVM.VMHost Is Nothing AndAlso m_clsVM.VMHost.HostType = VEStructureTypes.VMStandaloneServer Then
                                tsbDeleteVM.Enabled = m_bLocked
                            End If
                        End If
                    End With

                    ' Remove assignment applies to every assigned item, template or VM.
                    tsbRemoveAssign.Enabled = m_bLocked
                End If

                ' From here each menu item mirrors its toolbar button, so both entry points agree.
                ' For example, with a VM in status 2 and m_bLocked True, tsbStart becomes enabled
                ' and so does tsmStart.
                tsmAssign.Enabled = tsbAssign.Enabled
                tsmCreateDirectly.Enabled = tsbCreateDirectly.Enabled
                tsmCreateNewConfig.Enabled = tsbCreateNewConfig.Enabled
                tsmCreateVMs.Enabled = tsbCreateVMs.Enabled
                ' The create-via-clone context entry is named cm rather than tsm, but it mirrors
                ' its button the same way.
                cmCreateViaClone.Enabled = tsbCreateViaClone.Enabled
                tsmRemoveAssign.Enabled = tsbRemoveAssign.Enabled
                tsmProtokoll.Enabled = tsbProtokoll.Enabled
                tsmConsole.Enabled = tsbConsole.Enabled
                tsmClone.Enabled = tsbClone.Enabled
                tsmCloneToTemplate.Enabled = tsbCloneToTemplate.Enabled
                tsmMigrate.Enabled = tsbMigrate.Enabled
                ' Both separators follow the migrate button's visibility, not its enabled state,
                ' so they do not change with power status.
                tssSette.Visible = tsbMigrate.Visible
                tssSeven.Visible = tsbMigrate.Visible
                tsmRefresh.Enabled = tsbRefresh.Enabled
                tsmStart.Enabled = tsbStart.Enabled
                tsmStop.Enabled = tsbStop.Enabled
                tsmReset.Enabled = tsbReset.Enabled
                tsmPause.Enabled = tsbPause.Enabled
                ' Unlike the other menu items, guest reboot and shutdown also require tsbOperation
                ' to be enabled. Both conditions must hold for the menu entry to be usable.
                tsmGuestReboot.Enabled = (tsbOperation.Enabled And tsbGuestReboot.Enabled)
                tsmGuestShutdown.Enabled = (tsbOperation.Enabled And tsbGuestShutdown.Enabled)
                tsmConvertInTemplate.Enabled = tsbConvertInTemplate.Enabled
                tsmConvertInVM.Enabled = tsbConvertInVM.Enabled
                tsmDeleteVM.Enabled = tsbDeleteVM.Enabled
                tsmRepairVM.Enabled = tsbRepairVM.Enabled

            Catch ex As Exception

            End Try
        End Sub

#End Region

#Region "public methods"

        ''' <summary>
        ''' Assign a VM.
        ''' </summary>
        Private Sub tsbAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAssign.Click, tsmAssign.Click

            Try
                ' The dialog is disposed when the Using block ends. The FillEnvironment handler is
                ' attached for its lifetime and detached before disposal.
                Using diaAssign As New prileno.vVE.Dialogs.Assignments()
                    AddHandler diaAssign.FillEnvironment, AddressOf FireFillEvent
                    With diaAssign
                        ' The dialog is initialised with the control's connector before data is
                        ' loaded into it.
                        .Initialize(m_clsVEConnector)
                        ' Anzeigen der virtuellen Maschine, falls mehr als 1 Maschine zugewiesen ist
                        ' Hier wird angezeigt welche Maschinen zur Auswahl stehen. 
                        Dim m_item As New VirtualMachine(m_clsTreenodeItem.Text)

                        ' The dialog gets the environment list plus a placeholder VM carrying only
                        ' the tree node text as its name. The dialog uses this as the starting
                        ' selection when several machines are candidates.
                        .LoadData(EnvironmentList, m_item)

                        'Container select the Environment and SubContainer selected Virtuelle Maschine
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                            ' Only the first assigned item is used. An empty result throws here
                            ' and is reported through the Catch below.
                            m_item = .GetAssignedItems()(0)

                            ' Network adapters saved in the creation wizard are used only to fill
                            ' gaps in the chosen VM's adapters.
                            Dim nicSaved As SortedList(Of Integer, NetworkAdapter) = m_CreateWizard.GetSavedNetworkAdapter()
                            Dim nicVM As NetworkAdapter

                            ' The merge is skipped entirely when the item, its adapter list or the
                            ' saved list is Nothing.
                            If Not (m_item Is Nothing OrElse m_item.NetworkAdapter Is Nothing OrElse nicSaved Is Nothing) Then
                                For ip_count As Integer = 0 To m_item.NetworkAdapter.Count - 1
                                    ' Indexing through Keys(i) walks each SortedList in key order,
                                    ' so every adapter is compared with every saved adapter.
                                    nicVM = m_item.NetworkAdapter(m_item.NetworkAdapter.Keys(ip_count))
                                    ' Apply additional naming into assigned NetworkAdapter
                                    ' This block works only in case if NetworkAdapter with same IP already exists
                                    For iSave As Integer = 0 To nicSaved.Count - 1
                                        Dim nicSavedEntry As NetworkAdapter = nicSaved(nicSaved.Keys(iSave))
                                        ' Adapters are matched on the IPv4 address alone. For a
                                        ' match, each of the v4 and v6 subnet mask and gateway and
                                        ' the description is copied only if the VM's value is
                                        ' empty and the saved one is not. So a VM adapter with an
                                        ' empty v4 gateway takes the saved gateway, while a
                                        ' non-empty VM value is never overwritten.
                                        If nicVM.IP_v4 = nicSavedEntry.IP_v4 Then
                                            If String.IsNullOrEmpty(nicVM.Subnetmask_v4) AndAlso Not String.IsNullOrEmpty(nicSavedEntry.Subnetmask_v4) Then nicVM.Subnetmask_v4 = nicSavedEntry.Subnetmask_v4
                                            If String.IsNullOrEmpty(nicVM.Gateway_v4) AndAlso Not String.IsNullOrEmpty(nicSavedEntry.Gateway_v4) Then nicVM.Gateway_v4 = nicSavedEntry.Gateway_v4
                                            If String.IsNullOrEmpty(nicVM.Subnetmask_v6) AndAlso Not String.IsNullOrEmpty(nicSavedEntry.Subnetmask_v6) Then nicVM.Subnetmask_v6 = nicSavedEntry.Subnetmask_v6
                                            If String.IsNullOrEmpty(nicVM.Gateway_v6) AndAlso Not String.IsNullOrEmpty(nicSavedEntry.Gateway_v6) Then nicVM.Gateway_v6 = nicSavedEntry.Gateway_v6
                                            If String.IsNullOrEmpty(nicVM.Description) AndAlso Not String.IsNullOrEmpty(nicSavedEntry.Description) Then nicVM.Description = nicSavedEntry.Description
                                        End If
                                    Next
                                Next
                            End If

                            ' The event is raised whether or not any adapter data was merged. The
                            ' change-log text joins node text, VM name and server address with
                            ' "|", so VMVirtualEnvironment must be set on the returned item.
                            RaiseEvent CloneTaskFinish(m_item)
                            ChangeLogAccessor.ChangeLog.InsertChangeLog(m_clsTreenodeItem.Id, TopicTypes.VM, GetModuleType, ChangeLogActions.Insert, "VMAssigned", m_clsTreenodeItem.Text & "|" & m_item.Name & "|" & m_item.VMVirtualEnvironment.ServerAddress)
                        End If

                    End With
                    ' The handler is removed only on the normal path. If an exception occurs
                    ' first, the dialog is still disposed by Using.
                    RemoveHandler diaAssign.FillEnvironment, AddressOf FireFillEvent
                End Using

            Catch ex As Exception
                ' Dialog failures, merge failures and change-log failures are all reported under
                ' the same assign-VM message.
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorAssignVM"), True)
            Finally
            End Try
        End Sub

        ''' <summary>
        ''' Clone the assigned VM or Template
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmClone.Click, tsbClone.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                ' Menus stay disabled for the whole synchronous call. SetMenus in Finally
                ' recomputes them even when the operation throws.
                DisableMenus(True)
                If Not Me.ParentForm Is Nothing Then
                    ' The wizard is owned by the parent form only when the control is hosted in
                    ' one.
                    m_CreateWizard.Owner = Me.ParentForm
                End If
                ' The VM's identifier and name are read here. The buttons are enabled by SetMenus
                ' only when m_clsVM is assigned.
                m_clsExecute.Clone(m_clsVEConnector, m_clsMyEnv, m_CreateWizard, m_clsTreenodeItem, m_clsVM.Identifier, m_clsVM.Name)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorCloneVMOrTemplate"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Clone to Template or to another Template
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbCloneToTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCloneToTemplate.Click, tsbCloneToTemplate.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' The whole VM object is passed here, not just its identifier and name as in
                ' Clone.
                m_clsExecute.CloneToTemplate(m_clsVEConnector, m_clsMyEnv, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorCloneVMToTemplate"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Convert assigned VM in Template
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbConvertInTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmConvertInTemplate.Click, tsbConvertInTemplate.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' No environment is passed for this conversion, unlike clone-to-template and
                ' convert-to-VM.
                m_clsExecute.ConvertToTemplate(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorConvertInTemplate"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Convert assigned Template in VM
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbConvertInVM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmConvertInVM.Click, tsbConvertInVM.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' When ConvertToVM returns False, RunWorker is started, the same step the refresh
                ' handler uses to reload the VM.
                If Not m_clsExecute.ConvertToVM(m_clsVEConnector, m_clsMyEnv, m_clsVM, m_clsTreenodeItem) Then
                    RunWorker()
                End If
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorConvertInVM"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Öffnen der Konsole.
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbConsole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbConsole.Click, tsmConsole.Click
            ' The console opens only for an assigned VM with a non-empty identifier. Both entry
            ' points are disabled while OpenConsole handlers run and are re-enabled in Finally
            ' even if a handler throws.
            If Not m_clsVM Is Nothing AndAlso Not String.IsNullOrEmpty(m_clsVM.Identifier) Then
                Try
                    tsbConsole.Enabled = False
                    tsmConsole.Enabled = False
                    RaiseEvent OpenConsole(m_clsVEConnector, m_clsMyEnv, m_clsVM.Identifier)
                Finally
                    tsbConsole.Enabled = True
                    tsmConsole.Enabled = True
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Create a VM directly
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbCreateDirectly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCreateDirectly.Click, tsbCreateDirectly.Click
            ' Check whether user really wants to clone VM\Template to VM\Template
            If Not VEHelperClass.ReallyExecuteFunction(tsmCreateDirectly.Text) Then Exit Sub
            ' CreateDirectly runs only after the user confirms. The reporting below then names the
            ' task after the VM item stored in the wizard's clone properties.
            CreateDirectly()
            ' Refresh machine tasks
            Try
                ' The same reporting sequence appears in all three create handlers. It updates the
                ' history for the node text, inserts a preview command and updates it with the
                ' same fixed numbers, then deletes and re-inserts the node's alert.
                ReportingAccessor.Report.UpdateHistoryValue(m_clsTreenodeItem.Text)
                ReportingAccessor.Report.InsertPreviewCommand(m_clsTreenodeItem.Id, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, 16000, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, Date.Now.ToUniversalTime())
                ReportingAccessor.Report.UpdateCommand(m_clsTreenodeItem.Text, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name, 1, 16000, 0, "", Date.Now.ToUniversalTime(), 1, 5)
                ReportingAccessor.Report.DeleteAlert(m_clsTreenodeItem.Id)
                ReportingAccessor.Report.InsertAlert(m_clsTreenodeItem.Id)
                ' CloningStarted is raised only if every reporting call before it succeeds,
                ' because they share one Try whose exceptions are discarded.
                RaiseEvent CloningStarted(m_clsTreenodeItem.Id, m_CreateWizard.Properties4Clone.VirtualMachineItem.Name)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Create a VM\Template on scrach
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbCreateNewConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmCreateNewConfig.Click, tsbCreateNewConfig.Click
            Try
                With m_CreateWizard

                    If Not Me.ParentForm Is Nothing Then
                        .Owner = Me.ParentForm
                    End If

                    ' CurrentEnvironment is cleared before Start, so the wizard does not begin
                    ' with an environment left from an earlier run.
                    .CurrentEnvironment = Nothing
                    .Start(m_clsVEConnector)

                    ' The False argument selects the direct creation mode. Nothing happens unless
                    ' the wizard returns True.
                    If .GetProperties4Create(False) Then 'Add new VM DirectMode

                        ' The control's own environment is replaced by the one the user picked in
                        ' the wizard, so later actions in this control use it.
                        m_clsMyEnv = EnvironmentList(.Properties4Create.EnvironmentID)

                        ' An environment without a username is passed to FillEnvironmentClass
                        ' handlers to complete it before connecting.
                        If m_clsMyEnv.Username.Length = 0 Then

                            RaiseEvent FillEnvironmentClass(m_clsMyEnv)

                        End If

                        Me.Cursor = Cursors.WaitCursor

                        ' If the connection fails the handler returns quietly. Finally still
                        ' restores the cursor.
                        If Not m_clsVEConnector.ConnectEnvironment(m_clsMyEnv) Then
                            Exit Sub
                        End If

                        ' The wizard gets the connected environment only after a successful
                        ' connect.
                        .CurrentEnvironment = m_clsMyEnv

                        .SaveAsTemplate()

                        ' An empty VM name falls back to the tree node text, so InsertJobs and
                        ' CreateVM use the same name.
                        If String.IsNullOrEmpty(.Properties4Create.VMName) Then
                            .Properties4Create.VMName = m_clsTreenodeItem.Text
                        End If

                        .InsertJobs(.Properties4Create.VMName)

                        m_clsVEConnector.CreateVM(.Properties4Create)

                        ReportingAccessor.Report.UpdateHistoryValue(m_clsTreenodeItem.Text)
                        ' Unlike the clone paths, the reporting here uses the fixed text "NEW VM
                        ' CREATED" instead of a VM name.
                        ReportingAccessor.Report.InsertPreviewCommand(m_clsTreenodeItem.Id, "NEW VM CREATED", 16000, "NEW VM CREATED", Date.Now.ToUniversalTime())
                        ReportingAccessor.Report.UpdateCommand(m_clsTreenodeItem.Text, "NEW VM CREATED", 1, 16000, 0, "", Date.Now.ToUniversalTime(), 1, 5)
                        ReportingAccessor.Report.DeleteAlert(m_clsTreenodeItem.Id)
                        ReportingAccessor.Report.InsertAlert(m_clsTreenodeItem.Id)
                    End If
                End With
            Catch ex As Exception

                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorCreateVM"), True)

            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' VM\Template based on existing one
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbCreateViaClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbCreateViaClone.Click
            Try
                Dim retValue As CloneCreateResults
                With m_CreateWizard

                    If Not Me.ParentForm Is Nothing Then
                        .Owner = Me.ParentForm
                    End If

                    .CurrentEnvironment = Nothing

                    .Start(m_clsVEConnector)

                    ' The result of CreateByClone(False) selects the follow-up. Results not listed
                    ' in the Select Case are ignored without a message.
                    retValue = .CreateByClone(False)
                    Select Case retValue

                        Case CloneCreateResults.WorkStarted

                            ' On success the control adopts the wizard's environment. It also
                            ' creates a VM object named after the clone target if none is assigned
                            ' yet.
                            m_clsMyEnv = .CurrentEnvironment

                            If m_clsVM Is Nothing Then
                                m_clsVM = New VirtualMachine(.Properties4Clone.VMName)
                            End If

                            ' Each settings key is added with an empty value first, so the indexer
                            ' assignment that follows always finds the key.
                            If Not m_lstSettings.ContainsKey(VESettings.VMEnvironmentId) Then
                                m_lstSettings.Add(VESettings.VMEnvironmentId, String.Empty)
                            End If
                            ' The environment's database index is stored as a plain decimal
                            ' string.
                            m_lstSettings(VESettings.VMEnvironmentId) = .CurrentEnvironment.DBIndex.ToString("d")

                            If Not m_lstSettings.ContainsKey(VESettings.TaskId) Then
                                m_lstSettings.Add(VESettings.TaskId, String.Empty)
                            End If
                            m_lstSettings(VESettings.TaskId) = .TaskIdentifier

                            ' The same task identifier is kept in the settings, in m_strTaskID and
                            ' on the VM, so later status polling can find the running task.
                            m_strTaskID = .TaskIdentifier

                            m_clsVM.TaskIdentifier = .TaskIdentifier

                            ' The VM takes the tree node's Id as its database index and the
                            ' wizard's environment as its own.
                            m_clsVM.DBIndex = m_clsTreenodeItem.Id
                            m_clsVM.VMVirtualEnvironment = .CurrentEnvironment

                            ReportingAccessor.Report.UpdateHistoryValue(m_clsTreenodeItem.Text)
                            ReportingAccessor.Report.InsertPreviewCommand(m_clsTreenodeItem.Id, .Properties4Clone.VirtualMachineItem.DisplayName, 16000, .Properties4Clone.VirtualMachineItem.DisplayName, Date.Now.ToUniversalTime())
                            ReportingAccessor.Report.UpdateCommand(m_clsTreenodeItem.Text, .Properties4Clone.VirtualMachineItem.DisplayName, 1, 16000, 0, "", Date.Now.ToUniversalTime(), 1, 5)
                            ReportingAccessor.Report.DeleteAlert(m_clsTreenodeItem.Id)
                            ReportingAccessor.Report.InsertAlert(m_clsTreenodeItem.Id)

                            ' Handlers are told about the started creation before RunWorkerCreate
                            ' begins tracking it.
                            RaiseEvent VMOnCreate(m_clsMyEnv, .TaskIdentifier)

                            RunWorkerCreate()


                        Case CloneCreateResults.LiveMigrationDisabled, CloneCreateResults.NotReadyToConnect, CloneCreateResults.NotReadyToCreate, CloneCreateResults.VMExists, CloneCreateResults.SnapshotAlreadyExists
                            ' The message text is looked up using the enum member's name as the
                            ' resource key. For example, VMExists shows the resource named
                            ' "VMExists".
                            MessageBox.Show(MainResources.GetString(retValue.ToString()), [Resources].ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Error), MessageBoxButtons.OK, MessageBoxIcon.Error)


                    End Select


                End With
            Catch ex As Exception

                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorCreateVM"), True)

            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Delete the assigned VM
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbDeleteVM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeleteVM.Click, tsmDeleteVM.Click
            ' make a security request: is user sure to delete a(n) [template or machine] on [manager]-[server]?
            If MessageBox.Show(String.Format(MainResources.GetString("QuestionDeleteVM"), m_clsVM.Name, m_clsVEConnector.MyType.ToString, m_clsVM.VMHost.Name), MainResources.GetString("TitleDeleteMessageBox"), MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.No Then Exit Sub
            ' Only a No answer cancels the deletion. When DeleteVM returns False nothing is logged
            ' and no event is raised.
            If m_clsVEConnector.DeleteVM(m_clsVM) Then
                ChangeLogAccessor.ChangeLog.InsertChangeLog(m_clsTreenodeItem.Id, TopicTypes.VM, GetModuleType, ChangeLogActions.Delete, "VMDeleted", m_clsVM.Name & "|" & m_clsVM.VMVirtualEnvironment.ServerAddress)
                ' VMNotFound is also raised after removing an assignment, so the host treats a
                ' deleted VM like an unassigned one.
                RaiseEvent VMNotFound()
            End If
        End Sub

        ''' <summary>
        ''' Edit the configured parameter of the assigned VM or Template
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbEdit.Click, cmEdit.Click
            Dim clsWizzard As prileno.vVE.Dialogs.CreateVMWizard = m_CreateWizard
            Dim clsProperties As PropertiesToCommit
            ' Nothing happens when no wizard exists. The wizard's owner and environment are reset
            ' before editing.
            If clsWizzard Is Nothing Then Exit Sub

            If Not Me.ParentForm Is Nothing Then
                clsWizzard.Owner = Me.ParentForm
            End If

            clsWizzard.CurrentEnvironment = Nothing

            ' Clone edits work on a copy. If the user cancels, the saved original is put back so
            ' Properties4Clone stays unchanged. Create edits work on the live properties with no
            ' restore.
            If m_bIsCreatebyClone Then
                clsProperties = clsWizzard.Properties4Clone
                If clsWizzard.EditCloneObject(clsProperties.Copy()) Then
                    m_ctlSummit.ShowSummitData(clsWizzard.GetCloneSummitStrings)
                    ' m_bChanged marks that the summary shown in m_ctlSummit differs from what was
                    ' last stored.
                    m_bChanged = True
                Else
                    clsWizzard.Properties4Clone = clsProperties
                End If
            Else
                If clsWizzard.EditCreateObject(clsWizzard.Properties4Create) Then
                    m_ctlSummit.ShowSummitData(clsWizzard.GetCreateSummitStrings)
                    m_bChanged = True
                End If
            End If
            ' Wizard pages are disposed after either path, whether the edit was accepted or not.
            clsWizzard.DisposeWizardPages()
        End Sub

        ''' <summary>
        ''' Use the assigned Template to copy it in a new Template or clone it to a new VM.
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbCopyTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbCopyTemplate.Click, tsmCopyTemplate.Click
            Dim clsWizzard As prileno.vVE.Dialogs.CreateVMWizard = m_CreateWizard
            If clsWizzard Is Nothing Then Exit Sub

            If Not Me.ParentForm Is Nothing Then
                clsWizzard.Owner = Me.ParentForm
            End If

            clsWizzard.CurrentEnvironment = Nothing

            ' After a successful copy, IsCreateTemplate decides the mode. It sets
            ' m_bIsCreatebyClone, which in turn chooses the create or clone path in tsbEdit_Click.
            If clsWizzard.CopyTemplateObject() Then
                If clsWizzard.IsCreateTemplate Then
                    m_ctlSummit.ShowSummitData(clsWizzard.GetCreateSummitStrings)
                    m_bIsCreatebyClone = False
                Else
                    m_ctlSummit.ShowSummitData(clsWizzard.GetCloneSummitStrings)
                    m_bIsCreatebyClone = True
                End If
                m_bChanged = True
            End If
            clsWizzard.DisposeWizardPages()
        End Sub

        Private Sub tsbGuestReboot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmGuestReboot.Click, tsbGuestReboot.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' Same wait-cursor and disabled-menu pattern as the other operations. SetMenus
                ' re-evaluates guest actions from the current tools status afterwards.
                m_clsExecute.GuestReboot(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorRebootGuest"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Execute a shutdown of guest OS of the assigned VM.
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbGuestShutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmGuestShutdown.Click, tsbGuestShutdown.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' Guest shutdown is enabled only for status 1 with tools OK or OLD.
                m_clsExecute.GuestShutdown(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorShutdownGuest"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Migrate the VM, to reduce network traffic on VE-Hosts without changing VE-Host for a VM or Template
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbMigrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmMigrate.Click, tsbMigrate.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)

                ' Migration passes the control's environment as well, unlike pause and the guest
                ' operations.
                m_clsExecute.MigrateVM(m_clsVEConnector, m_clsMyEnv, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorMigrateVM"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Pause the assigned VM and start again.
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbPause_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPause.Click, tsmPause.Click
            Try
                Me.Cursor = Cursors.WaitCursor
                DisableMenus(True)
                ' Pause is offered by SetMenus only when the power status is 1.
                m_clsExecute.PauseVM(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorPauseVM"), True)
            Finally
                SetMenus()
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Show the protocol of the assigned VM
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbProtokoll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbProtokoll.Click, tsmProtokoll.Click
            If m_clsVM Is Nothing Then Exit Sub
            ' Nothing happens without an assigned VM. m_bLocked is handed on to ShowProtocol.
            m_clsExecute.ShowProtocol(m_clsVEConnector, m_clsMyEnv, m_clsVM, m_bLocked)
        End Sub

        ''' <summary>
        ''' Refreshing the information
        ''' </summary>
        ''' <remarks>Done</remarks>
        Private Sub tsbRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRefresh.Click, tsmRefresh.Click
            Try
                ' Refresh needs an assigned VM. The actual reload is done by RunWorker.
                If m_clsVM Is Nothing Then : Exit Sub
                End If
                RunWorker()
            Catch ex As Exception
                vCCException.LogError(vCCExceptionType.Information, ex, GetExceptionSource, MainResources.GetString("ErrorRefreshVM"), True)
            End Try
        End Sub

        ''' <summary>
        ''' Remove the assignment.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub tsbRemoveAssignment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRemoveAssign.Click, tsmRemoveAssign.Click
            If MessageBox.Show(MainResources.GetString("QuestionRemoveAssignment"), tsmRemoveAssign.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The logged name defaults to the tree node text and is replaced by the VM name
                ' when a VM is assigned.
                Dim sVMName As String = m_clsTreenodeItem.Text
                If Not m_clsVM Is Nothing Then
                    sVMName = m_clsVM.Name
                End If
                ' The change-log entry is written before VMNotFound is raised, so the record
                ' exists before the host reacts to the removal.
                ChangeLogAccessor.ChangeLog.InsertChangeLog(m_clsTreenodeItem.Id, TopicTypes.VM, GetModuleType, ChangeLogActions.Remove, "VMRemoveAssignment", sVMName)
                RaiseEvent VMNotFound()
            End If
        End Sub

#End Region

    End Class
End Namespace
