Imports prileno.vVE.Controls

''' <summary>
''' The grid of a host's virtual machines (FarmFolderUI), as the tree shows it for a host imported
''' with its environment, and its batch actions.
''' </summary>
Public Class VMGridTests

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheHostsGridStopsAndStartsTheSelectedVMs(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, platform)
            Dim host As String = VEFixture.ImportHosts(tree, environment)
            ' the machines of an ESX host; every machine of a Hyper-V environment
            Dim machines As List(Of VirtualMachine) = VEFixture.Connect(environment).GetVirtualMachines(True).Values.Where(Function(vm) platform = "Hyper-V" OrElse vm.VMHost.Name = host).ToList()

            Dim grid As FarmFolderUI = VEFixture.Open(Of FarmFolderUI)(tree, {environment.DisplayName, host}, Function(g) machines.All(Function(vm) VEFixture.Column(g, "ObjectName").Contains(vm.Name)))
            Dim common As Object = VEFixture.Field(Of Object)(grid, "m_clsCommon")
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.All(Of C1.Win.C1FlexGrid.C1FlexGrid)(grid).First()
            For Each action As String In {"tsbStop", "tsbStart"}
                Dim state As PowerState = If(action = "tsbStop", PowerState.PowerOff, PowerState.PowerOn)
                Dim changing As List(Of String) = machines.Where(Function(vm) VEFixture.VMNamed(environment, vm.Name).PowerStatus <> state).Select(Function(vm) vm.Name).ToList()
                VEFixture.Field(Of ToolStripItem)(grid, "tsbSelectAll").PerformClick()
                Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(grid, action).PerformClick()))
                ' the machines change, and the grid shows each changed one in its new state
                Dim image As Drawing.Image = VEFixture.Field(Of Drawing.Image)(common, If(action = "tsbStop", "m_imgVMOff", "m_imgVMOn"))
                VEFixture.WaitFor(Function() machines.All(Function(vm) VEFixture.VMNamed(environment, vm.Name).PowerStatus = state) AndAlso
                                      Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Where(Function(row) changing.Contains(CStr(flex(row, "ObjectName")))).All(Function(row) flex.GetCellRange(row, flex.Cols("PowerStatus").Index).Image Is image), action)
            Next
        End Sub)
    End Sub

End Class
