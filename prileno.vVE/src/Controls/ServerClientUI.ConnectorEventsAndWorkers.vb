' Lets the user run machine actions from toolbar and menu items, react to connector callbacks
' about a create task, power refresh or task error, and drive two BackgroundWorkers: one connects
' and loads the machine named by m_strVMIdentifier, the other polls a create task once per second
' until it and any follow-up tasks end. The handlers share m_clsVM, m_strTaskID, m_bWait and the
' two restart flags, so one callback's writes steer the next worker run. The create callback must
' set m_strTaskID before it calls RunWorkerCreate, because that worker polls exactly that
' identifier. Both completion handlers detach all three worker handlers, so each new run needs
' them attached again.
#Region "Imports"

Imports System
Imports System.ComponentModel
Imports System.Threading
Imports System.Management.Automation

Imports prileno.vCCAPI
Imports prileno.vCCAPI.Helper
Imports prileno.vCCAPI.Resources
Imports prileno.vCCAPI.Resources.ResourcesAccessor
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Enums
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Providers
Imports prileno.WinCommonLib

Imports prileno.vDeployCommonLib
Imports prileno.vDeployCommonLib.Enums
Imports prileno.vDeployCommonLib.ViewModels

Imports prileno.vSIT.vVEDataAccess
Imports prileno.vVECommonLib
Imports prileno.vVELogic

Imports MainResources = prileno.vVELogic.My.Resources.Resources
Imports prileno.WinCommonLib.Networking
Imports prileno.vVECommonLib.Datas
#End Region

Namespace Controls
Partial Public Class ServerClientUI
    Inherits System.Windows.Forms.UserControl

#Region "Layout"

#End Region

#Region "Events"

#Region "Button and Menu Events"

    ''' <summary>
    ''' Each toolbar button and its matching menu item share one handler. The wait cursor and
    ''' DisableMenus(True) come first, so no second operation can start while the synchronous
    ''' m_clsExecute call runs. The Finally block rebuilds menu state through SetMenus and restores
    ''' the cursor whether the call succeeds or throws.
    ''' </summary>
    Private Sub tsbReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReset.Click, tsmReset.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            DisableMenus(True)
            m_clsExecute.ResetVM(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
        Catch ex As Exception
            ' A failure is logged with the reset-specific resource message instead of escaping
            ' into the WinForms event loop.
            vCCException.LogError(vCCExceptionType.SimpleException, ex, GetExceptionSource, MainResources.GetString("ErrorResetVM"), True)
        Finally
            SetMenus()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Same guard pattern as reset. Only the m_clsExecute call and the resource key differ.
    ''' </summary>
    Private Sub tsbStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbStart.Click, tsmStart.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            DisableMenus(True)
            m_clsExecute.StartVM(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
        Catch ex As Exception
            vCCException.LogError(vCCExceptionType.SimpleException, ex, GetExceptionSource, MainResources.GetString("ErrorStartVM"), True)
        Finally
            SetMenus()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same guard pattern as reset, here for stopping the machine.
    ''' </summary>
    Private Sub tsbStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbStop.Click, tsmStop.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            DisableMenus(True)
            m_clsExecute.StopVM(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
        Catch ex As Exception
            vCCException.LogError(vCCExceptionType.SimpleException, ex, GetExceptionSource, MainResources.GetString("ErrorStopVM"), True)
        Finally
            SetMenus()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same guard pattern as reset, here for the repair action.
    ''' </summary>
    Private Sub tsbRepairVM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRepairVM.Click, tsmRepairVM.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            DisableMenus(True)
            m_clsExecute.RepairVM(m_clsVEConnector, m_clsVM, m_clsTreenodeItem)
        Catch ex As Exception
            vCCException.LogError(vCCExceptionType.SimpleException, ex, GetExceptionSource, MainResources.GetString("ErrorRepairVM"), True)
        Finally
            SetMenus()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Permissions are checked again each time a menu opens, so enabled items match the current
    ''' state rather than the state at load time.
    ''' </summary>
    Private Sub cmsServerClient_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmsServerClient.Opened
        SetPermissions()
    End Sub
    Private Sub tsmCreateVMs_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmCreateVMs.DropDownOpened
        SetPermissions()
    End Sub

    Private Sub tsbOperation_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbOperation.DropDownOpened
        SetPermissions()
    End Sub
 
#End Region

#Region "Connector Events"

    ''' <summary>
    ''' Called when the connector hands out the identifier of a new create task. It keeps that
    ''' identifier, builds a VirtualMachine by name if none is loaded, and writes the environment
    ''' index and root task identifier into m_lstSettings. It then gives the machine to
    ''' m_CreateWizard.ExecuteJobs, announces VMOnCreate, and starts the create worker that polls
    ''' the task.
    ''' </summary>
    Private Sub m_clsVEConnector_CreateVMTaskIdentifier(ByVal VirtualMachineName As String, ByVal TaskIdentifier As String)

        m_strTaskID = TaskIdentifier
        If m_clsVM Is Nothing Then
            m_clsVM = New VirtualMachine(VirtualMachineName)
        End If
        ' Each settings key is added first when missing, so the indexer assignment below always
        ' targets an existing entry.
        If Not m_lstSettings.ContainsKey(VESettings.VESetting_VirtualEnvironmentID) Then
            m_lstSettings.Add(VESettings.VESetting_VirtualEnvironmentID, String.Empty)
        End If
        m_lstSettings(VESettings.VESetting_VirtualEnvironmentID) = m_clsMyEnv.DBIndex.ToString("d")

        If Not m_lstSettings.ContainsKey(VESettings.VESetting_RootTaskIdentifier) Then
            m_lstSettings.Add(VESettings.VESetting_RootTaskIdentifier, String.Empty)
        End If
        m_lstSettings(VESettings.VESetting_RootTaskIdentifier) = TaskIdentifier

        m_strTaskID = TaskIdentifier
        m_clsVM.TaskIdentifier = TaskIdentifier
        m_clsVM.DBIndex = m_clsTreenodeItem.Id
        m_clsVM.VMVirtualEnvironment = m_clsMyEnv
        m_CreateWizard.ExecuteJobs(m_clsVM)
        RaiseEvent VMOnCreate(m_clsMyEnv, TaskIdentifier)

        ' m_bWait is cleared before the worker starts, because from here on the create worker's
        ' polling reports the task's progress.
        m_bWait = False
        RunWorkerCreate()

    End Sub

    ''' <summary>
    ''' Connector callback after a power-status refresh. It acts only when the refreshed object has
    ''' the same Identifier and the same environment ServerAddress as the loaded machine. In that
    ''' case the incoming object replaces m_clsVM, the client view reloads, and SetMenus runs on the
    ''' control's thread through Invoke.
    ''' </summary>
    Private Sub m_clsVEConnector_RefreshChildProperties_RefreshVMPowerStatus(ByVal VMObject As VirtualMachine)
        Try
            ' With no machine loaded there is nothing to match, so the refresh is ignored.
            If m_clsVM Is Nothing Then Exit Sub

            If m_clsVM.Identifier = VMObject.Identifier AndAlso m_clsVM.VMVirtualEnvironment.ServerAddress = VMObject.VMVirtualEnvironment.ServerAddress Then
                m_clsVM = VMObject
                m_objClientUI.LoadDatas(VMObject)
                Dim dlgSetMenus As New SetMenusDelegate(AddressOf SetMenus)
                Invoke(dlgSetMenus)
                m_bWait = False
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Filters task errors before reporting them. An error is handled when it names the loaded
    ''' machine (same server address and Identifier), or when its taskIdentifier equals m_strTaskID,
    ''' compared case-insensitively. For example, with m_strTaskID "T-1", a taskIdentifier of "t-1"
    ''' is handled, while an empty taskIdentifier for another machine is ignored.
    ''' </summary>
    Private Sub m_clsVEConnector_TaskErrorOccurred(ByVal ErrorTitle As String, ByVal ErrorMessage As String, ByVal Identifier As String, ByVal taskIdentifier As String, ByVal environmentIdentifier As String)

        ' The empty Then branch is intentional: a match on the loaded machine falls through to the
        ' handling below.
        If Not m_clsVM Is Nothing _
                AndAlso m_clsVM.VMVirtualEnvironment.ServerAddress = environmentIdentifier _
                AndAlso m_clsVM.Identifier = Identifier Then

        ElseIf String.IsNullOrEmpty(taskIdentifier) OrElse Not (String.Equals(taskIdentifier, m_strTaskID, StringComparison.InvariantCultureIgnoreCase)) Then
            Exit Sub
        End If

        ' The task is dropped only when one is pending. EnableAssignCreate is invoked on the
        ' control's thread to give back the assign and create controls.
        If m_strTaskID.Length > 0 Then
            m_strTaskID = String.Empty
            Dim dlgSetMenus As New SetAssignCreate(AddressOf EnableAssignCreate)
            Invoke(dlgSetMenus)
        End If
        m_bWait = False

        ' Without a title from the connector, the standard error title is used.
        If String.IsNullOrEmpty(ErrorTitle) Then
            ErrorTitle = StandardStrings.GetString(StandardStringTypes.ErrorTitle)
        End If

        vCCException.LogError(vCCExceptionType.SimpleException, GetExceptionSource, ErrorTitle, ErrorMessage, True)

    End Sub
#End Region

#Region "BackgroundWorkerGetVM"

    ''' <summary>
    ''' Runs on the worker thread. It connects to the environment passed as the argument, then
    ''' fetches the machine by m_strVMIdentifier and returns it as the result, or Nothing when it is
    ''' missing. Progress is sent as ProgressValues codes in the percentage field. Cancellation is
    ''' checked after connecting and again after the fetch, so a slow call still ends in the
    ''' cancelled state.
    ''' </summary>
    Private Sub m_bgwMyWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)


        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim MyVE As VirtualEnvironment = CType(e.Argument, VirtualEnvironment)
        ' A worker thread does not take the UI thread's culture by default. Without this line,
        ' resource strings read here would use the default culture.
        If m_UICulture IsNot Nothing Then
            Threading.Thread.CurrentThread.CurrentUICulture = m_UICulture
        End If

        ' The restart flag is reset as the run begins, so only a restart requested while this run
        ' is active makes the completion handler start a new one. m_clsVM is cleared so that no
        ' stale machine stays visible while loading.
        m_bRestartWorker = False
        m_clsVM = Nothing

        Dim objVM As VirtualMachine = Nothing

        worker.ReportProgress(ProgressValues.StartProcess)
        ' A failed connection is reported as a cancellation. The completion handler then takes the
        ' cancelled branch and logs no error.
        If Not m_clsVEConnector.ConnectEnvironment(MyVE) Then
            e.Cancel = True
            worker.ReportProgress(ProgressValues.Cancelled)
            Exit Sub
        End If
        If worker.CancellationPending = True Then
            e.Cancel = True
            worker.ReportProgress(ProgressValues.Cancelled)
        Else
            objVM = m_clsVEConnector.GetVirtualMachineOrTemplate(m_strVMIdentifier, True)
            If worker.CancellationPending = True Then
                e.Cancel = True
                worker.ReportProgress(ProgressValues.Cancelled)
            Else
                e.Result = objVM
                worker.ReportProgress(ProgressValues.Finished)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and treats the percentage as a state code. StartProcess shows the
    ''' app-starting cursor and an unknown white status. ChangeValue is ignored by this worker.
    ''' Every terminal code only restores the cursor.
    ''' </summary>
    Private Sub m_bgwMyWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

        Select Case e.ProgressPercentage

            Case ProgressValues.StartProcess
                SetCursor(Cursors.AppStarting)
                SetMenus()
                txtStatus.Text = MainResources.GetString("VMStatusUnknown")
                picStatus.Image = StandardImages.GetStandardImage16(StandardImageTypes.MachineWhite)

            Case ProgressValues.ChangeValue
            Case ProgressValues.ExceptionAbort, _
                ProgressValues.Finished, _
                ProgressValues.Cancelled
                SetCursor(Cursors.Default)

        End Select

    End Sub

    ''' <summary>
    ''' The completion handler detaches the worker's handlers first. A cancelled run restarts only
    ''' when m_bRestartWorker was set during the run. An error is logged and a Nothing result raises
    ''' VMNotFound; both leave the status image unchanged. A loaded machine becomes m_clsVM, feeds
    ''' the client view, and is compared with the adapters saved in the create wizard.
    ''' </summary>
    Private Sub m_bgwMyWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        RemoveHandler worker.DoWork, AddressOf m_bgwMyWorker_DoWork
        RemoveHandler worker.ProgressChanged, AddressOf m_bgwMyWorker_ProgressChanged
        RemoveHandler worker.RunWorkerCompleted, AddressOf m_bgwMyWorker_RunWorkerCompleted
        If e.Cancelled = True Then
            SetCursor(Cursors.Default)
            If m_bRestartWorker Then
                RunWorker()
            End If
        Else
            Try
                If Not e.Error Is Nothing Then
                    SetCursor(Cursors.Default)
                    vCCException.LogError(vCCExceptionType.SimpleException, e.Error, GetExceptionSource, MainResources.GetString("ErrorLoadVM"), True)
                    Exit Sub
                Else
                    If e.Result Is Nothing Then
                        RaiseEvent VMNotFound()
                        Exit Sub
                    Else
                        m_clsVM = CType(e.Result, VirtualMachine)
                        m_objClientUI.LoadDatas(m_clsVM)
                    End If
                End If

                SetMenus()

                ' On HyperV only IP addresses are checked for validity and change. Other
                ' environment types also compare subnets and gateways. VmPropertiesRefreshed is
                ' raised only when the addresses are valid and differ from the saved ones.
                If Me.m_clsVEConnector.MyType = VirtualEnvironmentType.HyperV Then
                    If VEHelperClass.HasValidIPAdresses(m_clsVM) AndAlso
                        VEHelperClass.HasChangedIpAddress(m_clsVM.NetworkAdapter, Me.m_CreateWizard.GetSavedNetworkAdapter) Then
                        RaiseEvent VmPropertiesRefreshed(m_clsVM)
                    End If
                Else
                    If VEHelperClass.HasValidIPAdressesAndSubnets(m_clsVM) AndAlso
                        VEHelperClass.HasChangedIpAddressOrSubnetsOrGateways(m_clsVM.NetworkAdapter, m_CreateWizard.GetSavedNetworkAdapter) Then
                        RaiseEvent VmPropertiesRefreshed(m_clsVM)
                    End If
                End If
            Catch ex As Exception
                'no nothing
            End Try

            ' Only a successful load reaches this line, because the error and not-found paths exit
            ' early. A failing IP comparison above still ends with the green status.
            txtStatus.Text = MainResources.GetString("VMStatusGreen")
            picStatus.Image = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardImage16(prileno.vCCAPI.Resources.StandardImageTypes.MachineGreen)
        End If

    End Sub


#End Region


#Region "Get Clone Task to create clone"

    ''' <summary>
    ''' Polls the task in m_strTaskID once per second after connecting. FinishedWithError reports
    ''' the message, still looks up the machine and returns it. FinishedWithFollowUpTasks switches
    ''' to the follow-up task when there is one; otherwise it finishes and fills in network data on
    ''' the new machine. Finished returns the machine, or aborts when none is found. Running and
    ''' Idle forward progress, and any other state aborts without a result.
    ''' </summary>
    Private Sub m_bgwCreate_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim MyVE As VirtualEnvironment = CType(e.Argument, VirtualEnvironment)
        If m_UICulture IsNot Nothing Then
            Threading.Thread.CurrentThread.CurrentUICulture = m_UICulture
        End If

        Dim strErrorMessage As String = String.Empty
        Dim bFinished As Boolean = False
        Dim bHasFollowupTask As Boolean = False
        Dim strFollowUpTaskIdentifier As String = Nothing
        Dim strFolloupTaskInformation As String = Nothing
        Dim m_TaskStatus As TaskItem = Nothing

        ' Reset at the start so that only a restart requested during this run is honoured on
        ' cancel.
        m_bRestartCreateWorker = False
        worker.ReportProgress(ProgressValues.StartProcess)

        If Not m_clsVEConnector.ConnectEnvironment(MyVE) Then
            e.Cancel = True
            worker.ReportProgress(ProgressValues.Cancelled)
            Exit Sub
        End If

        Do
            If worker.CancellationPending = True Then
                e.Cancel = True
                worker.ReportProgress(ProgressValues.Cancelled)
                Exit Sub
            End If

            ' m_strTaskID is read on every pass, so a follow-up identifier set below is polled
            ' from the next iteration on.
            m_TaskStatus = m_clsVEConnector.GetTaskStatus(m_strTaskID, String.Empty, VEStructureTypes.None)
            Select Case m_TaskStatus.State

                Case TaskStatus.FinishedWithError  'finished with error
                    worker.ReportProgress(ProgressValues.ExceptionAbort, m_TaskStatus.ErrorMessage)
                    Dim objVM As VirtualMachine
                    ' When the task names no entity, the machine is looked up by the tree node's
                    ' text instead.
                    If m_TaskStatus.EntityIdentifier.Length = 0 Then
                        objVM = Me.m_clsVEConnector.GetVirtualMachineOrTemplateByName(m_clsTreenodeItem.Text, True)
                    Else
                        objVM = Me.m_clsVEConnector.GetVirtualMachineOrTemplate(m_TaskStatus.EntityIdentifier, True)
                    End If
                    e.Result = objVM
                    worker.ReportProgress(ProgressValues.Finished)

                    bFinished = True

                Case TaskStatus.FinishedWithFollowUpTasks   'finished, but new followtask wait
                    ' After GetFollowUpTaskInfo is raised, the loop reads bHasFollowupTask and the
                    ' two strings to decide whether to keep polling.
                    RaiseEvent GetFollowUpTaskInfo(bHasFollowupTask, strFollowUpTaskIdentifier, strFolloupTaskInformation)
                    If bHasFollowupTask Then
                        If Not String.IsNullOrEmpty(strFolloupTaskInformation) Then
                            worker.ReportProgress(ProgressValues.StartProcess, strFolloupTaskInformation)
                        End If
                        ' An empty follow-up identifier leaves m_strTaskID unchanged, so the next
                        ' poll queries the same task again.
                        If Not String.IsNullOrEmpty(strFollowUpTaskIdentifier) Then
                            m_strTaskID = strFollowUpTaskIdentifier
                        End If
                    Else
                        m_strTaskID = String.Empty
                        bFinished = True
                    End If

                    'Geändert hier, damit der Clone Task erst aufhört wenn alles fertig ist
                    If bFinished Then
                        Dim m_VM As VirtualMachine

                        If m_TaskStatus.EntityIdentifier.Length = 0 Then
                            m_VM = Me.m_clsVEConnector.GetVirtualMachineOrTemplateByName(m_clsTreenodeItem.Text, True)
                        Else
                            m_VM = Me.m_clsVEConnector.GetVirtualMachineOrTemplate(m_TaskStatus.EntityIdentifier, True)
                        End If
                        Dim saveListNetworkAdapter As SortedList(Of Integer, NetworkAdapter) = m_CreateWizard.GetSavedNetworkAdapter

                        If m_VM IsNot Nothing AndAlso m_VM.NetworkAdapter IsNot Nothing AndAlso saveListNetworkAdapter IsNot Nothing AndAlso m_VM.NetworkAdapter.Count = saveListNetworkAdapter.Count Then
                            For i As Integer = 0 To saveListNetworkAdapter.Count - 1
                                Dim neededNetworkAdapter As NetworkAdapter = saveListNetworkAdapter.Item(saveListNetworkAdapter.Keys(i))
                                Dim newCloneNetworkAdapter As NetworkAdapter = m_VM.NetworkAdapter.Item(m_VM.NetworkAdapter.Keys(i))


                                If String.IsNullOrEmpty(newCloneNetworkAdapter.IP_v4) Then
                                    newCloneNetworkAdapter.IP_v4 = neededNetworkAdapter.IP_v4
                                End If
                                If String.IsNullOrEmpty(newCloneNetworkAdapter.Subnetmask_v4) Then
                                    newCloneNetworkAdapter.Subnetmask_v4 = neededNetworkAdapter.Subnetmask_v4
                                End If
                                If String.IsNullOrEmpty(newCloneNetworkAdapter.Gateway_v4) Then
                                    newCloneNetworkAdapter.Gateway_v4 = neededNetworkAdapter.Gateway_v4
                                End If

                                If String.IsNullOrEmpty(newCloneNetworkAdapter.IP_v6) Then
                                    newCloneNetworkAdapter.IP_v6 = neededNetworkAdapter.IP_v6
                                End If
                                If String.IsNullOrEmpty(newCloneNetworkAdapter.Subnetmask_v6) Then
                                    newCloneNetworkAdapter.Subnetmask_v6 = neededNetworkAdapter.Subnetmask_v6
                                End If
                                If String.IsNullOrEmpty(newCloneNetworkAdapter.Gateway_v6) Then
                                    newCloneNetworkAdapter.Gateway_v6 = neededNetworkAdapter.Gateway_v6
                                End If


                                If String.IsNullOrEmpty(newCloneNetworkAdapter.Description) Then
                                    newCloneNetworkAdapter.Description = neededNetworkAdapter.Description
                                End If
                            Next
                        End If

                        e.Result = m_VM
                        worker.ReportProgress(ProgressValues.Finished)
                    End If

                ' A plain Finished ends the work at once. A missing machine becomes ExceptionAbort
                ' with no result, which the completion handler shows as white.
                Case TaskStatus.Finished   'fertig
                    bFinished = True
                    Dim objVM As VirtualMachine
                    If m_TaskStatus.EntityIdentifier.Length = 0 Then
                        objVM = Me.m_clsVEConnector.GetVirtualMachineOrTemplateByName(m_clsTreenodeItem.Text, True)
                    Else
                        objVM = Me.m_clsVEConnector.GetVirtualMachineOrTemplate(m_TaskStatus.EntityIdentifier, True)
                    End If
                    If objVM Is Nothing Then
                        worker.ReportProgress(ProgressValues.ExceptionAbort)
                    Else
                        e.Result = objVM
                        worker.ReportProgress(ProgressValues.Finished)
                    End If

                    Exit Sub
                ' The task's progress travels in UserState, because the percentage field already
                ' carries the state code.
                Case TaskStatus.Running, _
                     TaskStatus.Idle  'in bearbeitung
                    worker.ReportProgress(ProgressValues.ChangeValue, m_TaskStatus.Progress)
                ' Any unknown state aborts with no result, so the completion handler treats the
                ' run as having produced no machine.
                Case Else
                    worker.ReportProgress(ProgressValues.ExceptionAbort)
                    bFinished = True
            End Select
            If bFinished Then Exit Sub 'finished durchbrechen
            ' The one-second pause keeps polling slow. Cancellation is checked at the top of the
            ' next pass.
            System.Threading.Thread.Sleep(1000)
        Loop Until bFinished = True

    End Sub


    ''' <summary>
    ''' Runs on the UI thread. StartProcess shows the yellow status and the bottom progress strip,
    ''' resets the bar to the range 0 to 100, and locks the assign, create, edit and copy controls.
    ''' ExceptionAbort logs a string message when one is given. ChangeValue moves the bar. Finished
    ''' only restores the cursor.
    ''' </summary>
    Private Sub m_bgwCreate_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
        Try
            Select Case e.ProgressPercentage

                Case ProgressValues.StartProcess
                    SetCursor(Cursors.AppStarting)
                    txtStatus.Text = MainResources.GetString("VMStatusYellow")
                    picStatus.Image = StandardImages.GetStandardImage16(StandardImageTypes.MachineYellow)
                    tspBottom.Visible = True
                    tpbLoader.Value = 0
                    tpbLoader.Maximum = 100

                    ' The Tag holds a non-empty marker while the create task runs. The completion
                    ' handler sets it back to String.Empty.
                    tsbCreateVMs.Tag = "XYZ"
                    tsbAssign.Enabled = False
                    tsmAssign.Enabled = False
                    tsbCreateVMs.Enabled = False
                    tsmCreateVMs.Enabled = False
                    tsbEdit.Enabled = False
                    cmEdit.Enabled = False
                    tsmCopyTemplate.Enabled = False
                    tsbCopyTemplate.Enabled = False

                    If TypeOf e.UserState Is String Then
                        tslMessage.Text = CType(e.UserState, String)
                        tslMessage.Invalidate()
                    End If

                Case ProgressValues.ExceptionAbort
                    SetCursor(Cursors.Default)
                    If Not e.UserState Is Nothing AndAlso TypeOf e.UserState Is String Then
                        Dim strErrorMessage As String = CType(e.UserState, String)
                        vCCException.LogError(vCCExceptionType.SimpleException, GetExceptionSource, MainResources.GetString("ErrorCreateVM"), strErrorMessage, True)
                    End If

                Case ProgressValues.ChangeValue
                    ' The bar wraps instead of overflowing. At Value 100 with Maximum 100 it
                    ' restarts at 0. A missing value then advances one step, and a given value
                    ' such as 45 is set directly.
                    If tpbLoader.Value >= tpbLoader.Maximum Then
                        tpbLoader.Value = 0
                    End If
                    If e.UserState Is Nothing Then
                        tpbLoader.PerformStep()
                    Else
                        tpbLoader.Value = Convert.ToInt32(e.UserState)
                    End If
                Case ProgressValues.Finished

                    SetCursor(Cursors.Default)

            End Select
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Detaches the create worker's handlers, then restarts on cancel only when
    ''' m_bRestartCreateWorker was set. Otherwise it hides the progress strip and restores the
    ''' locked controls. On an error or a Nothing result it shows the white status and raises
    ''' CloneTaskFinish with Nothing. When a machine is returned it shows green, writes a change-log
    ''' entry and passes the machine to CloneTaskFinish.
    ''' </summary>
    Private Sub m_bgwCreateTask_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        RemoveHandler m_bgwCreate.DoWork, AddressOf m_bgwCreate_DoWork
        RemoveHandler m_bgwCreate.ProgressChanged, AddressOf m_bgwCreate_ProgressChanged
        RemoveHandler m_bgwCreate.RunWorkerCompleted, AddressOf m_bgwCreateTask_RunWorkerCompleted

        If e.Cancelled = True Then
            SetCursor(Cursors.Default)
            If m_bRestartCreateWorker Then
                RunWorkerCreate()
            End If
        Else
            Try
                tspBottom.Visible = False
                tpbLoader.Value = 0
                ' The controls locked at start are set to m_bLocked rather than to True, so they
                ' come back in whatever state that flag currently requires.
                tsbAssign.Enabled = m_bLocked
                tsmAssign.Enabled = m_bLocked
                tsbCreateVMs.Tag = String.Empty
                tsbCreateVMs.Enabled = m_bLocked
                tsmCreateVMs.Enabled = m_bLocked
                tsbEdit.Enabled = m_bLocked
                cmEdit.Enabled = m_bLocked
                tsbCopyTemplate.Enabled = m_bLocked
                tsmCopyTemplate.Enabled = m_bLocked

                If Not e.Error Is Nothing Then
                    vCCException.LogError(vCCExceptionType.SimpleException, e.Error, GetExceptionSource, MainResources.GetString("ErrorCreateVM"), True)
                    SetCursor(Cursors.Default)
                    txtStatus.Text = MainResources.GetString("VMStatusWhite")
                    picStatus.Image = StandardImages.GetStandardImage16(StandardImageTypes.MachineWhite)
                    RaiseEvent CloneTaskFinish(Nothing)
                ElseIf e.Result Is Nothing Then
                    txtStatus.Text = MainResources.GetString("VMStatusWhite")
                    picStatus.Image = StandardImages.GetStandardImage16(StandardImageTypes.MachineWhite)
                    RaiseEvent CloneTaskFinish(Nothing)
                Else


                    txtStatus.Text = MainResources.GetString("VMStatusGreen")
                    picStatus.Image = StandardImages.GetStandardImage16(StandardImageTypes.MachineGreen)
                    ' The change-log text joins the wizard's machine name, the environment display
                    ' name and the host name with "|". For example, it gives "web01|Lab|host-a".
                    ChangeLogAccessor.ChangeLog.InsertChangeLog(m_clsTreenodeItem.Id,
                                                              TopicTypes.VirtualMachines,
                                                              GetModuleType,
                                                              ChangeLogActions.Create,
                                                              "VMCreated",
                                                              m_CreateWizard.Properties4Create.VMName & "|" & CType(e.Result, VirtualMachine).VMVirtualEnvironment.DisplayName & "|" & CType(e.Result, VirtualMachine).VMHost.Name)

                    RaiseEvent CloneTaskFinish(CType(e.Result, VirtualMachine))

                End If

            Catch ex As Exception
            End Try

        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
