' Base class for the wizards that create, clone, copy and edit virtual machines and VM templates.
' A derived class supplies the pages, reads values from them and runs the post-create work. Every
' entry point follows the same sequence. It sets the mode flags, calls Initialize in most flows,
' and builds a fresh wizard dialog in SetUI. It then clears both page queues and lets the derived
' class fill them. It shows the dialog modally, with m_Owner as owner when one is set. On OK it
' clears or replaces the matching property bag and calls the derived Get*Properties method. Create
' and clone results go to the VEConnector. The connector's events then update TaskIdentifier and
' raise VMIsCreated. State shared across calls is the two property bags (created lazily), the two
' page queues and the current dialog instance.
Imports ADVTECH.AxControls
Imports ADVTECH.Manager
Imports System.Globalization
Imports System.Management.Automation
Imports System.Resources
Imports System.Security.Principal
Imports System.Windows.Forms
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Collections
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vVE.GuestCustomization
Imports prileno.WinCommonLib.Networking

Namespace Dialogs
    ''' <summary>
    ''' Abstract wizard controller that also acts as a custom "new" dialog. Through StartDialog a
    ''' host can run the template wizard and read the result from NewData.
    ''' </summary>
    Public MustInherit Class CreateVMWizard
        Implements NewDialog.ICustomNewDialog
        Implements NewDialog.ICustomNewDialogStartWithOwner

        ''' <summary>
        ''' Job map behind JobList. Derived classes can read this field directly, and here it stays
        ''' Nothing until JobList is first read or assigned.
        ''' </summary>
        Protected m_Jobs As Dictionary(Of String, String)
        ''' <summary>
        ''' Create-wizard pages in the order they were queued. Every flow clears the queue before
        ''' the derived class fills it. SetProperties and the visibility loops in the edit flows
        ''' walk it in that order.
        ''' </summary>
        Protected WizardPages As New Queue(Of IVECreateWizardPage)
        ''' <summary>
        ''' Clone-wizard pages. Every flow clears the queue, and SetCloneProperties walks it in
        ''' queue order.
        ''' </summary>
        Protected CloneWizardPages As New Queue(Of IVECreateViaCloneWizardPage)
        Private m_Environment As VirtualEnvironment
        ''' <summary>
        ''' Created on first use by MainStrings. It holds the shared wizard titles and error texts.
        ''' </summary>
        Private m_resMain As System.Resources.ResourceManager
        ''' <summary>
        ''' Created on first use by VEStrings from the constructor's environment type.
        ''' </summary>
        Private m_resVE As ResourceManager
        ''' <summary>
        ''' Create property bag. Properties4Create builds it on first read, CreateTemplate replaces
        ''' it, and the edit flows replace it with the caller's object.
        ''' </summary>
        Private m_Props4Create As CreatePropertiesToCommit
        ''' <summary>
        ''' Clone property bag. Properties4Clone builds it on first read, and CreateTemplate or the
        ''' clone edit flows replace it.
        ''' </summary>
        Private m_Props4Clone As PropertiesToCommit
        Private m_TreeNodeItem As prileno.vCCAPI.ITreeNodeItem
        ''' <summary>
        ''' Last task id reported through the connector's CreateVMTaskIdentifier event.
        ''' CreateByClone hands it to CloneVM.
        ''' </summary>
        Public TaskIdentifier As String = String.Empty
        ''' <summary>
        ''' Environment type fixed at construction. It picks the VE resource set and the type passed
        ''' to CreatePropertiesToCommit. VEType uses it only until an environment is assigned.
        ''' </summary>
        Private m_Type As VirtualEnvironmentType
        Private m_SourceVM As VirtualMachine
        ''' <summary>
        ''' Set by each flow before Initialize and the page setup, so derived code can read the
        ''' current mode.
        ''' </summary>
        Private m_bMassCreate As Boolean
        Private m_bMultiSelect As Boolean

        ''' <summary>
        ''' StartDialog reads this flag to choose which property bag is reported in NewData. In this
        ''' class only the edit flows write it, so in other flows it keeps whatever value it was
        ''' last given.
        ''' </summary>
        Private m_bCreateTemplate As Boolean
        ''' <summary>
        ''' When not Nothing, every wizard is shown modally with this window as its owner.
        ''' StartDialog(owner) sets it, and it then persists for later flows.
        ''' </summary>
        Protected m_Owner As IWin32Window

        Protected m_CurrentUICulture As CultureInfo
        ''' <summary>
        ''' Current wizard dialog. SetUI disposes it and creates a new one at the start of every
        ''' flow, so references to an earlier dialog must not be kept.
        ''' </summary>
        Private m_DialogWizard As DialogWizardTemplate
        Private m_VND As NewDialog.ValidateNewData
        ''' <summary>
        ''' Backs the interface property CurrentTreeNodeItem. It is independent of m_TreeNodeItem,
        ''' which backs ParentTreenodeItem.
        ''' </summary>
        Private m_TrennodeItem As prileno.vCCAPI.ITreeNodeItem
        ''' <summary>
        ''' Created at declaration so StartDialog can fill NewData without a null check.
        ''' </summary>
        Private m_NewData As New NewDialog.NewDialogData
        Private m_NodeObjectType As prileno.vCCAPI.INodeObjectType

        ''' <summary>
        ''' Contract for the derived class. The flows below call these members at fixed points: page
        ''' setup before showing, Load*TemplateData and Prepare4Edit before showing in edit flows,
        ''' and Get*Properties after OK.
        ''' </summary>
        Public MustOverride Sub DisposeWizardPages()
        Public MustOverride Sub ExecuteAfterCreateOptions()
        Public MustOverride Sub ExecuteJobs(ByVal CreatedObject As VirtualMachine)
        Public MustOverride Sub GetTemplateProperties()
        Public MustOverride Sub GetProperties()
        Public MustOverride Sub GetCloneProperties()
        Public MustOverride Sub GetCopyTemplatProperties()
        ''' <summary>
        ''' The result is keyed and sorted by key. AddAndValidateNetworkSettings pairs its entries
        ''' with the clone's adapters by position, not by key.
        ''' </summary>
        Public MustOverride Function GetSavedNetworkAdapter() As SortedList(Of Integer, NetworkAdapter)
        Public MustOverride Function GetCloneSummitStrings(ByVal cloneProperties As PropertiesToCommit) As Queue(Of String)
        Public MustOverride Function GetCreateSummitStrings(ByVal createPropertis As CreatePropertiesToCommit) As Queue(Of String)
        Public MustOverride Sub Initialize()
        Public MustOverride Sub InsertJobs(ByVal ObjectName As String, ByVal CreateProperties As CreatePropertiesToCommit)
        Public MustOverride Sub Prepare4Edit(ByVal IsTemplate As Boolean)
        Public MustOverride Sub SaveAsTemplate()
        Public MustOverride Sub SetTemplateWizardPages()
        ''' <summary>
        ''' The clone-VM flow passes WithSelectSource False. The clone-with-configuration and
        ''' clone-edit flows pass True.
        ''' </summary>
        Public MustOverride Sub SetCloneWizardPages(ByVal IsTemplate As Boolean, ByVal WithSelectSource As Boolean, ByVal vEFunctionType As VEFunctions)
        Public MustOverride Sub SetWizardPages(ByVal IsTemplate As Boolean, ByVal vEFunctionType As VEFunctions)
        Public MustOverride Sub SetCopyTemplatePages()
        Public MustOverride Sub VMCreated(ByVal CreatedVM As VirtualMachine)
        Public MustOverride Function ValidateCloneProperties(ByVal cloneProperties As PropertiesToCommit) As List(Of String)
        Public MustOverride Function ValidateCreateProperties(ByVal createProperties As CreatePropertiesToCommit) As List(Of String)
        Public MustOverride Sub LoadCloneTemplateData(ByVal ShowProgress As Boolean)
        Public MustOverride Sub LoadCreateTemplateData(ByVal ShowProgress As Boolean, ByVal vEFunctionType As VEFunctions)
        ''' <summary>
        ''' Raised after the derived VMCreated hook has run for a VM the connector reports as
        ''' finished.
        ''' </summary>
        Friend Event VMIsCreated(ByVal NewVM As VirtualMachine)

        ''' <summary>
        ''' Declared WithEvents, so assigning a connector attaches the two handlers at the end of
        ''' the class and detaches them from any previous connector.
        ''' </summary>
        Protected WithEvents m_clsConnector As VEConnector

#Region "Properties"

        Public Property CurrentEnvironment() As VirtualEnvironment
            Get
                Return m_Environment
            End Get
            Set(value As VirtualEnvironment)
                m_Environment = value
            End Set
        End Property

        Protected Property EnvironmentConnector() As VEConnector
            Get
                Return m_clsConnector
            End Get
            Set(value As VEConnector)
                m_clsConnector = value
            End Set
        End Property

        Public Property IsCreateTemplate() As Boolean
            Get
                Return m_bCreateTemplate
            End Get
            Protected Set(value As Boolean)
                m_bCreateTemplate = value
            End Set
        End Property

        Protected Property JobList() As Dictionary(Of String, String)
            Get
                ' Lazy creation means JobList never returns Nothing, even after the setter has
                ' been given Nothing.
                If m_Jobs Is Nothing Then
                    m_Jobs = New Dictionary(Of String, String)
                End If
                Return m_Jobs
            End Get
            Set(value As Dictionary(Of String, String))
                m_Jobs = value
            End Set
        End Property

        Protected Property MainStrings() As System.Resources.ResourceManager
            Get
                If m_resMain Is Nothing Then
                    ' The resource assembly is loaded by name on first access. If it cannot be
                    ' found, Assembly.Load throws here, in the middle of SetUI or an error path.
                    m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_resMain
            End Get
            Set(value As System.Resources.ResourceManager)
                m_resMain = value
            End Set
        End Property

        Protected Property MassCreate() As Boolean
            Get
                Return m_bMassCreate
            End Get
            Set(value As Boolean)
                m_bMassCreate = value
            End Set
        End Property

        Protected Property MultiSelect() As Boolean
            Get
                Return m_bMultiSelect
            End Get
            Set(value As Boolean)
                m_bMultiSelect = value
            End Set
        End Property

        Public Property ParentTreenodeItem() As prileno.vCCAPI.ITreeNodeItem
            Get
                Return m_TreeNodeItem
            End Get
            Set(value As vCCAPI.ITreeNodeItem)
                m_TreeNodeItem = value
            End Set
        End Property

        Public Property Properties4Clone() As PropertiesToCommit
            Get
                If m_Props4Clone Is Nothing Then
                    m_Props4Clone = New PropertiesToCommit()
                End If
                Return m_Props4Clone
            End Get
            Set(value As PropertiesToCommit)
                m_Props4Clone = value
            End Set
        End Property

        Public Property Properties4Create() As CreatePropertiesToCommit
            Get
                ' Built with the constructor's type. This matches the Clear(m_Type) calls the
                ' flows make before reading pages.
                If m_Props4Create Is Nothing Then
                    m_Props4Create = New CreatePropertiesToCommit(m_Type)
                End If
                Return m_Props4Create
            End Get
            Set(value As CreatePropertiesToCommit)
                m_Props4Create = value
            End Set
        End Property

        Public Property SourceMachine() As VirtualMachine
            Get
                Return m_SourceVM
            End Get
            Set(value As VirtualMachine)
                m_SourceVM = value
            End Set
        End Property

        Protected Property VEStrings() As ResourceManager
            Get
                If m_resVE Is Nothing Then
                    ' Keyed on m_Type, not VEType, so the resource set follows the constructor's
                    ' type even after a connector reports a different one.
                    Select Case m_Type
                        Case VirtualEnvironmentType.ESX
                            m_resVE = New System.Resources.ResourceManager("prileno.vVEResources.ESXStringResources", System.Reflection.Assembly.Load("vVEResources"))
                        Case VirtualEnvironmentType.Hyper_V
                            m_resVE = New System.Resources.ResourceManager("prileno.vVEResources.MSHStringResources", System.Reflection.Assembly.Load("vVEResources"))
                        Case VirtualEnvironmentType.Xen
                    End Select
                End If
                Return m_resVE
            End Get
            Set(value As ResourceManager)
                m_resVE = value
            End Set
        End Property

        Public ReadOnly Property VEType() As VirtualEnvironmentType
            Get
                ' Before CurrentEnvironment is assigned the constructor's type is used. Afterwards
                ' the connector's MyType is used, so a connector must be present by then.
                If m_Environment Is Nothing Then
                    Return m_Type
                Else
                    Return m_clsConnector.MyType
                End If
            End Get
        End Property

        Protected Property Wizard() As DialogWizardTemplate
            Get
                Return m_DialogWizard
            End Get
            Set(value As DialogWizardTemplate)
                m_DialogWizard = value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' No owner is set, so the wizards open without an owner until Owner or StartDialog(owner)
        ''' supplies one.
        ''' </summary>
        Sub New(ByVal VEType As VirtualEnvironmentType)
            m_Type = VEType
            m_Owner = Nothing
        End Sub

        Sub New(ByVal VEType As VirtualEnvironmentType, ByVal owner As IWin32Window)
            m_Type = VEType
            m_Owner = owner
        End Sub

#End Region

#Region "Methods"
        ''' <summary>
        ''' Runs the template wizard. SetUI is called with IsNew False, so the dialog gets the edit
        ''' image. On OK both bags are replaced with fresh instances before GetTemplateProperties,
        ''' so no value from an earlier run survives and StartDialog can read either bag. The cursor
        ''' is restored in Finally even when reading throws. The dialog result is returned
        ''' unchanged.
        ''' </summary>
        Public Function CreateTemplate() As System.Windows.Forms.DialogResult
            Initialize()
            SetUI(False, VEFunctions.CreateTemplate)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetTemplateWizardPages()
            Dim dlgRet As DialogResult
            ' Same owner choice as in every flow: ShowWizard() without an owner, or
            ' ShowWizard(m_Owner) for a modal child of that window.
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Try
                    m_DialogWizard.Cursor = Cursors.WaitCursor
                    'Zunächst die current Properties4Create löschen und neue auslesen
                    Properties4Create = New CreatePropertiesToCommit(m_Type)
                    ' The clone bag is also reset because StartDialog may report it instead of the
                    ' create bag.
                    Properties4Clone = New PropertiesToCommit()
                    GetTemplateProperties()
                Finally
                    m_DialogWizard.Cursor = Cursors.Default
                End Try
            End If
            Return dlgRet
        End Function

        ''' <summary>
        ''' Clone-VM wizard without a source-selection page. MultiSelect comes from the caller and
        ''' MassCreate is always False. Clear keeps the same bag instance, so a reference taken
        ''' earlier sees the new values. Only the bag is filled; nothing is sent to the connector.
        ''' The result is True only on OK.
        ''' </summary>
        Friend Function GetProperties4Clone(ByVal IsMultiSelect As Boolean) As Boolean
            MassCreate = False
            MultiSelect = IsMultiSelect
            Initialize()
            SetUI(True, VEFunctions.CloneVm)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCloneWizardPages(False, False, VEFunctions.CloneVm)
            Dim dlgRet As DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Properties4Clone.Clear()
                GetCloneProperties()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same as GetProperties4Clone but with the source-selection page and the
        ''' clone-with-configuration title. MassCreate comes from the caller and MultiSelect is
        ''' forced False.
        ''' </summary>
        Friend Function GetProperties4CreateByClone(ByVal MultiCreate As Boolean) As Boolean
            MassCreate = MultiCreate
            MultiSelect = False
            Initialize()
            SetUI(True, VEFunctions.CloneWithConfiguration)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCloneWizardPages(False, True, VEFunctions.CloneWithConfiguration)
            Dim dlgRet As DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Properties4Clone.Clear()
                GetCloneProperties()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Create-with-configuration wizard with the navigation control shown. On OK the create bag
        ''' is cleared to the constructor's type and refilled from the pages. It returns True
        ''' without creating anything.
        ''' </summary>
        Friend Function GetProperties4Create(ByVal MultiCreate As Boolean) As Boolean
            MassCreate = MultiCreate
            MultiSelect = False
            Initialize()
            SetUI(True, VEFunctions.CreateWithConfiguration)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetWizardPages(False, VEFunctions.CreateWithConfiguration)
            m_DialogWizard.ShowNavigationControl = True
            Dim dlgRet As DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Properties4Create.Clear(m_Type)
                GetProperties()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Convenience overload that builds the summary for the current clone bag.
        ''' </summary>
        Public Function GetCloneSummitStrings() As Queue(Of String)

            Return GetCloneSummitStrings(Properties4Clone)

        End Function

        ''' <summary>
        ''' Convenience overload that builds the summary for the current create bag.
        ''' </summary>
        Public Function GetCreateSummitStrings() As Queue(Of String)

            Return GetCreateSummitStrings(Properties4Create)

        End Function

        ''' <summary>
        ''' Full clone run with three outcomes. Cancel returns NotCloned. A failed
        ''' ConnectEnvironment or rejected network and name settings return CloneTaskFailed.
        ''' Otherwise the connector's CloneVM result is returned. The Return statements inside Try
        ''' still run Finally, so the cursor is reset on every path after OK.
        ''' </summary>
        Friend Function CreateByClone(ByVal IsMassCreate As Boolean) As CloneCreateResults
            Initialize()
            SetUI(True, VEFunctions.CloneWithConfiguration)
            MassCreate = IsMassCreate
            MultiSelect = False
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCloneWizardPages(False, True, VEFunctions.CloneWithConfiguration)
            Dim dlgRet As DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Try
                    m_DialogWizard.Cursor = Cursors.WaitCursor
                    Properties4Clone.Clear()
                    GetCloneProperties()
                    If Not EnvironmentConnector.ConnectEnvironment(Me.CurrentEnvironment) Then
                        Return CloneCreateResults.CloneTaskFailed
                    End If
                    ' isMultiClone is False, so MAC addresses entered on the pages are kept and no
                    ' name prefix is added to error messages.
                    If AddAndValidateNetworkSettings(Properties4Clone, False) Then
                        Return EnvironmentConnector.CloneVM(Properties4Clone, TaskIdentifier)
                    Else
                        Return CloneCreateResults.CloneTaskFailed
                    End If
                Finally
                    m_DialogWizard.Cursor = Cursors.Default
                End Try
            End If
            Return CloneCreateResults.NotCloned
        End Function

        ''' <summary>
        ''' Runs the create-VM wizard and, on OK, creates the VM right away through the connector.
        ''' This flow does not call Initialize itself.
        ''' </summary>
        Friend Sub CreateVirtualMachine()
            SetUI(True, VEFunctions.CreateVM)
            MassCreate = False
            MultiSelect = False
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetWizardPages(False, VEFunctions.CreateVM)
            m_DialogWizard.ShowNavigationControl = True
            Dim dlgRet As System.Windows.Forms.DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If

            'OK wurde gedrückt - also arbeiten
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Try
                    m_DialogWizard.Cursor = Cursors.WaitCursor
                    Properties4Create.Clear(m_Type)
                    GetProperties()
                    ' CurrentEnvironment must be assigned before this point. The environment's
                    ' database index identifies the target for CreateVM.
                    Properties4Create.EnvironmentID = CurrentEnvironment.DBIndex
                    ' Post-create options run only when CreateVM reports success. Exit Sub still
                    ' passes through Finally, which resets the cursor.
                    If (Not EnvironmentConnector.CreateVM(Properties4Create)) Then
                        Exit Sub
                    Else
                        ExecuteAfterCreateOptions()
                    End If
                Finally
                    m_DialogWizard.Cursor = Cursors.Default
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Edits an existing clone bag. The order matters: set up the pages, adopt the caller's
        ''' bag, load it into the pages, run Prepare4Edit, apply page visibility, then show. Because
        ''' the caller's object becomes Properties4Clone, the Clear and GetCloneProperties calls
        ''' after OK write the edited values into that same object. IsCreateTemplate is set False so
        ''' StartDialog reports the clone bag.
        ''' </summary>
        Friend Overloads Function EditCloneObject(ByVal CloneProperties As PropertiesToCommit) As Boolean
            Initialize()
            SetUI(False, VEFunctions.EditCloneObject)
            'SetCloneWizardPages
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCloneWizardPages(True, True, VEFunctions.EditCloneObject)
            Properties4Clone = CloneProperties
            'LoadTemplateData
            LoadCloneTemplateData(True)

            Prepare4Edit(True)
            Dim dlgRet As DialogResult

            ' Each page's PageIsVisible is applied to the dialog page at its PageIndex. This hides
            ' or shows pages before the dialog opens.
            For Each page As IVECreateWizardPage In WizardPages
                m_DialogWizard.SetPageVisibleState(page.PageIndex, page.PageIsVisible)
            Next

            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                m_DialogWizard.Cursor = Cursors.WaitCursor
                Properties4Clone.Clear(m_Type)
                IsCreateTemplate = False
                GetCloneProperties()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Edits an existing create bag. SetWizardPages is not called here. The queue is emptied,
        ''' the caller's bag is adopted, and then LoadCreateTemplateData and Prepare4Edit run. The
        ''' visibility loop walks whatever WizardPages holds after that. On OK the caller's object
        ''' is cleared and refilled, and IsCreateTemplate is set True so StartDialog reports the
        ''' create bag.
        ''' </summary>
        Friend Overloads Function EditCreateObject(ByVal CreateProperties As CreatePropertiesToCommit) As Boolean
            Initialize()
            SetUI(False, VEFunctions.EditCreateObject)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            ' Assigning the caller's instance means later Clear and GetProperties calls mutate the
            ' caller's object rather than a copy.
            Properties4Create = CreateProperties
            LoadCreateTemplateData(True, VEFunctions.EditCreateObject)
            Prepare4Edit(True)

            Dim dlgRet As DialogResult

            For Each page As IVECreateWizardPage In WizardPages
                m_DialogWizard.SetPageVisibleState(page.PageIndex, page.PageIsVisible)
            Next
            m_DialogWizard.ShowNavigationControl = True

            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                m_DialogWizard.Cursor = Cursors.WaitCursor
                Properties4Create.Clear(m_Type)
                IsCreateTemplate = True
                GetProperties()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Copy-template wizard with the navigation control hidden. Neither bag is cleared here;
        ''' reading the pages is left entirely to GetCopyTemplatProperties. The result is True only
        ''' on OK.
        ''' </summary>
        Friend Function CopyTemplateObject() As Boolean
            Initialize()
            SetUI(False, VEFunctions.CopyTemplate)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCopyTemplatePages()

            Dim dlgRet As DialogResult

            For Each page As IVECreateWizardPage In WizardPages
                m_DialogWizard.SetPageVisibleState(page.PageIndex, page.PageIsVisible)
            Next

            m_DialogWizard.ShowNavigationControl = False

            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                m_DialogWizard.Cursor = Cursors.WaitCursor
                GetCopyTemplatProperties()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same setup as EditCloneObject, but without the visibility loop. On OK the caller's clone
        ''' bag is cleared and refilled, and the cursor is restored in Finally.
        ''' </summary>
        Friend Overloads Function EditCloneTemplate(ByVal CloneProperties As PropertiesToCommit) As Boolean
            Initialize()
            SetUI(False, VEFunctions.EditCloneTemplate)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            SetCloneWizardPages(True, True, VEFunctions.EditCloneTemplate)
            Properties4Clone = CloneProperties
            LoadCloneTemplateData(True)
            Prepare4Edit(True)
            Dim dlgRet As DialogResult
            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Try
                    m_DialogWizard.Cursor = Cursors.WaitCursor
                    Properties4Clone.Clear(m_Type)
                    GetCloneProperties()
                    Return True
                Finally
                    m_DialogWizard.Cursor = Cursors.Default
                End Try
            End If
            Return False
        End Function

        ''' <summary>
        ''' Edits a create template. It follows EditCreateObject's order (adopt bag, load,
        ''' Prepare4Edit, visibility, navigation) but leaves IsCreateTemplate untouched. The cursor
        ''' is restored in Finally after the bag is refilled.
        ''' </summary>
        Friend Overloads Function EditTemplate(ByVal CreateProperties As CreatePropertiesToCommit) As Boolean
            Initialize()
            SetUI(False, VEFunctions.EditCreateTemplate)
            WizardPages.Clear()
            CloneWizardPages.Clear()
            Properties4Create = CreateProperties
            LoadCreateTemplateData(True, VEFunctions.EditCreateTemplate)
            Prepare4Edit(True)

            Dim dlgRet As DialogResult

            For Each page As IVECreateWizardPage In WizardPages
                m_DialogWizard.SetPageVisibleState(page.PageIndex, page.PageIsVisible)
            Next
            m_DialogWizard.ShowNavigationControl = True

            If m_Owner Is Nothing Then
                dlgRet = m_DialogWizard.ShowWizard()
            Else
                dlgRet = m_DialogWizard.ShowWizard(m_Owner)
            End If
            If dlgRet = Windows.Forms.DialogResult.OK Then
                Try
                    m_DialogWizard.Cursor = Cursors.WaitCursor
                    Properties4Create.Clear(m_Type)
                    GetProperties()
                    Return True
                Finally
                    m_DialogWizard.Cursor = Cursors.Default
                End Try
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Uses the current create bag, so it reflects the values read by the last create or edit
        ''' flow.
        ''' </summary>
        Friend Sub InsertJobs(ByVal ObjectName As String)
            InsertJobs(ObjectName, Properties4Create)
        End Sub

        ''' <summary>
        ''' Builds a fresh wizard dialog for one flow. A previous dialog that is still alive is
        ''' disposed first. The help topic is chosen by VEType and the title by the requested
        ''' function. IsNew selects the create image instead of the edit image.
        ''' </summary>
        Private Sub SetUI(ByVal IsNew As Boolean, ByVal vEFunctionType As VEFunctions)
            If m_DialogWizard IsNot Nothing AndAlso Not m_DialogWizard.IsDisposed Then
                m_DialogWizard.Dispose()
                m_DialogWizard = Nothing
            End If
            m_DialogWizard = New DialogWizardTemplate

            ' Each environment type gets its own help topic. Any other type leaves the dialog's
            ' default HelpTopicId.
            Select Case VEType
                Case VirtualEnvironmentType.ESX

                    m_DialogWizard.HelpTopicId = 2402

                Case VirtualEnvironmentType.Xen

                    m_DialogWizard.HelpTopicId = 6012

                Case VirtualEnvironmentType.Hyper_V

                    m_DialogWizard.HelpTopicId = 6022
            End Select

            Dim strWizardFunction As String

            Select Case vEFunctionType

                Case VEFunctions.CloneVm
                    strWizardFunction = MainStrings.GetString("WizardHeaderCloneVm")

                Case VEFunctions.CopyTemplate
                    strWizardFunction = MainStrings.GetString("WizardHeaderCopyTemplate")

                Case VEFunctions.CreateVM
                    ' The shared CreateVM text may carry a Windows Forms access-key marker, which
                    ' is removed for the title. For example, "&New" becomes "New".
                    strWizardFunction = MainStrings.GetString("CreateVM").Replace("&", String.Empty)

                Case VEFunctions.CloneWithConfiguration
                    strWizardFunction = MainStrings.GetString("WizardHeaderCloneWithNewConfiguration")

                Case VEFunctions.CreateWithConfiguration
                    strWizardFunction = MainStrings.GetString("WizardHeaderCreateWithNewConfiguration")

                Case VEFunctions.EditCreateTemplate
                    strWizardFunction = MainStrings.GetString("WizardHeaderEditCreateTemplate")

                Case VEFunctions.EditCloneTemplate
                    strWizardFunction = MainStrings.GetString("WizardHeaderEditCloneTemplate")

                Case VEFunctions.EditCreateObject
                    strWizardFunction = MainStrings.GetString("WizardHeaderEditCreateObject")

                Case VEFunctions.EditCloneObject
                    strWizardFunction = MainStrings.GetString("WizardHeaderEditCloneObject")

                ' Any function without its own header, such as CreateTemplate, falls back to the
                ' create-VM title.
                Case Else
                    strWizardFunction = MainStrings.GetString("CreateVM").Replace("&", String.Empty)

            End Select

            m_DialogWizard.Title = strWizardFunction

            If IsNew Then
                m_DialogWizard.Image = ResourcesAccessor.StandardImages.GetStandardImage24(StandardImageTypes.VmCreateWizard)
            Else
                m_DialogWizard.Image = ResourcesAccessor.StandardImages.GetStandardImage24(StandardImageTypes.EditOtherConfigurations)
            End If
        End Sub

        ''' <summary>
        ''' Hands Properties4Clone to every clone page in queue order. The queue is created at
        ''' declaration, so the Nothing check only matters if a derived class replaces it.
        ''' </summary>
        Protected Sub SetCloneProperties()
            If CloneWizardPages Is Nothing Then Exit Sub
            For Each item As IVECreateViaCloneWizardPage In CloneWizardPages
                item.SetCloneProperties(Properties4Clone)
            Next
        End Sub

        Protected Sub SetProperties()
            If WizardPages Is Nothing Then Exit Sub
            For Each item As IVECreateWizardPage In WizardPages
                ' Custom pages take part only when the bag is marked as a custom configuration.
                ' Otherwise they are skipped and the bag keeps its values for those settings.
                If item.IsCustomPage AndAlso Not Properties4Create.IsCustomConfiguration Then
                    Continue For
                End If
                item.SetProperties(Properties4Create)
            Next
        End Sub

        ''' <summary>
        ''' Thin wrappers so derived classes can reach the shared progress form and exception-source
        ''' helpers without naming VEHelperClass.
        ''' </summary>
        Protected Sub StartProgressFormModal(owner As IWin32Window)

            VEHelperClass.StartProgressFormModal(owner)

        End Sub
        Protected Sub StopProgressForm()

            VEHelperClass.StopProgressForm()

        End Sub

        Protected Function GetExceptionSource(connector As VEConnector) As vCCExceptionSource

            Return VEHelperClass.GetExceptionSource(connector)

        End Function

        ''' <summary>
        ''' Completes and checks the clone's network settings, then rejects a name already in use.
        ''' It returns False after showing a message, or silently when the name lookup throws. In
        ''' multi-clone mode every message is prefixed with a line naming the VM, so the user can
        ''' tell which clone failed. The adapter work runs only when networks or guest customization
        ''' are present. The name check always runs.
        ''' </summary>
        Friend Function AddAndValidateNetworkSettings(ByVal cloneProperties As PropertiesToCommit, ByVal isMultiClone As Boolean) As Boolean

            'AddNetworkSettings
            Dim errorPrefix As String = String.Empty
            If (isMultiClone) Then errorPrefix = String.Format(MainStrings.GetString("ErrorCreateVmByCloningWithName"), cloneProperties.VMName) + Environment.NewLine
            If (cloneProperties.Networks IsNot Nothing OrElse (cloneProperties.GuestCustomizationCustomizeGuestOS AndAlso cloneProperties.GuestCustomizationProperties IsNot Nothing)) Then
                Dim sourceAdapterSort As SortedList(Of Integer, NetworkAdapter) = GetSavedNetworkAdapter()
                If cloneProperties.Networks IsNot Nothing Then
                    'Hole dir den Source-NetworkAdapter
                    Dim index As Integer = 0

                    ' Saved adapters are paired with the clone's adapters by position. Keys(index)
                    ' turns the position into the list key. Example: Networks holds 3 adapters and
                    ' the saved list has keys 0 and 4. Adapter 0 gets key 0's MAC, adapter 1 gets
                    ' key 4's MAC, and adapter 2 stays empty because Count 2 is not greater than
                    ' 2.
                    For Each networkAdapter As NetworkAdapterOptions In cloneProperties.Networks.Values

                        ' For a multi-clone, MAC values from the pages are discarded. Adapters
                        ' with UseMACAddress are then refilled from the saved adapter at the same
                        ' position.
                        If isMultiClone Then networkAdapter.MACAddress = String.Empty
                        If networkAdapter.UseMACAddress AndAlso String.IsNullOrEmpty(networkAdapter.MACAddress) AndAlso sourceAdapterSort.Count > index Then
                            networkAdapter.MACAddress = sourceAdapterSort(sourceAdapterSort.Keys(index)).MACAddress
                        End If
                        index += 1
                    Next
                End If
                If cloneProperties.GuestCustomizationCustomizeGuestOS AndAlso cloneProperties.GuestCustomizationProperties IsNot Nothing Then

                    ' With fixed IPs, the saved adapter list must have exactly as many entries as
                    ' the clone has adapters. The clone's count comes from the source VM when
                    ' UseSameNetworksAsSource is set, otherwise from Networks. If neither is
                    ' available the count stays 0.
                    If (cloneProperties.GuestCustomizationProperties.ObtainIPAddress = ObtainIPAddress.FixedIPAddress) Then
                        ' NetworkAdapterIpSettings must have same length as Networks
                        Dim sourceAdapaterCount As Integer = 0
                        If (cloneProperties.UseSameNetworksAsSource) Then
                            If (cloneProperties.VirtualMachineItem IsNot Nothing AndAlso cloneProperties.VirtualMachineItem.Identifier IsNot Nothing) Then
                                Dim sourceVM As VirtualMachine = m_clsConnector.GetVirtualMachineOrTemplate(cloneProperties.VirtualMachineItem.Identifier, True)
                                If sourceVM IsNot Nothing AndAlso sourceVM.NetworkAdapter IsNot Nothing Then
                                    sourceAdapaterCount = sourceVM.NetworkAdapter.Count
                                End If
                            End If
                        ElseIf Not cloneProperties.Networks Is Nothing Then
                            sourceAdapaterCount = cloneProperties.Networks.Count
                        End If

                        ' Example: the source VM has 2 adapters and the saved list has 3. The
                        ' message is formatted with 3 and 2, and the clone is rejected.
                        If (sourceAdapaterCount <> sourceAdapterSort.Count) Then
                            Dim msg As String = errorPrefix + String.Format(MainStrings.GetString("ErrorAdapterCountMismatchOnGeneralTab"), sourceAdapterSort.Count, sourceAdapaterCount)
                            Dim title As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information)
                            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If

                    ' The array is sized to the saved list. An empty list gives a zero-length
                    ' array, because the upper bound is -1. The settings are built for every
                    ' ObtainIPAddress mode; only the fixed mode is validated.
                    Dim nwAdapterIpSettings(sourceAdapterSort.Count - 1) As NetworkAdapterIpSetting
                    For index As Integer = 0 To sourceAdapterSort.Count - 1
                        ' Hole dir den Source-Adapter
                        Dim nwAdapterIpSetting As New NetworkAdapterIpSetting()
                        Dim key As Integer = sourceAdapterSort.Keys(index)
                        nwAdapterIpSetting.MacAddress = sourceAdapterSort(key).MACAddress
                        If (cloneProperties.GuestCustomizationProperties.ObtainIPAddress = ObtainIPAddress.FixedIPAddress) Then
                            Dim raiseError As Boolean = False
                            Dim msg As String = Nothing
                            ' The fixed mode needs an IPv4 address and subnet mask on every
                            ' adapter. IPv6 is optional, but an IPv6 address without a mask is
                            ' rejected.
                            If (String.IsNullOrEmpty(sourceAdapterSort(key).IP_v4) OrElse String.IsNullOrEmpty(sourceAdapterSort(key).Subnetmask_v4)) Then
                                msg = errorPrefix + MainStrings.GetString("ErrorIpAddressMissingOnGeneralTab")
                                raiseError = True
                            ElseIf (Not String.IsNullOrEmpty(sourceAdapterSort(key).IP_v6) AndAlso String.IsNullOrEmpty(sourceAdapterSort(key).Subnetmask_v6)) Then
                                msg = errorPrefix + MainStrings.GetString("ErrorIncompleteIPv6SettingsOnGeneralTab")
                                raiseError = True
                            End If
                            If (raiseError) Then
                                Dim title As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information)
                                MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        End If

                        nwAdapterIpSetting.IPv4Address = sourceAdapterSort(key).IP_v4
                        nwAdapterIpSetting.IPv4SubnetMask = sourceAdapterSort(key).Subnetmask_v4
                        ' A gateway becomes a one-element array when present. An empty gateway is
                        ' stored as Nothing, not as an empty array.
                        If (String.IsNullOrEmpty(sourceAdapterSort(key).Gateway_v4)) Then
                            nwAdapterIpSetting.IPv4Gateways = Nothing
                        Else
                            nwAdapterIpSetting.IPv4Gateways = New String() {sourceAdapterSort(key).Gateway_v4}
                        End If
                        ' The IPv6 fields stay unset unless the saved adapter has an IPv6 address.
                        If Not String.IsNullOrEmpty(sourceAdapterSort(key).IP_v6) Then
                            nwAdapterIpSetting.IPv6Address = sourceAdapterSort(key).IP_v6
                            nwAdapterIpSetting.IPv6SubnetMask = sourceAdapterSort(key).Subnetmask_v6
                            If (String.IsNullOrEmpty(sourceAdapterSort(key).Gateway_v6)) Then
                                nwAdapterIpSetting.IPv6Gateways = Nothing
                            Else
                                nwAdapterIpSetting.IPv6Gateways = New String() {sourceAdapterSort(key).Gateway_v6}
                            End If
                        End If
                        nwAdapterIpSettings(index) = nwAdapterIpSetting
                    Next
                    ' Replaces any earlier IP settings, so the guest customization always matches
                    ' the saved adapter list built above.
                    cloneProperties.GuestCustomizationProperties.NetworkAdapterIpSettings = nwAdapterIpSettings
                End If
            End If

            Try
                ' The name must not match any existing VM or template. Any exception from the
                ' lookup is treated as a failure, without a message.
                Dim existingVM As VirtualMachine = m_clsConnector.GetVirtualMachineOrTemplateByName(cloneProperties.VMName, False)
                If existingVM IsNot Nothing Then
                    Dim title As String = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information)
                    Dim msg As String = String.Format(MainStrings.GetString("ErrorVmAlreadyExists"), cloneProperties.VMName)
                    MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True

        End Function

        ''' <summary>
        ''' Assigning the connector through the property also attaches the connector event handlers.
        ''' Initialize then runs with the connector already available.
        ''' </summary>
        Public Sub Start(ByVal Connector As VEConnector)

            EnvironmentConnector = Connector
            Initialize()

        End Sub
#End Region

#Region "Ereignisse der Connectors"

        ''' <summary>
        ''' The derived hook runs first, so subscribers to VMIsCreated see the state VMCreated
        ''' leaves behind.
        ''' </summary>
        Private Sub m_clsConnector_CreateVMTaskComplete(NewVM As VirtualMachine) Handles m_clsConnector.CreateVMTaskComplete

            VMCreated(NewVM)
            RaiseEvent VMIsCreated(NewVM)

        End Sub

        ''' <summary>
        ''' Only the task id is kept, overwriting the previous one. The VM name is not used.
        ''' </summary>
        Private Sub m_clsConnector_CreateVMTaskIdentifier(ByVal VirtualMachineName As String, ByVal CreateTaskIdentifier As String) Handles m_clsConnector.CreateVMTaskIdentifier

            TaskIdentifier = CreateTaskIdentifier

        End Sub

#End Region

#Region "interfaces"

        Property CurrentTreeNodeItem As ITreeNodeItem Implements NewDialog.ICustomNewDialog.CurrentTreeNodeItem
            Get
                Return m_TrennodeItem
            End Get
            Set(value As ITreeNodeItem)
                m_TrennodeItem = value
            End Set
        End Property

        Property NewData As NewDialog.NewDialogData Implements NewDialog.ICustomNewDialog.NewData
            Get
                Return m_NewData
            End Get
            Set(value As NewDialog.NewDialogData)
                m_NewData = value
            End Set
        End Property

        Property NodeObjectType As INodeObjectType Implements NewDialog.ICustomNewDialog.NodeObjectType
            Get
                Return m_NodeObjectType
            End Get
            Set(value As INodeObjectType)
                m_NodeObjectType = value
            End Set
        End Property

        ''' <summary>
        ''' Runs the template wizard. On OK it fills NewData from the bag chosen by
        ''' IsCreateTemplate: name, description, and the bag itself as the extension object.
        ''' NodeObjectType must be set before the call. Any result other than OK is reported as
        ''' Cancel.
        ''' </summary>
        Function StartDialog() As DialogResult Implements NewDialog.ICustomNewDialog.StartDialog
            Dim result = CreateTemplate()
            If result = DialogResult.OK Then
                With NewData
                    .ObjectType = NodeObjectType.ObjectType
                    If IsCreateTemplate Then
                        .NewText = Properties4Create.VMName
                        .NewDescription = Properties4Create.VMDescription
                        .NewExtensionObject = Properties4Create
                    Else
                        .NewText = Properties4Clone.VMName
                        .NewDescription = Properties4Clone.VMDescription
                        .NewExtensionObject = Properties4Clone
                    End If

                End With
                Return DialogResult.OK
            End If
            Return DialogResult.Cancel
        End Function

        Property ValidateNewData As NewDialog.ValidateNewData Implements NewDialog.ICustomNewDialog.ValidateNewData
            Get
                Return m_VND
            End Get
            Set(value As NewDialog.ValidateNewData)
                m_VND = value
            End Set
        End Property

        ''' <summary>
        ''' The owner is stored before the dialog runs, so this wizard and later flows on this
        ''' instance open as modal children of that window.
        ''' </summary>
        Public Function StartDialog(owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements NewDialog.ICustomNewDialogStartWithOwner.StartDialog
            Me.Owner = owner
            Return StartDialog()
        End Function
        Property Owner As System.Windows.Forms.IWin32Window Implements NewDialog.ICustomNewDialogStartWithOwner.Owner
            Get
                Return m_Owner
            End Get
            Set(value As System.Windows.Forms.IWin32Window)
                m_Owner = value
            End Set
        End Property

#End Region

    End Class
End Namespace
