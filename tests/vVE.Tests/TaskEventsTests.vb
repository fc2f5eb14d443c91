Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports prileno.vVE
Imports prileno.vVE.Helper
Imports prileno.vVE.vVM
Imports Vim25Api.StandIn

''' <summary>
''' The tasks and events of an environment, opened from a virtual machine's tab.
''' </summary>
Public Class TaskEventsTests

    <Fact>
    Public Sub TheTaskViewerCancelsARunningTask()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Dim connector As New ESXEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Dim vm As VirtualMachine = VEFixture.VMNamed(connector, "db01")
        Dim dialog As Form = Nothing
        VSphereServer.TaskSeconds = 60
        Try
            Assert.Equal(VEFunctionsResult.Success, connector.StartVM(vm, True))

            Dim execute As New ExecuteFunctions(New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Assembly.Load("vVEResources")))
            Assert.True(execute.ShowProtocol(connector, environment, vm, True))
            dialog = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "TaskEventsDialog")
            Dim grid As C1FlexGrid = WizardUser.Find(Of C1FlexGrid)(dialog, "flxEntries")
            Assert.Equal(grid.Rows.Fixed + 1, grid.Rows.Count)
            grid.Row = grid.Rows.Fixed
            Dim cancel As ToolStripItem = WizardUser.All(Of ToolStrip)(dialog).Select(Function(t) t.Items("tsbCancelTask")).Single(Function(i) i IsNot Nothing)
            Assert.True(cancel.Enabled)
            cancel.PerformClick()

            Assert.False(cancel.Enabled)
            Dim task As TaskItemComplete = connector.GetTasks(New Dictionary(Of SearchOptions, String)).Values.Single()
            Assert.NotEqual(TaskStatus.Running, task.State)
            Assert.Equal(PowerState.PowerOff, VEFixture.VMNamed(connector, "db01").PowerStatus)
        Finally
            VSphereServer.TaskSeconds = 1
            If dialog IsNot Nothing Then dialog.Close()
        End Try
    End Sub

End Class
