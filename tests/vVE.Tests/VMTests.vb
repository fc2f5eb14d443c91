Imports prileno.vVE.Controls

''' <summary>
''' The tab of one virtual machine (ServerClientUI) on an environment of each stand-in.
''' </summary>
Public Class VMTests

    Private Shared Function OpenTab(ByVal host As Form, ByVal connector As VEConnector, ByVal environment As VirtualEnvironment, ByVal vm As VirtualMachine) As ServerClientUI
        VEFixture.LoadModule()
        Dim tab As New ServerClientUI
        tab.Dock = DockStyle.Fill
        host.Controls.Add(tab)
        host.Show()
        tab.Initialize(connector, Nothing, New prileno.vCCCommonLib.Factory.TreeNodeItem() With {.Id = 7, .Text = vm.Name})
        tab.EnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{1, environment}}
        tab.LoadDatas(New Dictionary(Of VESettings, String) From {{VESettings.Parent_VM_ID, vm.Identifier}, {VESettings.VirtualEnvironmentsId, "1"}}, True)
        VEFixture.WaitFor(Function() VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM") IsNot Nothing)
        Return tab
    End Function

    ''' <summary>
    ''' Clicks an enabled button of the tab, confirms, and waits until the task it starts is done
    ''' and the tab, refreshed, shows the VM in the expected state.
    ''' </summary>
    Private Shared Sub ClickAndSee(ByVal connector As VEConnector, ByVal tab As ServerClientUI, ByVal button As String, ByVal expected As Func(Of VirtualMachine, Boolean))
        Dim item As ToolStripItem = VEFixture.Field(Of ToolStripItem)(tab, button)
        Assert.True(item.Enabled, button)
        ' the task the action starts, where the connector runs it as one, ends first
        Dim tasks As New List(Of String)
        Dim started As VEConnector.CloneVMTaskIdentifierEventHandler = Sub(id) tasks.Add(id)
        AddHandler VEConnector.CloneVMTaskIdentifier, started
        Dim messages As List(Of String) = VEFixture.Answering(DialogResult.Yes, Sub() item.PerformClick())
        RemoveHandler VEConnector.CloneVMTaskIdentifier, started
        Assert.Single(messages)
        For Each id As String In tasks
            VEFixture.WaitFor(Function() connector.GetTaskStatus(id, Nothing, VEStructureTypes.VirtualMachine).State <> TaskStatus.Running)
        Next
        VEFixture.WaitFor(Function()
                              Dim vm As VirtualMachine = VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM")
                              If vm IsNot Nothing AndAlso expected(vm) Then Return True
                              If vm IsNot Nothing Then VEFixture.Field(Of ToolStripItem)(tab, "tsbRefresh").PerformClick()
                              Threading.Thread.Sleep(200)
                              Return False
                          End Function)
    End Sub

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheTabRunsThePowerAndGuestOperationsOfItsVM(ByVal platform As String)
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Using host As New Form, db01Host As New Form
            Dim tab As ServerClientUI = OpenTab(host, connector, environment, VEFixture.VMNamed(connector, "web01"))

            ClickAndSee(connector, tab, "tsbPause", Function(vm) vm.PowerStatus = PowerState.Paused OrElse vm.PowerStatus = PowerState.Suspended)
            ClickAndSee(connector, tab, "tsbStart", Function(vm) vm.PowerStatus = PowerState.PowerOn)
            ClickAndSee(connector, tab, "tsbReset", Function(vm) vm.PowerStatus = PowerState.PowerOn)
            ClickAndSee(connector, tab, "tsbGuestReboot", Function(vm) vm.PowerStatus = PowerState.PowerOn)
            ClickAndSee(connector, tab, "tsbGuestShutdown", Function(vm) vm.PowerStatus = PowerState.PowerOff)
            ClickAndSee(connector, tab, "tsbStart", Function(vm) vm.PowerStatus = PowerState.PowerOn)
            ClickAndSee(connector, tab, "tsbStop", Function(vm) vm.PowerStatus = PowerState.PowerOff)
            If connector.NotSupportedVEFunctions.Contains(VEFunctions.ConvertToTemplate) Then
                Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsbConvertInTemplate").Available)
            Else
                ClickAndSee(connector, tab, "tsbConvertInTemplate", Function(vm) vm.IsTemplate)
            End If

            Dim db01 As ServerClientUI = OpenTab(db01Host, connector, environment, VEFixture.VMNamed(connector, "db01"))
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(db01, "tsbDeleteVM").PerformClick()))
            VEFixture.WaitFor(Function() Not connector.IsExistsVMOrTemplate("db01"))
        End Using
    End Sub

    <Fact>
    Public Sub TheTabMigratesItsVMToTheHostPicked()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Vim25Api.StandIn.VSphereServers.Register(environment.ServerAddress, VEFixture.User, VEFixture.Password).AddHost("esx02.contoso.local")
        Dim connector As New prileno.vVE.vVM.ESXEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Using host As New Form, user As New WizardUser
            Dim tab As ServerClientUI = OpenTab(host, connector, environment, VEFixture.VMNamed(connector, "web01"))
            user.Then("SelectCloneProperties", Sub(d) WizardUser.BrowseTarget(d, VEStructureTypes.HostSystem))
            user.Then("SelectProperty", Sub(d)
                                            Dim hosts As ComboBox = WizardUser.Find(Of ComboBox)(d, "cboValues")
                                            hosts.SelectedIndex = hosts.Items.Cast(Of VEStructureItem).ToList().FindIndex(Function(h) h.Name = "esx02.contoso.local")
                                            WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                        End Sub)
            user.Then("SelectCloneProperties", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
            VEFixture.Field(Of ToolStripItem)(tab, "tsbMigrate").PerformClick()
            user.Verify()
        End Using
        Assert.Equal("esx02.contoso.local", VEFixture.VMNamed(connector, "web01").VMHost.Name)
    End Sub

    <Fact>
    Public Sub TheTabRepairsAVMWhoseMigrationFailed()
        Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
        ScvmmStandIn.ScvmmServers.Register(environment.ServerAddress, VEFixture.User, VEFixture.Password).AddVirtualMachine("app01", "MigrationFailed")
        Dim connector As New prileno.vVE.vMSH.MSHEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Using host As New Form
            Dim tab As ServerClientUI = OpenTab(host, connector, environment, VEFixture.VMNamed(connector, "app01"))
            Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsbStart").Enabled)
            ClickAndSee(connector, tab, "tsbRepairVM", Function(vm) vm.PowerStatus = PowerState.PowerOff)
        End Using
    End Sub

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheTabLoadsNoVMWhenTheEnvironmentRefusesTheConnection(ByVal platform As String)
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Dim vm As VirtualMachine = VEFixture.VMNamed(connector, "web01")
        Dim refused As VirtualEnvironment = environment.Copy()
        refused.Password = "wrong"
        Using host As New Form
            Dim tab As New ServerClientUI
            host.Controls.Add(tab)
            host.Show()
            tab.Initialize(connector, Nothing, New prileno.vCCCommonLib.Factory.TreeNodeItem() With {.Id = 7, .Text = vm.Name})
            tab.EnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{1, refused}}
            Dim worker As ComponentModel.BackgroundWorker
            Dim messages As List(Of String) = VEFixture.Answering(DialogResult.OK, Sub()
                                                                                     tab.LoadDatas(New Dictionary(Of VESettings, String) From {{VESettings.Parent_VM_ID, vm.Identifier}, {VESettings.VirtualEnvironmentsId, "1"}}, True)
                                                                                     worker = VEFixture.Field(Of ComponentModel.BackgroundWorker)(tab, "m_bgwMyWorker")
                                                                                     VEFixture.WaitFor(Function() Not worker.IsBusy)
                                                                                 End Sub)
            ' the refusal is shown with the environment's address
            Assert.Contains(environment.ServerAddress, Assert.Single(messages))
            Assert.Null(VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM"))
            Assert.False(VEFixture.Field(Of ToolStripItem)(tab, "tsbStop").Enabled)
        End Using
    End Sub

End Class
