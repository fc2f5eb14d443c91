Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.Controls
Imports prileno.vVE.Controls.WizardControls
Imports prileno.WinCommonLib.Controls

''' <summary>
''' The platform's create wizard, as the tree and the tabs open it: templates made from the tree,
''' their machines made from their tab, and templates edited on their tab.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' Builds an ESX template of 2048 MB from the tree, then creates its machine directly from the
    ''' template's tab.
    ''' </summary>
    <Fact>
    Public Sub AnEsxTemplateFromTheTreeCreatesItsMachineFromItsTab()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            ' AddTemplate returns the template node's path in the tree, which Open uses to show
            ' the node's tab.
            Dim path As String() = VEFixture.AddTemplate(tree, environment, "app01", 2048)
            Dim tab As ServerClientUI = VEFixture.Open(Of ServerClientUI)(tree, path)
            ' tsbCreateDirectly asks once for confirmation, answered Yes, before making the
            ' machine.
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(tab, "tsbCreateDirectly").PerformClick()))
            VEFixture.WaitFor(Function() VEFixture.VMNamed(environment, "app01") IsNot Nothing)
            ' The new machine must carry the template's memory of 2048 MB.
            Assert.Equal(2048, VEFixture.VMNamed(environment, "app01").Memory)
            ' the node's tab shows the machine made
            VEFixture.Open(Of ServerClientUI)(tree, path, Function(t) VEFixture.Field(Of VirtualMachine)(t, "m_clsVM") IsNot Nothing)
        End Sub)
    End Sub

    ''' <summary>Hyper-V templates make no machines: the tab says so, and the environment stays as it was.</summary>
    <Fact>
    Public Sub AHyperVTemplateRefusesToCreateItsMachine()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "Hyper-V")
            Dim tab As ServerClientUI = VEFixture.Open(Of ServerClientUI)(tree, VEFixture.AddTemplate(tree, environment, "app01"))
            ' The refusal is a message answered OK; NotEmpty requires at least one message to have
            ' been shown.
            Assert.NotEmpty(VEFixture.Answering(DialogResult.OK, Sub() VEFixture.Field(Of ToolStripItem)(tab, "tsbCreateDirectly").PerformClick()))
            Assert.Null(VEFixture.VMNamed(environment, "app01"))
        End Sub)
    End Sub

    ''' <summary>
    ''' Edits a Hyper-V template's memory from 1024 to 4096 MB in its tab's wizard, then saves the
    ''' tree and reads the stored value back.
    ''' </summary>
    <Fact>
    Public Sub TheTemplateTabEditsTheTemplateAndTheTreeSavesIt()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "Hyper-V")
            Dim path As String() = VEFixture.AddTemplate(tree, environment, "tpl01", 1024)
            ' A template node shows a CreateTemplateUI tab, not the machine tab.
            Dim tab As CreateTemplateUI = VEFixture.Open(Of CreateTemplateUI)(tree, path)
            Using user As New WizardUser
                ' The wizard is walked through three pages, each ended with Next; the memory field
                ' sits on the second page.
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       WizardUser.Find(Of NumericUpDown)(w, "nudMemorySize").Value = 4096
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                ' The Edit item of the tab's main toolstrip opens the wizard that the queued steps
                ' walk through.
                WizardUser.Find(Of ToolStrip)(tab, "tspMain").Items("tsmEdit").PerformClick()
                user.Verify()
            End Using
            ' SaveTreeNode must report success before the stored settings are read.
            Assert.True(tree.SaveTreeNode())
            ' The stored settings hold the memory as text under CreateTemplateMemoryinMB, so the
            ' new value is compared as the string "4096".
            Assert.Equal("4096", EnvironmentTests.StoredSettings(tree, VirtualEnvironmentType.HyperV, path)(VESettings.CreateTemplateMemoryinMB))
        End Sub)
    End Sub

    ''' <summary>The memory page shows 1536 MB, no whole number of GB, in MB; an edit that changes nothing keeps 1536 MB.</summary>
    <Fact>
    Public Sub AnUnchangedEditKeepsTheTemplatesMemoryOfNoWholeGB()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            Dim path As String() = VEFixture.AddTemplate(tree, environment, "tpl01", 1536)
            Dim tab As CreateTemplateUI = VEFixture.Open(Of CreateTemplateUI)(tree, path)
            Dim shown As String = Nothing
            Using user As New WizardUser
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       ' The field's Text is captured rather than its
                                                       ' Value, because the check is on what the page
                                                       ' displays.
                                                       shown = WizardUser.Find(Of NumericUpDown)(w, "nudMemorySize").Text
                                                       WizardUser.Click(w.buttonNext)
                                                   End Sub)
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                ' This is the same edit path as above, but all three pages pass with Next and
                ' nothing is changed.
                WizardUser.Find(Of ToolStrip)(tab, "tspMain").Items("tsmEdit").PerformClick()
                user.Verify()
            End Using
            Assert.Equal("1536", shown)
            Assert.True(tree.SaveTreeNode())
            ' After the unchanged round trip, the saved value must still read "1536".
            Assert.Equal("1536", EnvironmentTests.StoredSettings(tree, VirtualEnvironmentType.ESX, path)(VESettings.CreateTemplateMemoryinMB))
        End Sub)
    End Sub

    ''' <summary>
    ''' Drives the IPv4 page of an ESX clone wizard. An address with only its first part filled must
    ''' keep Next disabled. A fourth part of 300 must be reported and clamped. The wizard is then
    ''' cancelled.
    ''' </summary>
    <Fact>
    Public Sub TheCloneWizardRefusesAnIncompleteOrOutOfRangeDnsServerAddress()
        VEFixture.OnWindowThread(Sub()
            Dim tree = VEFixture.OpenTree()
            Dim environment As VirtualEnvironment = VEFixture.AddEnvironment(tree, "ESX")
            Dim tab As ServerClientUI = VEFixture.AddMachine(tree, environment, "db01")
            Dim nextWithPartialAddress, nextWithAddress As Boolean
            Dim outOfRange As List(Of String) = Nothing
            Dim clamped As String = Nothing
            Using user As New WizardUser
                user.CloneNamed("db02")
                user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
                ' This step acts on the page after the one passed with Next just above.
                user.Then(Of DialogWizardTemplate)(Sub(w)
                                                       Dim page As WindowsGuestIPv4SettingsPage = WizardUser.Page(Of WindowsGuestIPv4SettingsPage)(w)
                                                       ' Static addressing is chosen before the preferred
                                                       ' DNS server control is filled.
                                                       WizardUser.Find(Of RadioButton)(page, "m_GetStaticIpRadioButton").Checked = True
                                                       Dim dns As IpAddressControl = WizardUser.Find(Of IpAddressControl)(page, "m_PreferredDnsServerIpAddressControl")
                                                       WizardUser.Find(Of TextBox)(dns, "m_FirstAddressByteTextBox").Text = "10"
                                                       ' Next is sampled while only the first of the four
                                                       ' parts, 10, is filled.
                                                       nextWithPartialAddress = w.buttonNext.Enabled
                                                       WizardUser.Find(Of TextBox)(dns, "m_SecondAddressByteTextBox").Text = "0"
                                                       WizardUser.Find(Of TextBox)(dns, "m_ThirdAddressByteTextBox").Text = "0"
                                                       Dim fourth As TextBox = WizardUser.Find(Of TextBox)(dns, "m_FourthAddressByteTextBox")
                                                       ' Typing 300 raises the out-of-range message, which
                                                       ' is answered OK; the messages shown are collected
                                                       ' for the check below.
                                                       outOfRange = VEFixture.Answering(DialogResult.OK, Sub() fourth.Text = "300")
                                                       ' The text is read after the message, so it holds
                                                       ' what the control put in place of 300.
                                                       clamped = fourth.Text
                                                       nextWithAddress = w.buttonNext.Enabled
                                                       ' Cancelling closes the wizard without creating
                                                       ' db02, which the last assertion confirms.
                                                       w.buttonCancel.PerformClick()
                                                   End Sub)
                VEFixture.Field(Of ToolStripItem)(tab, "tsbClone").PerformClick()
                user.Verify()
            End Using

            Assert.False(nextWithPartialAddress)
            ' a part above its limit is reported and set to the limit
            Assert.Single(outOfRange)
            Assert.Equal("255", clamped)
            Assert.True(nextWithAddress)
            Assert.Null(VEFixture.VMNamed(environment, "db02"))
        End Sub)
    End Sub

End Class
