Imports prileno.vVE.vMSH
Imports ScvmmStandIn

''' <summary>
''' The Hyper-V connector against the SCVMM stand-in: each test has a server of its own.
''' </summary>
Public Class MSHEnvironmentTests

    Private Const User As String = "CONTOSO\vmmadmin"
    Private Const Password As String = "Pa55word"

    ''' <summary>
    ''' Jobs take one second, so synchronous calls and the 1.5-second sleeps below finish quickly.
    ''' Tests that lengthen jobs set this back to one second in Finally.
    ''' </summary>
    Shared Sub New()
        ScvmmServer.JobSeconds = 1
    End Sub

    Private Shared Function NewEnvironment() As VirtualEnvironment
        ' "vmm" plus the first 8 of the GUID's 32 hex digits gives each test a server, and so an
        ' inventory, of its own. State changed by one test is therefore not seen by another.
        Dim serverName As String = "vmm" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ScvmmServers.Register(serverName, User, Password)
        Dim environment As New VirtualEnvironment
        environment.ServerAddress = serverName
        environment.Username = User
        environment.Password = Password
        ' 5985 is the WinRM HTTP port.
        environment.Port = 5985
        Return environment
    End Function

    Private Shared Function Connect() As MSHEnvironment
        Dim environment As VirtualEnvironment = NewEnvironment()
        Dim connector As New MSHEnvironment(environment)
        ' Connecting must succeed, so every test that calls Connect starts from a connected
        ' connector.
        Assert.True(connector.ConnectEnvironment4Job(environment))
        Return connector
    End Function

    Private Shared Function VMNamed(connector As MSHEnvironment, name As String) As VirtualMachine
        ' The inventory is read afresh on each call, so an assertion after an operation sees the
        ' state it left. Single fails when no machine, or more than one, has the name.
        Return connector.GetVirtualMachinesAndTemplates(True).Values.Single(Function(vm) vm.Name = name)
    End Function

    <Fact>
    Public Sub DialogValidatesTheRightPasswordAndShowsTheErrorForAWrongOne()
        Dim environment As VirtualEnvironment = NewEnvironment()
        Dim isValid As Boolean
        ' ValidateEnvironmentSettings returns its verdict through the ByRef isValid.
        Call New MSHDialogs().ValidateEnvironmentSettings(environment.ServerAddress, User, Password, 5985, isValid)
        Assert.True(isValid)

        ' isValid is reset first, so the False asserted at the end comes from the second call.
        isValid = False
        Dim answered As Integer
        ' The wrong password shows a modal error that would block the call. The timer ticks
        ' through that dialog's message loop, closes every modal form with OK and counts each one.
        Using timer As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       For Each form As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Where(Function(f) f.Modal).ToList()
                                           answered += 1
                                           form.DialogResult = Windows.Forms.DialogResult.OK
                                       Next
                                   End Sub
            timer.Start()
            Call New MSHDialogs().ValidateEnvironmentSettings(environment.ServerAddress, User, "wrong", 5985, isValid)
        End Using
        ' Exactly one modal form, the error, was answered.
        Assert.Equal(1, answered)
        Assert.False(isValid)
    End Sub

    <Fact>
    Public Sub ListsVirtualMachinesAndTemplatesWithTheirState()
        Dim connector As MSHEnvironment = Connect()

        Dim vms As Dictionary(Of String, VirtualMachine) = connector.GetVirtualMachines()
        Assert.Equal({"db01", "web01"}, vms.Values.Select(Function(vm) vm.Name).OrderBy(Function(n) n))
        Assert.Equal(PowerState.PowerOn, vms.Values.Single(Function(vm) vm.Name = "web01").PowerStatus)
        Assert.Equal("HV02", vms.Values.Single(Function(vm) vm.Name = "db01").VMHost.Name)
        Assert.Equal("W2019-Template", connector.GetTemplates().Values.Single().Name)
        Assert.Equal("db01", connector.GetVirtualMachineOrTemplateByName("db01", False).Name)
    End Sub

    <Fact>
    Public Sub PowerOperationsChangeTheStateInTheInventory()
        Dim connector As MSHEnvironment = Connect()

        ' With False, each call returns once the state has changed, as the following reads show;
        ' with True, as in the cancel test, the job is still running when the call returns.
        Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(VMNamed(connector, "db01"), False))
        Assert.Equal(PowerState.PowerOn, VMNamed(connector, "db01").PowerStatus)
        Assert.Equal(VEFunctionsResult.Complete, connector.PauseVM(VMNamed(connector, "db01"), False))
        Assert.Equal(PowerState.Paused, VMNamed(connector, "db01").PowerStatus)
        ' Starting from Paused brings the machine back on, so Reset and the guest reboot below act
        ' on a running machine.
        Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(VMNamed(connector, "db01"), False))
        Assert.Equal(VEFunctionsResult.Complete, connector.ResetVM(VMNamed(connector, "db01"), False))
        Assert.Equal(VEFunctionsResult.Complete, connector.GuestSystemReboot(VMNamed(connector, "db01"), False))
        Assert.Equal(PowerState.PowerOn, VMNamed(connector, "db01").PowerStatus)
        Assert.Equal(VEFunctionsResult.Complete, connector.GuestSystemShutdown(VMNamed(connector, "db01"), False))
        Assert.Equal(PowerState.PowerOff, VMNamed(connector, "db01").PowerStatus)

        ' a VM that is off can't be stopped, paused or reset
        Assert.Equal(VEFunctionsResult.PowerStateFailed, connector.StopVM(VMNamed(connector, "db01"), False))
        ' Reset fails the same way on a machine that is off.
        Assert.Equal(VEFunctionsResult.PowerStateFailed, connector.ResetVM(VMNamed(connector, "db01"), False))
    End Sub

    <Fact>
    Public Sub AJobIsMonitoredAndCanBeCanceled()
        Dim connector As MSHEnvironment = Connect()
        Dim taskIdentifier As String = Nothing
        ' The connector reports the job's identifier through the shared CloneVMTaskIdentifier
        ' event, here for a stop. The handler is removed in Finally.
        Dim handler As VEConnector.CloneVMTaskIdentifierEventHandler = Sub(id) taskIdentifier = id
        AddHandler VEConnector.CloneVMTaskIdentifier, handler
        ' A 60-second job is still running when its status is read.
        ScvmmServer.JobSeconds = 60
        Try
            ' With True, StopVM returns Complete while its job is still running.
            Assert.Equal(VEFunctionsResult.Complete, connector.StopVM(VMNamed(connector, "web01"), True))

            Assert.Equal(TaskStatus.Running, connector.GetTaskStatus(taskIdentifier, Nothing, VEStructureTypes.VirtualMachine).State)
            ' Cancelling reports Executed, and the status then reads Cancelled.
            Assert.Equal(VEFunctionsResult.Executed, connector.CancelTask(taskIdentifier, Nothing))
            Assert.Equal(TaskStatus.Cancelled, connector.GetTaskStatus(taskIdentifier, Nothing, VEStructureTypes.VirtualMachine).State)
            ' a synchronous copy waiting on the canceled job ends with a failure
            Dim copy As New CopyResult With {.Result = CloneCreateResults.Complete}
            ' WaitForCopyJob runs on a background thread with a 10-second limit, so a wait that
            ' never ends fails the test rather than hanging it.
            Dim waiter As New Threading.Thread(Sub() connector.WaitForCopyJob(taskIdentifier, copy)) With {.IsBackground = True}
            waiter.Start()
            Assert.True(waiter.Join(10000))
            Assert.Equal(CloneCreateResults.Clone_Unknown_Failure, copy.Result)
            ' web01 is still on, because its stop job was cancelled.
            Assert.Equal(PowerState.PowerOn, VMNamed(connector, "web01").PowerStatus)
        Finally
            ScvmmServer.JobSeconds = 1
            RemoveHandler VEConnector.CloneVMTaskIdentifier, handler
        End Try
    End Sub

    <Fact>
    Public Sub ASynchronousTemplateCopyThatStartsNoJobReturnsItsError()
        Dim connector As MSHEnvironment = Connect()
        Dim template As VirtualMachine = connector.GetTemplates().Values.Single()
        Dim copy As CopyResult = Nothing
        ' The copy runs on a background worker joined with a 10-second limit, so a call that never
        ' returns fails the test.
        Dim worker As New Threading.Thread(Sub() copy = connector.CopyVMTemplate("W2019-Copy", "copy", template.Identifier, False)) With {.IsBackground = True}
        worker.Start()
        Assert.True(worker.Join(10000))
        Assert.Equal(CloneCreateResults.ErrorOccurred, copy.Result)
    End Sub

    <Fact>
    Public Sub TheTaskListShowsTheFinishedJobsOfTheVM()
        Dim connector As MSHEnvironment = Connect()
        Dim db01 As VirtualMachine = VMNamed(connector, "db01")
        Assert.Equal(VEFunctionsResult.Complete, connector.StartVM(db01, False))

        ' The filter keeps the last 20 entries after one hour ago, given as a file time in text,
        ' for db01 only.
        Dim filter As New Dictionary(Of SearchOptions, String) From {
            {SearchOptions.Flags, CStr(GetTasksFlag.ShowLastEntries20)},
            {SearchOptions.ShowAfterDate, DateTime.Now.AddHours(-1).ToFileTime().ToString()},
            {SearchOptions.TaskEntityId, db01.Identifier}}
        ' Single holds because db01's only job in that window is the Start above, which has
        ' finished as TaskDone.
        Dim task As TaskItemComplete = connector.GetTasks(filter).Values.Single()
        Assert.Equal(TaskStatus.TaskDone, task.State)
        Assert.Equal("db01", task.EntityName)
    End Sub

    <Fact>
    Public Sub ReadsHostsWithDatastoresAndNetworksAndTheLibrary()
        ' HV01 has one datastore, C:\, and a Production network. LIB01 has the single
        ' MSSCVMMLibrary share. GetDatastores, given HV01's identifier, returns the same C:\
        ' entry.
        Dim connector As MSHEnvironment = Connect()

        Dim infrastructure As SortedList(Of String, VEStructureItem) = connector.GetEnvironmentInfrastructure()
        Dim hv01 As VEStructureItem = infrastructure.Values.Single(Function(item) item.Name = "HV01")
        Assert.Equal("C:\", hv01.Datastores.Values.Single().Name)
        Assert.Contains(hv01.Networks.Values, Function(network) network.Name = "Production")
        Assert.Equal("MSSCVMMLibrary", infrastructure.Values.Single(Function(item) item.Name = "LIB01").Datastores.Values.Single().Name)
        Assert.Equal("C:\", connector.GetDatastores(hv01.Identifier).Values.Single().Name)
    End Sub

    <Fact>
    Public Sub ClonesAStoppedVMAndDeletesARunningOne()
        Dim connector As MSHEnvironment = Connect()
        ' web01's host becomes the target; the assertion below shows it is HV01.
        Dim hv01 As VEHost = VMNamed(connector, "web01").VMHost
        Dim sources As New PropertiesToCommit(VirtualEnvironmentType.MSH)
        sources.VirtualMachineItem = New VEStructureItem("db01", VMNamed(connector, "db01").Identifier, VEStructureTypes.VirtualMachine)
        sources.Host = New VEStructureItem(hv01.Name, hv01.HostIdentifier, VEStructureTypes.VMHost)
        ' The name contains an apostrophe, yet the lookups and the delete by name below must still
        ' find the machine.
        sources.VMName = "db'02"
        sources.SCVMMFilePath = "C:\VMs"
        Dim taskIdentifier As String = Nothing

        ' CloneVM fills taskIdentifier ByRef with the job to poll.
        Assert.Equal(CloneCreateResults.Complete, connector.CloneVM(sources, taskIdentifier))
        ' 1.5 seconds outlast the one-second job, so its status is final when read.
        Threading.Thread.Sleep(1500)
        Assert.Equal(TaskStatus.Success, connector.GetTaskStatus(taskIdentifier, Nothing, VEStructureTypes.VirtualMachine).State)
        Assert.Equal("HV01", VMNamed(connector, "db'02").VMHost.Name)

        ' a running VM is stopped first, then removed; a VM known by its name alone is found by it
        Assert.True(connector.DeleteVM(VMNamed(connector, "web01")))
        Assert.True(connector.DeleteVM(New VirtualMachine("db'02")))
        ' The pause lets both removals finish before the lookups, which must then return Nothing.
        Threading.Thread.Sleep(1500)
        Assert.Null(connector.GetVirtualMachineOrTemplateByName("web01", False))
        Assert.Null(connector.GetVirtualMachineOrTemplateByName("db'02", False))
    End Sub

    ''' <summary>
    ''' Works like the clone above, but the source is the template and no SCVMMFilePath is given.
    ''' </summary>
    <Fact>
    Public Sub CreatesAVMFromATemplateOnAHost()
        Dim connector As MSHEnvironment = Connect()
        Dim template As VirtualMachine = connector.GetTemplates().Values.Single()
        Dim hv01 As VEHost = VMNamed(connector, "web01").VMHost
        Dim sources As New PropertiesToCommit(VirtualEnvironmentType.MSH)
        sources.VirtualMachineItem = New VEStructureItem(template.Name, template.Identifier, VEStructureTypes.VirtualMachine)
        sources.Host = New VEStructureItem(hv01.Name, hv01.HostIdentifier, VEStructureTypes.VMHost)
        sources.VMName = "app01"
        Dim taskIdentifier As String = Nothing

        Assert.Equal(CloneCreateResults.Complete, connector.CloneVM(sources, taskIdentifier))
        ' As in the clone test, 1.5 seconds outlast the one-second job before its status is read.
        Threading.Thread.Sleep(1500)
        Assert.Equal(TaskStatus.Success, connector.GetTaskStatus(taskIdentifier, Nothing, VEStructureTypes.VirtualMachine).State)
        Assert.Equal("HV01", VMNamed(connector, "app01").VMHost.Name)
    End Sub

End Class
