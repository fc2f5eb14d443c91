Imports prileno.vVE.Controls

''' <summary>
''' The grid of a folder's virtual machines (FarmFolderUI) and its batch actions.
''' </summary>
Public Class VMGridTests

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheGridStopsAllSelectedVMs(ByVal platform As String)
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Using host As New Form
            Dim grid As New FarmFolderUI
            grid.Dock = DockStyle.Fill
            host.Controls.Add(grid)
            host.Show()
            grid.Initialize(connector, New VEStructureItem("Folder", String.Empty, VEStructureTypes.VMFolder))
            grid.VirtualEnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{1, environment}}
            connector.StartVM(VEFixture.VMNamed(connector, "db01"), False)
            ' the machines assigned to the folder, both running, each with its environment
            Dim vms As Dictionary(Of String, VirtualMachine) = connector.GetVirtualMachines(True)
            For Each vm As VirtualMachine In vms.Values
                vm.VMVirtualEnvironment = environment
                vm.RoleAssigned = True
            Next
            grid.LoadDatas(New prileno.vCCCommonLib.Factory.TreeNodeItem() With {.Id = 3, .Text = "Folder"}, vms, New Dictionary(Of Integer, CreatePropertiesToCommit), New Dictionary(Of Integer, PropertiesToCommit), True)
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(grid, "flxVMs")
            VEFixture.WaitFor(Function() flex.Rows.Count - flex.Rows.Fixed = 2)

            VEFixture.Field(Of ToolStripItem)(grid, "tsbSelectAll").PerformClick()
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(grid, "tsbStop").PerformClick()))
            VEFixture.WaitFor(Function() connector.GetVirtualMachines(True).Values.All(Function(vm) vm.PowerStatus = PowerState.PowerOff))
        End Using
    End Sub

End Class
