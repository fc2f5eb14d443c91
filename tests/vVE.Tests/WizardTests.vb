Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.Factory
Imports prileno.vVE
Imports prileno.vVE.Controls
Imports prileno.vVE.Controls.WizardControls
Imports prileno.vVE.Dialogs
Imports prileno.vVE.Helper
Imports prileno.vVE.vMSH
Imports prileno.vVE.vVM

''' <summary>
''' The create, clone and edit wizard of each platform, as the module structure names it, with the
''' pages filled in as a user does.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' The wizard the module structure names for a new template, created by class name the way the
    ''' tree creates a new item's dialog.
    ''' </summary>
    Private Shared Function NamedWizard(ByVal moduleAssembly As Assembly, ByVal structureName As String, ByVal objectType As prileno.vCCAPI.ObjectTypes) As CreateVMWizard
        Dim xml As New XmlDocument
        xml.Load(moduleAssembly.GetManifestResourceStream(structureName))
        Dim entry As XmlNode = xml.SelectSingleNode(String.Format("//ObjectType[ObjectType='{0}']", CInt(objectType)))
        Dim dialogAssembly As Assembly = Assembly.LoadFrom(Path.Combine(VEFixture.Bin, entry("CustomNewDialogAss").InnerText))
        Dim wizard As CreateVMWizard = DirectCast(dialogAssembly.CreateInstance(entry("CustomNewDialogClass").InnerText, True), CreateVMWizard)
        wizard.NodeObjectType = New NodeObjectType With {.ObjectType = objectType}
        Return wizard
    End Function

    ''' <summary>Picks the first entry offered by the browse button of that row of the target.</summary>
    Private Shared Sub Browse(ByVal user As WizardUser, ByVal row As VEStructureTypes)
        user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.BrowseTarget(w, row))
        If row = VEStructureTypes.Datastore Then
            user.Then("SelectStorageAndDatastore", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "m_OkButton")))
        Else
            user.Then("SelectProperty", Sub(d) WizardUser.Click(WizardUser.Find(Of Button)(d, "btnOK")))
        End If
    End Sub

    Private Shared Sub NextPage(ByVal user As WizardUser)
        user.Then(Of DialogWizardTemplate)(Sub(w) WizardUser.Click(w.buttonNext))
    End Sub

    <Fact>
    Public Sub TheEsxWizardMakesATemplateThatCreatesAVirtualMachine()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        environment.DBIndex = 4
        Dim connector As New ESXEnvironment(environment)
        Dim wizard As CreateVMWizard = NamedWizard(GetType(ESXDialogs).Assembly, "prileno.ESXModuleStructure.xml", prileno.vCCAPI.ObjectTypes.vVE_ESXServerTemplate)
        Assert.IsType(Of ESXCreateVMWizard)(wizard)
        wizard.Start(connector)
        wizard.CurrentEnvironment = environment
        Dim result As DialogResult
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = "app01"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            Browse(user, VEStructureTypes.HostSystem)
            Browse(user, VEStructureTypes.Datastore)
            NextPage(user)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of NumericUpDown)(w, "nudMemorySize").Value = 2048
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            NextPage(user)
            result = wizard.StartDialog()
            user.Verify()
        End Using

        Assert.Equal(DialogResult.OK, result)
        Assert.Equal("app01", wizard.NewData.NewText)
        Assert.Same(wizard.Properties4Create, wizard.NewData.NewExtensionObject)
        ' the new template's tab creates the machine directly
        Using host As New Form, tab As New ServerClientUI
            host.Controls.Add(tab)
            host.Show()
            tab.Initialize(connector, wizard, New TreeNodeItem With {.Id = 8, .Text = "app01"})
            tab.EnvironmentList = New Dictionary(Of Integer, VirtualEnvironment) From {{environment.DBIndex, environment}}
            Assert.Single(VEFixture.Answering(DialogResult.Yes, Sub() VEFixture.Field(Of ToolStripItem)(tab, "tsbCreateDirectly").PerformClick()))
        End Using
        Dim created As VirtualMachine = VEFixture.VMNamed(connector, "app01")
        Assert.Equal(2048, created.Memory)
    End Sub

    Private Shared Function Execute() As ExecuteFunctions
        Return New ExecuteFunctions(New Resources.ResourceManager("prileno.vVEResources.MainStringResources", Assembly.Load("vVEResources")))
    End Function

    <Fact>
    Public Sub TheEsxWizardClonesAVirtualMachineFromItsTab()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Dim connector As New ESXEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Dim source As VirtualMachine = VEFixture.VMNamed(connector, "web01")
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = "web02"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            Browse(user, VEStructureTypes.Datastore)
            NextPage(user)
            NextPage(user)
            NextPage(user)
            Execute().Clone(connector, environment, New ESXCreateVMWizard, Nothing, source.Identifier, source.Name)
            user.Verify()
        End Using

        Threading.Thread.Sleep(1500)
        Dim clone As VirtualMachine = VEFixture.VMNamed(connector, "web02")
        Assert.Equal(source.Memory, clone.Memory)
    End Sub

    <Fact>
    Public Sub TheCloneWizardRefusesAnIncompleteOrOutOfRangeDnsServerAddress()
        VEFixture.LoadModule()
        Dim environment As VirtualEnvironment = VEFixture.NewEsxEnvironment()
        Dim connector As New ESXEnvironment(environment)
        Assert.True(connector.ConnectEnvironment(environment))
        Dim source As VirtualMachine = VEFixture.VMNamed(connector, "db01")
        Dim nextWithPartialAddress, nextWithAddress As Boolean
        Dim outOfRange As List(Of String) = Nothing
        Dim clamped As String = Nothing
        Using user As New WizardUser
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = "db02"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            Browse(user, VEStructureTypes.Datastore)
            NextPage(user)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   Dim page As WindowsGuestIPv4SettingsPage = WizardUser.Page(Of WindowsGuestIPv4SettingsPage)(w)
                                                   WizardUser.Find(Of RadioButton)(page, "m_GetStaticIpRadioButton").Checked = True
                                                   Dim dns As IpAddressControl = WizardUser.Find(Of IpAddressControl)(page, "m_PreferredDnsServerIpAddressControl")
                                                   WizardUser.Find(Of TextBox)(dns, "m_FirstAddressByteTextBox").Text = "10"
                                                   nextWithPartialAddress = w.buttonNext.Enabled
                                                   WizardUser.Find(Of TextBox)(dns, "m_SecondAddressByteTextBox").Text = "0"
                                                   WizardUser.Find(Of TextBox)(dns, "m_ThirdAddressByteTextBox").Text = "0"
                                                   Dim fourth As TextBox = WizardUser.Find(Of TextBox)(dns, "m_FourthAddressByteTextBox")
                                                   outOfRange = VEFixture.Answering(DialogResult.OK, Sub() fourth.Text = "300")
                                                   clamped = fourth.Text
                                                   nextWithAddress = w.buttonNext.Enabled
                                                   w.buttonCancel.PerformClick()
                                               End Sub)
            Assert.False(Execute().Clone(connector, environment, New ESXCreateVMWizard, Nothing, source.Identifier, source.Name))
            user.Verify()
        End Using

        Assert.False(nextWithPartialAddress)
        ' a part above its limit is reported and set to the limit
        Assert.Single(outOfRange)
        Assert.Equal("255", clamped)
        Assert.True(nextWithAddress)
        Assert.False(connector.IsExistsVMOrTemplate("db02"))
    End Sub

    <Fact>
    Public Sub TheTemplateTabEditsAHyperVTemplateInTheWizard()
        VEFixture.LoadModule()
        Dim wizard As CreateVMWizard = NamedWizard(GetType(VEConnector).Assembly, "prileno.vVEModuleStructure.xml", prileno.vCCAPI.ObjectTypes.vVE_MSHServerTemplate)
        Assert.IsType(Of MSHCreateVMWizard)(wizard)
        With wizard.Properties4Create
            .VMName = "tpl01"
            .EnvironmentID = 7
            .VirtualProcessors = 2
            .MemoryinMB = 1024
        End With
        Using tab As New CreateTemplateUI, user As New WizardUser
            tab.Initialize(wizard)
            tab.ShowProperties(New Queue(Of String), True, False)
            NextPage(user)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of NumericUpDown)(w, "nudMemorySize").Value = 4096
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            NextPage(user)
            WizardUser.Find(Of ToolStrip)(tab, "tspMain").Items("tsmEdit").PerformClick()
            user.Verify()
            Assert.True(tab.IsChanged)
        End Using

        Assert.Equal("tpl01", wizard.Properties4Create.VMName)
        Assert.Equal(7, wizard.Properties4Create.EnvironmentID)
        Assert.Equal(4096, wizard.Properties4Create.MemoryinMB)
    End Sub

    <Fact>
    Public Sub EditingACloneTemplateKeepsItsSourceAndTarget()
        VEFixture.LoadModule()
        Dim wizard As New ESXCreateVMWizard
        With wizard.Properties4Clone
            .Initialize(VirtualEnvironmentType.ESX)
            .VMName = "clone-tpl"
            .VirtualMachineItem = New VEStructureItem("web01", "vm-100", VEStructureTypes.VM)
            .Host = New VEStructureItem("esx01.contoso.local", "host-6", VEStructureTypes.ESXHost)
        End With
        Using tab As New CreateTemplateUI, user As New WizardUser
            tab.Initialize(wizard)
            tab.ShowProperties(New Queue(Of String), True, True)
            user.Then(Of DialogWizardTemplate)(Sub(w)
                                                   WizardUser.Find(Of TextBox)(w, "txtName").Text = "clone-tpl2"
                                                   WizardUser.Click(w.buttonNext)
                                               End Sub)
            NextPage(user)
            NextPage(user)
            WizardUser.Find(Of ToolStrip)(tab, "tspMain").Items("tsmEdit").PerformClick()
            user.Verify()
            Assert.True(tab.IsChanged)
        End Using

        With wizard.Properties4Clone
            Assert.Equal("clone-tpl2", .VMName)
            Assert.Equal("vm-100", .VirtualMachineItem.Identifier)
            Assert.Equal("host-6", .Host.Identifier)
        End With
    End Sub

End Class
