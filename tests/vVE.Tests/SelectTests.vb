Imports System.Windows.Forms
Imports prileno.vVE
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.Factory
Imports prileno.vVE.Dialogs
Imports prileno.vVE.Helper
Imports prileno.vVE.vMSH
Imports prileno.vVE.vVM

''' <summary>
''' Picking virtual machines of an environment, and the target of a new machine or template with
''' the property pickers.
''' </summary>
Public Class SelectTests

    <Fact>
    Public Sub SelectVMsFindsAndPicksAVirtualMachineOfTheEnvironment()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        environment.Index = 3
        Dim result As DialogResult
        Dim picked As List(Of ListViewItem)
        Using dialog As New SelectVMs, user As New WizardUser
            dialog.Initialize(New ESXEnvironment(environment))
            dialog.LoadData(New Dictionary(Of Integer, VirtualEnvironment) From {{3, environment}})
            user.Then(Of SelectVMs)(Sub(d)
                                        Dim search As TextBox = WizardUser.Find(Of TextBox)(d, "m_SearchTextBox")
                                        search.Focus()
                                        search.Text = "web"
                                        Dim available As ListView = WizardUser.Find(Of ListView)(d, "m_AvailableVMsListView")
                                        Assert.Equal({"web01"}, available.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                        available.Items(0).Selected = True
                                        WizardUser.Click(WizardUser.Find(Of Button)(d, "m_AddButton"))
                                        WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton"))
                                    End Sub)
            result = dialog.ShowDialog()
            user.Verify()
            picked = dialog.GetSelectedItems()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("web01", DirectCast(picked.Single().Tag, VirtualMachine).Name)
    End Sub

    <Fact>
    Public Sub TheHyperVTargetIsPickedWithItsHostVolumeAndPath()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
        Dim wizard As New MSHCreateVMWizard
        wizard.Start(New MSHEnvironment(environment))
        wizard.CurrentEnvironment = environment
        wizard.NodeObjectType = New NodeObjectType With {.ObjectType = prileno.vCCAPI.ObjectTypes.vVE_MSHServerTemplate}
        Dim result As DialogResult
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = "tpl02"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.HostSystem))
            user.Then("SelectProperty", Sub(d)
                                            Dim hosts As ComboBox = WizardUser.Find(Of ComboBox)(d, "cboValues")
                                            hosts.SelectedIndex = hosts.Items.Cast(Of VEStructureItem).ToList().FindIndex(Function(h) h.Name = "HV02")
                                            WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK"))
                                        End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Datastore))
            user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
            user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, VEStructureTypes.Volume))
            user.Then(Of SelectDiskVolumeAndPath)(Sub(d)
                                                      Dim tree As TreeView = WizardUser.Find(Of TreeView)(d, "m_FolderPathTreeView")
                                                      tree.Nodes(0).Expand()
                                                      tree.SelectedNode = tree.Nodes(0).Nodes(0)
                                                      WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton"))
                                                  End Sub)
            For i As Integer = 1 To 3
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
            Next
            result = wizard.StartDialog()
            user.Verify()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("HV02", wizard.Properties4Create.Host.Name)
        ' the template tab shows the chosen path in the summary
        Assert.Contains(wizard.GetCreateSummitStrings(), Function(line) line.EndsWith("|C:\"))
    End Sub

    <Fact>
    Public Sub TheCloneTargetIsPickedForANewTemplate()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Dim connector As New ESXEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Dim vm As VirtualMachine = VEFixture.VMNamed(connector, "db01")
        Dim cloned As Boolean
        Using user As New WizardUser
            user.Then("SelectCloneProperties", Sub(d)
                                                   WizardUser.Find(Of TextBox)(d, "txtName").Text = "db01-template"
                                                   Assert.False(WizardUser.Find(Of Button)(d, "btnOK").Enabled)
                                                   WizardUser.BrowseTarget(d, VEStructureTypes.HostSystem)
                                               End Sub)
            user.Then("SelectProperty", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
            user.Then("SelectCloneProperties", Sub(d) WizardUser.BrowseTarget(d, VEStructureTypes.Datastore))
            user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
            user.Then("SelectCloneProperties", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
            Dim execute As New ExecuteFunctions(New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Reflection.Assembly.Load("vVEResources")))
            cloned = execute.CloneToTemplate(connector, environment, vm, New TreeNodeItem With {.Id = 7, .Text = vm.Name})
            user.Verify()
        End Using

        Assert.True(cloned)
        Dim template As VirtualMachine = VEFixture.VMNamed(connector, "db01-template")
        Assert.True(template.IsTemplate)
        Assert.Equal("esx01.contoso.local", template.VMHost.Name)
    End Sub

End Class
