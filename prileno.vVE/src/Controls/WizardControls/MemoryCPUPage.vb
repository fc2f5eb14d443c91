' Drives one wizard page that collects virtual processor count, optional socket and
' cores-per-socket split, and memory size with an MB/GB unit switch. SetDefaults stores the
' supported limits, picks flat-CPU or socket mode, writes the min/max labels and unit
' availability, then applies bounds and the recommended memory. Memory is kept in two places:
' nudMemorySize in the current unit, and m_MemoryValueMB in MB, refreshed by Size_Changed, so
' Unit_Changed can re-express the same amount after the bounds change. The wizard reads the page
' through GetProperties and GetSummitInfos, restores it through SetProperties, and gates the Next
' button through UserControlActivated and ValidateDetails.
Imports prileno.vCCAPI.Wizard
Imports prileno.vCCCommonLib.Dialogs

Namespace Controls.WizardControls
Public Class MemoryCPUPage
    Inherits UserControl
    Implements IWizardUserControl, IWizardUserControlActivated, IVECreateWizardPage

#Region "Properties"

    '-----------------------------------------------------
    Private m_bVisible As Boolean               ' Page visible flag

    '-----------------------------------------------------
    Private m_bCustom As Boolean                ' Custom page flag

    '-----------------------------------------------------
    Private m_intIndex As Integer               ' Page index

    '-----------------------------------------------------
    Private m_strHeader As String               ' Page header

    '-----------------------------------------------------
    Private m_strTitle As String                ' Page title

    '-----------------------------------------------------
    Private m_strKey As String                  ' Page key

    '-----------------------------------------------------

    Private m_WizardForm As DialogWizardTemplate

    ' Supported min and max CPU count and memory size

    Private m_CpuNumberSupportedMaximum As Integer

    ''' <summary>
    ''' Recommended memory in MB, applied as the starting value at the end of the full SetDefaults.
    ''' </summary>
    Private m_MemoryRecommendedMB As Long
    Private m_MemorySupportedMinimumMB As Long
    Private m_MemorySupportedMaximumMB As Long

    ''' <summary>
    ''' The all-guests bounds, not the supported ones, are what SetSupportedMemoryBounds enforces on
    ''' nudMemorySize; in this class the supported bounds only feed the min/max labels and the bound
    ''' adjustments in SetDefaults.
    ''' </summary>
    Private m_MemoryAllGuestsSupportedMimimumMB As Long
    Private m_MemoryAllGuestsSupportedMaximumMB As Long

    ''' <summary>
    ''' Both socket limits must be above zero for socket mode; otherwise the CPU box holds the total
    ''' virtual processor count.
    ''' </summary>
    Private m_CoresPerSocketSupportedMaximumNumber As Integer
    Private m_PhysicalSocketsSupportedMaximumNumber As Long

    ''' <summary>
    ''' Memory mirror in MB, written by Size_Changed and read by Unit_Changed; it stays 0 until
    ''' m_IsInitialized is set.
    ''' </summary>
    Private m_MemoryValueMB As Long
    Private m_IsInitialized As Boolean = False
    ''' <summary>
    ''' Set False around the combo changes inside SetDefaults so Unit_Changed skips its conversion
    ''' while the unit is being forced.
    ''' </summary>
    Private m_DoUnitConversion As Boolean = True

    Private m_Strings As System.Resources.ResourceManager

    ''' <summary>
    ''' Cleared by NumericUpDown_Validating on an out-of-range entry; ValidateDetails reports it
    ''' once and then resets it.
    ''' </summary>
    Private m_IsValid As Boolean = True

#End Region

#Region "IWiardUserControl Implementation"

    '''<summary>Returns True if the page is a custom page.</summary>
    Public ReadOnly Property IsCustomPage() As Boolean _
        Implements IVECreateWizardPage.IsCustomPage
        Get
            Return m_bCustom
        End Get
    End Property

    '''<summary>Gets or sets the page index.</summary>
    Public Property PageIndex() As Integer _
        Implements IVECreateWizardPage.PageIndex
        Get
            Return m_intIndex
        End Get
        Set(ByVal Value As Integer)
            m_intIndex = Value
        End Set
    End Property

    '''<summary>Gets or sets the page key.</summary>
    Public Property PageKey() As String Implements IVECreateWizardPage.PageKey
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property

    '''<summary>Gets or sets a flag indicating whether
    '''the page is visible or not.</summary>
    Public Property PageIsVisible() As Boolean _
        Implements IVECreateWizardPage.PageIsVisible
        Get
            Return m_bVisible
        End Get
        Set(ByVal Value As Boolean)
            m_bVisible = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Uses the index's text as the page key, e.g. index 3 gives key "3".
    ''' </summary>
    Public Sub New(ByVal Index As Integer, ByVal Strings As System.Resources.ResourceManager, _
               ByVal IsCustom As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Me.Initialize(Index, Index.ToString, Strings, IsCustom)

    End Sub

    Public Sub New(ByVal Index As Integer, ByVal Key As String,
                   ByVal Strings As System.Resources.ResourceManager, ByVal IsCustom As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Me.Initialize(Index, Key, Strings, IsCustom)

    End Sub

    ''' <summary>
    ''' m_IsInitialized is set after the unit combo's first selection, so that selection does not
    ''' run Unit_Changed, but before SetDefaults, so the values set there are recorded in
    ''' m_MemoryValueMB.
    ''' </summary>
    Private Sub Initialize(ByVal Index As Integer, ByVal Key As String,
               ByVal Strings As System.Resources.ResourceManager, _
               ByVal IsCustom As Boolean)
        Me.m_Strings = Strings
        m_bCustom = IsCustom
        Me.PageIndex = Index
        Me.PageIsVisible = True
        With Strings
            Me.lblSockets.Text = .GetString("SocketsLabel")
            Me.lblCPUs.Text = .GetString("VirtualProcessorsLabel")
            Me.lblMemory.Text = .GetString("MemorySizeLabel")

            m_strHeader = .GetString("HeaderMemoryCPUPage")
            m_strTitle = .GetString("TitleMemoryCPUPage")

            With Me.cboUnit
                ' Each item's key and display text are the same resource string; index 0 is MB and
                ' index 1 is GB, and SetCapacity, SetDefaults and Initialize select units by that
                ' index order.
                .Items.Add(New KeyValuePair(Of String, String)(Strings.GetString("MB"), Strings.GetString("MB")))
                .Items.Add(New KeyValuePair(Of String, String)(Strings.GetString("GB"), Strings.GetString("GB")))
                .ValueMember = "Key"
                .DisplayMember = "Value"
                .SelectedIndex = 0
            End With

            Me.PageKey = Key
            m_IsInitialized = True

            ' Seeds the limits from the designer's own control bounds through the six-argument
            ' overload, which leaves socket mode off until real limits arrive.
            Me.SetDefaults(Decimal.ToInt32(Me.nudCPUs.Maximum),
                           Decimal.ToInt32(Me.nudMemorySize.Value),
                           Decimal.ToInt32(Me.nudMemorySize.Minimum),
                           Decimal.ToInt32(Me.nudMemorySize.Maximum),
                           Decimal.ToInt32(Me.nudMemorySize.Minimum),
                           Decimal.ToInt32(Me.nudMemorySize.Maximum))

        End With

    End Sub

#Region "Implemented interface"

    Public ReadOnly Property HeaderDescription() As String _
        Implements IWizardUserControl.HeaderDescription

        Get
            Return m_strHeader

        End Get
    End Property

    Public ReadOnly Property HeaderTitle() As String _
        Implements IWizardUserControl.HeaderTitle

        Get
            Return m_strTitle

        End Get
    End Property

    ''' <summary>
    ''' Acts as a one-shot latch: after a failed validation it returns False once and restores True,
    ''' so the next call passes unless validation fails again.
    ''' </summary>
    Public Function ValidateDetails() As Boolean Implements IWizardUserControl.ValidateDetails
        If m_IsValid Then
            Return True
        Else
            m_IsValid = True
            Return False
        End If
    End Function

    Public ReadOnly Property WelcomePage() As Boolean _
    Implements IWizardUserControl.WelcomePage

        Get
            Return False

        End Get
    End Property

    Public Sub UserControlActivated() _
        Implements IWizardUserControlActivated.UserControlActivated

        ' Activation before the page is parented does nothing.
        If Me.Parent Is Nothing Then Exit Sub

        If m_WizardForm Is Nothing Then
            ' The wizard dialog is taken as the control three levels up the parent chain and
            ' cached after the first activation.
            m_WizardForm = Me.Parent.Parent.Parent
        End If

        ' Because ValidateDetails resets the flag, a later activation re-enables Next even if no
        ' value changed.
        m_WizardForm.buttonNext.Enabled = ValidateDetails()

    End Sub

    Private Function GetCapacityInMB() As Long
        Dim lCapacity As Long

        ' Compares the selected item's key with the literals "MB" and "GB"; when neither matches,
        ' the function falls through and returns lCapacity's default of 0.
        Select Case DirectCast(Me.cboUnit.SelectedItem, KeyValuePair(Of String, String)).Key
            Case "MB"
                Return Convert.ToInt64(Me.nudMemorySize.Value)

            Case "GB"
                ' Example: 1.5 GB becomes 1536 MB; any fractional MB is rounded by
                ' Convert.ToInt64.
                Return Convert.ToInt64(Me.nudMemorySize.Value * 1024)

        End Select

        Return lCapacity

    End Function

    ''' <summary>
    ''' In socket mode the CPU box holds cores per socket, so the total is cores times sockets (2
    ''' cores × 3 sockets = 6 processors); otherwise CoresPerSocket is set to -1 and the CPU box
    ''' holds the total.
    ''' </summary>
    Public Sub GetProperties(ByRef PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.GetProperties
        With PropertiesClass
            If Me.nudSockets.Enabled Then
                .CoresPerSocket = Convert.ToInt32(Me.nudCPUs.Value)
                .VirtualProcessors = Convert.ToInt32(Me.nudCPUs.Value * Me.nudSockets.Value)
            Else
                .CoresPerSocket = -1
                .VirtualProcessors = Convert.ToInt32(Me.nudCPUs.Value)
            End If
            .MemoryinMB = Me.GetCapacityInMB
        End With

    End Sub

    ''' <summary>
    ''' Queues "label|value" pairs for the summary, with the sockets line only in socket mode;
    ''' memory is always reported in MB, whatever unit is shown.
    ''' </summary>
    Public Sub GetSummitInfos(ByRef Infos As System.Collections.Generic.Queue(Of String)) Implements IVECreateWizardPage.GetSummitInfos
        If Me.nudSockets.Enabled Then
            Infos.Enqueue(Me.lblSockets.Text & "|" & Me.nudSockets.Value.ToString)
            Infos.Enqueue(Me.lblCPUs.Text & "|" & Me.nudCPUs.Value.ToString)
        Else
            Infos.Enqueue(Me.lblCPUs.Text & "|" & Me.nudCPUs.Value.ToString)
        End If
        Infos.Enqueue(Me.lblMemory.Text & "|" & Me.GetCapacityInMB.ToString)
    End Sub

    Private Sub SetCapacity(ByVal CapacityInMB As Long)

        ' GB is chosen only above 1024 MB and for a whole number of GB, so exactly 1024 MB stays
        ' in MB. A disabled unit box always keeps MB.
        If Me.cboUnit.Enabled AndAlso ((CDec(CapacityInMB) / 1024) > 1) AndAlso (CapacityInMB Mod 1024 = 0) Then
            Me.cboUnit.SelectedIndex = 1
        Else
            Me.cboUnit.SelectedIndex = 0
        End If

        ' Applied after the unit is chosen, so the value is converted and clamped against that
        ' unit. The bounds are not recomputed here, though; that is done by Unit_Changed when the
        ' index actually changes.
        Me.SetMemoryValue(CapacityInMB)

    End Sub

    ''' <summary>
    ''' Only VirtualBox has defaults: one CPU and 1024 MB. Selecting MB first lets Unit_Changed
    ''' reset the bounds to MB before 1024 is assigned; other types leave the page unchanged.
    ''' </summary>
    Public Sub SetDefaults(ByVal VEType As VirtualEnvironmentType)
        Select Case VEType
            Case VirtualEnvironmentType.VirtualBox
                Me.nudCPUs.Value = 1
                Me.cboUnit.SelectedIndex = 0
                Me.nudMemorySize.Value = 1024

        End Select

    End Sub

    ''' <summary>
    ''' Passes zero for both socket limits, which selects the flat virtual-processor mode.
    ''' </summary>
    Public Sub SetDefaults(ByVal cpuNumberSupportedMaximum As Integer, ByVal memoryRecommended As Long,
                           ByVal memorySupportedMinimum As Long, ByVal memorySupportedMaximum As Long, _
                           ByVal memoryAllGuestsSupportedMimimum As Long, _
                           ByVal memoryAllGuestsSupportedMaximum As Long)
        Me.SetDefaults(cpuNumberSupportedMaximum, memoryRecommended, memorySupportedMinimum,
                       memorySupportedMaximum, memoryAllGuestsSupportedMimimum,
                       memoryAllGuestsSupportedMaximum, 0, 0)
    End Sub

    Public Sub SetDefaults(ByVal cpuNumberSupportedMaximum As Integer, ByVal memoryRecommended As Long,
                           ByVal memorySupportedMinimum As Long, ByVal memorySupportedMaximum As Long, _
                           ByVal memoryAllGuestsSupportedMimimum As Long, ByVal memoryAllGuestsSupportedMaximum As Long, _
                           ByVal coresPerSocketSupportedMaximumNumber As Integer, _
                           ByVal physicalSocketsSupportedMaximumNumber As Integer)

        Me.m_CpuNumberSupportedMaximum = cpuNumberSupportedMaximum

        Me.m_MemorySupportedMinimumMB = memorySupportedMinimum
        Me.m_MemorySupportedMaximumMB = memorySupportedMaximum

        Me.m_MemoryAllGuestsSupportedMimimumMB = memoryAllGuestsSupportedMimimum
        Me.m_MemoryAllGuestsSupportedMaximumMB = memoryAllGuestsSupportedMaximum

        Me.m_MemoryRecommendedMB = memoryRecommended

        Me.m_CoresPerSocketSupportedMaximumNumber = coresPerSocketSupportedMaximumNumber
        Me.m_PhysicalSocketsSupportedMaximumNumber = physicalSocketsSupportedMaximumNumber

        With Me.m_Strings
            ' Socket mode resets both boxes to 1, then calls CPUNumber_Changed so the socket
            ' maximum reflects one core per socket; e.g. a CPU limit of 16 with 4 sockets gives 16
            ' / 1 = 16, capped to 4.
            If ((coresPerSocketSupportedMaximumNumber > 0) And (physicalSocketsSupportedMaximumNumber > 0)) Then
                Me.lblSockets.Visible = True
                Me.nudSockets.Enabled = True
                Me.nudSockets.Visible = True
                Me.lblCPUs.Text = .GetString("CoresPerSocketLabel")
                Me.nudSockets.Minimum = New Decimal(1)
                Me.nudSockets.Value = New Decimal(1)
                Me.nudSockets.Maximum = New Decimal(physicalSocketsSupportedMaximumNumber)
                Me.nudCPUs.Minimum = New Decimal(1)
                Me.nudCPUs.Value = New Decimal(1)
                Me.nudCPUs.Maximum = New Decimal(coresPerSocketSupportedMaximumNumber)
                Me.CPUNumber_Changed(Me.nudCPUs, EventArgs.Empty)
            Else
                Me.lblSockets.Visible = False
                Me.nudSockets.Enabled = False
                Me.nudSockets.Visible = False
                Me.lblCPUs.Text = .GetString("VirtualProcessorsLabel")
                Me.nudCPUs.Minimum = New Decimal(1)
                Me.nudCPUs.Value = New Decimal(1)
                Me.nudCPUs.Maximum = New Decimal(cpuNumberSupportedMaximum)
            End If

            ' Fix wrong fonfiguration where All Guests settings is inferior to the Memory settings
            If Me.m_MemoryAllGuestsSupportedMaximumMB < Me.m_MemorySupportedMaximumMB Then
                Me.m_MemoryAllGuestsSupportedMaximumMB = Me.m_MemorySupportedMaximumMB
            End If

            Dim maxUnitMax As Long
            Dim maxUnit As String
            Dim maxMax As Long
            Dim maxMinMax As String

            ' A whole number of GB is shown in GB: 8192 MB gives 8 with remainder 0, so "8" "GB";
            ' 3000 MB leaves remainder 952, so "3000" "MB". These go in as the two format
            ' arguments of the label string.
            maxMax = Math.DivRem(Me.m_MemorySupportedMaximumMB, 1024, maxUnitMax)
            If maxUnitMax = Nothing Then
                maxMinMax = maxMax.ToString
                maxUnit = "GB"
            Else
                maxMinMax = Me.m_MemorySupportedMaximumMB.ToString
                maxUnit = "MB"
            End If
            Me.lblMemoryMaximum.Text = String.Format(.GetString("MemoryMaximumLabel"), maxMinMax, maxUnit)

            ' If the supported minimum is below the all-guests minimum, the all-guests minimum is
            ' lowered to it, e.g. 512 against 1024 becomes 512, so the enforced range can reach
            ' the supported minimum.
            If Me.m_MemorySupportedMinimumMB < Me.m_MemoryAllGuestsSupportedMimimumMB Then
                Me.m_MemoryAllGuestsSupportedMimimumMB = Me.m_MemorySupportedMinimumMB
            End If

            Dim minUnitMin As Long
            Dim minUnit As String
            Dim minMin As Long
            Dim minMinMin As String

            ' Same unit choice as the maximum label: 2048 MB shows "2" "GB", 512 MB shows "512"
            ' "MB".
            minMin = Math.DivRem(Me.m_MemorySupportedMinimumMB, 1024, minUnitMin)
            If minUnitMin = Nothing Then
                minMinMin = minMin.ToString
                minUnit = "GB"
            Else
                minMinMin = Me.m_MemorySupportedMinimumMB.ToString
                minUnit = "MB"
            End If
            Me.lblMemoryMinimum.Text = String.Format(.GetString("MemoryMinimumLabel"), minMinMin, minUnit)

            Me.m_DoUnitConversion = False

            ' An all-guests maximum under 1024 MB cannot fill one GB step, so the unit is forced
            ' to MB and locked; the bounds and value are then set explicitly below instead of
            ' through Unit_Changed.
            If Me.m_MemoryAllGuestsSupportedMaximumMB < 1024 Then
                Me.cboUnit.SelectedIndex = 0
                Me.cboUnit.Enabled = False
            Else
                Me.cboUnit.Enabled = True
            End If

            Me.m_DoUnitConversion = True

        End With

        ' Bounds must be set before the value, because SetMemoryValue clamps against the current
        ' Minimum and Maximum.
        Me.SetSupportedMemoryBounds()
        Me.SetMemoryValue(m_MemoryRecommendedMB)

    End Sub

    Public Sub SetProperties(ByVal PropertiesClass As CreatePropertiesToCommit) Implements IVECreateWizardPage.SetProperties

        If PropertiesClass Is Nothing Then
            Exit Sub
        End If

        ' Cores are set before sockets so CPUNumber_Changed first updates the socket maximum.
        ' Sockets = processors divided by cores, remainder discarded (6 / 2 = 3). A CoresPerSocket
        ' of 0 makes Math.DivRem throw, and a value outside a box's range makes NumericUpDown
        ' throw.
        If Me.nudSockets.Enabled Then
            Me.nudCPUs.Value = PropertiesClass.CoresPerSocket
            Me.nudSockets.Value = Math.DivRem(PropertiesClass.VirtualProcessors,
                                              PropertiesClass.CoresPerSocket, 0)
        Else
            Me.nudCPUs.Value = PropertiesClass.VirtualProcessors
        End If

        Me.SetCapacity(PropertiesClass.MemoryinMB)

    End Sub

    ''' <summary>
    ''' In GB the bounds are whole GB counts rounded down, e.g. a 1536 MB minimum gives 1 GB and a
    ''' 3000 MB maximum gives 2 GB; bounds under 1024 MB become 1 GB. In MB the all-guests bounds
    ''' are used unchanged.
    ''' </summary>
    Private Sub SetSupportedMemoryBounds()
        If DirectCast(Me.cboUnit.SelectedItem, KeyValuePair(Of String, String)).Key = "GB" Then
            Dim memoryAllGuestsSupportedUnit As Long

            If Me.m_MemoryAllGuestsSupportedMimimumMB < 1024 Then
                Me.nudMemorySize.Minimum = New Decimal(1)
            Else
                Me.nudMemorySize.Minimum = Convert.ToDecimal(Math.DivRem(Me.m_MemoryAllGuestsSupportedMimimumMB,
                                                       1024, memoryAllGuestsSupportedUnit))
            End If

            If Me.m_MemoryAllGuestsSupportedMaximumMB < 1024 Then
                Me.nudMemorySize.Maximum = New Decimal(1)
            Else
                Me.nudMemorySize.Maximum = New Decimal(Math.DivRem(Me.m_MemoryAllGuestsSupportedMaximumMB,
                                                       1024, memoryAllGuestsSupportedUnit))
            End If
        Else
            Me.nudMemorySize.Minimum = Me.m_MemoryAllGuestsSupportedMimimumMB
            Me.nudMemorySize.Maximum = Me.m_MemoryAllGuestsSupportedMaximumMB
        End If
    End Sub

    ''' <summary>
    ''' Clamps the MB amount into the control's current range after converting to the shown unit,
    ''' e.g. 1536 MB shown in GB is 1.5, and 8192 MB with a 4 GB maximum becomes 4.
    ''' </summary>
    Private Sub SetMemoryValue(ByVal memoryValueInMB As Long)

        If DirectCast(Me.cboUnit.SelectedItem, KeyValuePair(Of String, String)).Key = "GB" Then
            Dim memoryInGB As Decimal = CDec(memoryValueInMB) / 1024

            If memoryInGB < Me.nudMemorySize.Minimum Then
                Me.nudMemorySize.Value = Me.nudMemorySize.Minimum
            ElseIf Me.nudMemorySize.Maximum < memoryInGB Then
                Me.nudMemorySize.Value = Me.nudMemorySize.Maximum
            Else
                Me.nudMemorySize.Value = memoryInGB
            End If
        Else
            Dim memoryInMB As Long = memoryValueInMB

            If memoryInMB < Me.nudMemorySize.Minimum Then
                Me.nudMemorySize.Value = Me.nudMemorySize.Minimum
            ElseIf Me.nudMemorySize.Maximum < memoryInMB Then
                Me.nudMemorySize.Value = Me.nudMemorySize.Maximum
            Else
                Me.nudMemorySize.Value = New Decimal(memoryInMB)
            End If
        End If
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub ComboBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cboUnit.Enter
        DirectCast(sender, ComboBox).SelectAll()
    End Sub

    ''' <summary>
    ''' Selects the digits on entry so typing replaces the value; the length comes from the value's
    ''' text, not the box's text.
    ''' </summary>
    Private Sub NumericUpDown_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles nudCPUs.Enter, nudMemorySize.Enter, nudSockets.Enter
        If TypeOf sender Is NumericUpDown Then
            Dim Control As NumericUpDown = DirectCast(sender, NumericUpDown)
            Control.[Select](0, DirectCast(sender, NumericUpDown).Value.ToString.Length)
        End If
    End Sub

    ''' <summary>
    ''' Only text that parses as an Integer is range-checked; text that does not parse, such as
    ''' "1.5", leaves the flag unchanged.
    ''' </summary>
    Private Sub NumericUpDown_Validating(ByVal sender As Object,
                                         ByVal e As System.ComponentModel.CancelEventArgs) Handles nudCPUs.Validating, nudMemorySize.Validating, nudSockets.Validating
        If TypeOf sender Is NumericUpDown Then
            Dim Control As NumericUpDown = DirectCast(sender, NumericUpDown)
            Dim Value As Integer
            If (Integer.TryParse(Control.Text, Value) AndAlso
                ((New Decimal(Value) < Control.Minimum) Or (New Decimal(Value) > Control.Maximum))) Then
                Me.m_IsValid = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps m_MemoryValueMB in step with every change, e.g. 2 in GB records 2048; changes before
    ''' initialization are ignored.
    ''' </summary>
    Private Sub Size_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles nudMemorySize.ValueChanged
        If Me.m_IsInitialized Then
            If DirectCast(Me.cboUnit.SelectedItem, KeyValuePair(Of String, String)).Key = "GB" Then
                Me.m_MemoryValueMB = Convert.ToInt64(Me.nudMemorySize.Value * 1024)
            Else
                Me.m_MemoryValueMB = Convert.ToInt64(Me.nudMemorySize.Value)
            End If
        End If
    End Sub


    Private Sub Unit_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles cboUnit.SelectedIndexChanged

        If Me.m_IsInitialized AndAlso Me.m_DoUnitConversion Then
            ' The MB amount is read first because changing the bounds can clamp the control's
            ' value, raising ValueChanged and overwriting m_MemoryValueMB through Size_Changed.
            Dim memoryValue As Long = Me.m_MemoryValueMB

            Me.SetSupportedMemoryBounds()
            Me.SetMemoryValue(memoryValue)
        End If

    End Sub

    ''' <summary>
    ''' Caps cores per socket at the CPU limit divided by sockets, truncated, and never above the
    ''' per-socket limit: a limit of 16 with 3 sockets gives 5, and 2 sockets with a cap of 4 gives
    ''' 4.
    ''' </summary>
    Private Sub SocketNumber_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles nudSockets.ValueChanged
        If ((Me.m_CoresPerSocketSupportedMaximumNumber > 0) AndAlso (Me.m_PhysicalSocketsSupportedMaximumNumber > 0)) Then
            Dim cpuMaximum As Integer = CInt(Fix(Convert.ToDecimal(Me.m_CpuNumberSupportedMaximum) / Me.nudSockets.Value))
            If (cpuMaximum < Me.m_CoresPerSocketSupportedMaximumNumber) Then
                Me.nudCPUs.Maximum = New Decimal(cpuMaximum)
            Else
                Me.nudCPUs.Maximum = New Decimal(Me.m_CoresPerSocketSupportedMaximumNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SocketNumber_Changed: the socket maximum is the CPU limit divided by cores,
    ''' truncated, capped by the socket limit; e.g. a limit of 16 with 6 cores gives 2 sockets.
    ''' </summary>
    Private Sub CPUNumber_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles nudCPUs.ValueChanged
        If ((Me.m_CoresPerSocketSupportedMaximumNumber > 0) AndAlso (Me.m_PhysicalSocketsSupportedMaximumNumber > 0)) Then
            Dim socketNumber As Integer = CInt(Fix(Convert.ToDecimal(Me.m_CpuNumberSupportedMaximum) / Me.nudCPUs.Value))
            If (socketNumber < Me.m_PhysicalSocketsSupportedMaximumNumber) Then
                Me.nudSockets.Maximum = New Decimal(socketNumber)
            Else
                Me.nudSockets.Maximum = New Decimal(Me.m_PhysicalSocketsSupportedMaximumNumber)
            End If
        End If

    End Sub

#End Region

End Class
End Namespace
