' Shows a dialog that lists virtual machines and templates in a grid, filtered by search text and
' check boxes, and returns the row the user picks. The list comes from one of two places. LoadVMs
' takes a dictionary the caller already has. LoadVMsAsync fetches the dictionary on a
' BackgroundWorker through the connector while a progress form is shown. Both entry points call
' Initialize first, because FindItems writes cells by column name and those columns exist only
' after Initialize. The selection is read back through GetSelectedVM, which returns the object
' stored in the hidden Identifier column.
Imports prileno.vVE.COMConnector
Imports prileno.vVE.Logic
Imports prileno.vVE.Dialogs.VMFilterSettings

Namespace Dialogs
Friend Class SearchStructureItems
    ''' <summary>
    ''' Columns are looked up by the text of these names (ToString), not by their numeric values, so
    ''' a renamed member must match the Column.Name set in Initialize.
    ''' </summary>
    Private Enum GridCols As Byte
        Fixed = 0
        SelectCol
        IconCol
        Identifier
        Name
        Description
        Datacenter
        Cluster
        Host
        VMFolder
    End Enum

    'Connection to progress form
    Friend Event FillCurrentEnvironmentClass(ByRef VE2Fill As VirtualEnvironment)

    ''' <summary>
    ''' Connector used by the background load; it is set by both entry points but only used in
    ''' DoWork.
    ''' </summary>
    Private m_clsVEConnector As VEConnector
    ''' <summary>
    ''' Keyed collection that FindItems filters; DoWork replaces it wholesale, while LoadVMs points
    ''' it at the caller's dictionary.
    ''' </summary>
    Private m_lstVMs As Dictionary(Of String, VirtualMachine)
    Private m_imgTemplate, m_imgProcessStarted As Image
    Private m_resMain As Resources.ResourceManager
    ''' <summary>
    ''' Remembers the SearchDirectly flag from LoadVMsAsync so RunWorkerCompleted can decide whether
    ''' to fill the grid once loading ends.
    ''' </summary>
    Private m_Directly As Boolean
    ''' <summary>
    ''' Environment passed to ConnectEnvironment in DoWork; FillCurrentEnvironmentClass handlers may
    ''' replace it through the ByRef argument.
    ''' </summary>
    Private m_clsCurrent As VirtualEnvironment

    Friend ReadOnly Property GetSelectedVM() As VirtualMachine
        Get
            Dim objVM As VirtualMachine = Nothing
            ' FindItems sets Row to Rows.Fixed - 1 whenever the result is not exactly one match,
            ' so in that state this returns Nothing rather than a header cell.
            If flxVMs.Row >= flxVMs.Rows.Fixed Then
                objVM = flxVMs(flxVMs.Row, GridCols.Identifier.ToString)
            End If
            Return objVM
        End Get
    End Property


    Private WithEvents m_bglLoadVMs As System.ComponentModel.BackgroundWorker

    Private Property MainResources() As Resources.ResourceManager
        Get
            ' If no resource manager has been supplied, the default string table is loaded from
            ' the vVEResources assembly on first use. Assigning Nothing through the setter makes
            ' the next read reload that default.
            If m_resMain Is Nothing Then
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", _
                        System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal value As Resources.ResourceManager)
            m_resMain = value
        End Set
    End Property

    Private Sub Initialize()
        Dim objVEResAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
        ' Initialize runs on every Load call, so the bitmaps from a previous call are disposed
        ' before being replaced.
        If m_imgTemplate IsNot Nothing Then m_imgTemplate.Dispose()
        If m_imgProcessStarted IsNot Nothing Then m_imgProcessStarted.Dispose()
        m_imgTemplate = prileno.vVE.Controls.CommonUIFunctions.LoadIconBitmap(objVEResAssembly, "prileno.vVEResources.template.ico")
        m_imgProcessStarted = prileno.vVE.Controls.CommonUIFunctions.LoadIconBitmap(objVEResAssembly, "prileno.vVEResources.processstarted.ico")

        Me.Icon = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardIcon(prileno.vCCAPI.Resources.StandardImageTypes.Search)
        Me.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.SearchVMs2).Replace("&", String.Empty)
        Me.lblName.Text = MainResources.GetString("SearchText")

        Me.chkDescSearch.Text = MainResources.GetString("SearchInDescriptions")
        Me.chkNameSearch.Text = MainResources.GetString("SearchInNames")

        Me.chkShowTemplates.Text = MainResources.GetString("ScanTemplates")
        Me.chkShowVMs.Text = MainResources.GetString("ScanVMs")

        Me.btnCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel)
        Me.btnOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.OK)

        With Me.flxVMs
            ' Clearing and truncating to the fixed rows and columns lets the column setup below
            ' run again without duplicating columns.
            .Clear()
            .Cols.Count = .Cols.Fixed
            .Rows.Count = .Rows.Fixed

            'create styles
            If Not .Styles.Contains("EditableCol") Then
                .Styles.Add("EditableCol")
            End If

            If Not .Styles.Contains("LockedCol") Then
                .Styles.Add("LockedCol")
            End If

            If Not .Styles.Contains("ImageCol") Then
                With .Styles.Add("ImageCol")
                    .Display = C1.Win.C1FlexGrid.DisplayEnum.ImageOnly
                    .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.Scale
                End With
            End If

            ' Assumes the grid has at least one fixed column; it becomes the narrow, locked
            ' row-header column.
            With CType(.Cols(0), C1.Win.C1FlexGrid.Column)
                .Width = 27
                .AllowDragging = False
                .AllowEditing = False
                .AllowResizing = False
            End With

            ' Columns are appended in GridCols order and then addressed by the Name given to each
            ' one.
            Dim column As C1.Win.C1FlexGrid.Column
            column = .Cols.Add
            column.Style = .Styles("EditableCol")
            column.Width = 20
            column.AllowDragging = False
            column.AllowResizing = False
            column.DataType = GetType(Boolean)
            column.Visible = False
            column.Name = GridCols.SelectCol.ToString

            column = .Cols.Add()
            column.Style = .Styles("ImageCol")
            column.Width = 20
            column.AllowEditing = False
            column.AllowResizing = False
            column.AllowDragging = False
            column.Visible = True
            column.Name = GridCols.IconCol.ToString

            column = .Cols.Add()
            column.Visible = False
            column.Name = GridCols.Identifier.ToString

            column = .Cols.Add()
            column.Style = .Styles("LockedCol")
            column.Caption = MainResources.GetString("ColNameInEnvironment")
            column.AllowEditing = False
            column.Name = GridCols.Name.ToString

            column = .Cols.Add()
            column.Style = .Styles("LockedCol")
            column.Caption = MainResources.GetString("ColDescription")
            column.AllowEditing = False
            column.Name = GridCols.Description.ToString

            column = .Cols.Add()
            column.Style = .Styles("LockedCol")
            column.Visible = False
            ' The label resources carry a mnemonic ampersand and a trailing colon, for example
            ' "&Host:", which become "Host" as a column caption.
            column.Caption = MainResources.GetString("DatacenterLabel").Replace("&", String.Empty).Replace(":", String.Empty)
            column.AllowEditing = False
            column.Name = GridCols.Datacenter.ToString

            column = .Cols.Add()
            column.Style = .Styles("LockedCol")
            column.Caption = MainResources.GetString("ClusterComputeResourceLabel").Replace("&", String.Empty).Replace(":", String.Empty)
            column.AllowEditing = False
            column.Visible = False
            column.Name = GridCols.Cluster.ToString

            column = .Cols.Add()
            column.Style = .Styles("LockedCol")
            column.Caption = MainResources.GetString("HostLabel").Replace("&", String.Empty).Replace(":", String.Empty)
            column.AllowEditing = False
            column.Name = GridCols.Host.ToString

            'set general grid style
            prileno.vCCCommonLib.Helper.FlexGridHelper.SetFlexGridStyle(Me.flxVMs)
            .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row

            ' These colours are copied after SetFlexGridStyle so they take the values it has just
            ' applied. Editable cells look like normal cells and locked cells look like the fixed
            ' header.
            .Styles("EditableCol").BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal).BackColor
            .Styles("EditableCol").Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Normal).Border.Color
            .Styles("LockedCol").BackColor = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).BackColor
            .Styles("LockedCol").Border.Color = .Styles(C1.Win.C1FlexGrid.CellStyleEnum.Fixed).Border.Color

            .AutoSizeCols()

        End With

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from m_lstVMs on every call. It runs on every text change, on every
    ''' check-box change, on Enter and after loading.
    ''' </summary>
    Private Sub FindItems()
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.btnOK.Enabled = False
            With Me.flxVMs
                ' Redraw is switched off so rows are not repainted one at a time; the Finally
                ' block always turns it back on, even if the loop throws.
                .Redraw = False
                .Rows.Count = .Rows.Fixed

                Dim found As Boolean
                Dim objTemp, objEvacVM As VEStructureItem
                Dim objRange As C1.Win.C1FlexGrid.CellRange
                Dim objRow As C1.Win.C1FlexGrid.Row
                Dim m_objVM As VirtualMachine
                Dim blnEmpty As Boolean
                For Each m_objVM In m_lstVMs.Values
                    found = False
                    objTemp = Nothing
                    objEvacVM = Nothing

                    ' An empty search text matches every item in whichever of the name and
                    ' description fields are checked. If neither box is checked, nothing matches.
                    blnEmpty = String.IsNullOrEmpty(Me.txtSearchText.Text)

                    If Me.chkNameSearch.Checked Then
                        ' The match is a case-insensitive substring match through ToUpper. For
                        ' example, "web" matches "WebServer01".
                        If blnEmpty OrElse m_objVM.Name.ToUpper.Contains(Me.txtSearchText.Text.ToUpper) Then
                            found = True
                        End If
                    End If

                    If Me.chkDescSearch.Checked Then
                        If blnEmpty OrElse m_objVM.Description.ToUpper.Contains(Me.txtSearchText.Text.ToUpper) Then
                            found = True
                        End If
                    End If

                    ' The two type filters can only remove a match. For example, a template whose
                    ' name matches is dropped again when Show Templates is unchecked.
                    If Not Me.chkShowVMs.Checked AndAlso Not m_objVM.IsTemplate Then
                        found = False
                    End If

                    If Not Me.chkShowTemplates.Checked AndAlso m_objVM.IsTemplate Then
                        found = False
                    End If

                    If found Then
                        'add row to grid
                        objRow = .Rows.Add()
                        ' The hidden Identifier cell holds what Clone returns, not the dictionary
                        ' entry itself, and GetSelectedVM hands out that object.
                        .Item(objRow.Index, GridCols.Identifier.ToString) = CType(m_objVM.Clone, VirtualMachine)
                        .Item(objRow.Index, GridCols.Name.ToString) = m_objVM.Name
                        .Item(objRow.Index, GridCols.Description.ToString) = m_objVM.Description
                        .Item(objRow.Index, GridCols.Datacenter.ToString) = m_objVM.DatacenterName
                        .Item(objRow.Index, GridCols.Cluster.ToString) = m_objVM.ClusterName
                        .Item(objRow.Index, GridCols.Host.ToString) = m_objVM.VMHost.Name

                        objRange = .GetCellRange(objRow.Index, .Cols(GridCols.IconCol.ToString).Index)
                        ' Only template rows get an icon; ordinary machines leave the image cell
                        ' empty.
                        If m_objVM.IsTemplate Then
                            objRange.Image = m_imgTemplate
                        End If
                    End If
                Next

                ' With exactly one match, that row is selected and OK gets focus so Enter confirms
                ' it. With zero or several matches, no data row is selected and the user must
                ' choose.
                If .Rows.Count = .Rows.Fixed + 1 Then
                    .Row = .Rows.Count - 1
                    Me.btnOK.Focus()
                    Me.btnOK.Select()
                Else
                    .Row = .Rows.Fixed - 1
                End If
                .AutoSizeCols()
            End With
        Finally
            Me.Cursor = Cursors.Default
            Me.flxVMs.Redraw = True
        End Try
    End Sub

#Region "Public Methods"
    ''' <summary>
    ''' Stores the inputs, prepares the grid and starts the background load; the grid is filled from
    ''' the loaded list only when SearchDirectly is True.
    ''' </summary>
    Friend Sub LoadVMsAsync(ByVal Connector As VEConnector, _
               ByVal CurrentEnvironment As VirtualEnvironment, _
               ByVal DefaultText As String, _
               ByVal StringResources As Resources.ResourceManager, _
               ByVal SearchDirectly As Boolean)

        MainResources = StringResources
        m_clsVEConnector = Connector
        m_clsCurrent = CurrentEnvironment
        m_Directly = SearchDirectly

        Initialize()
        ' Makes sure FindItems has a non-null dictionary if the TextChanged event raised by the
        ' next assignment runs it before loading completes.
        If m_lstVMs Is Nothing Then
            m_lstVMs = New Dictionary(Of String, VirtualMachine)
        End If
        Me.txtSearchText.Text = DefaultText
        Me.btnOK.Enabled = False
        LoadVMsThread()
    End Sub

    Friend Sub LoadVMs(ByVal Connector As VEConnector, _
                    ByVal DefaultText As String, _
                    ByVal StringResources As Resources.ResourceManager, _
                    ByVal VMList As Dictionary(Of String, VirtualMachine))
        ' Overload for callers that do not ask for an immediate search.
        LoadVMs(Connector, DefaultText, StringResources, VMList, False)
    End Sub
    Friend Sub LoadVMs(ByVal Connector As VEConnector, _
                    ByVal DefaultText As String, _
                    ByVal StringResources As Resources.ResourceManager, _
                    ByVal VMList As Dictionary(Of String, VirtualMachine), _
                    ByVal SearchDirectly As Boolean)

        ' A null default becomes empty so the text box is never given Nothing.
        If String.IsNullOrEmpty(DefaultText) Then
            DefaultText = String.Empty
        End If
        MainResources = StringResources
        m_clsVEConnector = Connector

        Initialize()

        m_lstVMs = VMList

        ' Assigning a different text raises TextChanged, which already runs FindItems through
        ' PerformSearch. SearchDirectly also covers the case where the text does not change.
        Me.txtSearchText.Text = DefaultText
        Me.txtSearchText.SelectAll()
        Me.btnOK.Enabled = False

        If SearchDirectly Then
            FindItems()
        End If
    End Sub

    Private Sub LoadVMsThread()

        ' The worker is created once and reused; WithEvents keeps its DoWork and
        ' RunWorkerCompleted handlers attached.
        If m_bglLoadVMs Is Nothing Then
            m_bglLoadVMs = New System.ComponentModel.BackgroundWorker
        End If

        With m_bglLoadVMs
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True

            ' The IsBusy check stops a second load from starting while one is still running.
            If Not m_bglLoadVMs.IsBusy Then
                ' The UI culture is passed as the argument because the worker thread does not
                ' inherit it; DoWork applies it so localized text on that thread matches the
                ' dialog.
                .RunWorkerAsync(System.Threading.Thread.CurrentThread.CurrentUICulture)
                ' The progress form is opened only after the worker has been started;
                ' RunWorkerCompleted closes it.
                VEHelperClass.StartProgressFormModal(Me.ParentForm)
            End If
        End With
    End Sub

#End Region

#Region "Event Handlers"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtSearchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchText.KeyDown
        ' Enter without Alt or Ctrl runs the search again for the current text.
        If Not e.Alt AndAlso Not e.Control AndAlso e.KeyCode = Keys.Enter Then
            FindItems()
        End If
    End Sub

    Private Sub PerformSearch(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchText.TextChanged, chkDescSearch.CheckStateChanged, chkNameSearch.CheckStateChanged, chkShowTemplates.CheckStateChanged, chkShowVMs.CheckStateChanged
        FindItems()
    End Sub

    ''' <summary>
    ''' Keeps at most one data row checked in SelectCol by clearing every other data row. OK is
    ''' enabled only while the edited cell is checked.
    ''' </summary>
    Private Sub flxVMs_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxVMs.AfterEdit
        Dim objRow As C1.Win.C1FlexGrid.Row
        For Each objRow In flxVMs.Rows
            If objRow.Index >= flxVMs.Rows.Fixed AndAlso _
                objRow.Index <> e.Row Then
                flxVMs(objRow.Index, GridCols.SelectCol.ToString) = False
            End If
        Next
        Me.btnOK.Enabled = (Me.flxVMs.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Checked)
    End Sub

    Private Sub flxVMs_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flxVMs.AfterSelChange
        ' OK is enabled only when the new selection starts on a data row, so a selection that
        ' begins in the header leaves it disabled.
        Me.btnOK.Enabled = (e.NewRange.TopRow >= flxVMs.Rows.Fixed)
    End Sub

    Private Sub flxVMs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxVMs.DoubleClick
        ' Double-clicks on header rows are ignored. On a data row, that row is selected first so
        ' GetSelectedVM returns it when OK closes the dialog.
        If Me.flxVMs.MouseRow < Me.flxVMs.Rows.Fixed Then
            Exit Sub
        End If
        Me.flxVMs.Row = Me.flxVMs.MouseRow
        Me.btnOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. FillCurrentEnvironmentClass is also raised here, so its handlers
    ''' run off the UI thread.
    ''' </summary>
    Private Sub m_bglLoadVMs_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bglLoadVMs.DoWork
        Try
            System.Threading.Thread.CurrentThread.CurrentUICulture = CType(e.Argument, System.Globalization.CultureInfo)

            If m_lstVMs Is Nothing Then
                m_lstVMs = New Dictionary(Of String, VirtualMachine)
            End If
            ' The list is emptied first. If ConnectEnvironment returns False, it stays empty, and
            ' RunWorkerCompleted reports that no machines were found.
            m_lstVMs.Clear()


            ' An empty user name means the environment has no credentials yet, so handlers get a
            ' chance to fill or replace m_clsCurrent first.
            If m_clsCurrent.Username.Length = 0 Then

                RaiseEvent FillCurrentEnvironmentClass(m_clsCurrent)
            End If

            'connect environment
            If Not m_clsVEConnector.ConnectEnvironment(m_clsCurrent) Then
                Exit Sub
            End If
            m_lstVMs = m_clsVEConnector.GetVirtualMachinesAndTemplates()

        Catch ex As Exception
            ' The exception is rethrown so the BackgroundWorker records it in e.Error, which
            ' RunWorkerCompleted then shows.
            Throw
        End Try
    End Sub

    Private Sub m_bglLoadVMs_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bglLoadVMs.RunWorkerCompleted
        ' The progress form is closed before any message box so the message is not hidden behind
        ' it.
        VEHelperClass.StopProgressForm()

        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        ElseIf m_lstVMs Is Nothing OrElse m_lstVMs.Count = 0 Then
            MessageBox.Show(MainResources.GetString("MessageNoVMsOrTemplatesFound4Assignment"), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Information))
        Else
            ' Without SearchDirectly the grid is left as it was until the user changes the text or
            ' a check box, which runs FindItems.
            If m_Directly Then
                FindItems()
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
