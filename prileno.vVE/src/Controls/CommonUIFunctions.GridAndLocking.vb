' Builds and manages a C1FlexGrid that lists virtual machines: it lays out a fixed set of named
' columns, runs the BackgroundWorker that loads the rows, sets which toolbar and context-menu
' items are enabled, and places rows for folder paths and VM templates. InitializeGrid must run
' first, because it stores the grid in FlexVMs, and the other methods read that field and look up
' its columns by GridCols name. LoadVMs and KillThreads share m_bgwLoader and swap it with
' Interlocked.CompareExchange, so the field is only set or cleared while it still holds the
' expected instance.
Imports prileno.vSIT.vCenter
Imports prileno.vCCAPI.vCloud
Imports C1.Win.C1FlexGrid
Imports prileno.vCCCommonLib.Helper
Imports System.Windows.Forms
Imports prileno.WinCommonLib.Controls
Imports prileno.vDeployCommonLib
Imports prileno.vVEDataAccessSQLServer.vSITToVEDataWorker
Imports prileno.vCCCommonLib
Imports prileno.vVEDataAccessSQLServer
Imports System.Management.Automation
Imports prileno.vVELogic

Namespace Controls
    Partial Friend Class CommonUIFunctions
        Implements IDisposable

        ''' <summary>
        ''' Raised by LoadVMs after the worker's handlers are attached and just before
        ''' RunWorkerAsync, so subscribers run while the worker is not yet started.
        ''' </summary>
        Public Event AddEnvironmentHandler As AddEnvironmentHandlerEventHandler

        ''' <summary>
        ''' Rebuilds the grid from scratch: it keeps only the fixed rows and columns, adds any
        ''' missing named styles, then appends the columns in a fixed order. That order is optional
        ''' GroupTree, SelectCol, PowerStatus, Name, ObjectName, EnvironmentName, HostName, the
        ''' resource and storage columns, Description and ID. Later code finds columns by name, not
        ''' by position, so the order matters only for display. There is no Catch, so exceptions
        ''' reach the caller, while Finally still turns redraw back on.
        ''' </summary>
        Friend Sub InitializeGrid(FlexToInitialize As C1.Win.C1FlexGrid.C1FlexGrid, ShowEnvironmentCol As Boolean, WithFolders As Boolean)
            Dim lstobjColumn As Column
            Dim colstyle As CellStyle
            Dim objColumn As Column
            Dim EnumCol As String
            Try
                ' m_First and m_lstHiddenCols are reset on every call, so calling this again on
                ' the same or another grid starts with an empty hidden-column list.
                m_First = True
                If m_lstHiddenCols Is Nothing Then
                    m_lstHiddenCols = New List(Of GridCols)
                Else
                    m_lstHiddenCols.Clear()
                End If
                FlexVMs = FlexToInitialize
                With FlexVMs
                    ' Redraw stays off while columns are rebuilt, which avoids a repaint for each
                    ' added column; the Finally block restores it.
                    .Redraw = False
                    ' Setting the counts equal to the fixed counts removes all data rows and
                    ' columns but keeps the header row and column.
                    .Rows.Count = .Rows.Fixed
                    .Cols.Count = .Cols.Fixed
                    .Tree.Style = TreeStyleFlags.CompleteLeaf
                    ' Each style is added only when the grid does not have it yet, so a grid that
                    ' is initialized again keeps its existing style objects.
                    If Not (.Styles.Contains(GridStyles.LockedCol.ToString)) Then
                        colstyle = .Styles.Add(GridStyles.LockedCol.ToString)
                        With colstyle
                            .ImageAlign = ImageAlignEnum.CenterCenter
                        End With
                    End If
                    If Not (.Styles.Contains(GridStyles.EditableCol.ToString)) Then
                        colstyle = .Styles.Add(GridStyles.EditableCol.ToString)
                    End If
                    If Not (.Styles.Contains(GridStyles.SelectCol.ToString)) Then
                        colstyle = .Styles.Add(GridStyles.SelectCol.ToString)
                        With colstyle
                            .ImageAlign = ImageAlignEnum.CenterCenter
                        End With
                    End If
                    If Not (.Styles.Contains(GridStyles.StatusCol.ToString)) Then
                        colstyle = .Styles.Add(GridStyles.StatusCol.ToString)
                        With colstyle
                            .Display = DisplayEnum.TextOnly
                            .ImageAlign = ImageAlignEnum.Scale
                        End With
                    End If

                    ' The tree column exists only in folder mode; SetFolderPath checks for it and
                    ' does nothing when it is absent.
                    If WithFolders Then			'first col  for tree
                        lstobjColumn = .Cols.Add
                        With lstobjColumn
                            .AllowDragging = False
                            .AllowEditing = False
                            .AllowResizing = False
                            .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                            .Name = GridCols.GroupTree.ToString
                        End With
                    End If
                    objColumn = .Cols.Add
                    With objColumn
                        .Width = 20
                        .AllowDragging = False
                        .AllowEditing = False
                        .AllowResizing = False
                        .Style = FlexVMs.Styles(GridStyles.SelectCol.ToString)
                        .Name = GridCols.SelectCol.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .Width = 20
                        .AllowDragging = False
                        .AllowEditing = False
                        .AllowResizing = False
                        .Style = FlexVMs.Styles(GridStyles.StatusCol.ToString)
                        .Name = GridCols.PowerStatus.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        ' The Name column is shown only on the infrastructure page; ObjectName is
                        ' the column shown on other pages.
                        .Visible = Me.IsInfrastructurePage
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.Name.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.ObjectName.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        ' A hidden environment column is also recorded in m_lstHiddenCols, so code
                        ' reading that list can tell it was hidden on purpose.
                        If ShowEnvironmentCol Then
                            .Visible = True
                        Else
                            .Visible = False
                            m_lstHiddenCols.Add(GridCols.EnvironmentName)
                        End If
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.EnvironmentName.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        ' HostName is always added to m_lstHiddenCols. Its Visible flag is not set
                        ' here, unlike the columns that follow.
                        m_lstHiddenCols.Add(GridCols.HostName)
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.HostName.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.vCPU.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.UsedCPUMhz.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.Memory.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.GuestMemory.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.ToolsStatus.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.OSSystem.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.ProvisionedStorage.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.NotSharedStorage.ToString
                    End With
                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.UsedStorage.ToString
                    End With

                    objColumn = .Cols.Add
                    With objColumn
                        .AllowEditing = False
                        .Visible = False
                        .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                        .Name = GridCols.Description.ToString
                    End With

                    ' ID gets no style; it holds the row's key and stays hidden.
                    objColumn = .Cols.Add
                    With objColumn
                        .Visible = False
                        .Name = GridCols.ID.ToString
                    End With
                    ' Captions come from MainResources, keyed by the column name. ID, SelectCol
                    ' and PowerStatus keep no caption. ObjectName uses the "ColNameInEnvironment"
                    ' key instead of its own name.
                    For Each lstobjColumn In .Cols
                        EnumCol = lstobjColumn.Name
                        If EnumCol <> GridCols.Fixed.ToString Then
                            If EnumCol = GridCols.ID.ToString Then
                                Continue For
                            End If
                            If EnumCol = GridCols.SelectCol.ToString Then
                                Continue For
                            End If
                            If EnumCol = GridCols.PowerStatus.ToString Then
                                Continue For
                            End If
                            If EnumCol = GridCols.ObjectName.ToString Then
                                lstobjColumn.Caption = MainResources.GetString("ColNameInEnvironment")
                            Else
                                lstobjColumn.Caption = MainResources.GetString(lstobjColumn.Name)
                            End If
                        End If
                    Next
                    ' Columns for properties the environment does not support are hidden by name.
                    ' This runs after the column setup above, so it overrides any Visible value
                    ' set there.
                    For Each EnumCol In VMEnvironment.NotSupportedVEProperties
                        .Cols(EnumCol.ToString()).Visible = False
                    Next
                    If WithFolders Then
                        ' Node merging, together with merging on the GroupTree column, lets tree
                        ' rows span the indent column for folder structures.
                        .AllowMerging = AllowMergingEnum.Nodes
                        .Cols(GridCols.GroupTree.ToString).AllowMerging = True
                        'Column für Einzug Ordnerstrukturen
                    End If

                    ' The shared style is applied first; LockedCol is then given the fixed cells'
                    ' back and border colors, which makes read-only columns look like headers.
                    FlexGridHelper.SetFlexGridStyle(FlexToInitialize)
                    .Styles(GridStyles.LockedCol.ToString).BackColor = .Styles(CellStyleEnum.Fixed).BackColor
                    .Styles(GridStyles.LockedCol.ToString).Border.Color = .Styles(CellStyleEnum.Fixed).Border.Color

                    ' When no saved column layout is applied for m_intPageID, widths are
                    ' auto-sized. SelectCol is then set back to 20, because auto-sizing an
                    ' uncaptioned checkbox column would change its width.
                    If Not FlexGridHelper.CustomizeFlexGridWithProperties(FlexVMs, m_intPageID) Then
                        .AutoSizeCols()
                        .Cols(GridCols.SelectCol.ToString).Width = 20
                    End If
                End With
                ExpertModusChanged()
            Finally
                FlexToInitialize.Redraw = True
            End Try
        End Sub

        ''' <summary>
        ''' Only a busy worker is torn down: it is cancelled, its four handlers are detached so no
        ''' late event reaches this object, and it is disposed. The field is cleared only if it
        ''' still points to that worker. An idle worker is left as it is. Any exception is ignored.
        ''' </summary>
        Friend Sub KillThreads()
            Try
                Dim objLoader As System.ComponentModel.BackgroundWorker = m_bgwLoader
                If objLoader IsNot Nothing Then
                    If objLoader.IsBusy Then
                        objLoader.CancelAsync()
                        RemoveHandler objLoader.Disposed, AddressOf m_bgwLoader_Disposed
                        RemoveHandler objLoader.DoWork, AddressOf m_bgwLoader_DoWork
                        RemoveHandler objLoader.ProgressChanged, AddressOf m_bgwLoader_ProgressChanged
                        RemoveHandler objLoader.RunWorkerCompleted, AddressOf m_bgwLoader_RunWorkerCompleted
                        objLoader.Dispose()
                        Threading.Interlocked.CompareExchange(Of System.ComponentModel.BackgroundWorker)(Me.m_bgwLoader, Nothing, objLoader)
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Starts loading, or asks for a reload. A missing worker is created and published with
        ''' CompareExchange; if another caller published one first, the new one is disposed and the
        ''' existing one is used.
        ''' </summary>
        Friend Sub LoadVMs()
            Dim objLoader As System.ComponentModel.BackgroundWorker = m_bgwLoader
            If objLoader Is Nothing Then
                objLoader = New System.ComponentModel.BackgroundWorker()
                objLoader.WorkerReportsProgress = True
                objLoader.WorkerSupportsCancellation = True
                Dim objExisting As System.ComponentModel.BackgroundWorker = Threading.Interlocked.CompareExchange(Of System.ComponentModel.BackgroundWorker)(Me.m_bgwLoader, objLoader, Nothing)
                If objExisting IsNot Nothing Then
                    objLoader.Dispose()
                    objLoader = objExisting
                End If
            End If
            ' A busy worker is not started again. Instead a flag records the request:
            ' m_bRestartCanceledWorker if a cancel is pending, otherwise m_bRestartWorker. Nothing
            ' in this method acts on those flags.
            If objLoader.IsBusy Then
                If objLoader.CancellationPending Then
                    m_bRestartCanceledWorker = True
                Else
                    m_bRestartWorker = True
                End If
            Else
                With objLoader
                    AddHandler .Disposed, AddressOf m_bgwLoader_Disposed
                    AddHandler .DoWork, AddressOf m_bgwLoader_DoWork
                    AddHandler .ProgressChanged, AddressOf m_bgwLoader_ProgressChanged
                    AddHandler .RunWorkerCompleted, AddressOf m_bgwLoader_RunWorkerCompleted
                    RaiseEvent AddEnvironmentHandler()
                    ' The caller's UI culture is passed as the worker argument, so the DoWork
                    ' handler can read it on the background thread.
                    .RunWorkerAsync(Threading.Thread.CurrentThread.CurrentUICulture)
                End With
            End If
        End Sub

#Region "Locking"
        ''' <summary>
        ''' Disables every item in both the toolbar and the context menu. Any exception, for example
        ''' from a missing strip, is ignored.
        ''' </summary>
        Private Sub LockButtons()
            'not public
            Try
                CHelpTools.DisableAllToolstripItems(m_objToolbar.Items)
                CHelpTools.DisableAllToolstripItems(m_objContextMenu.Items)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Enables the items that are always available, such as Refresh, the View drop-down and all
        ''' its entries, and Find and Protokoll when present. Create VM and Import Structure are
        ''' given the value of UIIsLocked. The items tsbRefresh, tddView, tsbSelectAll and
        ''' tsbSelectNone, and the context items they mirror, are read without a ContainsKey check,
        ''' so they must exist.
        ''' </summary>
        Friend Sub LockUI()
            m_objToolbar.Items.Item("tsbRefresh").Enabled = True

            ' Only the toolbar is checked for the key; the context menu must then also contain the
            ' matching tsm item.
            If m_objToolbar.Items.ContainsKey("tsbFind") Then
                m_objToolbar.Items.Item("tsbFind").Enabled = True
                m_objContextMenu.Items.Item("tsmFind").Enabled = True
            End If

            m_objToolbar.Items.Item("tddView").Enabled = True

            For Each objItem As ToolStripItem In CType(m_objToolbar.Items("tddView"), ToolStripDropDownItem).DropDownItems
                objItem.Enabled = True
            Next

            If m_objToolbar.Items.ContainsKey("tsbProtokoll") Then
                m_objToolbar.Items.Item("tsbProtokoll").Enabled = True
                m_objContextMenu.Items.Item("tsmProtokoll").Enabled = True
            End If

            If m_objToolbar.Items.ContainsKey("tsbCreateVM") Then
                m_objToolbar.Items.Item("tsbCreateVM").Enabled = UIIsLocked
                m_objContextMenu.Items.Item("tsmCreateVM").Enabled = UIIsLocked
            End If
            ' Makes the select column editable and gives it the normal cell colors, so its
            ' checkboxes look and act as active.
            With FlexVMs
                .Styles.Item(GridStyles.SelectCol.ToString).BackColor = .Styles.Item(CellStyleEnum.Normal).BackColor
                .Styles(GridStyles.EditableCol.ToString).Border.Color = .Styles.Item(CellStyleEnum.Normal).Border.Color
                .Cols.Item(GridCols.SelectCol.ToString).AllowEditing = True
            End With

            If m_objToolbar.Items.ContainsKey("tsbImportStructure") Then
                m_objToolbar.Items.Item("tsbImportStructure").Enabled = UIIsLocked
            End If
            ' Select All and Select None are enabled only when there is at least one data row. For
            ' example, with one fixed row and Rows.Count equal to 1, both are disabled. The
            ' context-menu items then copy the toolbar states.
            m_objToolbar.Items.Item("tsbSelectAll").Enabled = (FlexVMs.Rows.Count > FlexVMs.Rows.Fixed)
            m_objToolbar.Items.Item("tsbSelectNone").Enabled = m_objToolbar.Items.Item("tsbSelectAll").Enabled
            m_objContextMenu.Items.Item("tsmSelectAll").Enabled = m_objToolbar.Items.Item("tsbSelectAll").Enabled
            m_objContextMenu.Items.Item("tsmSelectNone").Enabled = m_objToolbar.Items.Item("tsbSelectNone").Enabled
            m_objContextMenu.Items.Item("tsmRefresh").Enabled = m_objToolbar.Items.Item("tsbRefresh").Enabled
        End Sub
#End Region

#Region "VEItems"
        ''' <summary>
        ''' Writes each folder level of a backslash-separated path into its own hidden column named
        ''' Parent1, Parent2, and so on. Empty or whitespace-only segments are skipped and do not
        ''' use up a level. For "DC\Lab\\VMs" the segments are DC, Lab, an empty one, and VMs, so DC
        ''' goes to Parent1, Lab to Parent2 and VMs to Parent3. m_intParentCols keeps the deepest
        ''' level written so far.
        ''' </summary>
        Private Sub SetFolderPath(RowIndex As Integer, FolderPath As String)
            Dim strFolders As String(), strFolder As String, objColumn As String
            Dim intLevel As Integer, objCellObj As Object

            strFolders = FolderPath.Split("\"c)
            intLevel = 1

            With FlexVMs 'Vor Resize prüfen ob vorhaden
                If Not .Cols.Contains(GridCols.GroupTree.ToString) Then Exit Sub
                For Each strFolder In strFolders
                    If strFolder.Trim.Length > 0 Then
                        objColumn = GridCols.Parent.ToString & intLevel.ToString

                        ' A missing level column is inserted at SelectCol's current index, just
                        ' before SelectCol. Because SelectCol moves right each time, Parent1,
                        ' Parent2 and so on end up in ascending order between the tree column and
                        ' SelectCol.
                        If Not (.Cols.Contains(objColumn)) Then
                            Dim objVMCol As Column = .Cols.Insert(.Cols(GridCols.SelectCol.ToString).Index)
                            With objVMCol
                                .Visible = False
                                .AllowDragging = False
                                .AllowEditing = False
                                .AllowResizing = False
                                .Style = FlexVMs.Styles(GridStyles.LockedCol.ToString)
                                .Name = objColumn
                            End With
                        End If
                        .Item(RowIndex, objColumn) = strFolder


                        objCellObj = .Item(RowIndex, objColumn)

                        If m_intParentCols < intLevel Then
                            m_intParentCols = intLevel
                        End If
                        intLevel = intLevel + 1
                    End If
                Next
            End With
        End Sub

        ''' <summary>
        ''' Puts a template row next to the other rows of the same host. It finds the first row
        ''' whose HostName matches, then walks down to the first row whose host differs or is empty,
        ''' and inserts the new row there. For example, with one fixed row, rows 1 to 3 on host A
        ''' and row 4 on host B, the walk stops at 4, so the row is inserted at 4. If no row
        ''' matches, or the run of matching rows reaches the end, the row is appended instead.
        ''' </summary>
        Public Sub InsertVMTemplate(VMTemplate As VirtualMachine)
            Dim intNewRow As Integer
            Dim strHostName As String
            Dim intHostCol As Integer
            strHostName = VMTemplate.VMHost.Name
            intHostCol = FlexVMs.Cols(GridCols.HostName.ToString).Index
            intNewRow = FlexVMs.FindRow(strHostName, FlexVMs.Rows.Fixed, intHostCol, False)
            ' A negative FindRow result means no row has this host, so the template starts a new
            ' group at the end.
            If intNewRow < FlexVMs.Rows.Fixed Then
                intNewRow = FlexVMs.Rows.Add.Index
            Else
                For intRow As Integer = intNewRow To FlexVMs.Rows.Count - 1
                    ' intNewRow is moved one past each matching row, so if the loop ends without a
                    ' break it equals Rows.Count, and the append branch below handles that case.
                    intNewRow = intRow + 1
                    If FlexVMs.Item(intRow, GridCols.HostName.ToString) Is Nothing OrElse String.Compare(VMTemplate.VMHost.Name, FlexVMs.Item(intRow, GridCols.HostName.ToString).ToString, True) <> 0 Then
                        intNewRow = intRow
                        Exit For
                    End If
                Next
                If intNewRow >= FlexVMs.Rows.Count Then
                    intNewRow = FlexVMs.Rows.Add.Index
                Else
                    FlexVMs.Rows.Insert(intNewRow)
                End If
            End If
            ' The template is stored in VEItems under its Identifier before SetPropertiesInRow
            ' fills in the row's cells.
            VEItems.Add(VMTemplate.Identifier, VMTemplate)
            SetPropertiesInRow(intNewRow, VMTemplate)

        End Sub

#End Region

    End Class

End Namespace
