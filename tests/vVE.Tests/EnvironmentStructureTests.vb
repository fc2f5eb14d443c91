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

    ''' <summary>The view of the environment's own node on the form, once it lists web01.</summary>
    Private Shared Function OpenView(ByVal form As Form, ByVal connector As VEConnector, ByVal environment As VirtualEnvironment, Optional ByVal wizard As prileno.vVE.Dialogs.CreateVMWizard = Nothing) As StructureObjectUI
        VEFixture.LoadModule()
        Dim root As New VEStructureItem(environment.DisplayName, String.Empty, VEStructureTypes.Root)
        Dim view As New StructureObjectUI With {.VECreateWizard = wizard}
        view.Dock = DockStyle.Fill
        form.Controls.Add(view)
        form.Show()
        view.Initialize(connector, New VirtualEnvironment, root)
        view.LoadDatas(New prileno.vCCCommonLib.Factory.TreeNodeItem() With {.Id = 5, .Text = root.Name}, StoredSettings(environment), True)
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
        VEFixture.WaitFor(Function() Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Any(Function(row) "web01".Equals(flex(row, "ObjectName"))))
        Return view
    End Function

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheViewListsTheMachinesAndImportsTheStructure(ByVal platform As String)
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Dim hostName As String = VEFixture.VMNamed(connector, "web01").VMHost.Name
        Using form As New Form
            Dim view As StructureObjectUI = OpenView(form, connector, environment)
            Dim imported As List(Of NewDialogData) = Nothing
            AddHandler view.ReImportStructure, Sub(items) imported = items

            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(view, "tsbImportStructure").PerformClick()))

            Assert.Contains(imported, Function(item) item.NewText = hostName)
        End Using
    End Sub

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub FindSelectsTheMachineSearchedForInTheView(ByVal platform As String)
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect(platform, environment)
        Using form As New Form, user As New WizardUser
            Dim view As StructureObjectUI = OpenView(form, connector, environment)
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
            user.Then("SearchVMs", Sub(d)
                                       WizardUser.Find(Of TextBox)(d, "txtSearchText").Text = "DB"
                                       Dim found As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "flxVMs")
                                       Assert.Equal(found.Rows.Fixed + 1, found.Rows.Count)
                                       WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                   End Sub)
            VEFixture.Field(Of ToolStripItem)(view, "tsbFind").PerformClick()
            user.Verify()
            Assert.Equal("db01", flex(flex.Row, "ObjectName"))
        End Using
    End Sub

    <Fact>
    Public Sub TheViewClonesTheCheckedMachineWithTheWizardItsHostGave()
        Dim environment As VirtualEnvironment = Nothing
        Dim connector As VEConnector = VEFixture.Connect("ESX", environment)
        ' cloning is an administrator's action: the user's role as the program's start makes it in file mode
        Dim tester As Security.Principal.IPrincipal = Threading.Thread.CurrentPrincipal
        Dim groups As List(Of Integer) = prileno.vCCCommonLib.Security.SecurityAccessor.AssignedGroups
        Dim administrator As New prileno.vCCCommonLib.User.vCCPrincipal(tester.Identity)
        administrator.InitSecurityRoles()
        Threading.Thread.CurrentPrincipal = administrator
        Try
            Using form As New Form, user As New WizardUser
                Dim view As StructureObjectUI = OpenView(form, connector, environment, New prileno.vVE.vVM.ESXCreateVMWizard)
                Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
                Dim row As Integer = Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).First(Function(r) "db01".Equals(flex(r, "ObjectName")))
                ' the user ticks the machine's box
                DirectCast(flex, DataGridView).Rows(row - flex.Rows.Fixed).Cells(flex.Cols("SelectCol").Index - flex.Cols.Fixed).Value = True
                user.Then(Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w)
                                                                                    WizardUser.Find(Of TextBox)(w, "txtName").Text = "db02"
                                                                                    WizardUser.Click(w.buttonNext)
                                                                                End Sub)
                user.Then(Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Datastore))
                user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
                For i As Integer = 1 To 3
                    user.Then(Of prileno.vCCCommonLib.Dialogs.DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                Next
                VEFixture.Field(Of ToolStripItem)(view, "tsbClone").PerformClick()
                user.Verify()
            End Using
        Finally
            Threading.Thread.CurrentPrincipal = tester
            prileno.vCCCommonLib.Security.SecurityAccessor.AssignedGroups = groups
        End Try
        VEFixture.WaitFor(Function() connector.IsExistsVMOrTemplate("db02"))
    End Sub

End Class
