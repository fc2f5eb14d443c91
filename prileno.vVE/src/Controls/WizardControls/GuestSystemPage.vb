' A wizard page where the user picks a guest operating system family and then one of its versions.
' The caller first fills SystemVersions, then calls SetOSSystemsAndVersions, which loads the
' family list and captures the hosting wizard form. After that, each family change rebuilds the
' version list, and each version change toggles the alternate-name box and raises
' SelectedGuestOsChanged. Every selection change re-evaluates ValidateDetails to enable or disable
' the Next button. SetProperties restores the selections from a CreatePropertiesToCommit,
' GetProperties writes them back, and GetSummitInfos adds a summary line.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports prileno.vVE.vVEUI.Resources
Imports System.Object
Imports prileno.vVEDataAccess

Namespace Controls.WizardControls
Public Class GuestSystemPage
    Inherits UserControl
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage

    ''' <summary>
    ''' Carries the key of the newly selected version, not the family key.
    ''' </summary>
    Public Event SelectedGuestOsChanged(ByVal guestOsId As String)

    Private m_bVisible As Boolean
    Private m_bCustom As Boolean
    Private m_intIndex As Integer
    Private m_strHeader As String
    Private m_strTitle As String
    Private m_strKey As String


    ''' <summary>
    ''' Hosting wizard dialog, taken as the third ancestor control in SetOSSystemsAndVersions. Both
    ''' selection handlers and UserControlActivated dereference it, so it must be set before either
    ''' runs.
    ''' </summary>
    Private m_WizardForm As DialogWizardTemplate
    ''' <summary>
    ''' Maps each family key to its list of (version key, display text) pairs. Every key placed in
    ''' cboOSSystems must exist here, because the family handler looks it up directly.
    ''' </summary>
    Private m_Versions As Generic.Dictionary(Of String, Generic.List(Of KeyValuePair(Of String, String)))

    Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal value As Integer)
            m_intIndex = value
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

    Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal value As Boolean)
            m_bVisible = value
        End Set
    End Property

    ''' <summary>
    ''' List of OS-Systems and their versions
    ''' </summary>
    Public Property SystemVersions() As Generic.Dictionary(Of String, Generic.List(Of KeyValuePair(Of String, String)))
        Get
            Return m_Versions
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, Generic.List(Of KeyValuePair(Of String, String))))
            m_Versions = value
        End Set
    End Property

    ''' <summary>
    ''' Without an explicit key the page key is the index as text, e.g. index 3 gives key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()
        Initialize(Index, Index.ToString(), Strings, IsCustom)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()
        Initialize(Index, Key, Strings, IsCustom)
        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' The info text is a format string whose {0} placeholder receives Environment.NewLine, so the
    ''' resource can contain line breaks.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
        m_bCustom = IsCustom
        PageIndex = Index
        PageIsVisible = True

        lblGuestSystem.Text = Strings.GetString("GuestSystemLabel")
        lblVersion.Text = Strings.GetString("VersionLabel")

        m_strHeader = Strings.GetString("HeaderGuestSystemPage")
        m_strTitle = Strings.GetString("TitleGuestSystemPage")

        lblInfo.Text = String.Format(Strings.GetString("InfoGuestSystemSelection"), Environment.NewLine)

        PageKey = Key

    End Sub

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

    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        ' Next is allowed only when both a family and a version are selected. After the version
        ' list is cleared, its index of -1 makes this False.
        Return cboOSSystems.SelectedIndex >= 0 And cboVersions.SelectedIndex >= 0
    End Function

    Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
        Get
            Return False
        End Get
    End Property

    Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
        ' Activates the owning window when the wizard is owned, otherwise the wizard itself, then
        ' refreshes the Next button.
        If ParentForm.Owner IsNot Nothing Then
            ParentForm.Owner.Activate()
        Else
            ParentForm.Activate()
        End If

        m_WizardForm.buttonNext.Enabled = ValidateDetails()
    End Sub

    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            If cboVersions.SelectedIndex >= 0 Then

                Dim kvp As KeyValuePair(Of String, String) = CType(cboVersions.Items(cboVersions.SelectedIndex), KeyValuePair(Of String, String))

                ' Compares case-insensitively by uppercasing both sides, so "OTHERGUEST" also
                ' matches. Only the two "other" versions store the free-text guest name.
                Select Case kvp.Key.ToUpper()
                    Case "otherGuest".ToUpper(), "otherGuest64".ToUpper()
                        .AlternateGuestName = txtAlternateGuest.Text
                End Select

                ' A selected version implies a selected family, because versions are filled only
                ' for a selected family.
                kvp = CType(cboOSSystems.Items(cboOSSystems.SelectedIndex), KeyValuePair(Of String, String))
                .GuestOsFamilyID = kvp.Key

                kvp = CType(cboVersions.Items(cboVersions.SelectedIndex), KeyValuePair(Of String, String))
                .GuestID = kvp.Key
            End If
        End With
    End Sub

    Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        ' Assumes cboVersions has a selection. For version text "Other" and alternate name "MyOS"
        ' the queued entry is "<label>|Other/MyOS".
        Dim value As String = CType(cboVersions.Items(cboVersions.SelectedIndex), KeyValuePair(Of String, String)).Value
        If txtAlternateGuest.Text.Length > 0 Then
            value += "/" & txtAlternateGuest.Text
        End If
        Infos.Enqueue(lblGuestSystem.Text & "|" & value)
    End Sub

    Public Sub SetOSSystemsAndVersions(ByVal GuestSystems As Generic.List(Of KeyValuePair(Of String, String)))

        ' A null list leaves the family combo and m_WizardForm untouched.
        If GuestSystems Is Nothing Then
            Exit Sub
        End If

        'nativ gui
        m_WizardForm = CType(Parent.Parent.Parent, DialogWizardTemplate)

        With cboOSSystems

            .Items.Clear()

            For Each item As KeyValuePair(Of String, String) In GuestSystems
                .Items.Add(item)
            Next

            .DisplayMember = "Value"
            .ValueMember = "Key"

            ' GuestSystems must be non-empty. Setting index 0 raises the family handler, which
            ' fills the versions from SystemVersions and updates Next, so SystemVersions must
            ' already be assigned.
            .SelectedIndex = 0

        End With
    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
        ' Without stored properties the first family is selected, which cascades through the
        ' handlers to its first version.
        If PropertiesClass Is Nothing Then
            txtAlternateGuest.Text = String.Empty
            If cboOSSystems.Items.Count > 0 Then cboOSSystems.SelectedIndex = 0
            Return
        End If

        ' The family is selected first because its change handler refills cboVersions, and the
        ' version search below runs over that refilled list. An unmatched family ID keeps the
        ' current family.
        For Each item As KeyValuePair(Of String, String) In cboOSSystems.Items
            If item.Key = PropertiesClass.GuestOsFamilyID Then
                cboOSSystems.SelectedItem = item
                Exit For
            End If
        Next

        ' Set before the version so that the version handler can clear it again when the restored
        ' version is not an "other" one.
        txtAlternateGuest.Text = PropertiesClass.AlternateGuestName

        ' If no version key matches GuestID, the current version selection stays as it is.
        For Each item As KeyValuePair(Of String, String) In cboVersions.Items
            If item.Key = PropertiesClass.GuestID Then
                cboVersions.SelectedItem = item
                Return
            End If
        Next

    End Sub

    ''' <summary>
    ''' Selects the whole text when a control gains focus, so typing replaces it.
    ''' </summary>
    Private Sub Combobox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVersions.Enter, cboOSSystems.Enter
        CType(sender, ComboBox).SelectAll()
    End Sub

    Private Sub Textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAlternateGuest.Enter
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub cboOSSystems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOSSystems.SelectedIndexChanged
        ' Cleared first so versions of the previous family never remain. With no family selected,
        ' the list stays empty and Next gets disabled.
        cboVersions.Items.Clear()

        If cboOSSystems.SelectedIndex >= 0 Then

            With cboVersions
                ' Indexes SystemVersions by the selected family key, so a missing key throws here.
                ' The version list for that key must also be non-empty for the index-0 selection
                ' below.
                For Each item As KeyValuePair(Of String, String) In SystemVersions(CType(Me.cboOSSystems.Items(Me.cboOSSystems.SelectedIndex), KeyValuePair(Of String, String)).Key)
                    .Items.Add(item)
                Next

                .DisplayMember = "Value"
                .ValueMember = "Key"

                ' Raises cboVersions_SelectedIndexChanged, which sets the alternate-name box and
                ' raises SelectedGuestOsChanged.
                cboVersions.SelectedIndex = 0
            End With
        End If

        'TEST IF NEXT CAN BE ENABLED!
        m_WizardForm.buttonNext.Enabled = ValidateDetails()

    End Sub

    Private Sub cboVersions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVersions.SelectedIndexChanged
        ' The index is -1 right after the list is cleared, so the event and the text-box changes
        ' are skipped then.
        If cboVersions.SelectedIndex >= 0 Then
            Dim kvp As KeyValuePair(Of String, String) = CType(cboVersions.SelectedItem, KeyValuePair(Of String, String))
            Select Case kvp.Key.ToUpper()
                ' "Other" versions make the name box editable and focus it. All other versions
                ' clear it and lock it, so only those two keys carry an alternate name.
                Case "otherGuest".ToUpper(), "otherGuest64".ToUpper()
                    txtAlternateGuest.ReadOnly = False
                    txtAlternateGuest.Focus()
                Case Else
                    txtAlternateGuest.ResetText()
                    txtAlternateGuest.ReadOnly = True
            End Select

            RaiseEvent SelectedGuestOsChanged(kvp.Key)
        End If

        'TEST IF NEXT CAN BE ENABLED!
        m_WizardForm.buttonNext.Enabled = ValidateDetails()

    End Sub
End Class
End Namespace
