' A wizard page for choosing video card settings: use defaults, auto-detect, or enter a custom
' video RAM amount. The constructors fill captions and header texts from the supplied resource
' manager. SetProperties loads a CreatePropertiesToCommit into the controls, or fixed defaults
' when given Nothing. GetProperties writes the control values back, storing 1024 times the RAM
' field's value. GetSummitInfos adds one "title|choice" line to a shared queue, and
' SetCustomizeControls recomputes which controls are enabled after the checkbox changes or
' properties are loaded.
Imports prileno.vVE.Logic.LogicExtensions
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs
Imports System.Resources
Imports prileno.vWinCommonLib.Win32Utils

Namespace Controls.WizardControls

    Public Class VideoCardPage
        Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage

#Region "Local Variables"

        Dim m_bVisible As Boolean
        Dim m_bCustom As Boolean
        Dim m_intIndex As Integer
        Dim m_strHeader As String
        Dim m_strTitle As String
        Dim m_strKey As String
        ''' <summary>
        ''' Cached on first activation from the control's parent chain and reused afterwards.
        ''' </summary>
        Dim m_WizardForm As DialogWizardTemplate
        Private m_Strings As ResourceManager

#End Region

#Region "Properties"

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

        Public ReadOnly Property WelcomePage() As Boolean Implements IWizardUserControl.WelcomePage
            Get
                Return False
            End Get
        End Property
#End Region

#Region "Constructor"

        Public Sub New(ByVal Index As Integer, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

            'Aufruf für Windows Form-Designer erforderlich.
            InitializeComponent()

            ' The key defaults to the index as text, so index 3 gives key "3".
            Initialize(Index, Index.ToString, Strings, IsCustom)
        End Sub

        Public Sub New(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)

            'Aufruf für Windows Form-Designer erforderlich.
            InitializeComponent()

            Initialize(Index, Key, Strings, IsCustom)
        End Sub

        ''' <summary>
        ''' Both constructors end here, after the designer controls exist, because the captions
        ''' below are set on those controls.
        ''' </summary>
        Private Sub Initialize(ByVal Index As Integer, ByVal Key As String, ByVal Strings As ResourceManager, ByVal IsCustom As Boolean)
            m_bCustom = IsCustom

            m_Strings = Strings

            PageIndex = Index
            PageKey = Key
            ' New pages start visible; while this is False, GetSummitInfos adds nothing.
            PageIsVisible = True

            chkUseDefaultSettings.Text = Strings.GetString("UseDefaultSettings")
            optAuto.Text = Strings.GetString("AutoDetectVideoSettingsLabel")
            optCustom.Text = Strings.GetString("VideoRAMLabel")
            lblVideoUnit.Text = Strings.GetString("MB")

            m_strHeader = Strings.GetString("HeaderVideoCardPage")
            m_strTitle = Strings.GetString("TitleVideoCardPage")
        End Sub

#End Region

#Region "Public Functions"

        Public Function ValidateDetails() As Boolean Implements prileno.vCCAPI.Wizard.IWizardUserControl.ValidateDetails
            ' Always passes, since the RAM field itself keeps its value within its minimum and
            ' maximum.
            Return True
        End Function

        Public Sub UserControlActivated() Implements prileno.vCCAPI.Wizard.IWizardUserControlActivated.UserControlActivated
            If Not Me.Parent Is Nothing Then
                If m_WizardForm Is Nothing Then
                    ' The wizard dialog is taken to be three parents up; CType throws if that
                    ' control is not a DialogWizardTemplate.
                    m_WizardForm = CType(Me.Parent.Parent.Parent, DialogWizardTemplate)
                End If
                ' Next is enabled on every activation, because this page has nothing to validate.
                m_WizardForm.buttonNext.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' All three values are written whichever option is selected.
        ''' </summary>
        Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
            With PropertiesClass
                .UseDefaultVideoCardSettings = chkUseDefaultSettings.Checked
                ' A field value of 4 is stored as 4096.
                .VideoRAM = CLng(nudRAM.Value * 1024)
                .VideoCardUseAutoDetect = optAuto.Checked
            End With
        End Sub

        Public Sub GetSummitInfos(ByRef Infos As Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
            If Not PageIsVisible Then Return

            If chkUseDefaultSettings.Checked Then
                ' The default checkbox takes precedence over both options. Ampersands are removed
                ' because WinForms uses them as mnemonic markers in captions.
                Infos.Enqueue(m_strTitle & "|" & chkUseDefaultSettings.Text.Replace("&", String.Empty))
            ElseIf optAuto.Checked Then
                Infos.Enqueue(m_strTitle & "|" & optAuto.Text.Replace("&", String.Empty))
            ElseIf optCustom.Checked Then
                ' Only the custom choice adds the amount, giving for example "title|caption (4
                ' unit)".
                Infos.Enqueue(m_strTitle & "|" & optCustom.Text.Replace("&", String.Empty) & " (" & nudRAM.Value.ToString & " " & lblVideoUnit.Text & ")")
            End If
        End Sub

        Private Sub SetCustomizeControls()
            optAuto.Enabled = Not chkUseDefaultSettings.Checked
            optCustom.Enabled = Not chkUseDefaultSettings.Checked
            ' The RAM field is enabled only when the custom option is both enabled and checked.
            nudRAM.Enabled = optCustom.Enabled And optCustom.Checked
            lblVideoUnit.Enabled = Not chkUseDefaultSettings.Checked
        End Sub

        Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties
            If PropertiesClass Is Nothing Then
                ' Without properties the page shows default settings, auto-detect and 4.
                chkUseDefaultSettings.Checked = True
                optAuto.Checked = True
                optCustom.Checked = False
                nudRAM.Value = 4
            Else
                With PropertiesClass
                    optCustom.Checked = Not .VideoCardUseAutoDetect
                    ' This reverses GetProperties by dividing by 1024 and rounding to two
                    ' decimals, so 8192 gives 8 and 100 gives 0.1. The result is then clamped,
                    ' because NumericUpDown throws when Value is set outside its Minimum and
                    ' Maximum.
                    Dim result As Decimal = Decimal.Round(Decimal.Divide(CDec(.VideoRAM), 1024), 2)
                    If result < nudRAM.Minimum Then
                        nudRAM.Value = nudRAM.Minimum
                    ElseIf nudRAM.Maximum < result Then
                        nudRAM.Value = nudRAM.Maximum
                    Else
                        nudRAM.Value = result
                    End If
                    optAuto.Checked = .VideoCardUseAutoDetect
                    ' CheckedChanged fires only when this value actually changes, so
                    ' SetCustomizeControls is also called explicitly below.
                    chkUseDefaultSettings.Checked = .UseDefaultVideoCardSettings
                End With
            End If

            SetCustomizeControls()
        End Sub

#End Region

        Private Sub chkUseDefaultSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseDefaultSettings.CheckedChanged
            SetCustomizeControls()
        End Sub

        Private Sub nupRAM_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudRAM.GotFocus
            ' All text is selected on focus, so typing replaces the whole value.
            nudRAM.Select(0, nudRAM.Text.Length)
        End Sub

        Private Sub optAuto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAuto.CheckedChanged, optCustom.CheckedChanged
            ' Both option buttons share this handler, so a change to either one updates the RAM
            ' field.
            nudRAM.Enabled = optCustom.Checked
        End Sub
    End Class

End Namespace
