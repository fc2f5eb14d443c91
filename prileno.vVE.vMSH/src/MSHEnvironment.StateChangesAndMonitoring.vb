' Changes a virtual machine's power state by running PowerShell commands, and then follows the
' server jobs those commands start. StartVM and StopVM pass through RequestStateChange, which
' reconnects if needed. It hands off to RequestStateChangeViaPSHelper, which picks commands from
' the requested change and the VM's cached power state, runs them, and then either registers the
' returned job for monitoring or polls the VM until it reaches the target state. Pending jobs are
' TaskEntry items in a shared list guarded by m_lstTasksSyncObject. A BackgroundWorker's DoWork
' polls each job, removes at most one finished task per five-second pass and reports it with
' progress 50. ProgressChanged turns that report into events or, for cloning, runs the next stored
' follow-up command and queues its job. RunWorkerCompleted restarts monitoring while tasks remain.
Imports prileno.vVE.Core.Constants
Imports prileno.vVE.Core.Classes
Imports System.Management.Automation
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports prileno.vVE.VELogicHelperClass
Imports prileno.vVE.Core.Logging
Imports System.Resources
Imports prileno.vVE.FileSystem
Imports prileno.vVE.DataAccess
Imports prileno.vCCAPI


Partial Public Class MSHEnvironment
    Inherits VEConnector
#Region "Variables"
#End Region

#Region "PowerShell Functions (internal)"

#Region "Helper functions"
    ''' <summary>
    ''' Copies a Hashtable wrapped in the property's PSObject into a string dictionary, calling
    ''' ToString on each value. The ByRef dictionary is replaced only when the property wraps a
    ''' non-empty Hashtable; in every other case the caller's dictionary is left as it was. Entries
    ''' whose value is Nothing are skipped, so the result can hold fewer entries than the Hashtable.
    ''' The loop expects every key to be a String.
    ''' </summary>
    Private Shared Sub SetHashtableFromPSPropertyInfo(ByVal propertyInfo As PSPropertyInfo, ByRef dictionaryToSet As Dictionary(Of String, String))
        If propertyInfo IsNot Nothing AndAlso TypeOf propertyInfo.Value Is PSObject Then
            Dim arrayBasePlaceHolder As PSObject = CType(propertyInfo.Value, PSObject)
            Dim basePlaceHolder As Object = arrayBasePlaceHolder.BaseObject
            If TypeOf basePlaceHolder Is Hashtable Then
                Dim complexHash As Hashtable = CType(basePlaceHolder, Hashtable)
                If complexHash.Count > 0 Then
                    ' A new dictionary is created here rather than added to, so anything the
                    ' caller's dictionary held before is discarded.
                    dictionaryToSet = New Dictionary(Of String, String)
                    For Each key As String In complexHash.Keys
                        If complexHash(key) IsNot Nothing Then
                            dictionaryToSet.Add(key, complexHash(key).ToString)
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region

#Region "Start VM"
    ''' <summary>
    ''' Starts a VM
    ''' </summary>
    Public Overrides Function StartVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        ' PowerOnVM resumes a paused VM and starts one that is powered off or suspended; any other
        ' cached power state gives vecIllegalPowerStateChange.
        Return RequestStateChange(VMObject, VMRequestedStateChange.PowerOnVM, Asynchron)
    End Function

    ''' <summary>
    ''' Starts a VM using a given PowershellHelper
    ''' </summary>
    ''' <param name="p_PowershellHelper">The PowershellHelper</param>
    ''' <param name="VMObject">The VM to start</param>
    ''' <returns>A VEFunctionsResult</returns>
    Private Shared Function StartVMViaPSHelper(ByVal p_PowershellHelper As CPowershellHelper, ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        ' Shared so that the shared ProgressChanged handler can start a VM with a helper it
        ' creates itself, without an MSHEnvironment instance.
        Return RequestStateChangeViaPSHelper(p_PowershellHelper, VMObject, VMRequestedStateChange.PowerOnVM, Asynchron)
    End Function
#End Region

#Region "Stop VM"
    ''' <summary>
    ''' Stops a VM
    ''' </summary>
    Public Overrides Function StopVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        ' The single-argument overload is always asynchronous: it returns once the stop job has
        ' been submitted, without waiting for the VM to be powered off.
        Return RequestStateChange(VMObject, VMRequestedStateChange.PowerOffVM, True)
    End Function

    ''' <summary>
    ''' Stops a VM
    ''' </summary>
    Public Overrides Function StopVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        Return RequestStateChange(VMObject, VMRequestedStateChange.PowerOffVM, Asynchron)
    End Function
#End Region

#Region "Request State Change"
    ''' <summary>
    ''' Tries to change the state of a VM
    ''' </summary>
    ''' <param name="VMObject">The VirtualMachine Object</param>
    ''' <param name="RequestedChange">The change to set the new state to</param>
    ''' <returns>A VEFunctionsResult</returns>
    Private Function RequestStateChange(ByVal VMObject As VirtualMachine, ByVal RequestedChange As VMRequestedStateChange, Optional ByVal Asynchron As Boolean = True) As VEFunctionsResult
        ' A missing helper, or one whose PowerShell is not available, triggers ConnectEnvironment
        ' first; if reconnecting fails, vecFailed is returned and no command is run.
        If m_PowerShellHelper Is Nothing OrElse Not m_PowerShellHelper.IsPowerShellAvailable Then
            If Not ConnectEnvironment() Then
                Return VEFunctionsResult.vecFailed
            End If
        End If

        Return RequestStateChangeViaPSHelper(m_PowerShellHelper, VMObject, RequestedChange, Asynchron)
    End Function

    ''' <summary>
    ''' Tries to change the state of a VM
    ''' </summary>
    ''' <param name="p_PowershellHelper">The PowershellHelper to use</param>
    ''' <param name="VMObject">The VirtualMachine Object</param>
    ''' <param name="RequestedChange">The change to set the new state to</param>
    ''' <returns>A VEFunctionsResult</returns>
    ''' <remarks>As <see cref="StartVMViaPSHelper"></see> this function is needed shared</remarks>
    Private Shared Function RequestStateChangeViaPSHelper(ByVal p_PowershellHelper As CPowershellHelper, ByVal VMObject As VirtualMachine, ByVal RequestedChange As VMRequestedStateChange, Optional ByVal Asynchron As Boolean = True) As VEFunctionsResult
        ' Resolves the VM by Identifier or Name and, for reboot and shutdown, checks the guest
        ' tools. It then builds the command list from the cached PowerStatus and runs it. In
        ' asynchronous mode it registers the returned job and returns at once; otherwise it polls
        ' the server until the VM shows the expected power state.
        If p_PowershellHelper Is Nothing Then
            Return VEFunctionsResult.vecFailed
        End If

        Dim strVMQuery As String
        Dim strVMIdentifierTemp As String
        Dim CommandsToRun() As String
        Dim Command As String
        Dim PSVMCollection As Collection(Of PSObject)
        Dim vmRead As VirtualMachine
        Dim result As VEFunctionsResult
        Dim RequestedState As PowerState
        Dim strTaskIdentifier As String

        ' Identifier wins over Name. If both are empty, vecFunctionFailed is returned before
        ' anything runs. Only the Name is escaped for a single-quoted PowerShell string; the
        ' Identifier is inserted unchanged.
        If Not String.IsNullOrEmpty(VMObject.Identifier) Then
            strVMIdentifierTemp = VMObject.Identifier
            ' strVMQuery is the VM lookup that is placed before the action command in every
            ' command list except the one for RebootVM.
            strVMQuery = String.Format(My.Resources.PSSC_Get_VM_ByID, VMObject.Identifier)
            ' Replace substitutes only the literal {0} token and leaves any other braces in the
            ' resource text alone. This single command is used only for RebootVM, where it is the
            ' whole command list.
            Command = My.Resources.PSSC_Reboot_VM_ByID_Asynchron.Replace("{0}", VMObject.Identifier)
        ElseIf Not String.IsNullOrEmpty(VMObject.Name) Then
            strVMIdentifierTemp = VMObject.Name
            strVMQuery = String.Format(My.Resources.PSSC_Get_VM_ByName, CodeGeneration.EscapeSingleQuotedStringContent(VMObject.Name))
            Command = My.Resources.PSSC_Reboot_VM_ByName_Asynchron.Replace("{0}", CodeGeneration.EscapeSingleQuotedStringContent(VMObject.Name))
        Else
            Return VEFunctionsResult.vecFunctionFailed
        End If

        ' Reboot and shutdown need guest tools. The VM is re-read from the server and its
        ' ToolsStatus is copied onto the caller's object. Only Installed or NeedsUpgrade let the
        ' request continue; any other status returns vecCannotComplete, and a VM that cannot be
        ' read returns vecFunctionFailed.
        Select Case RequestedChange
            Case VMRequestedStateChange.RebootVM, VMRequestedStateChange.ShutdownVM
                If Not String.IsNullOrEmpty(VMObject.Identifier) Then
                    vmRead = GetVirtualMachineOrTemplateViaPSHelper(p_PowershellHelper, VMObject.Identifier, True)
                Else
                    vmRead = GetVirtualMachineOrTemplateByNameViaPSHelper(p_PowershellHelper, VMObject.Name, True)
                End If
                If vmRead IsNot Nothing Then
                    VMObject.ToolsStatus = vmRead.ToolsStatus
                    Select Case vmRead.ToolsStatus
                        Case VMToolsStatus.vmToolsInstalled, VMToolsStatus.vmToolsNeedsUpgrade
                            ' We can proceed
                        Case Else
                            Return VEFunctionsResult.vecCannotComplete
                    End Select
                Else
                    Return VEFunctionsResult.vecFunctionFailed
                End If
        End Select

        ' Preconditions are checked against the PowerStatus cached on VMObject, not against the
        ' state just re-read. RequestedState is the state the synchronous loop waits for. For
        ' example, PauseVM on a powered-on VM runs the lookup plus the suspend command and then
        ' waits for vmPaused, while PauseVM on a powered-off VM returns vecIllegalPowerStateChange
        ' at once.
        Select Case RequestedChange
            Case VMRequestedStateChange.RebootVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {Command}
                    RequestedState = PowerState.vmPoweredOn
                End If
            Case VMRequestedStateChange.ShutdownVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Shutdown_VM_Asynchron}
                    RequestedState = PowerState.vmPoweredOff
                End If
            ' PowerOn and Resume share one path: a paused VM gets the resume command, and a
            ' powered-off or suspended VM gets the start command. Both expect vmPoweredOn; a VM
            ' that is already running is rejected.
            Case VMRequestedStateChange.PowerOnVM, VMRequestedStateChange.ResumeVM
                Select Case VMObject.PowerStatus
                    Case PowerState.vmPaused
                        CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Resume_VM_Asynchron}
                    Case PowerState.vmPoweredOff, PowerState.vmSuspended
                        CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Start_VM_Asynchron}
                    Case Else
                        Return VEFunctionsResult.vecIllegalPowerStateChange
                End Select
                RequestedState = PowerState.vmPoweredOn
            Case VMRequestedStateChange.PowerOffVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Stop_VM_Asynchron}
                    RequestedState = PowerState.vmPoweredOff
                End If
            Case VMRequestedStateChange.PauseVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Suspend_VM_Asynchron}
                    RequestedState = PowerState.vmPaused
                End If
            Case VMRequestedStateChange.ResetVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_Reset_VM_Asynchron}
                    RequestedState = PowerState.vmPoweredOn
                End If
            ' A saved state is expected to appear as vmSuspended, so the synchronous loop waits
            ' for that value.
            Case VMRequestedStateChange.SaveStateVM
                If VMObject.PowerStatus <> PowerState.vmPoweredOn Then
                    Return VEFunctionsResult.vecIllegalPowerStateChange
                Else
                    CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_SaveState_VM_Asynchron}
                    RequestedState = PowerState.vmSuspended
                End If
            ' DiscardSavedState is the only change with no power-state precondition here; it
            ' expects the VM to end up powered off.
            Case VMRequestedStateChange.DiscardSavedStateVM
                CommandsToRun = New String() {strVMQuery, My.Resources.PSSC_DiscardSavedState_VM_Asynchron}
                RequestedState = PowerState.vmPoweredOff
        End Select

        Try
            If CommandsToRun IsNot Nothing Then
                PSVMCollection = p_PowershellHelper.ExecuteCommands(CommandsToRun)
            End If
            ' In asynchronous mode, the ID property of the last returned object is taken as the
            ' server job identifier. Only when events are enabled is it announced and queued for
            ' monitoring. The TaskEntry always carries tsePoweredon, whatever change was
            ' requested, so its completion leads to a power-status refresh event.
            If Asynchron AndAlso PSVMCollection IsNot Nothing AndAlso PSVMCollection.Count > 0 Then
                strTaskIdentifier = PSVMCollection(PSVMCollection.Count - 1).Properties("ID").Value.ToString
                If Not String.IsNullOrEmpty(strTaskIdentifier) AndAlso s_bSendEvents Then
                    EventCloneVMTaskIdentifier(strTaskIdentifier)
                    StartMonitoringJob(New TaskEntry(strTaskIdentifier, VMObject.Identifier, VMObject.Name, VMObject.DBIndex, p_PowershellHelper.VirtualEnvironment, TaskSuccessEvent.tsePoweredon))
                End If
            End If
        Catch ex As Exception
            ' Any failure while running the commands or reading the job ID is kept in
            ' LastErrorDescription and reported as vecUnexpectedError; the synchronous polling is
            ' then skipped.
            LastErrorDescription = ex.Message
            Return VEFunctionsResult.vecUnexpectedError
        End Try

        ' Asynchronous callers get success as soon as the commands were submitted; the new state
        ' is not confirmed.
        If Asynchron Then
            Return VEFunctionsResult.vecReturnValueOK
        End If
        ' The loop runs 0 To 30, which is 31 queries with a one-second sleep after each miss, so a
        ' synchronous caller waits about 31 seconds plus query time at most. The first query that
        ' shows RequestedState returns vecReturnValueOK, and a query that throws ends the loop
        ' with vecFunctionFailed.
        For iTryCount As Integer = 0 To 30
            Try
                ' Try to query via MSH since it's not complete
                If Not String.IsNullOrEmpty(VMObject.Identifier) Then
                    vmRead = GetVirtualMachineOrTemplateViaPSHelper(p_PowershellHelper, VMObject.Identifier, True)
                Else
                    vmRead = GetVirtualMachineOrTemplateByNameViaPSHelper(p_PowershellHelper, VMObject.Name, True)
                End If
                If Not vmRead Is Nothing AndAlso vmRead.PowerStatus = RequestedState Then
                    result = VEFunctionsResult.vecReturnValueOK
                    Exit For
                Else
                    Threading.Thread.Sleep(1000)
                End If
            Catch ex As Exception
                result = VEFunctionsResult.vecFunctionFailed
                Exit For
            End Try
        Next
        Return result
    End Function
#End Region
#End Region

#Region "Task list handling"
    ''' <summary>
    ''' Double-checked creation: the unlocked test avoids taking the lock once the list exists, and
    ''' the test inside the lock stops two threads from each creating a list.
    ''' </summary>
    Private Shared Sub EnsureTaskListIsCreated()
        If m_lstTasks Is Nothing Then
            SyncLock m_lstTasksSyncObject
                If m_lstTasks Is Nothing Then
                    m_lstTasks = New List(Of TaskEntry)
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Adds the task unless an entry with the same TaskIdentifier is already listed; the comparison
    ''' is ordinal and case-sensitive. When the list has not been created yet, nothing is added, so
    ''' EnsureTaskListIsCreated has to run before tasks can be queued.
    ''' </summary>
    Private Shared Sub AddToTasklist(ByVal task As TaskEntry)
        If task IsNot Nothing AndAlso m_lstTasks IsNot Nothing Then
            SyncLock m_lstTasksSyncObject
                If m_lstTasks IsNot Nothing Then
                    Dim fAddTask As Boolean = True
                    For Each tasktemp As TaskEntry In m_lstTasks
                        If String.Equals(tasktemp.TaskIdentifier, task.TaskIdentifier) Then
                            fAddTask = False
                        End If
                    Next
                    If fAddTask Then
                        m_lstTasks.Add(task)
                    End If
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' List.Remove drops the first entry it considers equal to the argument. DoWork passes the
    ''' entry it took from CopyTaskList, which is the same object held in the list.
    ''' </summary>
    Private Shared Sub RemoveFromTaskList(ByVal task As TaskEntry)
        If task IsNot Nothing AndAlso m_lstTasks IsNot Nothing Then
            SyncLock m_lstTasksSyncObject
                If m_lstTasks IsNot Nothing Then
                    m_lstTasks.Remove(task)
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Returns a snapshot under the lock so the worker can iterate while other threads add or
    ''' remove tasks. The copy is shallow: the TaskEntry objects are shared, so DoWork's TimeStamp
    ''' updates on snapshot items also change the listed tasks. Returns Nothing when the list was
    ''' never created.
    ''' </summary>
    Private Shared Function CopyTaskList() As List(Of TaskEntry)
        If m_lstTasks IsNot Nothing Then
            SyncLock m_lstTasksSyncObject
                If m_lstTasks IsNot Nothing Then
                    Dim lstReturn As New List(Of TaskEntry)
                    lstReturn.AddRange(m_lstTasks)
                    Return lstReturn
                Else
                    Return Nothing
                End If
            End SyncLock
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The number of tasks currently waiting to be processed
    ''' </summary>
    Public Shared ReadOnly Property TaskCount() As Integer
        Get
            ' Reads Count under the lock; a list that was never created counts as zero.
            If m_lstTasks IsNot Nothing Then
                SyncLock m_lstTasksSyncObject
                    If m_lstTasks IsNot Nothing Then
                        Return m_lstTasks.Count
                    End If
                End SyncLock
            Else
                Return 0
            End If
        End Get
    End Property
#End Region

#Region "Monitoring Jobs"
    ''' <summary>
    ''' Runs on the worker thread until the task list is empty or cancellation is requested. Each
    ''' pass snapshots the list and checks tasks in order, but it stops at the first task marked for
    ''' removal. That task is removed and reported with progress 50, and the pass then sleeps five
    ''' seconds, so at most one task finishes per pass. The many progress-1 reports serve only to
    ''' refresh the heartbeat in ProgressChanged.
    ''' </summary>
    Private Shared Sub m_bgwMonitoringjob_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim taskForProgress As TaskEntry = Nothing
        Try
            Dim bgwMonitoringjob As BackgroundWorker
            bgwMonitoringjob = CType(sender, BackgroundWorker)
            Dim CurrentPowershellHelper As CPowershellHelper = Nothing
            Dim fRemoveTask As Boolean = False

            Do Until m_lstTasks.Count = 0
                bgwMonitoringjob.ReportProgress(1)
                If bgwMonitoringjob.CancellationPending Then
                    Exit Do
                End If

                Dim lstTasksToCheck As List(Of TaskEntry) = CopyTaskList()

                For Each task As TaskEntry In lstTasksToCheck

                    bgwMonitoringjob.ReportProgress(1)
                    If task Is Nothing Then
                        Continue For
                    End If
                    fRemoveTask = False
                    ' A TimeStamp of zero means the task has not been seen yet and is stamped with
                    ' the current tick count. After 3,600,000 ms, which is 60 minutes, an error
                    ' event is raised and the task is marked for removal; its job status is still
                    ' queried in this pass. For example, a task stamped at 1,000,000 times out
                    ' once TickCount exceeds 4,600,000.
                    If task.TimeStamp = 0 Then
                        task.TimeStamp = Environment.TickCount
                    ElseIf task.TimeStamp < (Environment.TickCount - 3600000) Then
                        VEConnector.EventTaskErrorOccurred(task.VMName, "The task " & vbCrLf & vbCrLf & task.ToString & vbCrLf & vbCrLf & " has reached the timeout of 60 minutes.", task.VMName, Nothing, task.VirtualEnvironment.ServerAddress)
                        fRemoveTask = True
                    End If
                    bgwMonitoringjob.ReportProgress(1)
                    taskForProgress = task

                    ' A task with no environment or no server address is marked and ends the pass
                    ' immediately. taskForProgress is already set, so it is removed after the
                    ' loop.
                    Dim VirtualEnvironment As VirtualEnvironment = task.VirtualEnvironment
                    If VirtualEnvironment Is Nothing OrElse String.IsNullOrEmpty(VirtualEnvironment.ServerAddress) Then
                        fRemoveTask = True
                        Exit For
                    ElseIf CurrentPowershellHelper Is Nothing OrElse _
                                CurrentPowershellHelper.ConnectedAddress <> VirtualEnvironment.ServerAddress OrElse _
                                CurrentPowershellHelper.Username <> VirtualEnvironment.Username OrElse _
                                CurrentPowershellHelper.Password <> VirtualEnvironment.Password Then

                        bgwMonitoringjob.ReportProgress(1)
                        ' One helper is reused across tasks as long as the server address,
                        ' username and password match the previous task's. Otherwise a new helper
                        ' is created and prepared for SCVMM before the status query.
                        CurrentPowershellHelper = New CPowershellHelper(VirtualEnvironment)
                        bgwMonitoringjob.ReportProgress(1)
                        CurrentPowershellHelper.PrepareForSCVMM()
                    End If
                    bgwMonitoringjob.ReportProgress(1)
                    ' A job that cannot be found, or that comes back without an identifier,
                    ' removes the task without raising any event.
                    Dim TaskToCheck As TaskItemComplete = CType(GetTaskStatusViaPSHelper(CurrentPowershellHelper, task.TaskIdentifier, task.VMIdentifier, VEStructureTypes.vstVirtualMachine), TaskItemComplete)
                    bgwMonitoringjob.ReportProgress(1)
                    If TaskToCheck Is Nothing OrElse String.IsNullOrEmpty(TaskToCheck.TaskIdentifier) Then
                        fRemoveTask = True
                    Else
                        Dim VMObject As VirtualMachine = Nothing
                        ' For Error or Warning, an error event is raised and the VM is looked up
                        ' by the job's entity identifier or, failing that, by the task's VM
                        ' identifier. A placeholder VM built from the task's name is used when
                        ' neither lookup finds it. The result still carries the task's success
                        ' event so that ProgressChanged runs its follow-up.
                        If TaskToCheck.State = TaskStatus.vtsError OrElse TaskToCheck.State = TaskStatus.vtsWarning Then
                            EventTaskErrorOccurred(TaskToCheck.TaskDescription & ": " & TaskToCheck.EntityName, TaskToCheck.ErrorMessage, task.VMIdentifier, Nothing, task.VirtualEnvironment.ServerAddress)
                            bgwMonitoringjob.ReportProgress(1)
                            If Not String.IsNullOrEmpty(TaskToCheck.EntityIdentifier) Then
                                VMObject = GetVirtualMachineOrTemplateViaPSHelper(CurrentPowershellHelper, TaskToCheck.EntityIdentifier, True)
                            Else
                                VMObject = GetVirtualMachineOrTemplateViaPSHelper(CurrentPowershellHelper, task.VMIdentifier, True)
                            End If
                            If VMObject Is Nothing Then
                                VMObject = New VirtualMachine(task.VMName, False)
                            End If
                            VMObject.DBIndex = task.VMDBIndex
                            ' No further TaskEvents will happen, since the ISV does not return an error state
                            ' So we have to fire the events in question here
                            fRemoveTask = True
                            e.Result = New KeyValuePair(Of TaskSuccessEvent, VirtualMachine)(task.SuccessEvent, VMObject)
                        ElseIf TaskToCheck.State = TaskStatus.vtsCanceled Then
                            ' A canceled job is kept and re-checked on each pass until 600,000 ms
                            ' (ten minutes) have passed since it was first seen; only then is it
                            ' reported as an error and removed.
                            If task.TimeStamp > 0 AndAlso task.TimeStamp < (Environment.TickCount - 600000) Then
                                EventTaskErrorOccurred(task.VMName, TaskToCheck.ErrorMessage, task.VMIdentifier, Nothing, task.VirtualEnvironment.ServerAddress)
                                fRemoveTask = True
                            End If
                        ElseIf TaskToCheck.State = TaskStatus.vtsCompleted Then
                            ' Picks how to obtain the VM for a completed job. Clone and create
                            ' jobs look it up by the job's entity identifier, or by the task's
                            ' name when the job has none. Destroy jobs look it up by name. Delete
                            ' jobs get a placeholder carrying the stored identifier. Every other
                            ' event reads the VM by the task's VM identifier. Every branch marks
                            ' the task for removal.
                            Select Case task.SuccessEvent
                                ' If we have to react to the event, we query the entity for a defined property
                                Case TaskSuccessEvent.tseCloneVMComplete, TaskSuccessEvent.tseCreateVMComplete, TaskSuccessEvent.tseCloneVM
                                    If Not TaskToCheck.EntityIdentifier Is Nothing Then
                                        VMObject = GetVirtualMachineOrTemplateViaPSHelper(CurrentPowershellHelper, TaskToCheck.EntityIdentifier, True)
                                    Else
                                        VMObject = GetVirtualMachineOrTemplateByNameViaPSHelper(CurrentPowershellHelper, task.VMName, True)
                                    End If
                                    fRemoveTask = True
                                Case TaskSuccessEvent.tseDestroyVM
                                    VMObject = GetVirtualMachineOrTemplateByNameViaPSHelper(CurrentPowershellHelper, task.VMName, True)
                                    fRemoveTask = True
                                Case TaskSuccessEvent.tseDeleteVM
                                    VMObject = New VirtualMachine(task.VMName, False)
                                    VMObject.Identifier = task.VMIdentifier
                                    fRemoveTask = True
                                Case Else
                                    VMObject = GetVirtualMachineOrTemplateViaPSHelper(CurrentPowershellHelper, task.VMIdentifier, True)
                                    fRemoveTask = True
                            End Select
                            ' DBIndex and the environment are copied so that ProgressChanged can
                            ' reach the task's settings rows and open its own connection to the
                            ' same server.
                            If VMObject IsNot Nothing Then
                                VMObject.DBIndex = task.VMDBIndex
                                VMObject.VMVirtualEnvironment = VirtualEnvironment
                            End If
                            If fRemoveTask Then
                                ' Cave: We have to return a KeyValuePair with Nothing as Value if the Object
                                ' could not be created, but only if we expect an update via Monitoring
                                ' otherwise we will disable enabled PoU
                                e.Result = New KeyValuePair(Of TaskSuccessEvent, VirtualMachine)(task.SuccessEvent, VMObject)
                            End If
                        End If
                    End If
                    bgwMonitoringjob.ReportProgress(1)
                    ' Removing a task ends the pass so it can be taken out of the list and
                    ' reported. Otherwise cancellation is checked between tasks, and a pending
                    ' cancellation leaves the outer loop directly.
                    If fRemoveTask Then
                        Exit For
                    Else
                        If bgwMonitoringjob.CancellationPending Then
                            Exit Do
                        End If
                    End If
                Next
                ' Progress 50 carries the pending KeyValuePair to ProgressChanged. e.Result is
                ' then cleared so a later pass that removes a task without setting a result does
                ' not report the old one again.
                If fRemoveTask And Not taskForProgress Is Nothing Then
                    RemoveFromTaskList(taskForProgress)
                    bgwMonitoringjob.ReportProgress(1)
                    bgwMonitoringjob.ReportProgress(50, e.Result)
                    e.Result = Nothing
                End If
                bgwMonitoringjob.ReportProgress(1)
                ' A five-second pause between passes limits how often the server is queried for
                ' job status.
                System.Threading.Thread.Sleep(5000)
            Loop
            ' Progress 100 marks that the loop ended normally, whether because the list emptied or
            ' because cancellation was requested.
            bgwMonitoringjob.ReportProgress(100)
        Catch ex As Exception
            ' Any exception ends the worker. It is reported against the last task being checked,
            ' and that task stays in the list, so RunWorkerCompleted will start monitoring again.
            If taskForProgress IsNot Nothing AndAlso taskForProgress.VirtualEnvironment IsNot Nothing Then
                EventTaskErrorOccurred(taskForProgress.VMName, ex.Message, taskForProgress.VMIdentifier, Nothing, taskForProgress.VirtualEnvironment.ServerAddress)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Every report refreshes m_Heartbeat. Only progress 50 whose payload is a KeyValuePair with a
    ''' non-Nothing VM leads to further work, and that work uses a copy of the VM. The whole body
    ''' sits in a Try whose Catch does nothing, so no exception leaves this handler.
    ''' </summary>
    Private Shared Sub m_bgwMonitoringJob_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            m_Heartbeat = DateTime.Now
            If e.ProgressPercentage <> 50 Then
                Exit Sub
            End If
            If e.UserState Is Nothing Then
                Exit Sub
            End If

            If TypeOf e.UserState Is KeyValuePair(Of TaskSuccessEvent, VirtualMachine) Then
                Dim UserStateAsKVP As KeyValuePair(Of TaskSuccessEvent, VirtualMachine) = CType(e.UserState, KeyValuePair(Of TaskSuccessEvent, VirtualMachine))
                If UserStateAsKVP.Value Is Nothing Then
                    Exit Sub
                End If
                Dim VMOfTask As VirtualMachine = UserStateAsKVP.Value.Copy
                Select Case UserStateAsKVP.Key
                    ' Cloning runs as a chain of commands. The remaining follow-up commands are
                    ' stored as a serialized list in the VM's settings rows. Each finished job
                    ' takes the first command, inserts the VM identifier into it, runs it, stores
                    ' the new job identifier and queues that job. The queued job is tseCloneVM
                    ' while commands remain and tseCloneVMComplete once the list is empty. For
                    ' example, with three stored commands, the first finished job runs command one
                    ' and leaves two, so the next job is tseCloneVM; after command three the job
                    ' is queued as tseCloneVMComplete.
                    Case TaskSuccessEvent.tseCloneVM
                        Using DB As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess
                            Dim SettingsDictionary As Dictionary(Of VESettings, String) = DB.GetSettingsDictionary(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization)
                            Dim strFollowUpTaskIdentifier As String = Nothing
                            Dim strNewTaskIdentifier As String = Nothing
                            Dim CloningJob As TaskEntry = Nothing
                            Dim strFollowUpAction As String = Nothing
                            Dim strFollowUpActionCommands As List(Of String) = Nothing
                            SettingsDictionary.TryGetValue(VESettings.ssCloneVMTaskIdentifier, strFollowUpTaskIdentifier)
                            SettingsDictionary.TryGetValue(VESettings.ssCloneVMFollowUpActionCommands, strFollowUpAction)
                            ' If the stored list cannot be deserialized, an error is raised and
                            ' the list stays Nothing, so the branch below clears the follow-up
                            ' action.
                            If Not String.IsNullOrEmpty(strFollowUpAction) Then
                                Try
                                    strFollowUpActionCommands = StringToList(Of String)(strFollowUpAction)
                                Catch ex As Exception
                                    Dim strMessage As String = String.Format(MSHResources.GetString("ErrorRetrievingFollowUpJob"), ex.Message)
                                    EventTaskErrorOccurred(VMOfTask.Name, strMessage, String.Empty, strFollowUpTaskIdentifier, VMOfTask.VMVirtualEnvironment.ServerAddress)
                                End Try
                            End If
                            ' With no commands left, the follow-up action setting is cleared. If a
                            ' task identifier is stored, that job is watched as
                            ' tseCloneVMComplete, using the DBIndex text as its VM identifier.
                            If strFollowUpActionCommands Is Nothing OrElse strFollowUpActionCommands.Count = 0 Then
                                ' We do not receive cloning information from MSHell, we stop here and cloud events will not update
                                DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMFollowUpAction, String.Empty, User.vCCUser.GetUserIdentity.FullName)
                                If Not String.IsNullOrEmpty(strFollowUpTaskIdentifier) Then
                                    CloningJob = New TaskEntry(strFollowUpTaskIdentifier, VMOfTask.DBIndex.ToString, VMOfTask.Name, VMOfTask.DBIndex, VMOfTask.VMVirtualEnvironment, TaskSuccessEvent.tseCloneVMComplete)
                                    AddToTasklist(CloningJob)
                                End If
                            Else
                                ' A deleted VM, or one with no identifier, cannot be inserted into
                                ' the next command, so only the stored job is watched until
                                ' completion.
                                If VMOfTask.PowerStatus = PowerState.vmDeleted OrElse String.IsNullOrEmpty(VMOfTask.Identifier) Then
                                    If Not String.IsNullOrEmpty(strFollowUpTaskIdentifier) Then
                                        CloningJob = New TaskEntry(strFollowUpTaskIdentifier, VMOfTask.DBIndex.ToString, VMOfTask.Name, VMOfTask.DBIndex, VMOfTask.VMVirtualEnvironment, TaskSuccessEvent.tseCloneVMComplete)
                                        AddToTasklist(CloningJob)
                                    End If
                                Else
                                    Dim CollectionOfCloningResults As Collection(Of PSObject) = Nothing
                                    Try
                                        ' The first command is removed from the in-memory list
                                        ' before it runs. The shortened list is written back only
                                        ' when a new job identifier is found below, so after a
                                        ' failed call the stored settings still hold the full
                                        ' list.
                                        Dim strCurrentCall As String = String.Format(strFollowUpActionCommands(0), VMOfTask.Identifier)
                                        strFollowUpActionCommands.RemoveAt(0)
                                        Using PowerShellHelper As New CPowershellHelper(VMOfTask.VMVirtualEnvironment)
                                            PowerShellHelper.PrepareForSCVMM()
                                            CollectionOfCloningResults = PowerShellHelper.ExecuteCommand(strCurrentCall, False)
                                        End Using
                                    Catch ex As MSHPowerShellInvocationException
                                        ' Invocation errors are reported with their own message;
                                        ' any other exception goes through GetReadableSCVMMError
                                        ' first.
                                        EventTaskErrorOccurred(VMOfTask.Name, ex.Message, String.Empty, Nothing, VMOfTask.VMVirtualEnvironment.ServerAddress)
                                    Catch ex As Exception
                                        EventTaskErrorOccurred(VMOfTask.Name, GetReadableSCVMMError(ex.Message), String.Empty, Nothing, VMOfTask.VMVirtualEnvironment.ServerAddress)
                                    End Try
                                    If CollectionOfCloningResults IsNot Nothing AndAlso CollectionOfCloningResults.Count > 0 Then
                                        Try
                                            Dim strJobDescription As String = String.Empty
                                            ' Scans all returned objects, and the last object
                                            ' whose ObjectType is Job supplies the job identifier.
                                            ' Its description comes from Description, or from Name
                                            ' when Description is empty. Without any Job object,
                                            ' the ID of the last returned object is used instead.
                                            For Each PS As PSObject In CollectionOfCloningResults
                                                Dim strObjectType As String = Nothing
                                                SetStringFromPSPropertyInfo(PS.Properties("ObjectType"), strObjectType)
                                                If String.Equals(strObjectType, "Job", StringComparison.InvariantCultureIgnoreCase) Then
                                                    SetGuidStringFromPSPropertyInfo(PS.Properties("ID"), strNewTaskIdentifier)
                                                    SetStringFromPSPropertyInfo(PS.Properties("Description"), strJobDescription)
                                                    If String.IsNullOrEmpty(strJobDescription) Then
                                                        SetStringFromPSPropertyInfo(PS.Properties("Name"), strJobDescription)
                                                    End If
                                                End If
                                            Next
                                            If String.IsNullOrEmpty(strNewTaskIdentifier) Then
                                                strNewTaskIdentifier = CollectionOfCloningResults(CollectionOfCloningResults.Count - 1).Properties("ID").Value.ToString
                                            End If
                                            If Not String.IsNullOrEmpty(strNewTaskIdentifier) Then
                                                ' The new job identifier is written both as the
                                                ' follow-up action and as the clone task identifier,
                                                ' so the next round reads it back via
                                                ' ssCloneVMTaskIdentifier. The remaining commands
                                                ' are stored re-serialized, or as an empty string
                                                ' when none are left.
                                                DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMFollowUpAction, strNewTaskIdentifier, User.vCCUser.GetUserIdentity.FullName)
                                                DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMFollowUpActionDescription, strJobDescription, User.vCCUser.GetUserIdentity.FullName)
                                                DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMTaskIdentifier, strNewTaskIdentifier, User.vCCUser.GetUserIdentity.FullName)
                                                Dim strFollowUpActionCommandsString As String = Nothing
                                                Dim TaskSuccessEventForFollowUp As TaskSuccessEvent
                                                If strFollowUpActionCommands IsNot Nothing AndAlso strFollowUpActionCommands.Count > 0 Then
                                                    strFollowUpActionCommandsString = ListToString(strFollowUpActionCommands)
                                                    TaskSuccessEventForFollowUp = TaskSuccessEvent.tseCloneVM
                                                Else
                                                    strFollowUpActionCommandsString = String.Empty
                                                    TaskSuccessEventForFollowUp = TaskSuccessEvent.tseCloneVMComplete
                                                End If
                                                DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMFollowUpActionCommands, strFollowUpActionCommandsString, User.vCCUser.GetUserIdentity.FullName)
                                                EventCloneVMTaskIdentifier(strNewTaskIdentifier)

                                                CloningJob = New TaskEntry(strNewTaskIdentifier, VMOfTask.DBIndex.ToString, VMOfTask.Name, VMOfTask.DBIndex, VMOfTask.VMVirtualEnvironment, TaskSuccessEventForFollowUp)
                                                AddToTasklist(CloningJob)
                                            End If
                                        Catch ex As Exception
                                            EventTaskErrorOccurred(VMOfTask.Name, ex.Message, VMOfTask.Identifier, strNewTaskIdentifier, VMOfTask.VMVirtualEnvironment.ServerAddress)
                                        End Try
                                    End If

                                End If

                            End If
                        End Using
                    Case TaskSuccessEvent.tseCloneVMComplete
                        Using DB As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess
                            ' Clears the follow-up action before raising the completion event, so
                            ' the VM is no longer marked as having a pending clone step.
                            DB.SetSetting(VMOfTask.DBIndex, VirtualEnvironmentType.MSHVirtualization, VESettings.ssCloneVMFollowUpAction, String.Empty, User.vCCUser.GetUserIdentity.FullName)
                        End Using
                        EventCloneVMTaskComplete(VMOfTask)
                    Case TaskSuccessEvent.tseCreateVMComplete
                        EventCreateVMTaskComplete(VMOfTask)
                    Case TaskSuccessEvent.tseDestroyVM
                        ' Completion of a destroy job starts the VM again asynchronously with a
                        ' temporary helper, which the Finally block disposes even if starting
                        ' fails.
                        Dim PSHelper As New CPowershellHelper(VMOfTask.VMVirtualEnvironment)
                        Try
                            PSHelper.PrepareForSCVMM()
                            StartVMViaPSHelper(PSHelper, VMOfTask, True)
                        Finally
                            PSHelper.Dispose()
                        End Try
                    Case TaskSuccessEvent.tsePoweredon
                        ' Completed power jobs, which are queued by RequestStateChangeViaPSHelper
                        ' as tsePoweredon, only trigger a refresh of the VM's power status.
                        EventRefreshVMPowerStatus(VMOfTask)
                    Case TaskSuccessEvent.tseFailoverComplete
                        EventRefreshChildProperties(VMOfTask)
                    Case TaskSuccessEvent.tseDeleteVM
                        ' A deleted VM is announced by its identifier only, taken from the
                        ' placeholder that DoWork built from the stored task.
                        EventObjectChildDeleted(VMOfTask.Identifier)
                    Case Else
                        ' Catch-all for entries where done action has no complete
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub m_bgwMonitoringjob_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' When the worker ends with tasks still listed, for example after cancellation or an
        ' exception, monitoring is restarted after 500 ms with no new task.
        If m_lstTasks.Count > 0 Then
            Threading.Thread.Sleep(500)
            StartMonitoringJob(Nothing)
        End If
    End Sub

#End Region

    Public Overrides Function CreateVM(ByVal CreateProperties As CreatePropertiesToCommit, ByRef CreateTaskIdentifier As String) As Boolean
        ' Always returns False, without assigning CreateTaskIdentifier.
        Return False
    End Function

End Class
