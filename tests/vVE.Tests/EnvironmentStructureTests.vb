Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.Controls

''' <summary>
''' The infrastructure view of an environment's node (StructureObjectUI) and the import of the
''' environment's structure into the tree.
''' </summary>
Public Class EnvironmentStructureTests

    ''' <summary>
    ''' Runs once for each platform name that VEFixture.Connectors supplies; the listing and import
    ''' checks sit in VEFixture.ImportHosts, so this test only builds the tree and the environment
    ''' it works on.
    ''' </summary>
    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheViewListsTheMachinesAndImportsTheHostsIntoTheTree(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            ' the view lists the machines, its import adds their hosts to the tree
            VEFixture.ImportHosts(tree, VEFixture.AddEnvironment(tree, platform))
        End Sub)
    End Sub

    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub FindSelectsTheMachineSearchedForInTheView(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, platform)
            ' The predicate asks that the view's ObjectName column hold web01, so the machines are
            ' listed before the search runs against them.
            Dim view As StructureObjectUI = VEFixture.Open(Of StructureObjectUI)(tree, {environment.DisplayName}, Function(v) VEFixture.Column(v, "ObjectName").Contains("web01"))
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
            Using user As New WizardUser
                ' This handler is queued before tsbFind is clicked and checked by Verify
                ' afterwards. Typing DB must leave exactly one data row: with one fixed header row
                ' and db01 alone matching, Rows.Count is Rows.Fixed + 1 = 2.
                user.Then("SearchVMs", Sub(d)
                                           WizardUser.Find(Of TextBox)(d, "txtSearchText").Text = "DB"
                                           Dim found As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "flxVMs")
                                           Assert.Equal(found.Rows.Fixed + 1, found.Rows.Count)
                                           WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                       End Sub)
                VEFixture.Field(Of ToolStripItem)(view, "tsbFind").PerformClick()
                user.Verify()
            End Using
            ' After OK, the view's own grid must have its current row on the machine found, so the
            ' search moves the selection in the view and does not only filter the dialog.
            Assert.Equal("db01", flex(flex.Row, "ObjectName"))
        End Sub)
    End Sub

    <Fact>
    Public Sub TheViewClonesTheCheckedMachineWithThePlatformsWizard()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            Dim view As StructureObjectUI = VEFixture.Open(Of StructureObjectUI)(tree, {environment.DisplayName}, Function(v) VEFixture.Column(v, "ObjectName").Contains("db01"))
            Dim flex As C1.Win.C1FlexGrid.C1FlexGrid = VEFixture.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(view, "flxVMs")
            ' Scans only the data rows, from Rows.Fixed up to Rows.Count - 1; First throws and
            ' fails the test if db01 is not listed.
            Dim row As Integer = Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).First(Function(r) "db01".Equals(flex(r, "ObjectName")))
            ' the user ticks the machine's box
            DirectCast(flex, DataGridView).Rows(row - flex.Rows.Fixed).Cells(flex.Cols("SelectCol").Index - flex.Cols.Fixed).Value = True
            Using user As New WizardUser
                ' The clone is named db02, and the three pages after it are each passed with Next,
                ' all queued before tsbClone opens the wizard.
                user.CloneNamed("db02")
                For i As Integer = 1 To 3
                    user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                Next
                VEFixture.Field(Of ToolStripItem)(view, "tsbClone").PerformClick()
                user.Verify()
            End Using
            ' The check is repeated by WaitFor until the environment reports a machine named db02,
            ' rather than being made once right after the wizard.
            VEFixture.WaitFor(Function() VEFixture.VMNamed(environment, "db02") IsNot Nothing)
        End Sub)
    End Sub

End Class
