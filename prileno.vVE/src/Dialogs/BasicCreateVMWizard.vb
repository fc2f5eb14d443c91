Imports prileno.vVE.Controls.WizardControls
Imports prileno.vVE.GuestCustomization
Imports prileno.WinCommonLib.Networking

Namespace Dialogs
    ''' <summary>
    ''' The create, clone, copy and edit wizard that the environment types share: name and
    ''' description, the target in the environment, processors and memory of a new machine, the
    ''' guest settings page of a clone where the environment has one, and the summary.
    ''' </summary>
    Public MustInherit Class BasicCreateVMWizard
        Inherits CreateVMWizard

        Private m_NamePage As NameDescriptionPage
        Private WithEvents m_LocationPage As LocationPage
        Private m_MemoryPage As MemoryCPUPage
        Private m_IPv4Page As WindowsGuestIPv4SettingsPage
        Private m_SummitPage As SummitPage
        ''' <summary>
        ''' The environment, source and target of the template being edited, kept while its target
        ''' page is skipped.
        ''' </summary>
        Private m_EditedEnvironment As KeyValuePair(Of Integer, String)
        Private m_EditedClone As PropertiesToCommit

        ''' <summary>
        ''' The subclass of each environment type gives its type.
        ''' </summary>
        Protected Sub New(ByVal EnvironmentType As VirtualEnvironmentType)
            MyBase.New(EnvironmentType)
        End Sub

        ''' <summary>
        ''' The guest settings page of a clone, after its name and target pages; none by default.
        ''' </summary>
        Protected Overridable Function NewGuestSettingsPage() As WindowsGuestIPv4SettingsPage
            Return Nothing
        End Function

        ''' <summary>
        ''' The target the location page of a clone starts at.
        ''' </summary>
        Protected Overridable Function CloneDefaults() As PropertiesToCommit
            Return New PropertiesToCommit(VEType)
        End Function

        ''' <summary>
        ''' Completes the placement of a new machine from the chosen target; nothing by default.
        ''' </summary>
        Protected Overridable Sub CompletePlacement(ByVal props As CreatePropertiesToCommit)
        End Sub

#Region "Pages"

        ''' <summary>
        ''' Name, target, processors and memory and the summary; the target is read from the
        ''' current environment when there is one.
        ''' </summary>
        Public Overrides Sub SetWizardPages(ByVal IsTemplate As Boolean, ByVal vEFunctionType As VEFunctions)
            m_NamePage = New NameDescriptionPage(0, MainStrings, False)
            m_NamePage.IsTemplate = IsTemplate
            m_LocationPage = New LocationPage(1, MainStrings, False, VEType)
            m_MemoryPage = New MemoryCPUPage(2, MainStrings, False)
            m_SummitPage = New SummitPage(MainStrings, vEFunctionType)
            For Each page As IVECreateWizardPage In New IVECreateWizardPage() {m_NamePage, m_LocationPage, m_MemoryPage}
                WizardPages.Enqueue(page)
                Wizard.AddDetailUserControl(DirectCast(page, UserControl), page.PageIndex)
            Next
            m_SummitPage.PropertiesPages = WizardPages
            Wizard.AddDetailUserControl(m_SummitPage, 3)
            If EnvironmentConnector IsNot Nothing Then m_LocationPage.SetCurrentEnvironment(EnvironmentConnector, CurrentEnvironment)
        End Sub

        Public Overrides Sub SetTemplateWizardPages()
            IsCreateTemplate = True
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetWizardPages(True, VEFunctions.CreateTemplate)
        End Sub

        ''' <summary>
        ''' Name, target and, where the environment has one, the guest settings page of the clone,
        ''' and the summary.
        ''' </summary>
        Public Overrides Sub SetCloneWizardPages(ByVal IsTemplate As Boolean, ByVal WithSelectSource As Boolean, ByVal vEFunctionType As VEFunctions)
            m_NamePage = New NameDescriptionPage(0, MainStrings, False)
            m_NamePage.IsTemplate = IsTemplate
            m_LocationPage = New LocationPage(1, MainStrings, False, VEType)
            m_IPv4Page = NewGuestSettingsPage()
            m_SummitPage = New SummitPage(MainStrings, vEFunctionType)
            For Each page As IVECreateViaCloneWizardPage In New IVECreateViaCloneWizardPage() {m_NamePage, m_LocationPage, m_IPv4Page}
                If page Is Nothing Then Continue For
                page.IsCloneTemplatePage = IsTemplate
                CloneWizardPages.Enqueue(page)
                WizardPages.Enqueue(DirectCast(page, IVECreateWizardPage))
                Wizard.AddDetailUserControl(DirectCast(page, UserControl), DirectCast(page, IVECreateWizardPage).PageIndex)
            Next
            m_SummitPage.ClonePropertiesPages = CloneWizardPages
            Wizard.AddDetailUserControl(m_SummitPage, If(m_IPv4Page Is Nothing, 2, 3))
            If EnvironmentConnector IsNot Nothing AndAlso CurrentEnvironment IsNot Nothing Then m_LocationPage.Prepare4Clone(EnvironmentConnector, CurrentEnvironment, CloneDefaults())
        End Sub

        Public Overrides Sub SetCopyTemplatePages()
            WizardPages.Clear()
            CloneWizardPages.Clear()
            m_NamePage = New NameDescriptionPage(0, MainStrings, False)
            m_NamePage.IsTemplate = True
            m_SummitPage = New SummitPage(MainStrings, VEFunctions.CopyTemplate)
            WizardPages.Enqueue(m_NamePage)
            m_SummitPage.PropertiesPages = WizardPages
            Wizard.AddDetailUserControl(m_NamePage, 0)
            Wizard.AddDetailUserControl(m_SummitPage, 1)
        End Sub

        Public Overrides Sub DisposeWizardPages()
            For Each page As UserControl In New UserControl() {m_NamePage, m_LocationPage, m_MemoryPage, m_IPv4Page, m_SummitPage}
                If page IsNot Nothing Then page.Dispose()
            Next
            m_NamePage = Nothing
            m_LocationPage = Nothing
            m_MemoryPage = Nothing
            m_IPv4Page = Nothing
            m_SummitPage = Nothing
        End Sub

        ''' <summary>
        ''' Created by the tree for a new template below an environment node, the wizard works on the
        ''' connector and environment of that node.
        ''' </summary>
        Public Overrides Sub Initialize()
            If EnvironmentConnector Is Nothing AndAlso CurrentTreeNodeItem IsNot Nothing Then
                Dim environmentNode As vCCAPI.ITreeNodeItem = TabPages.VETabPage.EnvironmentNode(CurrentTreeNodeItem)
                CurrentEnvironment = TabPages.VETabPage.LoadEnvironment(environmentNode, Owner)
                EnvironmentConnector = TabPages.VETabPage.NewConnector(environmentNode, CurrentEnvironment)
            End If
            DisposeWizardPages()
            m_EditedClone = Nothing
        End Sub

        ''' <summary>
        ''' The target can be changed only in its environment; without one the target page is
        ''' skipped and the saved target kept.
        ''' </summary>
        Public Overrides Sub Prepare4Edit(ByVal IsTemplate As Boolean)
            For Each page As IVECreateWizardPage In WizardPages
                page.PageIsVisible = page IsNot m_LocationPage OrElse CurrentEnvironment IsNot Nothing
                Wizard.SetPageVisibleState(page.PageIndex, page.PageIsVisible)
            Next
        End Sub

        Public Overrides Sub LoadCreateTemplateData(ByVal ShowProgress As Boolean, ByVal vEFunctionType As VEFunctions)
            m_EditedEnvironment = New KeyValuePair(Of Integer, String)(Properties4Create.EnvironmentID, Properties4Create.EnvironmentName)
            SetWizardPages(True, vEFunctionType)
            SetProperties()
        End Sub

        Public Overrides Sub LoadCloneTemplateData(ByVal ShowProgress As Boolean)
            m_EditedClone = Properties4Clone.Copy
            SetCloneProperties()
        End Sub

#End Region

#Region "Properties"

        Public Overrides Sub GetProperties()
            Dim props As CreatePropertiesToCommit = Properties4Create
            For Each page As IVECreateWizardPage In WizardPages
                page.GetProperties(props)
            Next
            If m_LocationPage IsNot Nothing AndAlso Not m_LocationPage.PageIsVisible Then
                props.EnvironmentID = m_EditedEnvironment.Key
                props.EnvironmentName = m_EditedEnvironment.Value
            End If
            CompletePlacement(props)
        End Sub

        Public Overrides Sub GetTemplateProperties()
            GetProperties()
        End Sub

        ''' <summary>
        ''' The clone's source is the source machine; the environment is the current one.
        ''' </summary>
        Public Overrides Sub GetCloneProperties()
            Dim props As PropertiesToCommit = Properties4Clone
            For Each page As IVECreateViaCloneWizardPage In CloneWizardPages
                page.GetCloneProperties(props)
            Next
            If m_EditedClone IsNot Nothing AndAlso Not m_LocationPage.PageIsVisible Then
                With m_EditedClone
                    props.Environment = .Environment
                    props.VirtualMachineItem = .VirtualMachineItem
                    props.Datacenter = .Datacenter
                    props.Cluster = .Cluster
                    props.Host = .Host
                    props.ResourcePool = .ResourcePool
                    props.VMFolder = .VMFolder
                    props.Datastore = .Datastore
                    props.SCVMMFilePath = .SCVMMFilePath
                    props.SCVMMStoreInLibrary = .SCVMMStoreInLibrary
                End With
            End If
            If SourceMachine IsNot Nothing Then props.VirtualMachineItem = New VEStructureItem(SourceMachine.Name, SourceMachine.Identifier, VEStructureTypes.VM)
            If CurrentEnvironment IsNot Nothing Then props.Environment = New VEStructureItem(CurrentEnvironment.DisplayName, CurrentEnvironment.DBIndex.ToString, VEStructureTypes.VirtualEnvironment)
            If m_IPv4Page IsNot Nothing Then
                props.GuestCustomizationOsFamily = GuestOsFamily.Windows
                props.GuestCustomizationCustomizeGuestOS = True
            End If
        End Sub

        Public Overrides Sub GetCopyTemplatProperties()
            GetProperties()
        End Sub

        ''' <summary>
        ''' The wizard has no network page, so it keeps no network adapters of its own.
        ''' </summary>
        Public Overrides Function GetSavedNetworkAdapter() As SortedList(Of Integer, NetworkAdapter)
            Return New SortedList(Of Integer, NetworkAdapter)
        End Function

        Public Overrides Function GetCreateSummitStrings(ByVal createPropertis As CreatePropertiesToCommit) As Queue(Of String)
            Dim infos As New Queue(Of String)
            For Each page As IVECreateWizardPage In WizardPages
                If page.PageIsVisible Then page.GetSummitInfos(infos)
            Next
            Return infos
        End Function

        Public Overrides Function GetCloneSummitStrings(ByVal cloneProperties As PropertiesToCommit) As Queue(Of String)
            Return GetCreateSummitStrings(Nothing)
        End Function

        ''' <summary>
        ''' A machine needs a name and a target host or cluster.
        ''' </summary>
        Public Overrides Function ValidateCreateProperties(ByVal createProperties As CreatePropertiesToCommit) As List(Of String)
            Dim errors As New List(Of String)
            If String.IsNullOrEmpty(createProperties.VMName) Then errors.Add(MainStrings.GetString("NameLabel"))
            If createProperties.Host Is Nothing OrElse (String.IsNullOrEmpty(createProperties.Host.Identifier) AndAlso String.IsNullOrEmpty(createProperties.Cluster.Identifier)) Then errors.Add(MainStrings.GetString("HostLabel"))
            Return errors
        End Function

        Public Overrides Function ValidateCloneProperties(ByVal cloneProperties As PropertiesToCommit) As List(Of String)
            Dim errors As New List(Of String)
            If String.IsNullOrEmpty(cloneProperties.VMName) Then errors.Add(MainStrings.GetString("NameLabel"))
            If cloneProperties.VirtualMachineItem Is Nothing Then errors.Add(MainStrings.GetString("SourceVM"))
            Return errors
        End Function

#End Region

#Region "Jobs"

        ''' <summary>
        ''' The wizard has no options or jobs page, so there is nothing to run after the creation.
        ''' </summary>
        Public Overrides Sub ExecuteAfterCreateOptions()
        End Sub

        Public Overrides Sub ExecuteJobs(ByVal CreatedObject As VirtualMachine)
        End Sub

        Public Overrides Sub InsertJobs(ByVal ObjectName As String, ByVal CreateProperties As CreatePropertiesToCommit)
        End Sub

        Public Overrides Sub VMCreated(ByVal CreatedVM As VirtualMachine)
            ExecuteJobs(CreatedVM)
        End Sub

        ''' <summary>
        ''' The template's settings are the wizard's create properties themselves.
        ''' </summary>
        Public Overrides Sub SaveAsTemplate()
            IsCreateTemplate = True
        End Sub

#End Region

        Private Sub m_LocationPage_SelectedEnvironmentChanged(ByVal selectedEnvironment As VirtualEnvironment) Handles m_LocationPage.SelectedEnvironmentChanged
            CurrentEnvironment = selectedEnvironment
        End Sub

    End Class
End Namespace
