Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.Controls

''' <summary>
''' The tab of a node's virtual machine (ServerClientUI), as the tree shows it for a template node
''' with its machine assigned.
''' </summary>
Public Class VMTests

    ''' <summary>
    ''' Clicks an enabled button of the tab and confirms; the tab follows the machine on its own until
    ''' it shows the state expected, with the buttons of that state.
    ''' </summary>
    Private Shared Sub ClickAndSee(ByVal tab As ServerClientUI, ByVal button As String, ByVal expected As PowerState, ByVal enabled As String)
        ' The toolbar item is looked up on the tab by its member name, so the button argument must
        ' match that name, such as "tsbPause".
        Dim item As ToolStripItem = VEFixture.Field(Of ToolStripItem)(tab, button)
        ' The button's name is the assertion message, so a failed step says which button was
        ' disabled; PerformClick on a disabled ToolStripItem raises no Click, and the step would
        ' otherwise only time out.
        Assert.True(item.Enabled, button)
        ' a cancelled job stays among those the Hyper-V connector monitors for ten minutes
        Dim monitored As Integer = prileno.vVE.vMSH.MSHEnvironment.TaskCount
        ' Exactly one dialog, the confirmation, must be answered Yes during the click; no dialog,
        ' or a second message, fails the step.
        Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() item.PerformClick()))
        ' the job the click started ends first
        VEFixture.WaitFor(Function() prileno.vVE.vMSH.MSHEnvironment.TaskCount <= monitored AndAlso VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM").PowerStatus = expected AndAlso VEFixture.Field(Of ToolStripItem)(tab, enabled).Enabled,
                          button & ": " & VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM").PowerStatus.ToString())
    End Sub

    ''' <summary>
    ''' Runs once for each connector from VEFixture.Connectors and chains the steps, so each one
    ''' starts from the state the last one left. The first step is Pause, so web01 must be running
    ''' when it is added. Each step names the button that its resulting state must enable.
    ''' </summary>
    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheTabRunsThePowerAndGuestOperationsAndItsButtonsFollowTheVM(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, platform)
            ' db01 is a second machine in the same environment. Its tab is fetched again after
            ' web01's steps and is then used only for the delete.
            Dim db01 As ServerClientUI = VEFixture.AddMachine(tree, environment, "db01")
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "web01")

            ' Pausing ends as Suspended on ESX and as Paused on the other connector; in both cases
            ' Start must become enabled.
            ClickAndSee(tab, "tsbPause", If(platform = "ESX", PowerState.Suspended, PowerState.Paused), "tsbStart")
            ClickAndSee(tab, "tsbStart", PowerState.PowerOn, "tsbStop")
            ' Reset leaves the machine on, so the state cannot show that anything happened. Only
            ' the wait for the job count to fall back and for Stop to be enabled shows it.
            ClickAndSee(tab, "tsbReset", PowerState.PowerOn, "tsbStop")
            ' The guest reboot also ends with the machine on; the enabled guest shutdown button
            ' shows the tab reflects that.
            ClickAndSee(tab, "tsbGuestReboot", PowerState.PowerOn, "tsbGuestShutdown")
            ' The guest shutdown turns the machine off, which enables Start again for the
            ' following step.
            ClickAndSee(tab, "tsbGuestShutdown", PowerState.PowerOff, "tsbStart")
            ClickAndSee(tab, "tsbStart", PowerState.PowerOn, "tsbStop")
            ' Stop, given from the on state, ends the chain with the machine off.
            ClickAndSee(tab, "tsbStop", PowerState.PowerOff, "tsbStart")

            ' The predicate makes Open wait until the tab shown for db01 has its machine in
            ' m_clsVM, the field whose state the buttons follow.
            db01 = VEFixture.Open(Of ServerClientUI)(tree, {environment.DisplayName, "db01"}, Function(t) VEFixture.Field(Of VirtualMachine)(t, "m_clsVM") IsNot Nothing)
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(db01, "tsbDeleteVM").PerformClick()))
            ' The delete is judged on the environment, not on the tab: the wait ends once no
            ' machine named db01 is found there.
            VEFixture.WaitFor(Function() VEFixture.VMNamed(environment, "db01") Is Nothing)
        End Sub)
    End Sub

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheTabMigratesItsVMToTheHostPicked(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = Nothing
            Dim target As String = "HV02"
            If platform = "ESX" Then
                environment = VEFixture.NewEsxEnvironment()
                target = "esx02.contoso.local"
                Vim25Api.StandIn.VSphereServers.Register(environment.ServerAddress, VEFixture.User, VEFixture.Password).AddHost(target)
            End If
            ' For Hyper-V, environment is still Nothing here, and AddEnvironment gets no prepared
            ' environment; for ESX it receives the one set up above.
            environment = VEFixture.AddEnvironment(tree, platform, environment:=environment)
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "web01")
            ' The steps run in queue order, each when a dialog it matches is topmost.
            ' SelectCloneProperties is met twice: first to browse for a host, then, after
            ' SelectProperty closes, to confirm.
            Using user As New WizardUser
                user.Then("SelectCloneProperties", Sub(d) WizardUser.BrowseTarget(d, VEStructureTypes.HostSystem))
                user.Then("SelectProperty", Sub(d)
                                                Dim hosts As ComboBox = WizardUser.Find(Of ComboBox)(d, "cboValues")
                                                ' The host is picked by name among the combo box's
                                                ' VEStructureItem entries; if no entry has that
                                                ' name, FindIndex gives -1, which leaves nothing
                                                ' selected.
                                                hosts.SelectedIndex = hosts.Items.Cast(Of VEStructureItem).ToList().FindIndex(Function(h) h.Name = target)
                                                WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                            End Sub)
                user.Then("SelectCloneProperties", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
                ' The click opens the wizard whose dialogs the queued steps answer. Verify then
                ' rethrows a failed step or fails on steps left over.
                VEFixture.Field(Of ToolStripItem)(tab, "tsbMigrate").PerformClick()
                user.Verify()
            End Using
            ' The move is judged on the environment: the wait ends when web01's host carries the
            ' target's name.
            VEFixture.WaitFor(Function() VEFixture.VMNamed(environment, "web01").VMHost.Name = target)
        End Sub)
    End Sub

    <Fact>
    Public Sub TheTabRepairsAVMWhoseMigrationFailed()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
            ScvmmStandIn.ScvmmServers.Register(environment.ServerAddress, VEFixture.User, VEFixture.Password).AddVirtualMachine("app01", "MigrationFailed")
            environment = VEFixture.AddEnvironment(tree, "Hyper-V", environment:=environment)
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "app01")
            ' While the machine is in that state, the tab keeps Start disabled.
            Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsbStart").Enabled)
            ' Repair asks once for confirmation; Start becoming enabled afterwards shows the
            ' machine has left the failed state.
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(tab, "tsbRepairVM").PerformClick()))
            VEFixture.WaitFor(Function() VEFixture.Field(Of ToolStripItem)(tab, "tsbStart").Enabled)
        End Sub)
    End Sub

    <Fact>
    Public Sub TheHyperVTabOffersNoClone()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, VEFixture.AddEnvironment(tree, "Hyper-V"), "web01")
            ' Available being False means the item is not placed in its strip at all, whatever its
            ' parent's visibility. Both the toolbar button and the menu item are checked.
            Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsbClone").Available)
            Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsmClone").Available)
        End Sub)
    End Sub

    <Fact>
    Public Sub TheTabClonesItsVMWithThePlatformsWizard()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "web01")
            ' On ESX the clone button is offered, unlike the Hyper-V case.
            Assert.True(VEFixture.Field(Of ToolStripItem)(tab, "tsbClone").Available)
            Using user As New WizardUser
                ' CloneNamed queues the name, datastore and storage-dialog steps; the loop adds
                ' three Next clicks for the remaining pages.
                user.CloneNamed("web02")
                For i As Integer = 1 To 3
                    user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                Next
                VEFixture.Field(Of ToolStripItem)(tab, "tsbClone").PerformClick()
                user.Verify()
            End Using
            VEFixture.WaitFor(Function() VEFixture.VMNamed(environment, "web02") IsNot Nothing)
            ' Equal memory on web01 and web02 shows the clone took over the source machine's
            ' settings.
            Assert.Equal(VEFixture.VMNamed(environment, "web01").Memory, VEFixture.VMNamed(environment, "web02").Memory)
        End Sub)
    End Sub

    ''' <summary>
    ''' The tasks of the machine, opened from its tab while a task of it runs: the running one is
    ''' listed and cancelled, the machine stays as it was.
    ''' </summary>
    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheTaskViewerListsTheVMsTasksAndCancelsARunningOne(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, platform)
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "db01")
            Vim25Api.StandIn.VSphereServer.TaskSeconds = 60
            ScvmmStandIn.ScvmmServer.JobSeconds = 60
            Dim dialog As Form = Nothing
            Try
                Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(tab, "tsbStart").PerformClick()))
                VEFixture.Field(Of ToolStripItem)(tab, "tsbProtokoll").PerformClick()
                ' The dialog is found by its type name among the open forms; Single fails if it is
                ' not open or is open twice.
                dialog = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "TaskEventsDialog")
                Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "flxEntries")
                ' Rows.Fixed counts the header rows, so the wait ends once the grid holds at least
                ' one task row.
                VEFixture.WaitFor(Function() grid.Rows.Count > grid.Rows.Fixed)
                ' The last row is selected as the task to cancel.
                grid.Row = grid.Rows.Count - 1
                ' Each ToolStrip of the dialog is asked for tsbCancelTask. Items returns Nothing
                ' where the item is absent, and Single requires exactly one strip to hold it.
                Dim cancel As ToolStripItem = WizardUser.All(Of ToolStrip)(dialog).Select(Function(t) t.Items("tsbCancelTask")).Single(Function(i) i IsNot Nothing)
                Assert.True(cancel.Enabled)
                cancel.PerformClick()
                VEFixture.WaitFor(Function() Not cancel.Enabled)
            Finally
                Vim25Api.StandIn.VSphereServer.TaskSeconds = 1
                ScvmmStandIn.ScvmmServer.JobSeconds = 1
                If dialog IsNot Nothing Then dialog.Close()
            End Try
            ' The check runs after the dialog is closed: db01 is still off, so the cancelled Start
            ' job never powered it on.
            Assert.Equal(PowerState.PowerOff, VEFixture.VMNamed(environment, "db01").PowerStatus)
        End Sub)
    End Sub

End Class
