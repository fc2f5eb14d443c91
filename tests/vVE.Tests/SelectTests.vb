Imports System.Reflection
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.Controls

''' <summary>
''' Picking the machine of a node among the environment's machines, and the target of a new template
''' with the property pickers.
''' </summary>
Public Class SelectTests

    ''' <summary>
    ''' A node whose name is a part two machines' names share: the assignment matches none, and the
    ''' search of the node's row offers both; the machine picked is the node's.
    ''' </summary>
    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheAssignmentSearchFindsTheMachinesThatShareAPartOfTheirNames(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, platform)
            ' The template node is named b01, a substring of both db01 and web01. The assignment
            ' therefore matches neither machine exactly, and the search is left to offer both.
            Dim path As String() = VEFixture.AddTemplate(tree, environment, "b01")
            Dim tab As ServerClientUI = VEFixture.Open(Of ServerClientUI)(tree, path)
            Dim found As List(Of Object) = Nothing
            Using user As New WizardUser
                user.Then("Assignments", Sub(d)
                                             Dim items As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "flxItems")
                                             ' Waits until no visible form whose type name is
                                             ' Loading remains open, so the assignment grid is
                                             ' filled before its state is checked.
                                             VEFixture.WaitFor(Function() Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = "Loading" AndAlso f.Visible))
                                             ' OK starts disabled because the row has no machine
                                             ' assigned yet.
                                             Assert.False(WizardUser.Find(Of Button)(d, "btnOK").Enabled)
                                             ' loading keeps the column's caption
                                             Assert.NotEmpty(items.Cols("Computername").Caption)
                                             ' the button of the row's machine
                                             Dim column As Integer = Enumerable.Range(0, DirectCast(items, DataGridView).ColumnCount).First(Function(c) TypeOf DirectCast(items, DataGridView).Rows(0).Cells(c) Is DataGridViewButtonCell)
                                             ' OnCellContentClick is protected, so it is called by
                                             ' reflection on row 0's button column, as a click on
                                             ' the cell would call it. That click opens the
                                             ' SearchVMs dialog handled next.
                                             GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(items, {New DataGridViewCellEventArgs(column, 0)})
                                             WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                         End Sub)
                user.Then("SearchVMs", Sub(d)
                                           ' Collects every name the search offers before anything
                                           ' is picked, for the check after the wizard.
                                           found = VEFixture.Column(d, "Name")
                                           Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = WizardUser.Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(d, "flxVMs")
                                           ' Selects db01 among the data rows after the fixed
                                           ' ones; First fails the test if db01 is not offered.
                                           grid.Row = Enumerable.Range(grid.Rows.Fixed, grid.Rows.Count - grid.Rows.Fixed).First(Function(r) "db01".Equals(grid(r, "Name")))
                                           WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                       End Sub)
                VEFixture.Field(Of ToolStripItem)(tab, "tsbAssign").PerformClick()
                user.Verify()
            End Using
            ' Sorting makes the check independent of the order in which the search lists the
            ' machines.
            Assert.Equal({"db01", "web01"}, found.Cast(Of String).OrderBy(Function(n) n))
            ' The tab is opened again with a predicate on its m_clsVM field, so the check needs
            ' the assigned machine to be loaded into the tab.
            tab = VEFixture.Open(Of ServerClientUI)(tree, path, Function(t) VEFixture.Field(Of VirtualMachine)(t, "m_clsVM") IsNot Nothing)
            Assert.Equal("db01", VEFixture.Field(Of VirtualMachine)(tab, "m_clsVM").Name)
        End Sub)
    End Sub

    ''' <summary>The pickers of the target of a new ESX template offer the environment's datacenter, VM folders, hosts and datastores.</summary>
    <Fact>
    Public Sub TheEsxPickersPlaceANewTemplate()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            ' Keyed by structure type, filled inside the property dialog handlers and checked once
            ' the wizard has closed.
            Dim offered As New Dictionary(Of VEStructureTypes, List(Of String))
            Using user As New WizardUser
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "txtName").Text = "tpl01"
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                ' For each of the three types, a browse on the target page and the property dialog
                ' it opens are queued in turn, which gives two handlers per type in this order.
                For Each row As VEStructureTypes In {VEStructureTypes.DataCenter, VEStructureTypes.VMFolder, VEStructureTypes.HostSystem}
                    ' A local copy made on each pass gives every queued lambda its own type,
                    ' because the handlers run only after the loop has finished.
                    Dim picked As VEStructureTypes = row
                    user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, picked))
                    user.Then("SelectProperty", Sub(d)
                                                    Dim values As ComboBox = WizardUser.Find(Of ComboBox)(d, "cboValues")
                                                    ' Only items with a non-empty Identifier are
                                                    ' recorded as offered, so entries without one are
                                                    ' left out of the checks.
                                                    offered(picked) = values.Items.Cast(Of VEStructureItem).Where(Function(i) Not String.IsNullOrEmpty(i.Identifier)).Select(Function(i) i.Name).ToList()
                                                    ' Picks the combo's last item, which makes the saved
                                                    ' VM folder setting predictable for the final
                                                    ' assertion.
                                                    values.SelectedIndex = values.Items.Count - 1
                                                    WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                                End Sub)
                Next
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Datastore))
                ' The storage and datastore dialog is confirmed with whatever it preselects.
                user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
                ' The three remaining pages are passed with Next before the template is created.
                For i As Integer = 1 To 3
                    user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                Next
                VEFixture.NewItem(tree, environment.DisplayName, "VMware ESX template")
                user.Verify()
            End Using
            Assert.Equal({"DC1"}, offered(VEStructureTypes.DataCenter))
            ' Sorted before comparing, because the folders may be offered in any order.
            Assert.Equal({"Templates", "vm"}, offered(VEStructureTypes.VMFolder).OrderBy(Function(n) n))
            Assert.Contains("esx01.contoso.local", offered(VEStructureTypes.HostSystem))
            VEFixture.WaitFor(Function() VEFixture.Node(tree, environment.DisplayName, "tpl01") IsNot Nothing)
            Dim settings As Dictionary(Of VESettings, String) = EnvironmentTests.StoredSettings(tree, VirtualEnvironmentType.ESX, environment.DisplayName, "tpl01")
            Assert.Equal("DC1", settings(VESettings.CreateTemplateDatacenterName))
            ' The handler selected the combo's last item, so the stored folder must equal the last
            ' name offered for VMFolder.
            Assert.Equal(offered(VEStructureTypes.VMFolder).Last(), settings(VESettings.CreateTemplateVMFolderName))
        End Sub)
    End Sub

    ''' <summary>The Hyper-V target: the host picked, its datastore and a folder of its volume.</summary>
    <Fact>
    Public Sub TheHyperVPickersPlaceANewTemplateOnAHostsVolume()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "Hyper-V")
            Using user As New WizardUser
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "txtName").Text = "tpl02"
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.HostSystem))
                user.Then("SelectProperty", Sub(d)
                                                Dim hosts As ComboBox = WizardUser.Find(Of ComboBox)(d, "cboValues")
                                                ' Chooses HV02 by name rather than by position;
                                                ' FindIndex gives -1 if no host is named HV02.
                                                hosts.SelectedIndex = hosts.Items.Cast(Of VEStructureItem).ToList().FindIndex(Function(h) h.Name = "HV02")
                                                WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                            End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Datastore))
                user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
                ' Queues the step that picks a folder of the host's volume, which follows the
                ' datastore for Hyper-V.
                user.PickVolumeFolder()
                For i As Integer = 1 To 3
                    user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                Next
                VEFixture.NewItem(tree, environment.DisplayName, "Hyper-V template")
                user.Verify()
            End Using
            VEFixture.WaitFor(Function() VEFixture.Node(tree, environment.DisplayName, "tpl02") IsNot Nothing)
            ' The template must keep the host that was picked by name, HV02, as its
            ' create-template host.
            Assert.Equal("HV02", EnvironmentTests.StoredSettings(tree, VirtualEnvironmentType.HyperV, environment.DisplayName, "tpl02")(VESettings.CreateTemplateHostName))
        End Sub)
    End Sub

End Class
