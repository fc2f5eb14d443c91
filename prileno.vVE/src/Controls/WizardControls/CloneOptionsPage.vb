' Collects the clone wizard's power-on choice and whether to customize the guest operating system.
' The customization checkbox and its label appear only when the OS family is not Reserved and the
' environment type is not SCVMM. For SCVMM they stay hidden, an info text box shows instead, and
' the choice lives in a field filled by SetCloneProperties. SetCloneProperties pushes incoming
' values into the controls, GetCloneProperties reads them back, and GetSummitInfos turns them into
' summary lines. Changes to the family or checkbox are reported through
' DoGuestOsCustomizationChanged.
Imports System.Resources
Imports prileno.vCCAPI
Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vCCCommonLib.IconUtility
Imports prileno.vVE.GuestCustomization

Namespace Controls.WizardControls
Public Class CloneOptionsPage
    Implements IVECreateWizardPage
    Implements IVECreateViaCloneWizardPage
    Implements prileno.vCCAPI.Wizard.IWizardUserControl
    Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated


#Region "Data Members"

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_bCloneTempPage As Boolean

    Private m_intIndex As Integer

    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String

    ''' <summary>
    ''' Found lazily by climbing three parent levels on the first validation or activation; stays
    ''' Nothing while the page has no parent.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate
    ''' <summary>
    ''' Stored only for GetSummitInfos; Initialize reads its Strings argument directly.
    ''' </summary>
    Private m_Strings As ResourceManager

    ''' <summary>
    ''' Reserved means no family is known, which hides the customization controls outside SCVMM.
    ''' </summary>
    Private m_CurrentGuestOsFamily As GuestOsFamily

    ''' <summary>
    ''' Set by the constructor before Initialize runs; SCVMM switches the page to field-backed
    ''' customization with the checkbox hidden.
    ''' </summary>
    Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.UNKNOWN

    ''' <summary>
    ''' Read and written only when m_VEType is SCVMM, where the checkbox cannot hold the choice;
    ''' SetCloneProperties fills it and GetCloneProperties returns it.
    ''' </summary>
    Private m_CustomizeGuestOs As Boolean = False
#End Region

#Region " Properties "

    Public ReadOnly Property HeaderDescription() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderDescription
        Get
            Return m_strHeader
        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String Implements prileno.vCCAPI.Wizard.IWizardUserControl.HeaderTitle
        Get
            Return m_strTitle
        End Get
    End Property

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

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

    Public ReadOnly Property WelcomePage() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Not raised at all under SCVMM, because the family setter exits first and the checkbox
    ''' handler requires an enabled checkbox, which SCVMM never has.
    ''' </summary>
    Public Event DoGuestOsCustomizationChanged(ByVal doCustomization As Boolean, ByVal guestOsFamily As GuestOsFamily)

    Public Property CurrentGuestOsFamily() As GuestOsFamily
        Get
            Return m_CurrentGuestOsFamily
        End Get
        Set(ByVal value As GuestOsFamily)
            ' Stored before the SCVMM check, so the getter reflects the value even when the early
            ' exit skips the control updates and the event.
            m_CurrentGuestOsFamily = value

            If m_VEType = VirtualEnvironmentType.SCVMM Then
                Exit Property
            End If

            ' Reserved hides and disables both controls; any other family shows them.
            If value = GuestOsFamily.Reserved Then
                m_CustomizeGuestOSCheckBox.Enabled = False
                m_CustomizeGuestOSCheckBox.Visible = False
                m_SelectGuestCustomizationLabel.Enabled = False
                m_SelectGuestCustomizationLabel.Visible = False
            Else
                m_CustomizeGuestOSCheckBox.Enabled = True
                m_CustomizeGuestOSCheckBox.Visible = True
                m_SelectGuestCustomizationLabel.Enabled = True
                m_SelectGuestCustomizationLabel.Visible = True
            End If

            ' Enabled was just set from the family, so a checked box only counts for a
            ' non-Reserved family. Example: with the box checked, a non-Reserved family raises
            ' (True, family), and Reserved raises (False, Reserved).
            If m_CustomizeGuestOSCheckBox.Enabled Then
                RaiseEvent DoGuestOsCustomizationChanged(m_CustomizeGuestOSCheckBox.Checked, m_CurrentGuestOsFamily)
            Else
                RaiseEvent DoGuestOsCustomizationChanged(False, m_CurrentGuestOsFamily)
            End If

        End Set
    End Property


#End Region

#Region "User Control"
    ''' <summary>
    ''' Standard.  Not supposed to call this multiple times
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.UNKNOWN)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must precede Initialize, because the CurrentGuestOsFamily assignment and the SCVMM
        ' branch there both read m_VEType.
        m_VEType = VEType
        ' This overload reuses the index as the page key, so index 3 gives key "3".
        Initialize(Index, Index.ToString, Strings, IsCustom)

    End Sub

    ''' <summary>
    ''' Standard. Not supposed to call this multiple times
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean, Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.UNKNOWN)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_VEType = VEType
        Initialize(Index, Key, Strings, IsCustom)
    End Sub

    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

        m_bCustom = IsCustom

        PageIndex = Index
        PageKey = Key

        PageIsVisible = True

        m_strHeader = Strings.GetString("HeaderOptionsPage")
        m_strTitle = Strings.GetString("TitleOptionsPage")

        m_CreateOptions.Initialize(Strings)

        m_SelectGuestCustomizationLabel.Text = Strings.GetString("SelectGuestCustomizationLabel")
        m_CustomizeGuestOSCheckBox.Text = Strings.GetString("CustomizeGuestOSCheckBox")

        ' Outside SCVMM this hides the customization controls until SetCloneProperties supplies a
        ' family; under SCVMM the setter returns early and the block below hides them.
        CurrentGuestOsFamily = GuestOsFamily.Reserved

        m_Strings = Strings

        If m_VEType = VirtualEnvironmentType.SCVMM Then
            'GuestCustomization is not supported when cloning VMs
            m_CustomizeGuestOSCheckBox.Enabled = False
            m_CustomizeGuestOSCheckBox.Visible = False
            m_SelectGuestCustomizationLabel.Enabled = False
            m_SelectGuestCustomizationLabel.Visible = False

            m_CustomizationInfoTextBox.Visible = True
            m_CustomizationInfoTextBox.Enabled = True
        Else
            ' For other types the info box starts hidden; SetCustomizationInfoLabel can still show
            ' it later.
            m_CustomizationInfoTextBox.Enabled = False
            m_CustomizationInfoTextBox.Visible = False
        End If

    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Standard.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
        ' Returns False while the page has no parent and no wizard form was cached earlier; once
        ' cached, later calls return True without checking again.
        If Me.Parent IsNot Nothing Then
            If m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        If m_WizardForm Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Standard.  Enables buttons when activated
    ''' </summary>
    Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
        If Me.Parent IsNot Nothing Then
            If m_WizardForm Is Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
        End If

        If m_WizardForm Is Nothing Then
            Exit Sub
        End If

        ' Next is enabled on every activation; the page itself requires no input before
        ' continuing.
        m_WizardForm.buttonNext.Enabled = True
    End Sub


    Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

        With PropertiesClass
            .PowerOn = m_CreateOptions.PowerOn
            ' Under SCVMM the hidden checkbox is ignored and the stored field is used instead.
            If m_VEType = VirtualEnvironmentType.SCVMM Then
                .GuestCustomizationCustomizeGuestOS = m_CustomizeGuestOs
                .GuestCustomizationOsFamily = Me.CurrentGuestOsFamily
            Else
                ' A checkbox left checked while disabled, e.g. after the family was reset to
                ' Reserved, still yields False here.
                .GuestCustomizationCustomizeGuestOS = m_CustomizeGuestOSCheckBox.Enabled AndAlso m_CustomizeGuestOSCheckBox.Checked
                .GuestCustomizationOsFamily = Me.CurrentGuestOsFamily
            End If


        End With
    End Sub

    Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties
        ' Create options are loaded before the null check, so they receive Nothing when
        ' PropertiesClass is Nothing.
        m_CreateOptions.LoadData(PropertiesClass)

        If m_VEType = VirtualEnvironmentType.SCVMM Then
            If PropertiesClass IsNot Nothing Then

                m_CustomizeGuestOs = PropertiesClass.GuestCustomizationCustomizeGuestOS
                CurrentGuestOsFamily = PropertiesClass.GuestCustomizationOsFamily

                ' The SCVMMHyperV host type disables and clears the create options, and any other
                ' host type enables them. With no host, the enabled state is left as it was.
                If PropertiesClass.Host IsNot Nothing Then
                    If PropertiesClass.Host.MyType = VEStructureTypes.SCVMMHyperV Then
                        EnableCreateOptions = False
                    Else
                        EnableCreateOptions = True
                    End If

                End If

            Else
                m_CustomizeGuestOs = False
                CurrentGuestOsFamily = GuestOsFamily.Reserved
            End If
        Else
            If (PropertiesClass IsNot Nothing) Then
                ' Assigning Checked raises CheckedChanged only if the value changes, and the
                ' family setter then raises again, so listeners may get two notifications.
                m_CustomizeGuestOSCheckBox.Checked = PropertiesClass.GuestCustomizationCustomizeGuestOS
                CurrentGuestOsFamily = PropertiesClass.GuestCustomizationOsFamily
            Else
                m_CustomizeGuestOSCheckBox.Checked = False
                CurrentGuestOsFamily = GuestOsFamily.Reserved
            End If
        End If

    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        ''none of this PropertiesClass has significance for creating clone settings
        Return
    End Sub


    ''' <summary>
    ''' Each entry is "label|value", e.g. the PowerOnVM text followed by "|True".
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

        With Infos
            With m_CreateOptions
                Infos.Enqueue(m_Strings.GetString("PowerOnVM") & "|" & .PowerOn.ToString)

                ' Under SCVMM the checkbox is always disabled, so only the power-on line appears.
                If m_CustomizeGuestOSCheckBox.Enabled AndAlso m_CustomizeGuestOSCheckBox.Checked Then
                    ' An entry that is only "|" separates the power-on line from the customization
                    ' line.
                    Infos.Enqueue(String.Empty & "|" & String.Empty)
                    Infos.Enqueue(m_Strings.GetString("GuestCustomizationOSFamilyLabel") & "|" & m_CurrentGuestOsFamily.ToString())
                End If

            End With

        End With
    End Sub


    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        ''none of this PropertiesClass has significance for creating clone settings
        Return
    End Sub

    ''' <summary>
    ''' Shows the text box whatever the environment type, overriding the hiding done in Initialize.
    ''' </summary>
    Public Sub SetCustomizationInfoLabel(ByVal customizationInfo As String)
        m_CustomizationInfoTextBox.Enabled = True
        m_CustomizationInfoTextBox.Visible = True
        m_CustomizationInfoTextBox.Text = customizationInfo
    End Sub


    ''' <summary>
    ''' Disabling also clears the create options by loading Nothing, so stale values do not stay on
    ''' screen.
    ''' </summary>
    Public WriteOnly Property EnableCreateOptions() As Boolean
        Set(ByVal value As Boolean)
            If (value) Then
                m_CreateOptions.Enabled = True
            Else
                m_CreateOptions.Enabled = False
                m_CreateOptions.LoadData(Nothing)
            End If

        End Set

    End Property

#End Region

#Region " Control Events "


    Private Sub m_CustomizeGuestOSCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CustomizeGuestOSCheckBox.CheckedChanged
        ' The Enabled guard keeps changes on a hidden checkbox from reaching listeners, matching
        ' the False that the family setter reports for it.
        If m_CustomizeGuestOSCheckBox.Enabled Then
            RaiseEvent DoGuestOsCustomizationChanged(m_CustomizeGuestOSCheckBox.Checked, CurrentGuestOsFamily)
        End If
    End Sub


#End Region


End Class

End Namespace
