' Shows the wizard's final summary page, whose header text is chosen from the function type passed
' to the constructor and whose body is a docked SummitControl. Before activation, the wizard sets
' the queues of create pages and clone pages and, optionally, the configuration page.
' SelectTemplateTypePage toggles PageIsVisible on those pages, so only the branch the user picked
' adds lines here. On each activation the visible pages write their summary strings into one
' queue, which is handed to the control; custom pages contribute only when the configuration page
' reports a custom configuration.
Imports prileno.vCCCommonLib
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
    Public Class SummitPage
        Implements IWizardUserControl
        Implements IWizardUserControlActivated

        ''' <summary>
        ''' Built when the field is initialized, so it exists before the constructor initializes it
        ''' and docks it into panFill.
        ''' </summary>
        Private m_conSummit As New SummitControl
        ''' <summary>
        ''' Optional; when it is Nothing, blnIsCustom stays False and custom pages add nothing to
        ''' the summary.
        ''' </summary>
        Private m_objConfig As ConfigurationTypePage

        Private m_Pages As Queue(Of IVECreateWizardPage)
        Private m_ClonePages As Queue(Of IVECreateViaCloneWizardPage)

        Private m_strHeader As String
        Private m_strTitle As String
        ''' <summary>
        ''' Not part of the wizard interface; SelectTemplateTypePage reads it to show or hide this
        ''' page through SetPageVisibleStateByKey.
        ''' </summary>
        Private m_strKey As String
        Private m_WizardForm As prileno.vCCCommonLib.Dialogs.DialogWizardTemplate

        Public Property ConfigurationPage() As ConfigurationTypePage
            Get
                Return m_objConfig
            End Get
            Set(ByVal value As ConfigurationTypePage)
                m_objConfig = value
            End Set
        End Property

        Public Property ClonePropertiesPages() As Queue(Of IVECreateViaCloneWizardPage)
            Get
                Return m_ClonePages
            End Get
            Set(ByVal value As Queue(Of IVECreateViaCloneWizardPage))
                m_ClonePages = value
            End Set
        End Property

        Public Property PageKey() As String
            Get
                Return m_strKey
            End Get
            Set(ByVal value As String)
                m_strKey = value
            End Set
        End Property

        Public Property PropertiesPages() As Queue(Of IVECreateWizardPage)
            Get
                Return m_Pages
            End Get
            Set(ByVal value As Queue(Of IVECreateWizardPage))
                m_Pages = value
            End Set
        End Property

        ''' <summary>
        ''' Hides or shows the bottom panel that carries the guest-install message set in the
        ''' constructor.
        ''' </summary>
        Public WriteOnly Property ShowGuestInfo() As Boolean
            Set(ByVal value As Boolean)
                panBottom.Visible = value
            End Set
        End Property

        Public Sub New(ByVal Strings As System.Resources.ResourceManager, ByVal VEFunctionType As VEFunctions)
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            lblSummitInfo.Text = Strings.GetString("CreateSummitLabel")
            lblGuestInfo.Text = Strings.GetString("InformationInstallGuestSystem")
            Dim strTitle As String = String.Empty
            ' Picks the header text by function type, for example EditISO gets the edit-template
            ' header, and any type not listed falls back to the same header as guest installs.
            Select Case VEFunctionType
                Case VEFunctions.CopyTemplate
                    strTitle = Strings.GetString("HeaderSummitPageCopyTemplate")           'CopyTemplate
                Case VEFunctions.InstallGuest, VEFunctions.InstallOpenSusieGuest, VEFunctions.InstallRedHatGuest, VEFunctions.MultiInstallGuest
                    strTitle = Strings.GetString("HeaderSummitPage")         'Guest Deployment
                Case VEFunctions.EditTemplate, VEFunctions.EditISO
                    strTitle = Strings.GetString("HeaderSummitPageEditTemplate")        'EditTemplate
                Case VEFunctions.EditGuestOSConfiguration, VEFunctions.EditVMParameter
                    strTitle = Strings.GetString("HeaderSummitPageEditVMParameter")
                Case VEFunctions.CreateTemplate
                    strTitle = Strings.GetString("HeaderSummitPageCreateTemplate")
                Case Else
                    strTitle = Strings.GetString("HeaderSummitPage")
            End Select
            ' The per-function text is served as HeaderDescription, while HeaderTitle always
            ' returns the same TitleSummitPage string.
            m_strHeader = strTitle
            m_strTitle = Strings.GetString("TitleSummitPage")
            ' The control gets its strings before it is added and docked, so it is already
            ' labelled when it first appears.
            m_conSummit.Initialize(Strings)
            panFill.Controls.Add(m_conSummit)
            m_conSummit.Dock = DockStyle.Fill
        End Sub

        Public Sub New(ByVal Strings As System.Resources.ResourceManager)
            ' Uses the guest-install header when no function type is given.
            Me.New(Strings, VEFunctions.InstallGuest)
        End Sub

        Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
            Get
                Return m_strTitle
            End Get
        End Property

        Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
            Get
                Return m_strHeader
            End Get
        End Property

        Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
            ' The page takes no input, so it never blocks the wizard's Next step.
            Return True
        End Function

        Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
            Get
                Return False
            End Get
        End Property

        Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
            ' Returns only when both queues are unset, and the control then keeps whatever it
            ' showed before; if only one is set, the other loop below is skipped.
            If PropertiesPages Is Nothing And ClonePropertiesPages Is Nothing Then
                Return
            End If


            'since we have decideted which action the user wants in the Deployment Type window we should show 
            'only the relevant summit information
            'so since we know the actions of the individual pages AND the deployment type then show the information
            'in the summit window that would be used.
            Dim blnIsCustom As Boolean
            ' A new queue on every activation means going back and returning rebuilds the summary
            ' instead of appending to it; create-page lines come first, then clone-page lines.
            Dim objSummit As New Queue(Of String)
            If Not ConfigurationPage Is Nothing Then
                blnIsCustom = ConfigurationPage.IsCustomConfiguration
            End If

            Dim wpPage As IVECreateWizardPage
            Dim wpClone As IVECreateWizardPage
            If Not PropertiesPages Is Nothing Then
                For Each wpPage In PropertiesPages
                    If wpPage.PageIsVisible Then
                        ' A visible custom page adds lines only if blnIsCustom is True; a visible
                        ' non-custom page always adds, and a hidden page never does.
                        If wpPage.IsCustomPage Then
                            'only add if it is a custom configuration
                            If blnIsCustom Then wpPage.GetSummitInfos(objSummit)
                        Else
                            wpPage.GetSummitInfos(objSummit)
                        End If
                    End If
                Next
            End If
            If Not ClonePropertiesPages Is Nothing Then
                For Each wpClone In ClonePropertiesPages
                    If wpClone.PageIsVisible Then
                        If wpClone.IsCustomPage Then
                            'only add if it is a custom configuration
                            If blnIsCustom Then wpClone.GetSummitInfos(objSummit)
                        Else
                            wpClone.GetSummitInfos(objSummit)
                        End If
                    End If
                Next
            End If

            ' The control receives the queue in the order the pages filled it.
            m_conSummit.ShowSummitData(objSummit)

        End Sub

    End Class
End Namespace
