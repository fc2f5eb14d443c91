Imports System.Management
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ActiveDirectory
Imports prileno.vVE.GuestCustomization
Imports prileno.vSIT
Imports prileno.vWinCommonLib.Shell
Imports prileno.vCCCommonLib.Dialogs
Imports System.Collections.Generic

Namespace Controls.WizardControls
Public Class AutomationOptionsMSHPage
    Inherits System.Windows.Forms.UserControl
    Implements IWizardUserControl
    Implements IWizardUserControlActivated
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage

    Event DoGuestOsCustomizationChanged(ByVal doCustomization As Boolean, ByVal guestOsFamily As GuestOsFamily)

#Region "Member Variables"

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String
    Private m_WizardForm As DialogWizardTemplate
    Private m_Strings As Resources.ResourceManager
    ''' <summary>
    ''' This is only a default. Both constructors overwrite it with their VEType argument, which
    ''' itself defaults to vim15.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.vim15

#End Region

#Region "IMAHeaderPage Properties"

    Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
        Get
            Return m_strHeader
        End Get
    End Property
    Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
        Get
            Return m_strTitle
        End Get
    End Property
    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property
    ''' <summary>
    ''' This is not part of any implemented interface; the value is only stored and returned here.
    ''' </summary>
    Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
        Get
            Return m_bCloneTempPage
        End Get
        Set(ByVal value As Boolean)
            m_bCloneTempPage = value
        End Set
    End Property
    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal value As Integer)
            m_intIndex = value
        End Set
    End Property
    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal value As Boolean)
            m_bVisible = value
        End Set
    End Property
    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property
    ''' <summary>
    ''' Always False, because this page never acts as the welcome page.
    ''' </summary>
    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vim15)

        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________

        Call MyBase.New()

        'This call is required by the Windows Form Designer.
        Call InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_VEType = VEType
        ' Without an explicit key the page key is the index as text, so index 3 gives key "3".
        Initialize(Index, Index.ToString, Strings, IsCustom)

    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.vim15)

        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________

        Call MyBase.New()

        'This call is required by the Windows Form Designer.
        Call InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_VEType = VEType
        Initialize(Index, Key, Strings, IsCustom)

    End Sub

    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)

        '______________________________________________________________________________
        ' Purpose: Initializes all variables
        ' parameters: All constructor properties
        '______________________________________________________________________________
        m_bCustom = IsCustom
        PageIndex = Index
        PageKey = Key
        ' Pages start visible, and PageIsVisible is writable so the host can change it.
        PageIsVisible = True
        ' Header and title come from the shared resources. ResourceManager.GetString returns
        ' Nothing for a missing name rather than throwing.
        m_strHeader = Strings.GetString("HeaderOptionsPage")
        m_strTitle = Strings.GetString("TitleOptionsPage")
    End Sub

#Region "IWizardUserControl Implementations"

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails

        '______________________________________________________________________________
        ' Purpose: Used to valida the data of this user control is valid
        '______________________________________________________________________________

        ' Set Form. The GetParent of the this form in the wizard form has lost it's base
        ' objects. So we trick it by using the parent objects instead
        If Not Me.Parent Is Nothing AndAlso m_WizardForm Is Nothing Then
            ' The wizard host is taken to sit three parents above this page, so the chain is cast
            ' straight to DialogWizardTemplate. A different nesting makes the cast throw, and a
            ' missing intermediate parent throws a null reference. The result is cached, so the
            ' walk happens only once.
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        ' Validation fails while the page is not yet hosted in the wizard, because no form could
        ' be found.
        If m_WizardForm Is Nothing Then
            Return False
        End If

        Return True

    End Function

    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated

        '______________________________________________________________________________
        ' Purpose: Executes on activation of this User Control
        '______________________________________________________________________________

        ' Set Form. The GetParent of the this form in the wizard form has lost it's base
        ' objects. So we trick it by using the parent objects instead
        If Not Me.Parent Is Nothing AndAlso m_WizardForm Is Nothing Then
            ' This is the same three-level walk as in ValidateDetails, and whichever runs first
            ' fills the cache for the other.
            m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        ' When the page is not hosted yet, the Next button is left as it is.
        If m_WizardForm Is Nothing Then
            Exit Sub
        End If

        ' This forces the next button to be enabled allowing you to proceed by clicked next
        m_WizardForm.buttonNext.Enabled = True

    End Sub

#End Region

#Region "IVeCloneWizardPageBase Implementations"

    ''' <summary>
    ''' PropertiesClass is left untouched, so cloning takes no settings from this page.
    ''' </summary>
    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

        '______________________________________________________________________________
        ' Purpose: Gets the clone pages settings
        '______________________________________________________________________________

    End Sub

    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties

        '______________________________________________________________________________
        ' Purpose: Sets the clone pages settings
        '______________________________________________________________________________

    End Sub

#End Region

#Region "IVECreateWizardPage Implementations"

    ''' <summary>
    ''' PropertiesClass is left untouched, so the start and stop choices and the delay on this page
    ''' are not copied into it.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties

        '______________________________________________________________________________
        ' Purpose: Gets the pages settings
        '______________________________________________________________________________

    End Sub

    ''' <summary>
    ''' Nothing is added to Infos, so this page contributes no summary lines.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

        '______________________________________________________________________________
        ' Purpose: Get the information about this page to be used to summit a vm
        '______________________________________________________________________________

        With Infos
        End With

    End Sub

    ''' <summary>
    ''' PropertiesClass is ignored, and the controls keep whatever they hold.
    ''' </summary>
    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

        '______________________________________________________________________________
        ' Purpose: Sets the pages settings
        '______________________________________________________________________________

    End Sub

#End Region

#End Region

End Class
End Namespace
