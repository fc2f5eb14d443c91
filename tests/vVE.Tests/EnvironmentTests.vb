Imports System.IO
Imports System.Reflection
Imports prileno.vCCAPI
Imports prileno.vCCAPI.NewDialog
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ModuleAccess
Imports prileno.vVE.Controls

''' <summary>
''' Adding an environment through the module's new-item dialog, and what a failing connection does.
''' </summary>
Public Class EnvironmentTests

    ''' <summary>The dialog the tree opens for a new Hyper-V environment, created as the tree creates it.</summary>
    Private Shared Function NewEnvironmentDialog() As ICustomNewDialog
        VEFixture.LoadModule()
        Dim nodeType As prileno.vCCCommonLib.Factory.NodeObjectType = ModuleAccessor.GetNodeObjectTypeCollection(TopicTypes.Infrastructure).GetItem(prileno.vCCAPI.ObjectTypes.vVE_MSHEnvironment)
        Dim assembly As Assembly = Assembly.LoadFrom(Path.Combine(ModuleAccessor.CurrentExecutionPath, nodeType.CustomNewDialogAssembly))
        Return DirectCast(assembly.CreateInstance(nodeType.CustomNewDialogClass), ICustomNewDialog)
    End Function

    <Fact>
    Public Sub TheHyperVDialogRefusesAWrongPasswordAndAddsTheEnvironmentWithTheRightOne()
        Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
        Dim dialog As ICustomNewDialog = NewEnvironmentDialog()
        Dim result As DialogResult
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = "Hyper-V lab"
                                                   WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                   WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = "wrong"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            ' the connection fails: the error is shown and the page stays
            user.Then("MessageBoxForm", Sub(m) m.DialogResult = DialogResult.OK)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            result = dialog.StartDialog()
            user.Verify()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("Hyper-V lab", dialog.NewData.NewText)
        Assert.Equal(prileno.vCCAPI.ObjectTypes.vVE_MSHEnvironment, dialog.NewData.ObjectType)
        Dim added As VirtualEnvironment = DirectCast(dialog.NewData.NewExtensionObject, VirtualEnvironment)
        Assert.Equal(environment.ServerAddress, added.ServerAddress)
        Assert.Equal(VEFixture.Password, added.Password)
    End Sub

    <Fact>
    Public Sub TheEsxDialogImportsTheEnvironmentsStructureWhenAsked()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Dim dialog As New prileno.vVE.vVM.ESXDialogs()
        Dim result As DialogResult
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = "ESX lab"
                                                   WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                   WizardUser.Find(Of CheckBox)(w, "chkCreateStructure").Checked = True
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                   WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            result = dialog.StartDialog()
            user.Verify()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Contains(dialog.NewData.NewDialogDataChildCollection, Function(item) item.NewText = "esx01.contoso.local")
    End Sub

    <Fact>
    Public Sub TheSessionAccountDialogTakesTheUsersAccountForTheEnvironment()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
        Using dialog As New prileno.vVE.Dialogs.VESessionAccount, user As New WizardUser
            dialog.Initialize(VirtualEnvironmentType.HyperV, environment.ServerAddress)
            dialog.Username = VEFixture.User
            user.Then(Of prileno.vVE.Dialogs.VESessionAccount)(Sub(d)
                                                                   Dim ok As Button = WizardUser.Find(Of Button)(d, "cmdOK")
                                                                   ' OK waits for a password that isn't blank
                                                                   Assert.False(ok.Enabled)
                                                                   WizardUser.Find(Of TextBox)(d, "tbxPasswordShare").Text = "   "
                                                                   Assert.False(ok.Enabled)
                                                                   WizardUser.Find(Of TextBox)(d, "tbxPasswordShare").Text = VEFixture.Password
                                                                   WizardUser.Click(ok)
                                                               End Sub)
            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            user.Verify()

            environment.Username = dialog.Username
            environment.Password = dialog.Password
        End Using
        Assert.True(New prileno.vVE.vMSH.MSHEnvironment().ConnectEnvironment4Job(environment))
    End Sub

End Class
