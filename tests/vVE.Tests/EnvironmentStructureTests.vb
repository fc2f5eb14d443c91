Imports prileno.vCCAPI.NewDialog
Imports prileno.vVE.Controls

''' <summary>
''' The infrastructure view of a structure object (StructureObjectUI) and the import of the
''' environment's structure into the tree.
''' </summary>
Public Class EnvironmentStructureTests

    ''' <summary>The environment's settings as the program stores them.</summary>
    Private Shared Function StoredSettings(ByVal environment As VirtualEnvironment) As DataSet
        Dim settings As New DataSet
        Dim table As DataTable = settings.Tables.Add("VESettings")
        table.Columns.Add("SettingID", GetType(Integer))
        table.Columns.Add("SettingValue", GetType(String))
        table.Rows.Add(VESettings.Address, environment.ServerAddress)
        table.Rows.Add(VESettings.Port, environment.Port.ToString())
        table.Rows.Add(VESettings.User, environment.Username)
        table.Rows.Add(VESettings.Password, prileno.vSIT.vSecureIT.Encrypt(environment.Password))
        Return settings
    End Function

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheViewListsTheMachinesAndImportsTheStructure(ByVal platform As String)
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Dim hostName As String = VEFixture.VMNamed(connector, "web01").VMHost.Name
        ' the environment's own node
        Dim root As New VEStructureItem(environment.DisplayName, String.Empty, VEStructureTypes.Root)
        Using form As New Form
            Dim view As New StructureObjectUI
            view.Dock = DockStyle.Fill
            form.Controls.Add(view)
            form.Show()
            Dim imported As List(Of NewDialogData) = Nothing
            AddHandler view.ReImportStructure, Sub(items) imported = items
            view.Initialize(connector, New VirtualEnvironment, root)
            view.LoadDatas(New prileno.vCCCommonLib.Factory.TreeNodeItem() With {.Id = 5, .Text = root.Name}, StoredSettings(environment), True)
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
            VEFixture.WaitFor(Function() Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Any(Function(row) "web01".Equals(flex(row, "ObjectName"))))

            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(view, "tsbImportStructure").PerformClick()))

            Assert.Contains(imported, Function(item) item.NewText = hostName)
        End Using
    End Sub

End Class
