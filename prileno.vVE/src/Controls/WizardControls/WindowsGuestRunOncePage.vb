' Provides a wizard page where the user builds an ordered list of run-once commands for a Windows
' guest. A text box showing placeholder text feeds an Add button, and a list box holds the
' commands. The Delete, Move Up and Move Down buttons are enabled or disabled from the current
' selection in SelectedIndexChanged. In the clone flow, SetCloneProperties loads the list from
' GuestCustomizationProperties.RunOnceCommands and GetCloneProperties writes it back in list
' order. In the create flow, only GetSummitInfos contributes, adding one summary line per command.
' Both constructors must run InitializeComponent before Initialize, because Initialize writes to
' the designer controls.
Imports prileno.vVE.GuestCustomization
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
''' <summary>
''' Serves both the create and the clone wizard contracts, so the page index, key and visibility are
''' plain stored values that the wizard reads and sets.
''' </summary>
Public Class WindowsGuestRunOncePage
  Implements IWizardUserControl, IWizardUserControlActivated
  Implements IVECreateWizardPage, IVECreateViaCloneWizardPage, IVECustomizeGuestOsWizardPage

#Region " Private Variables "
  'Strings variables
  Private m_Header As String
  Private m_Title As String
  ''' <summary>
  ''' Set once from the constructor argument and exposed read-only through IsCustomPage.
  ''' </summary>
  Private m_IsCustomPage As Boolean
  Private m_PageIndex As Integer
  Private m_PageIsVisible As Boolean
  Private m_PageKey As String
  Private m_Strings As Resources.ResourceManager

  Private m_VEType As VirtualEnvironmentType = VirtualEnvironmentType.HyperV

  'Wizard Forms
  Private m_WizardForm As DialogWizardTemplate
  ''' <summary>
  ''' Localized placeholder shown in the new-command box. The text box handlers compare against it
  ''' to tell real input from the hint, so a typed command exactly equal to this text cannot be
  ''' added.
  ''' </summary>
  Private m_EmptyNewCommandBoxText As String
  ''' <summary>
  ''' Stored only for the wizard to read back; nothing in this class branches on it.
  ''' </summary>
  Private m_IsCloneTemplatePage As Boolean

#End Region

  Public ReadOnly Property GuestOsFamily() As GuestOsFamily Implements IVECustomizeGuestOsWizardPage.GuestOsFamily
    Get
      Return GuestCustomization.GuestOsFamily.Windows
    End Get
  End Property

  Public ReadOnly Property HeaderDescription() As String Implements IWizardUserControl.HeaderDescription
    Get
      Return m_Header
    End Get
  End Property

  Public ReadOnly Property HeaderTitle() As String Implements IWizardUserControl.HeaderTitle
    Get
      Return m_Title
    End Get
  End Property

  ''' <summary>
  ''' Always returns True, because the page has no required input. On the first call that finds a
  ''' parent, it caches the host dialog, which is expected to be the control's great-grandparent. It
  ''' then enables that dialog's Next button.
  ''' </summary>
  Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
    Dim ShowNextButton As Boolean = True
    If m_WizardForm Is Nothing Then
      If Me.Parent IsNot Nothing Then m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
    End If
    If m_WizardForm IsNot Nothing Then m_WizardForm.buttonNext.Enabled = ShowNextButton
    Return ShowNextButton
  End Function

  Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Re-running validation on every activation keeps Next enabled even after another page has
  ''' disabled it.
  ''' </summary>
  Public Sub UserControlActivated() Implements IWizardUserControlActivated.UserControlActivated
    ValidateDetails()
  End Sub

#Region " IVECreateViaCloneWizardPage "

  ''' <summary>
  ''' Copies the list into the array in display order; for example, three items give ReDim to upper
  ''' bound 2 and fill indices 0 to 2. An empty list stores Nothing rather than a zero-length array,
  ''' matching what SetCloneProperties treats as no commands. A missing GuestCustomizationProperties
  ''' object is created first, so the caller always gets one back.
  ''' </summary>
  Public Sub GetCloneProperties(ByRef PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.GetCloneProperties

    If PropertiesClass Is Nothing Then Exit Sub

    If PropertiesClass.GuestCustomizationProperties Is Nothing Then PropertiesClass.GuestCustomizationProperties = New GuestCustomizationProperties

    With PropertiesClass.GuestCustomizationProperties

      If m_CommandListBox.Items.Count > 0 Then
        ReDim .RunOnceCommands(m_CommandListBox.Items.Count - 1)
        For loop1 As Integer = 0 To m_CommandListBox.Items.Count - 1
          .RunOnceCommands(loop1) = CType(m_CommandListBox.Items(loop1), String)
        Next
      Else
        .RunOnceCommands = Nothing
      End If

    End With

  End Sub

  Public Property IsCloneTemplatePage() As Boolean Implements IVECreateViaCloneWizardPage.IsCloneTemplatePage
    Get
      Return m_IsCloneTemplatePage
    End Get
    Set(ByVal value As Boolean)
      m_IsCloneTemplatePage = value
    End Set
  End Property

  ''' <summary>
  ''' The list is cleared before the null checks, so a missing properties object or command array
  ''' leaves the page empty rather than keeping old entries. Commands are added in array order.
  ''' </summary>
  Public Sub SetCloneProperties(ByVal PropertiesClass As PropertiesToCommit) Implements IVECreateViaCloneWizardPage.SetCloneProperties

    m_CommandListBox.Items.Clear()
    If PropertiesClass Is Nothing OrElse PropertiesClass.GuestCustomizationProperties Is Nothing Then Exit Sub

    With PropertiesClass.GuestCustomizationProperties

      If .RunOnceCommands IsNot Nothing Then
        For Each Command As String In .RunOnceCommands
          m_CommandListBox.Items.Add(Command)
        Next
      End If

    End With

  End Sub

#End Region
  
#Region " IVECreateWizardPage "

  Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
    'property committing is performed in the main windows guest customization page.
  End Sub

  ''' <summary>
  ''' Does nothing while the page is hidden. Otherwise it enqueues one entry per command as the
  ''' localized label, the zero-based index in brackets, a colon, a pipe, then the command. For
  ''' example, two commands give "label[0]:|first" and "label[1]:|second".
  ''' </summary>
  Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos

    If PageIsVisible = False Then Exit Sub

    '''''
    'Commands
    '''''
    If m_CommandListBox.Items.Count > 0 Then
      For loop1 As Integer = 0 To m_CommandListBox.Items.Count - 1
        ' Infos is dereferenced only here, so a null queue matters only when the list has
        ' commands.
        Infos.Enqueue(String.Concat(String.Format("{0}[{1}]:", _
                                                  m_Strings.GetString("SumitRunOnceCommand"), _
                                                  loop1), _
                                    "|", _
                                    CType(m_CommandListBox.Items(loop1), String)))
      Next
    End If

  End Sub

  Public ReadOnly Property IsCustomPage() As Boolean Implements IVECreateWizardPage.IsCustomPage
    Get
      Return m_IsCustomPage
    End Get
  End Property

  Public Property PageIndex() As Integer Implements IVECreateWizardPage.PageIndex
    Get
      Return m_PageIndex
    End Get
    Set(ByVal value As Integer)
      m_PageIndex = value
    End Set
  End Property

  Public Property PageIsVisible() As Boolean Implements IVECreateWizardPage.PageIsVisible
    Get
      Return m_PageIsVisible
    End Get
    Set(ByVal value As Boolean)
      m_PageIsVisible = value
    End Set
  End Property

  Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
    Get
      Return m_PageKey
    End Get
    Set(ByVal value As String)
      m_PageKey = value
    End Set
  End Property

  Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
    'property committing is performed in the main windows guest customization page.
  End Sub

#End Region

  ''' <summary>
  ''' Uses the index's text as the page key; for example, index 4 gives key "4".
  ''' </summary>
  Public Sub New(ByVal Index As Integer, _
                 ByVal Strings As Resources.ResourceManager, _
                 ByVal IsCustom As Boolean, _
                 Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.HyperV)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.

    m_VEType = VEType
    Initialize(Index, Index.ToString, Strings, IsCustom)

  End Sub

  Public Sub New(ByVal Index As Integer, _
                 ByVal Key As String, _
                 ByVal Strings As Resources.ResourceManager, _
                 ByVal IsCustom As Boolean, _
                 Optional ByVal VEType As VirtualEnvironmentType = VirtualEnvironmentType.HyperV)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.

    m_VEType = VEType
    Initialize(Index, Key, Strings, IsCustom)

  End Sub

  ''' <summary>
  ''' Strings must not be Nothing, since every caption comes from it. The page starts visible. All
  ''' four buttons start disabled because the list is empty and the box shows the placeholder.
  ''' </summary>
  Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As Resources.ResourceManager, ByVal IsCustom As Boolean)
    m_Strings = Strings
    m_IsCustomPage = IsCustom
    PageIndex = Index
    PageKey = Key
    PageIsVisible = True

    m_Header = m_Strings.GetString("HeaderWindowsGuestRunOncePage")
    m_Title = m_Strings.GetString("TitleWindowsGuestRunOncePage")

    m_EmptyNewCommandBoxText = Strings.GetString("EmptyNewCommandBoxText")
    ' Assigning the placeholder raises TextChanged, which disables Add through the same rule used
    ' for typed input.
    m_NewCommandTextBox.Text = m_EmptyNewCommandBoxText
    m_AddCommandButton.Text = Strings.GetString("AddCommandButton")
    m_DeleteCommandButton.Text = Strings.GetString("DeleteCommandButton")
    m_MoveDownCommandButton.Text = Strings.GetString("MoveDownCommandButton")
    m_MoveUpCommandButton.Text = Strings.GetString("MoveUpCommandButton")

    m_AddCommandButton.Enabled = False
    m_DeleteCommandButton.Enabled = False
    m_MoveDownCommandButton.Enabled = False
    m_MoveUpCommandButton.Enabled = False

  End Sub
  
  ''' <summary>
  ''' Only a mouse click clears the placeholder; tabbing into the box leaves the hint text in place.
  ''' </summary>
  Private Sub m_NewCommandTextBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_NewCommandTextBox.MouseClick
    If m_NewCommandTextBox.Text = m_EmptyNewCommandBoxText Then
      m_NewCommandTextBox.Text = String.Empty
    End If
  End Sub

  ''' <summary>
  ''' Restores the placeholder only when the box is completely empty; whitespace-only text stays as
  ''' typed.
  ''' </summary>
  Private Sub m_NewCommandTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_NewCommandTextBox.Leave
    If String.IsNullOrEmpty(m_NewCommandTextBox.Text) Then
      m_NewCommandTextBox.Text = m_EmptyNewCommandBoxText
    End If
  End Sub

  ''' <summary>
  ''' Add is enabled only for text that differs from the placeholder and is not blank after
  ''' trimming.
  ''' </summary>
  Private Sub m_NewCommandTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_NewCommandTextBox.TextChanged
    If m_NewCommandTextBox.Text <> m_EmptyNewCommandBoxText AndAlso _
       m_NewCommandTextBox.Text IsNot Nothing AndAlso _
       m_NewCommandTextBox.Text.Trim.Length <> 0 Then
      m_AddCommandButton.Enabled = True
    Else
      m_AddCommandButton.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' The command is stored untrimmed, and duplicates are allowed. Selecting the new last item
  ''' raises SelectedIndexChanged, which updates Delete and the move buttons. Clearing the box then
  ''' raises TextChanged, which disables Add again.
  ''' </summary>
  Private Sub m_AddCommandButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AddCommandButton.Click
    m_CommandListBox.Items.Add(m_NewCommandTextBox.Text)
    m_CommandListBox.SelectedIndex = m_CommandListBox.Items.Count - 1
    m_NewCommandTextBox.Text = String.Empty
    m_NewCommandTextBox.Focus()
  End Sub

  ''' <summary>
  ''' The move buttons need at least two items and a neighbour in the move direction. With three
  ''' items, index 0 enables only Down, index 2 enables only Up, and index 1 enables both. A single
  ''' item leaves both disabled.
  ''' </summary>
  Private Sub m_CommandListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CommandListBox.SelectedIndexChanged
    If m_CommandListBox.SelectedItem IsNot Nothing Then
      m_DeleteCommandButton.Enabled = True

      If m_CommandListBox.Items.Count > 1 Then
        If m_CommandListBox.SelectedIndex > 0 Then
          m_MoveUpCommandButton.Enabled = True
        Else
          m_MoveUpCommandButton.Enabled = False
        End If

        If m_CommandListBox.SelectedIndex < m_CommandListBox.Items.Count - 1 Then
          m_MoveDownCommandButton.Enabled = True
        Else
          m_MoveDownCommandButton.Enabled = False
        End If
      Else
        m_MoveUpCommandButton.Enabled = False
        m_MoveDownCommandButton.Enabled = False
      End If
    Else
      m_DeleteCommandButton.Enabled = False
      m_MoveUpCommandButton.Enabled = False
      m_MoveDownCommandButton.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Runs only when Delete is enabled, which requires a selection. The removed command is copied
  ''' back into the text box, which enables Add, so it can be edited and added again. The selection
  ''' stays at the same position or moves to the new last item; for example, deleting index 2 of
  ''' three items selects min(2, 1) = 1.
  ''' </summary>
  Private Sub m_DeleteCommandButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DeleteCommandButton.Click
    Dim selectedIndex As Integer = m_CommandListBox.SelectedIndex
    m_NewCommandTextBox.Text = CType(m_CommandListBox.SelectedItem, String)
    m_CommandListBox.Items.RemoveAt(selectedIndex)
    If 0 < m_CommandListBox.Items.Count Then
      Dim newIdx As Integer = Math.Min(selectedIndex, m_CommandListBox.Items.Count - 1)
      m_CommandListBox.SelectedIndex = newIdx
    End If
  End Sub

  ''' <summary>
  ''' Swaps the selected item with the one above it. This depends on Move Up being enabled only when
  ''' the selected index is above 0. Moving the selection with the item raises SelectedIndexChanged,
  ''' which recomputes the button states.
  ''' </summary>
  Private Sub m_MoveUpCommandButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MoveUpCommandButton.Click
    Dim originalSelectedIndex As Integer = m_CommandListBox.SelectedIndex
    Dim originalItem As Object = m_CommandListBox.Items(originalSelectedIndex - 1)
    m_CommandListBox.Items(originalSelectedIndex - 1) = m_CommandListBox.Items(originalSelectedIndex)
    m_CommandListBox.Items(originalSelectedIndex) = originalItem
    m_CommandListBox.SelectedIndex = originalSelectedIndex - 1
  End Sub

  ''' <summary>
  ''' Mirror of Move Up. It relies on Move Down being enabled only when the selection is not the
  ''' last item.
  ''' </summary>
  Private Sub m_MoveDownCommandButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_MoveDownCommandButton.Click
    Dim originalSelectedIndex As Integer = m_CommandListBox.SelectedIndex
    Dim originalItem As Object = m_CommandListBox.Items(originalSelectedIndex + 1)
    m_CommandListBox.Items(originalSelectedIndex + 1) = m_CommandListBox.Items(originalSelectedIndex)
    m_CommandListBox.Items(originalSelectedIndex) = originalItem
    m_CommandListBox.SelectedIndex = originalSelectedIndex + 1
  End Sub

  Private Sub m_NewCommandTextBox_MouseCaptureChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_NewCommandTextBox.MouseCaptureChanged
    Dim b As Boolean = m_NewCommandTextBox.Capture
  End Sub

End Class
End Namespace
