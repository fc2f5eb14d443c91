' A user control for picking a virtual environment from a sorted combo box, and then a VM or
' template from a SearchVMs dialog. It reports each choice to the host through events. Initialize
' must run first to set the strings, icons and connector; LoadData then fills the combo and
' restores a saved selection. The select button starts a BackgroundWorker that connects and
' fetches machines off the UI thread, and its completion handler opens the dialog. m_clsEnv and
' m_SelVM hold the current choice, m_SavedEnv and m_SavedVM hold the baseline that IsChanged
' compares against, and IsValid shows or hides the warning icons.
Imports System.ComponentModel

Imports prileno.vCCAPI
Imports prileno.vVE.Dialogs

Namespace Controls
Friend Class EnvironmentVMs
    Friend Event VMChanged(ByVal SelectedVM As VEStructureItem)
    Friend Event EnvironmentChanged(ByVal SelectedVE As VirtualEnvironment)
    ''' <summary>
    ''' Raised ByRef from the worker thread when the environment has no user name, so handlers run
    ''' off the UI thread and can fill or replace m_clsEnv before it connects.
    ''' </summary>
    Friend Event FillSelectedEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)
    Friend Event SetCursor(ByVal Cursor2Set As Cursor)
    Friend Event SelectionChanged()
    Private WithEvents m_bgwLoader As BackgroundWorker
    Private m_clsEnv As VirtualEnvironment
    Private m_strNoEnvSelected As String
    Private m_strNoVMSelected As String
    Private m_strNoVMsOrTemplatesFound As String
    ''' <summary>
    ''' The DBIndex, as a string, of the environment at the last save; Nothing or empty means none
    ''' was saved.
    ''' </summary>
    Private m_SavedEnv As String
    Private m_TreenodeName As String
    ''' <summary>
    ''' Keyed by DBIndex; combo item keys are converted back to Integer to look environments up
    ''' here.
    ''' </summary>
    Private m_lstEnvironments As Dictionary(Of Integer, VirtualEnvironment)
    Private m_clsEnvCon As VEConnector
    Private m_resStrings As System.Resources.ResourceManager
    Private m_lstVMs As Dictionary(Of String, VirtualMachine)
    Private m_SelVM As VEStructureItem
    Private m_SavedVM As VEStructureItem
    Private m_UIIsEnabled As Boolean
    ''' <summary>
    ''' A warning icon appears only when its part is invalid, the UI is enabled and this flag is
    ''' set.
    ''' </summary>
    Private m_bShowValid As Boolean

    Friend ReadOnly Property GetEnvironmentLabel() As String
        Get
            Return lblEnvironment.Text
        End Get
    End Property
    Friend ReadOnly Property GetVMLabel() As String
        Get
            Return lblVMsTemplates.Text
        End Get
    End Property
    ''' <summary>
    ''' Builds a new item on every call, so it is never Nothing; Identifier and Name keep their
    ''' defaults when no environment is chosen.
    ''' </summary>
    Friend ReadOnly Property SelectedEnvironment() As VEStructureItem
        Get
            SelectedEnvironment = New VEStructureItem
            With SelectedEnvironment
                .MyType = VEStructureTypes.Environment
                .VEType = m_clsEnvCon.MyType
                If m_clsEnv IsNot Nothing Then
                    .Identifier = m_clsEnv.DBIndex.ToString("d")
                    .Name = m_clsEnv.DisplayName
                End If
            End With
        End Get
    End Property
    Friend ReadOnly Property SelectedVMTemplate() As VEStructureItem
        Get
            ' Returns an empty placeholder of type VMOrTemplate instead of Nothing, so callers can
            ' still read VEType when no VM is chosen.
            If m_SelVM Is Nothing Then
                Dim StructItem As New VEStructureItem
                StructItem.VEType = m_clsEnvCon.MyType
                StructItem.MyType = VEStructureTypes.VMOrTemplate
                SelectedVMTemplate = StructItem
            Else
                SelectedVMTemplate = m_SelVM
            End If


        End Get
    End Property
    Friend Sub EnableControls(ByVal Enable As Boolean)
        m_UIIsEnabled = Enable
        cboEnvironments.Enabled = Enable
        txtVMTemplate.Enabled = Enable
        If Enable Then
            ' The button is enabled only for an environment with a positive DBIndex; a DBIndex of
            ' 0 leaves it disabled.
            btnSelectVM.Enabled = (m_clsEnv IsNot Nothing AndAlso m_clsEnv.DBIndex > 0)
        Else
            btnSelectVM.Enabled = Enable
        End If
        ' Rerun so the warning icons follow the new enabled state.
        IsValid()
    End Sub
    ''' <summary>
    ''' Must be called before LoadData. It ends with the controls disabled, so the host has to call
    ''' EnableControls(True) to make them usable.
    ''' </summary>
    Friend Sub Initialize(ByVal Stringresources As System.Resources.ResourceManager, ByVal VEnvironment As VEConnector, ByVal TreenodeName As String)
        Dim SharedImagesAssembly As Reflection.Assembly = Reflection.Assembly.Load("vVEResources")

        Dim DutyImage As New Bitmap(Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.duty.png"))
        m_bShowValid = True
        m_TreenodeName = TreenodeName
        m_clsEnvCon = VEnvironment
        m_resStrings = Stringresources
        m_strNoEnvSelected = Stringresources.GetString("NoEnvironmentSelected")
        m_strNoVMsOrTemplatesFound = Stringresources.GetString("MessageNoVMsOrTemplatesFound")
        lblEnvironment.Text = String.Format(Stringresources.GetString("EnvironmentLabel"), VEnvironment.MyType.ToString)
        lblVMsTemplates.Text = Stringresources.GetString("VMsTemplates")
        ' The label is stripped of "&" and ":" before formatting, so a label like "&Name:" becomes
        ' "Name" in the prompt text.
        m_strNoVMSelected = String.Format(vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.PleaseChooseValue), lblVMsTemplates.Text.Replace("&", String.Empty).Replace(":", String.Empty))
        txtVMTemplate.Text = m_strNoVMSelected
        picEnvironment.Image = DutyImage
        picVMTemplate.Image = DutyImage
        EnableControls(False)
    End Sub
    ''' <summary>
    ''' Compares the environment first and then the VM identifier, both as strings with Nothing
    ''' treated as empty, so a saved Nothing and a current Nothing count as unchanged; reaching End
    ''' Function returns False.
    ''' </summary>
    Friend Function IsChanged() As Boolean
        Dim SavedValue As String = String.Empty
        Dim CurrentValue As String = String.Empty
        If m_SavedEnv IsNot Nothing Then SavedValue = m_SavedEnv
        If m_clsEnv IsNot Nothing Then CurrentValue = m_clsEnv.DBIndex.ToString("d")
        If String.Compare(SavedValue, CurrentValue) <> 0 Then Return True
        SavedValue = String.Empty
        CurrentValue = String.Empty
        If m_SavedVM IsNot Nothing Then SavedValue = m_SavedVM.Identifier
        If m_SelVM IsNot Nothing Then CurrentValue = m_SelVM.Identifier
        If String.Compare(SavedValue, CurrentValue) <> 0 Then Return True
    End Function
    ''' <summary>
    ''' Checks both parts without stopping at the first failure so that each icon is updated; the
    ''' result is False if either identifier is Nothing or empty.
    ''' </summary>
    Friend Function IsValid() As Boolean
        IsValid = True
        If SelectedEnvironment Is Nothing OrElse String.IsNullOrEmpty(SelectedEnvironment.Identifier) Then
            IsValid = False
            picEnvironment.Visible = m_UIIsEnabled And m_bShowValid
        Else
            picEnvironment.Visible = False
        End If
        If SelectedVMTemplate Is Nothing OrElse String.IsNullOrEmpty(SelectedVMTemplate.Identifier) Then
            IsValid = False
            picVMTemplate.Visible = m_UIIsEnabled And m_bShowValid
        Else
            picVMTemplate.Visible = False
        End If
    End Function
    Friend Sub LoadData(ByVal Environments As Dictionary(Of Integer, VirtualEnvironment), ByVal SavedEnvironment As String, ByVal SavedVM As VEStructureItem, ByVal ShowValid As Boolean)
        Dim SavedEnvIndex As Integer = 0
        Dim SelEnvironment As VirtualEnvironment
        m_bShowValid = ShowValid
        m_lstEnvironments = Environments
        m_SavedEnv = SavedEnvironment
        Dim EnvItem As New VEStructureItem
        With cboEnvironments
            .Items.Clear()
            ' Index 0 is a prompt entry with an empty key, which SelectedIndexChanged treats as no
            ' environment selected.
            .Items.Add(New KeyValuePair(Of String, String)(String.Empty, String.Format(vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.PleaseChooseValue), lblEnvironment.Text.Replace("&", String.Empty).Replace(":", String.Empty))))
            Dim OrderedEnvironments As New SortedList(Of String, VirtualEnvironment)
            For Each Environment As VirtualEnvironment In Environments.Values
                ' Keyed by DisplayName so the list is sorted. The DBIndex is appended to the key so
                ' that environments with the same display name stay distinct.
                OrderedEnvironments.Add(Environment.DisplayName & " " & Environment.DBIndex.ToString, Environment)
            Next
            ' With exactly one environment, it is preselected at index 1, just after the prompt; a
            ' matching SavedEnvironment found in the loop takes precedence.
            If OrderedEnvironments.Count = 1 Then SavedEnvIndex = 1
            For Each Environment As VirtualEnvironment In OrderedEnvironments.Values
                EnvItem.Clear()
                .Items.Add(New KeyValuePair(Of String, String)(Environment.DBIndex.ToString, Environment.DisplayName))
                ' Items.Count - 1 is the index of the item just added, so the third environment in
                ' sort order lands at index 3.
                If Not (String.IsNullOrEmpty(SavedEnvironment)) AndAlso String.Compare(SavedEnvironment, Environment.DBIndex.ToString) = 0 Then SavedEnvIndex = cboEnvironments.Items.Count - 1
                With EnvItem
                    .Identifier = Environment.DBIndex.ToString
                    .Name = Environment.DisplayName
                End With
            Next
            .DisplayMember = "Value"
            .ValueMember = "Key"
            ' Setting the index after Items.Clear raises SelectedIndexChanged, which sets m_clsEnv
            ' and clears m_SelVM; the saved VM is therefore restored only after this line.
            .SelectedIndex = SavedEnvIndex
        End With
        m_SavedVM = SavedVM
        ' A saved VM with an empty Identifier leaves m_SelVM and the text untouched; only Nothing
        ' clears them. The clone keeps later edits to m_SelVM out of the baseline.
        If SavedVM IsNot Nothing Then
            If SavedVM.Identifier.Length > 0 Then
                m_SelVM = CType(SavedVM.Clone, VEStructureItem)
                txtVMTemplate.Text = SavedVM.Name
                RaiseEvent VMChanged(m_SelVM)
            End If
        Else
            m_SelVM = Nothing
            txtVMTemplate.Text = m_strNoVMSelected
            RaiseEvent VMChanged(Nothing)
        End If
        IsValid()
    End Sub
    Private Sub LoadVMs()
        If m_clsEnv Is Nothing Then
            MessageBox.Show(m_strNoEnvSelected, vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The worker is created once and reused. The IsBusy check allows only one load to run
            ' at a time.
            If m_bgwLoader Is Nothing Then m_bgwLoader = New BackgroundWorker
            With m_bgwLoader
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True
                If Not (.IsBusy) Then
                    ' The UI culture is passed so DoWork can apply it to the worker thread for
                    ' resource lookups; the progress form is shown after the work has started.
                    .RunWorkerAsync(Threading.Thread.CurrentThread.CurrentUICulture)
                    VEHelperClass.StartProgressFormModal(Me.ParentForm)
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Makes the current selection the new baseline for IsChanged; the VM is cloned so later
    ''' in-place edits do not change the baseline.
    ''' </summary>
    Friend Sub SetPropertiesAsSaved()
        If m_clsEnv Is Nothing Then
            m_SavedEnv = String.Empty
        Else
            m_SavedEnv = m_clsEnv.DBIndex.ToString("d")
        End If
        If m_SelVM Is Nothing Then m_SavedVM = Nothing Else m_SavedVM = CType(m_SelVM.Clone, VEStructureItem)
    End Sub

    Private Sub cboEnvironments_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEnvironments.SelectedIndexChanged
        Dim SelItem As New VEStructureItem
        Dim SelectedItem As KeyValuePair(Of String, String)
        If cboEnvironments.SelectedIndex >= 0 Then
            SelectedItem = CType(cboEnvironments.Items(cboEnvironments.SelectedIndex), KeyValuePair(Of String, String))
            SelItem.Identifier = SelectedItem.Key
            SelItem.Name = SelectedItem.Value
        End If
        ' The prompt entry was chosen, so the environment, the VM and the button are all reset.
        If SelItem.Identifier.Length = 0 Then
            m_clsEnv = Nothing
            m_SelVM = Nothing
            btnSelectVM.Enabled = False
            txtVMTemplate.Text = m_strNoVMSelected
            RaiseEvent EnvironmentChanged(Nothing)
        Else
            ' On a first selection the VM is cleared but its text is kept; switching to a
            ' different environment clears both; reselecting the same environment keeps the VM.
            ' EnvironmentChanged fires before m_clsEnv is updated.
            If m_clsEnv Is Nothing Then
                m_SelVM = Nothing
                RaiseEvent EnvironmentChanged(m_lstEnvironments(Convert.ToInt32(SelItem.Identifier)))
            ElseIf SelItem.Identifier <> m_clsEnv.DBIndex.ToString("d") Then
                m_SelVM = Nothing
                txtVMTemplate.Text = m_strNoVMSelected
                RaiseEvent EnvironmentChanged(m_lstEnvironments(Convert.ToInt32(SelItem.Identifier)))
            End If
            m_clsEnv = m_lstEnvironments(Convert.ToInt32(SelItem.Identifier))
            btnSelectVM.Enabled = m_UIIsEnabled
        End If
        RaiseEvent SelectionChanged()
        IsValid()
    End Sub
    Private Sub btnSelectVM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectVM.Click
        Try
            ' Cleared so that a failed connect in DoWork leaves Nothing rather than the previous
            ' environment's list.
            m_lstVMs = Nothing
            LoadVMs()
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. If ConnectEnvironment returns False, m_lstVMs stays Nothing and
    ''' the completion handler shows the no-VMs message; exceptions arrive there as e.Error.
    ''' </summary>
    Private Sub m_bgwLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bgwLoader.DoWork
        Threading.Thread.CurrentThread.CurrentUICulture = CType(e.Argument, System.Globalization.CultureInfo)
        If m_clsEnv.Username.Length = 0 Then
            RaiseEvent FillSelectedEnvironmentClass(m_clsEnv)
        End If
        If m_clsEnvCon.ConnectEnvironment(m_clsEnv) Then
            m_lstVMs = m_clsEnvCon.GetVirtualMachinesAndTemplates()
        End If
    End Sub
    ''' <summary>
    ''' Runs back on the UI thread; the progress form is closed first so that message boxes and the
    ''' dialog are not hidden behind it.
    ''' </summary>
    Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bgwLoader.RunWorkerCompleted
        VEHelperClass.StopProgressForm()
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.Information), MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf m_lstVMs Is Nothing OrElse m_lstVMs.Count = 0 Then
            MessageBox.Show(m_strNoVMsOrTemplatesFound, vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(vCCAPI.Resources.StandardStringTypes.Information))
        Else
            Using form As New SearchVMs
                With form
                    .LoadVMs(m_clsEnvCon, m_TreenodeName, m_resStrings, m_lstVMs)
                    If Me.ParentForm.Owner IsNot Nothing Then
                        Me.ParentForm.Owner.Activate()
                    Else
                        Me.ParentForm.Activate()
                    End If
                    .ShowDialog(Me.ParentForm)
                    If .DialogResult = Windows.Forms.DialogResult.OK Then
                        ' An existing m_SelVM is updated in place; m_SavedVM is a separate clone,
                        ' so the baseline is unaffected.
                        If m_SelVM Is Nothing Then m_SelVM = New VEStructureItem
                        With m_SelVM
                            If form.GetSelectedVM.IsTemplate Then
                                .MyType = VEStructureTypes.Template
                            Else
                                .MyType = VEStructureTypes.VMOrTemplate
                            End If
                            .Identifier = form.GetSelectedVM.Identifier
                            .VEType = m_clsEnvCon.MyType
                            .Name = form.GetSelectedVM.Name
                            .DisplayName = .Name
                        End With
                        txtVMTemplate.Text = m_SelVM.DisplayName
                        RaiseEvent VMChanged(m_SelVM)
                        RaiseEvent SelectionChanged()
                    End If
                End With
            End Using
        End If
        ' Rerun after every outcome, including errors, so the icons match the final selection.
        IsValid()
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
