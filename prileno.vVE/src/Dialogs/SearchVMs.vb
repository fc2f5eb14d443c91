'Imports
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources
Imports prileno.vCCCommonLib.Helper
Imports prileno.vVECommonLib
Imports System.Globalization


Namespace Dialogs
''' <summary>
''' Dialog that lists virtual machines and templates in a grid, filtered by search text and type
''' checkboxes. Callers fill it through LoadVMs, which takes a ready dictionary, or through
''' LoadVMsAsync, which fetches the list on a background worker.
''' </summary>
Friend Class SearchVMs
    'Enums/Structures/Etc
#Region "Enums, Structures, etc."
    ''' <summary>
    ''' Column layout of the grid after the fixed column. Initialize names each added column with a
    ''' member's ToString, and every cell access elsewhere goes through these names, so a renamed
    ''' member must stay consistent in both places.
    ''' </summary>
    Private Enum GridCols As Byte
        Fixed = 0
        SelectCol = 1
        IconCol
        Identifier
        Name
        Description
        Datacenter
        Cluster
        Host
        VMFolder
    End Enum
#End Region

    'Public Delegates and Events
#Region "Public Delegates and Events"
    ''' <summary>
    ''' Raised on the worker thread before connecting, when the environment's user name is empty.
    ''' Because the field m_clsCurrent is passed ByRef, a handler may fill it in or replace it, and
    ''' the replacement is what ConnectEnvironment then receives.
    ''' </summary>
    Friend Delegate Sub FillCurrentEnvironmentClassEventHandler(ByRef VE2Fill As VirtualEnvironment)
    Friend Event FillCurrentEnvironmentClass As FillCurrentEnvironmentClassEventHandler
#End Region

    'Private Class attributes
#Region "Private Class Attributes"
    Private m_clsVEConnector As VEConnector
    ''' <summary>
    ''' Source for every search: FindItems filters its values each time. LoadVMs assigns the
    ''' caller's dictionary reference, while the background worker clears it and then replaces it
    ''' with the connector's result.
    ''' </summary>
    Private m_lstVMs As Generic.Dictionary(Of String, VirtualMachine)
    Private m_imgTemplate As Image
    Private m_imgProcessStarted As Image
    Private m_resMain As System.Resources.ResourceManager

    'this group is needed if the search is ran directly in the task configuration
    Private m_Directly As Boolean
    Private m_clsCurrent As VirtualEnvironment
    'this must be dimensioned WithEvents due to multhreading
    Private WithEvents m_bglLoadVMs As ComponentModel.BackgroundWorker
#End Region

    'Public Properties
#Region "Public Properties"
    ''' <summary>
    ''' Returns the object stored in the hidden Identifier cell of the current row. It returns
    ''' Nothing when the cursor sits on the header row, which is where FindItems parks it unless
    ''' exactly one row matched.
    ''' </summary>
    Friend ReadOnly Property GetSelectedVM() As VirtualMachine
        Get
            Dim clsReturn As VirtualMachine = Nothing
            'find select VM
            If flxVMs.Row >= flxVMs.Rows.Fixed Then
                clsReturn = CType(flxVMs.Item(flxVMs.Row, GridCols.Identifier.ToString), VirtualMachine)
            End If
            Return clsReturn
        End Get
    End Property
#End Region

    'Private Properties
#Region "Pivate Properties"
    ''' <summary>
    ''' Loads the default string resources from the vVEResources assembly on first read. Both Load
    ''' methods overwrite the field with the caller's manager; if they pass Nothing, the next read
    ''' loads the default again.
    ''' </summary>
    Private Property MainResources() As System.Resources.ResourceManager
        Get
            If m_resMain Is Nothing Then
                m_resMain = New System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal Value As System.Resources.ResourceManager)
            m_resMain = Value
        End Set
    End Property
#End Region

    'Private Functions and Methods
#Region "Private Functions and Methods"
    ''' <summary>
    ''' Loads the template and process icons only while the fields are Nothing, so repeated calls
    ''' reuse them. It then sets localized captions and rebuilds the grid columns, and it must run
    ''' before FindItems, which addresses columns by GridCols names.
    ''' </summary>
    Private Sub Initialize()
        Dim asmVEResource As System.Reflection.Assembly
        asmVEResource = System.Reflection.Assembly.Load("vVEResources")
        If m_imgTemplate Is Nothing Then
            m_imgTemplate = prileno.vVE.Controls.CommonUIFunctions.LoadIconBitmap(asmVEResource, "prileno.vVEResources.template.ico")
        End If
        If m_imgProcessStarted Is Nothing Then
            m_imgProcessStarted = prileno.vVE.Controls.CommonUIFunctions.LoadIconBitmap(asmVEResource, "prileno.vVEResources.processstarted.ico")
        End If

        With Me
            .Icon = prileno.vCCAPI.Resources.ResourcesAccessor.StandardImages.GetStandardIcon(prileno.vCCAPI.Resources.StandardImageTypes.SearchResuts)
            ' Strips the mnemonic marker so the title shows plain text.
            .Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.PrgExtend_FindObjects).Replace("&", String.Empty)
            .lblName.Text = MainResources.GetString("SearchText")
            .chkDescSearch.Text = MainResources.GetString("SearchInDescriptions")
            .chkNameSearch.Text = MainResources.GetString("SearchInNames")
            .chkShowTemplates.Text = MainResources.GetString("ScanTemplates")
            .chkShowVMs.Text = MainResources.GetString("ScanVMs")

            .btnCancel.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)
            .btnOK.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK)

            With .flxVMs
                Dim oColumn As C1.Win.C1FlexGrid.Column
                Dim oStyle As C1.Win.C1FlexGrid.CellStyle
                ' Cutting columns and rows back to the fixed count keeps repeated Initialize calls
                ' from appending duplicate columns.
                .Clear()
                'reset rows, so there are no remaining entries
                .Cols.Count = .Cols.Fixed
                .Rows.Count = .Rows.Fixed

                'define styles
                If Not .Styles.Contains("EditableCol") Then oStyle = .Styles.Add("EditableCol")
                If Not .Styles.Contains("LockedCol") Then oStyle = .Styles.Add("LockedCol")
                If Not .Styles.Contains("ImageCol") Then
                    oStyle = .Styles.Add("ImageCol")
                    With oStyle
                        .Display = C1.Win.C1FlexGrid.DisplayEnum.Picture
                        .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
                    End With
                End If

                'define columns
                'fixed column
                With .Cols.Item(0)
                    .Width = 27
                    .AllowDragging = False
                    .AllowEditing = False
                    .AllowResizing = False
                End With

                'select VM-column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("EditableCol")
                    .Width = 20
                    .AllowDragging = False
                    .AllowResizing = False
                    .DataType = GetType(Boolean)
                    .Visible = False
                    .Name = GridCols.SelectCol.ToString
                End With

                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("ImageCol")
                    .Width = 20
                    .AllowEditing = False
                    .AllowResizing = False
                    .AllowDragging = False
                    .Visible = True
                    .Name = GridCols.IconCol.ToString
                End With

                'object identifier
                oColumn = .Cols.Add
                With oColumn
                    .Visible = False
                    .Name = GridCols.Identifier.ToString
                End With

                'vm-name column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("LockedCol")
                    .Caption = MainResources.GetString("ColNameInEnvironment")
                    .AllowEditing = False
                    .Name = GridCols.Name.ToString
                End With

                'vm-description column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("LockedCol")
                    .Caption = MainResources.GetString("ColDescription")
                    .AllowEditing = False
                    .Name = GridCols.Description.ToString
                End With

                'datacenter column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("LockedCol")
                    .Visible = False
                    ' Label resources carry a mnemonic and a trailing colon, which are removed for
                    ' the caption; for example "&Datacenter:" becomes "Datacenter".
                    .Caption = MainResources.GetString("DatacenterLabel").Replace("&", String.Empty).Replace(":", String.Empty)
                    .AllowEditing = False
                    .Name = GridCols.Datacenter.ToString
                End With

                'cluster column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("LockedCol")
                    .Caption = MainResources.GetString("ClusterComputeResourceLabel").Replace("&", String.Empty).Replace(":", String.Empty)
                    .AllowEditing = False
                    .Visible = False
                    .Name = GridCols.Cluster.ToString
                End With

                'host column
                oColumn = .Cols.Add
                With oColumn
                    .Style = .Grid.Styles.Item("LockedCol")
                    .Caption = MainResources.GetString("HostLabel").Replace("&", String.Empty).Replace(":", String.Empty)
                    .AllowEditing = False
                    .Name = GridCols.Host.ToString
                End With

                ' Shared styling is applied first. The custom styles then copy the Normal and
                ' Alternate colours, so editable columns match normal cells and locked columns
                ' match alternate cells.
                FlexGridHelper.SetFlexGridStyle(Me.flxVMs)
                .SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
                .Styles.Item("EditableCol").BackColor = .Styles.Normal.BackColor
                .Styles.Item("EditableCol").Border.Color = .Styles.Normal.Border.Color
                .Styles.Item("LockedCol").BackColor = .Styles.Alternate.BackColor
                .Styles.Item("LockedCol").Border.Color = .Styles.Alternate.Border.Color
                .AutoSizeCols()
            End With
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the result rows from m_lstVMs. Drawing is off while rows are added. A row is added
    ''' when the text matches in a checked field and the item's kind, VM or template, is enabled.
    ''' Afterwards the grid is sorted by name and the columns are resized.
    ''' </summary>
    Private Sub FindItems()
        With Me
            Try
                'show wait cursor
                .Cursor = Cursors.WaitCursor
                Me.btnOK.Enabled = False

                With .flxVMs
                    Dim oRow As C1.Win.C1FlexGrid.Row
                    Dim oVM As VirtualMachine
                    Dim oImageCell As C1.Win.C1FlexGrid.CellRange
                    Dim bResult As Boolean
                    Dim bSkip As Boolean
                    Dim itemResult As VEStructureItem = Nothing
                    Dim clsFolderResult As VEStructureItem = Nothing

                    .Redraw = False
                    'clear grid content
                    .Rows.Count = .Rows.Fixed
                    If Not m_lstVMs Is Nothing AndAlso Not m_lstVMs.Values Is Nothing Then

                        For Each oVM In m_lstVMs.Values
                            'search
                            bResult = False
                            clsFolderResult = Nothing
                            itemResult = Nothing

                            ' Empty search text counts as a match, but only through a checked
                            ' field. With both name and description unchecked, nothing is listed
                            ' whatever the text.
                            bSkip = String.IsNullOrEmpty(txtSearchText.Text)
                            ' Case-insensitive substring test by upper-casing both sides; for
                            ' example, "web" matches "PROD-WEB01".
                            If chkNameSearch.Checked Then
                                If bSkip OrElse oVM.Name.ToUpper.Contains(txtSearchText.Text.ToUpper) Then bResult = True
                            End If
                            If chkDescSearch.Checked Then
                                If bSkip OrElse oVM.Description.ToUpper.Contains(txtSearchText.Text.ToUpper) Then bResult = True
                            End If
                            ' The type filters run last and override a text match, so an unchecked
                            ' kind is never listed.
                            If Not chkShowVMs.Checked AndAlso Not oVM.IsTemplate Then bResult = False
                            If Not chkShowTemplates.Checked AndAlso oVM.IsTemplate Then bResult = False
                            If bResult Then
                                oRow = .Rows.Add
                                ' Stores the object returned by Clone, which is what GetSelectedVM
                                ' later hands to the caller.
                                .Item(oRow.Index, GridCols.Identifier.ToString) = CType(oVM.Clone, VirtualMachine)
                                .Item(oRow.Index, GridCols.Name.ToString) = oVM.Name
                                .Item(oRow.Index, GridCols.Description.ToString) = oVM.Description
                                .Item(oRow.Index, GridCols.Datacenter.ToString) = oVM.DatacenterName
                                .Item(oRow.Index, GridCols.Cluster.ToString) = oVM.ClusterName
                                .Item(oRow.Index, GridCols.Host.ToString) = oVM.VMHost.Name
                                ' Only templates get an image; the icon cell of an ordinary VM
                                ' stays empty.
                                oImageCell = .GetCellRange(oRow.Index, .Cols.Item(GridCols.IconCol.ToString).Index)
                                If oVM.IsTemplate Then
                                    oImageCell.Image = m_imgTemplate
                                End If
                            End If
                        Next
                    End If

                    'scroll to end
                    If Not .Rows.Count = .Rows.Fixed + 1 Then
                        .Row = .Rows.Fixed - 1
                    Else
                        .Row = .Rows.Count - 1
                        Me.btnOK.Focus()
                        Me.btnOK.Select()
                    End If
                    ' Sorts by the Name column ascending, and only when at least one data row
                    ' exists.
                    If .Rows.Count > .Rows.Fixed Then .Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, .Cols.Item(GridCols.Name.ToString).Index)
                    .AutoSizeCols()
                End With
            Finally
                ' The Finally block restores the cursor and redrawing even if filling the grid
                ' throws.
                .Cursor = Cursors.Default
                .flxVMs.Redraw = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Creates the worker on the first call and reuses it afterwards. It starts work only when the
    ''' worker is idle, so a call during loading does nothing. The current UI culture is passed
    ''' along for the worker thread, and a modal progress form is shown over the parent form until
    ''' RunWorkerCompleted stops it.
    ''' </summary>
    Private Sub LoadVMsThread()
        If m_bglLoadVMs Is Nothing Then m_bglLoadVMs = New ComponentModel.BackgroundWorker

        With m_bglLoadVMs
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True

            If Not .IsBusy Then
                .RunWorkerAsync(Threading.Thread.CurrentThread.CurrentUICulture)
                VEHelperClass.StartProgressFormModal(Me.ParentForm)
            End If
        End With
    End Sub
#End Region

    'Form specific Form-Functions
#Region "Functions used for form handling"
    'public functions
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' The caller reads DialogResult and then GetSelectedVM after the dialog closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter without Alt or Ctrl re-runs the search on demand; typing already searches through
    ''' TextChanged.
    ''' </summary>
    Private Sub txtSearchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchText.KeyDown
        If Not e.Alt AndAlso Not e.Control AndAlso e.KeyCode = Keys.Enter Then
            FindItems()
        End If
    End Sub

    ''' <summary>
    ''' Each activation refreshes the grid from the current list, but only when a list exists.
    ''' </summary>
    Private Sub SearchVMs_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not m_lstVMs Is Nothing AndAlso Not m_lstVMs.Values Is Nothing Then
            FindItems()
        End If
    End Sub
#End Region

    'Events of controls on the form
#Region "Events of controls on the form"
    ''' <summary>
    ''' Any change to the text or to one of the four checkboxes re-filters immediately.
    ''' </summary>
    Private Sub PerformSearch(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowVMs.CheckStateChanged, chkShowTemplates.CheckStateChanged, chkNameSearch.CheckStateChanged, chkDescSearch.CheckStateChanged, txtSearchText.TextChanged
        FindItems()
    End Sub

    ''' <summary>
    ''' Keeps the selection column exclusive: after any edit, every other data row is set unchecked.
    ''' OK is enabled only when the edited cell ends up checked.
    ''' </summary>
    Private Sub flxVMs_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxVMs.AfterEdit
        Dim oRow As C1.Win.C1FlexGrid.Row

        For Each oRow In flxVMs.Rows
            'ignore fixed rows
            If oRow.Index >= flxVMs.Rows.Fixed Then
                If Not oRow.Index = e.Row Then
                    flxVMs.Item(oRow.Index, GridCols.SelectCol.ToString) = CObj(False)
                End If
            End If
        Next
        btnOK.Enabled = (flxVMs.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Checked)
    End Sub

    ''' <summary>
    ''' OK is enabled only when the selection starts on a data row, so parking the cursor on the
    ''' header disables it.
    ''' </summary>
    Private Sub flxVMs_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flxVMs.AfterSelChange
        btnOK.Enabled = (e.NewRange.TopRow >= flxVMs.Rows.Fixed)
    End Sub

    ''' <summary>
    ''' Double-clicking a data row makes it current and accepts it as if OK were clicked; clicks on
    ''' header rows are ignored.
    ''' </summary>
    Private Sub flxVMs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flxVMs.DoubleClick
        If flxVMs.MouseRow >= flxVMs.Rows.Fixed Then
            'activate row
            flxVMs.Row = flxVMs.MouseRow
            btnOK.PerformClick()
        End If
    End Sub
#End Region

    'Events of controls on the Form (used via background threads)
#Region "Events of controls on the Form (used via background threads)"
    ''' <summary>
    ''' Runs on the worker thread. It adopts the culture passed as the argument, empties the list,
    ''' and asks handlers for the environment's details when the user name is empty. It then
    ''' connects and replaces the list with the connector's result. Exceptions rethrown here reach
    ''' RunWorkerCompleted as e.Error.
    ''' </summary>
    Private Sub m_bglLoadVMs_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_bglLoadVMs.DoWork

        Try
            Threading.Thread.CurrentThread.CurrentUICulture = CType(e.Argument, CultureInfo)
            If m_lstVMs Is Nothing Then m_lstVMs = New Generic.Dictionary(Of String, VirtualMachine)
            ' Clearing before connecting means a failed connection leaves an empty list, which
            ' RunWorkerCompleted reports as nothing found.
            m_lstVMs.Clear()

            If m_clsCurrent.Username.Length = 0 Then
                RaiseEvent FillCurrentEnvironmentClass(m_clsCurrent)
            End If
            If Not m_clsVEConnector.ConnectEnvironment(m_clsCurrent) Then Exit Sub
            m_lstVMs = m_clsVEConnector.GetVirtualMachinesAndTemplates()

        Catch oEx As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Runs after the worker finishes and closes the progress form before any message is shown. An
    ''' error is reported with its message, and an empty or missing list gets the no-VMs warning.
    ''' Only a successful load with SearchDirectly set fills the grid here.
    ''' </summary>
    Private Sub m_bglLoadVMs_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bglLoadVMs.RunWorkerCompleted
        VEHelperClass.StopProgressForm()

        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning))
            Return
        End If

        If m_lstVMs Is Nothing OrElse m_lstVMs.Count = 0 Then
            MessageBox.Show(MainResources.GetString("MessageNoVMsOrTemplatesFound4Assignment"), prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Warning))
            Return
        End If

        If m_Directly Then
            FindItems()
        End If

    End Sub

#End Region

    'Public functions and methods
#Region "Public Functions and Methods"
    ''' <summary>
    ''' Asynchronous entry point. It stores the connector, environment, resources and search flag,
    ''' then builds the grid before setting the default text. OK starts disabled, and loading begins
    ''' last, once everything the worker and the completion handler read is in place.
    ''' </summary>
    Friend Sub LoadVMsAsync(ByVal Connector As VEConnector, ByVal CurrentEnvironment As VirtualEnvironment, ByVal DefaultText As String, ByVal StringResources As System.Resources.ResourceManager, ByVal SearchDirectly As Boolean)
        MainResources = StringResources
        m_clsVEConnector = Connector
        m_clsCurrent = CurrentEnvironment
        m_Directly = SearchDirectly

        Initialize()
        ' A changed text raises TextChanged and so runs FindItems on whatever list is currently
        ' held; with no list the grid is simply left empty.
        txtSearchText.Text = DefaultText
        btnOK.Enabled = False
        LoadVMsThread()
    End Sub

    ''' <summary>
    ''' Same as the full overload with SearchDirectly set to False.
    ''' </summary>
    Friend Sub LoadVMs(ByVal Connector As VEConnector, ByVal DefaultText As String, ByVal StringResources As System.Resources.ResourceManager, ByVal VMList As Generic.Dictionary(Of String, VirtualMachine))
        LoadVMs(Connector, DefaultText, StringResources, VMList, False)
    End Sub

    ''' <summary>
    ''' Synchronous entry point that uses the supplied dictionary as the search source; a Nothing
    ''' default text is turned into an empty string.
    ''' </summary>
    Friend Sub LoadVMs(ByVal Connector As VEConnector, ByVal DefaultText As String, ByVal StringResources As System.Resources.ResourceManager, ByVal VMList As Generic.Dictionary(Of String, VirtualMachine), ByVal SearchDirectly As Boolean)
        If String.IsNullOrEmpty(DefaultText) Then DefaultText = String.Empty
        MainResources = StringResources
        m_clsVEConnector = Connector
        Me.Initialize()
        ' The list is assigned after Initialize but before the text is set, so a search triggered
        ' by TextChanged filters the new list against the rebuilt columns.
        m_lstVMs = VMList
        txtSearchText.Text = DefaultText
        ' Selecting the whole text lets the first keystroke replace the default.
        txtSearchText.SelectAll()
        btnOK.Enabled = False
        ' The explicit search covers the case where the text did not change, because then
        ' TextChanged never fires.
        If SearchDirectly Then
            'perform search
            FindItems()
        End If
    End Sub
#End Region

End Class
End Namespace
