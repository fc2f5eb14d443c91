Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.Controls
Imports prileno.vVE.DataAccess

''' <summary>
''' Environments added from the tree with the platform's new-item dialog, and what they keep.
''' </summary>
Public Class EnvironmentTests

    ''' <summary>The settings the node of that path keeps.</summary>
    Public Shared Function StoredSettings(ByVal tree As prileno.vCCDesktopFrontend.Controls.TopicTreeViewControl, ByVal type As VirtualEnvironmentType, ByVal ParamArray path As String()) As Dictionary(Of VESettings, String)
        ' A new data access object from the SQL factory is opened and disposed on each call. The
        ' node found by path supplies the object Id, and the settings are read for that Id and the
        ' given environment type.
        Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
            Return data.GetSettingsDictionary(DirectCast(VEFixture.Node(tree, path).Tag, ITreeNodeItem).Id, type)
        End Using
    End Function

    ''' <summary>
    ''' Runs once per platform from VEFixture.Connectors. The ESX and Hyper-V cases differ only in
    ''' the environment built, the tree entries used for the new item and the settings type read
    ''' back.
    ''' </summary>
    <Theory>
    <MemberData(NameOf(VEFixture.Connectors), MemberType:=GetType(VEFixture))>
    Public Sub TheDialogRefusesAWrongPasswordAndTheNewEnvironmentKeepsItsAddressAndAccount(ByVal platform As String)
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            ' Any platform other than ESX is treated as Hyper-V here, and the same choice is
            ' repeated below for the tree entries and the settings type.
            Dim environment As VirtualEnvironment = If(platform = "ESX", VEFixture.NewEsxEnvironment(), VEFixture.NewHyperVEnvironment())
            ' Filled inside the second page's handler and read after the wizard closes; it stays
            ' Nothing if that handler never runs.
            Dim refused As List(Of String) = Nothing
            Using user As New WizardUser
                ' Both page handlers are queued in order before NewItem opens the dialog. The
                ' display name is lab followed by the server address, and that exact text later
                ' finds the node.
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = "lab " & environment.ServerAddress
                                                       WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                       WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = "wrong"
                                                       ' the connection fails: the error is shown and the page stays
                                                       refused = VEFixture.Answering(DialogResult.OK, Sub() WizardUser.Click(w.buttonNext))
                                                       ' The same page is then completed with the right
                                                       ' password, and only this second Next moves on from
                                                       ' it.
                                                       WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                ' NewItem is given the platform's folder text and its new-item entry, which must
                ' match what the tree shows for that platform.
                VEFixture.NewItem(tree, If(platform = "ESX", "VMware ESX", "Microsoft Hyper-V"), If(platform = "ESX", "VMware ESX environment", "Hyper-V environment"))
                ' Verify follows NewItem, so it runs only after the dialog has been driven through
                ' the queued handlers.
                user.Verify()
            End Using
            ' Assert.Single requires exactly one message to have been answered during the
            ' wrong-password Next, and that message must contain the server address.
            Assert.Contains(environment.ServerAddress, Assert.Single(refused))
            VEFixture.WaitFor(Function() VEFixture.Node(tree, "lab " & environment.ServerAddress) IsNot Nothing)

            ' Reads back what was stored for the new node under the settings type of its platform.
            Dim settings As Dictionary(Of VESettings, String) = StoredSettings(tree, If(platform = "ESX", VirtualEnvironmentType.ESX, VirtualEnvironmentType.HyperV), "lab " & environment.ServerAddress)
            Assert.Equal(environment.ServerAddress, settings(VESettings.ServerAddress))
            Assert.Equal(VEFixture.User, settings(VESettings.Username))
            ' The password is stored encrypted. Decrypting it with vSecureIT must give the right
            ' password typed on the retry, not the refused one.
            Assert.Equal(VEFixture.Password, prileno.vSIT.vSecureIT.Decrypt(settings(VESettings.Password)))
        End Sub)
    End Sub

    ''' <summary>
    ''' The ESX dialog's hidden port (80) reaches the server's SDK address; an address with a port
    ''' nothing serves gets the connect error.
    ''' </summary>
    <Fact>
    Public Sub AnEsxEnvironmentWithTheDialogsPortConnectsAndOneOnAPortNothingServesIsRefused()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
            Using user As New WizardUser
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = environment.DisplayName
                                                       ' The address carries port 9443, which the summary
                                                       ' calls a port nothing serves. The first Next on the
                                                       ' credentials page must therefore answer exactly one
                                                       ' error that names address:9443.
                                                       WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress & ":9443"
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                       WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                       Assert.Contains(environment.ServerAddress & ":9443", Assert.Single(VEFixture.Answering(DialogResult.OK, Sub() WizardUser.Click(w.buttonNext))))
                                                       ' Back returns to the address page, where the port
                                                       ' is dropped. The following Next comes back to the
                                                       ' credentials page, and its user name and password
                                                       ' are not typed again.
                                                       WizardUser.Click(w.buttonBack)
                                                       WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                       WizardUser.Click(w.buttonNext)
                                                       ' Without the port, Answering collects no message,
                                                       ' so the connection on the dialog's own port goes
                                                       ' through.
                                                       Assert.Empty(VEFixture.Answering(DialogResult.OK, Sub() WizardUser.Click(w.buttonNext)))
                                                   End Sub)
                VEFixture.NewItem(tree, "VMware ESX", "VMware ESX environment")
                user.Verify()
            End Using
            VEFixture.WaitFor(Function() VEFixture.Node(tree, environment.DisplayName) IsNot Nothing)
        End Sub)
    End Sub

    <Fact>
    Public Sub TheEsxDialogImportsTheEnvironmentsHostsIntoTheTree()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            ' With True as the third argument, the test expects the environment's hosts to appear
            ' as child nodes of the environment node.
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX", True)
            VEFixture.WaitFor(Function() VEFixture.Node(tree, environment.DisplayName, "esx01.contoso.local") IsNot Nothing)
            ' The imported host node keeps its own settings, and its environment object identifier
            ' must be host-6.
            Assert.Equal("host-6", StoredSettings(tree, VirtualEnvironmentType.ESX, environment.DisplayName, "esx01.contoso.local")(VESettings.EnvironmentObjectIdentifier))
        End Sub)
    End Sub

    ''' <summary>
    ''' An environment whose users each give their own account: the user is asked for it when he opens
    ''' the environment, and the account he keeps is his session account.
    ''' </summary>
    <Fact>
    Public Sub EachUserGivesHisOwnAccountAndKeepsItAsHisSessionAccount()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.NewHyperVEnvironment()
            Using user As New WizardUser
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of TextBox)(w, "tbxDisplayName").Text = environment.DisplayName
                                                       WizardUser.Find(Of TextBox)(w, "tbxServerAddress").Text = environment.ServerAddress
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       Dim options As ComboBox = WizardUser.Find(Of ComboBox)(w, "cboAccountOptions")
                                                       ' The combo items are KeyValuePair entries keyed by
                                                       ' VEAccountUseCase. FindIndex locates the
                                                       ' TemporarySessionUser entry, and it would give -1,
                                                       ' leaving nothing selected, if that option were
                                                       ' absent.
                                                       options.SelectedIndex = options.Items.Cast(Of KeyValuePair(Of VEAccountUseCase, String)).ToList().FindIndex(Function(o) o.Key = VEAccountUseCase.TemporarySessionUser)
                                                       WizardUser.Find(Of TextBox)(w, "tbxUserNameShare").Text = VEFixture.User
                                                       WizardUser.Find(Of TextBox)(w, "tbxPasswordShare").Text = VEFixture.Password
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                ' the tree shows the new environment, and its view asks for the user's account
                user.Then(Of prileno.vVE.Dialogs.VESessionAccount)(Sub(d)
                                                                       WizardUser.Find(Of TextBox)(d, "tbxUserNameShare").Text = VEFixture.User
                                                                       WizardUser.Find(Of TextBox)(d, "tbxPasswordShare").Text = VEFixture.Password
                                                                       WizardUser.Find(Of CheckBox)(d, "chkSave").Checked = True
                                                                       ' Saving is ticked so the account given here is kept
                                                                       ' as the session account that the last check reads
                                                                       ' back.
                                                                       WizardUser.Click(WizardUser.Find(Of Button)(d, "cmdOK"))
                                                                   End Sub)
                VEFixture.NewItem(tree, "Microsoft Hyper-V", "Hyper-V environment")
                VEFixture.WaitFor(Function() VEFixture.Node(tree, environment.DisplayName) IsNot Nothing)
                ' Opening the view is what brings up the session account dialog, so it has to
                ' happen inside the Using block and before Verify. The predicate asks for web01 in
                ' the ObjectName column, which shows the view listed the machines with that
                ' account.
                VEFixture.Open(Of StructureObjectUI)(tree, {environment.DisplayName}, Function(view) VEFixture.Column(view, "ObjectName").Contains("web01"))
                user.Verify()
            End Using
            ' The environment's own settings must hold no Username key, since with this option the
            ' account belongs to each user and not to the environment.
            Assert.False(StoredSettings(tree, VirtualEnvironmentType.HyperV, environment.DisplayName).ContainsKey(VESettings.Username))
            Dim id As Integer = DirectCast(VEFixture.Node(tree, environment.DisplayName).Tag, ITreeNodeItem).Id
            Using data As IDataAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
                ' The kept account is looked up by the environment node's Id and the user name
                ' tester, and its Username must be the one typed in the session dialog.
                Assert.Equal(VEFixture.User, data.GetEnvironmentSessionAccount(id, "tester").Username)
            End Using
        End Sub)
    End Sub

End Class
