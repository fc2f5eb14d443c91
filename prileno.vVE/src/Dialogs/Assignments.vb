' Lets the user map each selected virtual machine to a machine or template in a chosen virtual
' environment. Initialize builds the grid's columns and captions and must run before LoadData,
' which fills the environment combo box and adds one row per source machine. Picking an
' environment reads that environment's existing assignments and calls LoadVMs, whose background
' worker connects and fills m_lstVMs and m_lstAvailable. The completion handler then pre-fills
' rows by matching names, and the cell button lets the user pick by hand. m_clsEnv,
' m_lstAssignedVMs, m_lstVMs and m_lstAvailable are shared between the UI thread and the worker,
' and GetAssignedItems reads the finished rows back.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Resources
Imports System.IO
Imports System.Reflection
Imports System.Threading

Imports prileno.vCCCommonLib
Imports prileno.vCCCommonLib.ExceptionHandler
Imports prileno.vCCCommonLib.Helper
Imports prileno.vCCCommonLib.MigLogDB

Imports C1.Win.C1FlexGrid

Imports prileno.vCCAPI.Resources
Imports System.Collections.Generic
Imports prileno.vVE.DataAccess

Namespace Dialogs
    Friend Class Assignments

#Region "Constants"
        ''' <summary>
        ''' Columns are created in a different order from these values and are looked up by name
        ''' through ToString(), so only Fixed = 0 is used as a position; renaming a member renames
        ''' its column.
        ''' </summary>
        Private Enum GridCols As Byte
            Fixed = 0
            IconCol
            Identifier
            DBIndex
            Name
            Computername
            MACAddress
        End Enum
#End Region

#Region "Members"
        ''' <summary>
        ''' Raised from the worker thread when the selected environment has an empty user name; the
        ''' environment is passed ByRef so a handler can fill in credentials before the connection
        ''' attempt.
        ''' </summary>
        Friend Event FillEnvironment(ByRef SelectedVE As VirtualEnvironment)
        ''' <summary>
        ''' Image put into the icon column of rows whose chosen machine is a template.
        ''' </summary>
        Private m_imgTemplate As Bitmap
        ''' <summary>
        ''' Environment currently selected in the combo box, or Nothing while the placeholder entry
        ''' is selected; the worker connects to it and GetAssignedItems clones it into rows built
        ''' from cell values.
        ''' </summary>
        Private m_clsEnv As VirtualEnvironment
        Private m_clsVECon As VEConnector
        Private m_resMain As ResourceManager
        ''' <summary>
        ''' Looked up with the integer parsed from the combo entry's key, which LoadData builds from
        ''' each environment's Index.
        ''' </summary>
        Private m_lstEnvironments As Dictionary(Of Integer, VirtualEnvironment)
        ''' <summary>
        ''' All machines and templates the connector returned, keyed by identifier; reset to Nothing
        ''' at the start of each load and left Nothing if the connection fails.
        ''' </summary>
        Private m_lstVMs As Dictionary(Of String, VirtualMachine)
        ''' <summary>
        ''' Machines that can still be chosen; an entry is removed when it is placed in a row and
        ''' put back when a row's choice is replaced.
        ''' </summary>
        Private m_lstAvailable As Dictionary(Of String, VirtualMachine)
        ''' <summary>
        ''' Identifiers already assigned in the selected environment, as read from data access;
        ''' outside vCloud their keys are kept out of m_lstAvailable.
        ''' </summary>
        Private m_lstAssignedVMs As Dictionary(Of String, String)
        Private WithEvents m_bgwLoader As BackgroundWorker

#End Region

#Region "Properties"
        ''' <summary>
        ''' Created lazily on first read from the vVEResources assembly; the setter lets a caller
        ''' supply a different manager.
        ''' </summary>
        Friend Property MainResources() As ResourceManager
            Get
                If (m_resMain Is Nothing) Then
                    m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", _
                                                    System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_resMain
            End Get
            Set(ByVal value As ResourceManager)
                m_resMain = value
            End Set
        End Property
#End Region

#Region "Methods"
        Friend Sub Initialize(ByVal Connector As VEConnector)
            Dim resAssembly As Assembly = Assembly.Load("vVEResources")
            Dim icoStream As Stream = Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.assignvm.ico")

            m_clsVECon = Connector

            Me.Icon = New Icon(icoStream)
            Me.m_imgTemplate = prileno.vVE.Controls.CommonUIFunctions.LoadIconBitmap(resAssembly, "prileno.vVEResources.template.ico")
            Me.Text = MainResources.GetString("AssignVM")
            Me.grbEnvironment.Text = MainResources.GetString("Environment")
            Me.lblEnvironment.Text = String.Format(MainResources.GetString("EnvironmentLabel"), _
                                                   Connector.MyType.ToString())
            Me.grbAssignItems.Text = MainResources.GetString("Computer")
            Me.btnCancel.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)
            Me.btnOK.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK)
            ' OK stays disabled until at least one row receives a machine, either by name matching
            ' after loading or by a manual pick.
            Me.btnOK.Enabled = False

            With Me.flxItems
                Dim stl As CellStyle
                Dim clm As Column

                'FlexGrid initialisieren
                .Clear()
                ' Cutting the grid back to its fixed rows and columns lets Initialize run again
                ' without duplicating columns or leaving old rows.
                .Cols.Count = .Cols.Fixed
                .Rows.Count = .Rows.Fixed

                'Styles anlegen
                If Not .Styles.Contains("EditableCol") Then
                    stl = .Styles.Add("EditableCol")
                    ' A ComboList of "..." gives each cell in this style an ellipsis button, which
                    ' raises CellButtonClick and opens the machine search.
                    stl.ComboList = "..."
                End If
                If Not .Styles.Contains("LockedCol") Then
                    stl = .Styles.Add("LockedCol")
                End If
                If Not .Styles.Contains("ImageCol") Then
                    stl = .Styles.Add("ImageCol")
                    With stl
                        .Display = DisplayEnum.ImageOnly
                        .ImageAlign = ImageAlignEnum.Scale
                    End With
                End If

                'Fixed column
                With .Cols(GridCols.Fixed)
                    .Width = 27
                    .AllowDragging = False
                    .AllowEditing = False
                    .AllowResizing = False
                End With

                'Column Icon
                clm = .Cols.Add
                With clm
                    .Style = Me.flxItems.Styles("ImageCol")
                    .Width = 20
                    .AllowEditing = False
                    .AllowResizing = False
                    .AllowDragging = False
                    .Visible = True
                    .Name = GridCols.IconCol.ToString()
                End With

                'Column DBIndex
                clm = .Cols.Add
                With clm
                    .Visible = False
                    .Name = GridCols.DBIndex.ToString()
                End With

                'Column Name
                clm = .Cols.Add
                With clm
                    .Style = Me.flxItems.Styles("LockedCol")
                    .Caption = MainResources.GetString("ColName")
                    .AllowEditing = False
                    .Name = GridCols.Name.ToString()
                End With

                'Column Computername
                clm = .Cols.Add
                With clm
                    .Style = Me.flxItems.Styles("EditableCol")
                    .Caption = MainResources.GetString("ColNameInEnvironment")
                    .AllowEditing = True
                    .Name = GridCols.Computername.ToString()
                End With

                'Column Identifier
                clm = .Cols.Add
                With clm
                    .Visible = False
                    .Name = GridCols.Identifier.ToString()
                End With

                'Column MACAddress
                clm = .Cols.Add
                With clm
                    .Visible = False
                    .Name = GridCols.MACAddress.ToString()
                End With

                ' Flex-Grid Layout setzen
                FlexGridHelper.SetFlexGridStyle(Me.flxItems)

                .SelectionMode = SelectionModeEnum.Row
                ' Copied after SetFlexGridStyle so editable cells take whatever Normal colours it
                ' applies and locked cells take the Fixed colours, setting them apart visually.
                .Styles("EditableCol").BackColor = .Styles(CellStyleEnum.Normal).BackColor
                .Styles("EditableCol").Border.Color = .Styles(CellStyleEnum.Normal).Border.Color
                .Styles("LockedCol").BackColor = .Styles(CellStyleEnum.Fixed).BackColor
                .Styles("LockedCol").Border.Color = .Styles(CellStyleEnum.Fixed).Border.Color

                .AutoSizeCols()
            End With
        End Sub

        ''' <summary>
        ''' Builds one VirtualMachine per data row whose Identifier cell is not empty, so unassigned
        ''' rows are dropped and the list is empty when nothing was picked. A row without UserData
        ''' is assembled from its cells: the chosen name becomes Name, the source name becomes
        ''' vName, and the environment is cloned from m_clsEnv. A row with UserData reuses the
        ''' stored machine and only overwrites DBIndex with the source row's value. Each result is
        ''' added as a Copy because vm is reused and cleared on the next pass.
        ''' </summary>
        Friend Function GetAssignedItems() As List(Of VirtualMachine)
            Dim retlst As New List(Of VirtualMachine)
            Dim vm As New VirtualMachine

            With Me.flxItems
                For Each row As Row In .Rows
                    If (row.Index < .Rows.Fixed) Then Continue For
                    vm.Clear()

                    If (Not String.IsNullOrEmpty(.Item(row.Index, GridCols.Identifier.ToString()).ToString())) Then
                        If .Rows(row.Index).UserData Is Nothing Then
                            vm.DBIndex = Convert.ToInt32(.Item(row.Index, GridCols.DBIndex.ToString()))
                            vm.Identifier = .Item(row.Index, GridCols.Identifier.ToString()).ToString()
                            vm.Name = .Item(row.Index, GridCols.Computername.ToString()).ToString()
                            vm.vName = .Item(row.Index, GridCols.Name.ToString()).ToString()
                            vm.VMVirtualEnvironment = m_clsEnv.Clone()
                        Else
                            vm = Me.flxItems.Rows(row.Index).UserData
                            vm.DBIndex = Convert.ToInt32(.Item(row.Index, GridCols.DBIndex.ToString()))
                        End If

                        retlst.Add(vm.Copy())
                    End If
                Next
            End With

            Return retlst
        End Function

        ''' <summary>
        ''' Wraps a single machine in a list so both entry points share the same loading code.
        ''' </summary>
        Friend Sub LoadData(ByVal Environments As Dictionary(Of Integer, VirtualEnvironment), ByVal ObjectVM As VirtualMachine)
            Dim lstSelectedVMs As New List(Of VirtualMachine)

            lstSelectedVMs.Add(ObjectVM)

            Me.LoadData(Environments, lstSelectedVMs)
        End Sub

        ''' <summary>
        ''' Replaces the combo contents with a placeholder entry followed by the environments sorted
        ''' by name, then appends one grid row per selected machine. Each row keeps the machine's
        ''' DBIndex and name, and its assignment cells start empty. Setting SelectedIndex at the end
        ''' raises SelectedIndexChanged, which starts loading machines when a real environment is
        ''' chosen.
        ''' </summary>
        Friend Sub LoadData(ByVal Environments As Dictionary(Of Integer, VirtualEnvironment), ByVal SelectedItems As List(Of VirtualMachine))
            Dim values As New VEStructureItem
            Dim cbcEnvs As ComboBox.ObjectCollection
            Dim rwItem As Row
            Dim slst As SortedList(Of String, VirtualEnvironment)

            m_lstEnvironments = Environments

            With Me.cboEnvironments
                .Items.Clear()
                cbcEnvs = .Items

                ' The placeholder's key is empty. Its text reuses the label with "&" and ":"
                ' removed, so a label such as "&Environment:" appears in the prompt as
                ' "Environment".
                cbcEnvs.Add(New KeyValuePair(Of String, String)(String.Empty, _
                                                                String.Format(ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.ComboBoxDefaultTextNoPleaseSelect), _
                                                                              Me.lblEnvironment.Text.Replace("&", String.Empty).Replace(":", String.Empty))))

                slst = New SortedList(Of String, VirtualEnvironment)
                For Each env As VirtualEnvironment In Environments.Values
                    ' SortedList orders the entries by display name. The index is appended to the
                    ' key so that environments with the same DisplayName stay distinct.
                    slst.Add(env.DisplayName & " " & env.Index.ToString(), env)
                Next

                ' Iterating the SortedList's values adds environments in key order, so the combo
                ' lists them alphabetically by display name.
                For Each env As VirtualEnvironment In slst.Values
                    values.Clear()
                    ' The key holds the environment Index as a string, which
                    ' cboEnvironments_SelectedIndexChanged parses back to look up
                    ' m_lstEnvironments.
                    cbcEnvs.Add(New KeyValuePair(Of String, String)(env.Index.ToString(), env.DisplayName))

                    With values
                        .Identifier = env.Index.ToString()
                        .Name = env.DisplayName
                    End With
                Next

                ' The entries are KeyValuePair objects, so the combo shows Value (the display
                ' name) and uses Key (the index) as its value.
                .DisplayMember = "Value"
                .ValueMember = "Key"
            End With

            With Me.flxItems
                For Each objVM As VirtualMachine In SelectedItems
                    rwItem = .Rows.Add()

                    ' The source machine's database index is kept in a hidden column so
                    ' GetAssignedItems can return it with the chosen target.
                    .Item(rwItem.Index, GridCols.DBIndex.ToString()) = objVM.DBIndex
                    .Item(rwItem.Index, GridCols.Name.ToString()) = objVM.Name
                    .Item(rwItem.Index, GridCols.Computername.ToString()) = String.Empty
                    .Item(rwItem.Index, GridCols.MACAddress.ToString()) = String.Empty
                    .Item(rwItem.Index, GridCols.Identifier.ToString()) = String.Empty
                Next

                .AutoSizeCols()
            End With

            ' With exactly one environment it is preselected at index 1, because index 0 is the
            ' placeholder. Otherwise the placeholder is selected, which clears every row.
            If (slst.Count = 1) Then
                Me.cboEnvironments.SelectedIndex = 1

            Else
                Me.cboEnvironments.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' Creates the worker once and reuses it. If a load is already running, the call does
        ''' nothing, so the grid is not cleared a second time. Otherwise it wipes every row's
        ''' previous choice, disables OK, starts the worker and shows a modal progress form that the
        ''' completion handler closes.
        ''' </summary>
        Private Sub LoadVMs()
            Dim cellVMICon As CellRange

            If m_bgwLoader Is Nothing Then
                m_bgwLoader = New BackgroundWorker
            End If

            With m_bgwLoader
                .WorkerReportsProgress = True
                .WorkerSupportsCancellation = True

                If Not m_bgwLoader.IsBusy Then
                    Me.btnOK.Enabled = False

                    With Me.flxItems
                        For Each row As Row In .Rows
                            ' Fixed header rows are skipped so their captions are not overwritten.
                            If (row.Index < .Rows.Fixed) Then Continue For
                            .Item(row.Index, GridCols.MACAddress.ToString()) = String.Empty
                            .Item(row.Index, GridCols.Computername.ToString()) = String.Empty
                            .Item(row.Index, GridCols.Identifier.ToString()) = String.Empty
                            .Rows(row.Index).UserData = Nothing
                            cellVMICon = .GetCellRange(row.Index, .Cols(GridCols.IconCol.ToString()).Index)

                            cellVMICon.Image = Nothing
                        Next
                    End With

                    ' The UI culture is handed to the worker, which applies it to its own thread
                    ' so text produced there uses the dialog's language.
                    .RunWorkerAsync(Thread.CurrentThread.CurrentUICulture)

                    ' Called after RunWorkerAsync so the worker is already running while the modal
                    ' progress form blocks; StopProgressForm in the completion handler's Finally
                    ' ends it.
                    VEHelperClass.StartProgressFormModal(Me.ParentForm)
                End If
            End With
        End Sub
#End Region

#Region "Events"
        Private Sub btnOK_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnOK.Click
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnCancel.Click
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

        ''' <summary>
        ''' Reacts to every change of the combo selection. The placeholder, or no selection at all,
        ''' drops the environment, clears all rows and disables OK. A real environment is looked up,
        ''' its existing assignments are read, and the machines are reloaded.
        ''' </summary>
        Private Sub cboEnvironments_SelectedIndexChanged(ByVal sender As System.Object, _
                                                         ByVal e As System.EventArgs) Handles cboEnvironments.SelectedIndexChanged
            Dim values As New VEStructureItem
            Dim item As KeyValuePair(Of String, String)
            Dim dtaAccess As IDataAccess
            Dim lstAssignements As SortedList(Of Integer, Dictionary(Of String, String))
            Dim index As Integer

            ' Cleared first so assignments read for a previously selected environment cannot
            ' filter the new one.
            m_lstAssignedVMs = Nothing

            If (Me.cboEnvironments.SelectedIndex > 0) Then
                item = CType(Me.cboEnvironments.Items(Me.cboEnvironments.SelectedIndex), KeyValuePair(Of String, String))

                With values
                    .Identifier = item.Key
                    .Name = item.Value
                End With

            Else
                m_clsEnv = Nothing
                Me.btnOK.Enabled = False
                With Me.flxItems
                    For Each row As Row In .Rows
                        If (row.Index < .Rows.Fixed) Then Continue For
                        .Item(row.Index, GridCols.MACAddress.ToString()) = String.Empty
                        .Item(row.Index, GridCols.Computername.ToString()) = String.Empty
                        .Item(row.Index, GridCols.Identifier.ToString()) = String.Empty
                        .Rows(row.Index).UserData = Nothing
                        Dim cellClear As CellRange = .GetCellRange(row.Index, .Cols(GridCols.IconCol.ToString()).Index)
                        cellClear.Image = Nothing
                    Next
                End With
                Exit Sub
            End If

            ' Parses the entry's key, for example "3", and takes entry 3 of m_lstEnvironments;
            ' this relies on the dictionary given to LoadData being keyed by each environment's
            ' Index.
            m_clsEnv = m_lstEnvironments(Convert.ToInt32(values.Identifier))

            'Assignment der selektierten Umgebung abrufen
            dtaAccess = VEDataAccessFactorySQL.GetInstance.GetDataAccess()
            Try
                index = Me.m_clsEnv.DBIndex
                ' The result is keyed by environment database index, and only this environment's
                ' entry is kept. If it has no entry, m_lstAssignedVMs stays Nothing and the worker
                ' offers every machine.
                lstAssignements = dtaAccess.GetAssignedVirtualMachines(index)

                If (lstAssignements.ContainsKey(index)) Then
                    m_lstAssignedVMs = lstAssignements(index)
                End If
            Finally
                ' Disposing in Finally releases the data access even when the query throws; the
                ' exception then leaves the handler and LoadVMs is not reached.
                If (Not dtaAccess Is Nothing) Then
                    dtaAccess.Dispose()
                End If
            End Try

            Me.LoadVMs()
        End Sub

        ''' <summary>
        ''' Opens the machine search for the clicked row, provided an environment is selected and
        ''' machines were loaded. A row with no choice is offered m_lstAvailable. A row that already
        ''' has a choice is offered a temporary list of its current machine plus copies of the
        ''' available ones, so the user can keep it. Those Add calls do not collide because the
        ''' current choice was removed from m_lstAvailable when it was placed.
        ''' </summary>
        Private Sub flxItems_CellButtonClick(ByVal sender As Object, _
                                             ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flxItems.CellButtonClick
            If ((Me.cboEnvironments.SelectedIndex <= 0)) Then
                MessageBox.Show(MainResources.GetString("NoEnvironmentSelected"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information))
                Exit Sub

            ElseIf (m_lstVMs Is Nothing OrElse m_lstVMs.Count = 0) Then
                MessageBox.Show(MainResources.GetString("MessageNoVMsOrTemplatesFound4Assignment"), ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Information))
                Exit Sub
            End If

            Using frmAssignments As New SearchVMs()
                If (Me.flxItems.Rows(e.Row).UserData Is Nothing) Then
                    frmAssignments.LoadVMs(m_clsVECon, _
                                           Me.flxItems(e.Row, GridCols.Name.ToString()).ToString(), _
                                           MainResources, _
                                           m_lstAvailable, _
                                           True)

                Else
                    Dim lstTmp As New Dictionary(Of String, VirtualMachine)
                    Dim vm As VirtualMachine

                    vm = Me.flxItems.Rows(e.Row).UserData

                    lstTmp.Add(vm.Identifier, vm.Copy)

                    For Each vmLst As VirtualMachine In m_lstAvailable.Values
                        lstTmp.Add(vmLst.Identifier, vmLst.Copy)
                    Next

                    frmAssignments.LoadVMs(m_clsVECon, _
                                           Me.flxItems(e.Row, GridCols.Name.ToString()).ToString(), _
                                           MainResources, _
                                           lstTmp, _
                                           True)
                End If

                frmAssignments.ShowDialog()

                ' The row's previous machine goes back into m_lstAvailable before the new one is
                ' written and removed. For example, a row holding A that gets B returns A and
                ' takes B out; picking A again adds A and then removes it, leaving the list
                ' unchanged.
                If frmAssignments.DialogResult = DialogResult.OK Then
                    With Me.flxItems
                        If (Not String.IsNullOrEmpty(.Item(e.Row, GridCols.Identifier.ToString()).ToString())) Then
                            m_lstAvailable.Add(.Item(e.Row, GridCols.Identifier.ToString()).ToString(), _
                                               m_lstVMs(.Item(e.Row, GridCols.Identifier.ToString()).ToString()).Copy())
                        End If

                        ' Only the first network adapter's MAC address is taken; for a machine
                        ' with no adapters the MAC cell is left as it was.
                        If (frmAssignments.GetSelectedVM.NetworkAdapter.Count > 0) Then
                            .Item(e.Row, GridCols.MACAddress.ToString()) = frmAssignments.GetSelectedVM.NetworkAdapter(frmAssignments.GetSelectedVM.NetworkAdapter.Keys(0)).MACAddress
                        End If
                        .Item(e.Row, GridCols.Computername.ToString()) = frmAssignments.GetSelectedVM.Name
                        .Item(e.Row, GridCols.Identifier.ToString()) = frmAssignments.GetSelectedVM.Identifier

                        ' The stored copy is what GetAssignedItems returns for this row, so later
                        ' changes to the search dialog's object do not affect it.
                        .Rows(e.Row).UserData = frmAssignments.GetSelectedVM.Copy()

                        If frmAssignments.GetSelectedVM.IsTemplate Then
                            Dim cellVMICon As CellRange = .GetCellRange(e.Row, _
                                                                        .Cols(GridCols.IconCol.ToString()).Index)

                            cellVMICon.Image = m_imgTemplate
                        Else
                            Dim cellClear As CellRange = .GetCellRange(e.Row, _
                                                                       .Cols(GridCols.IconCol.ToString()).Index)

                            cellClear.Image = Nothing
                        End If

                        m_lstAvailable.Remove(frmAssignments.GetSelectedVM.Identifier)
                    End With

                    ' Any confirmed manual pick gives at least one assigned row, so OK becomes
                    ' usable.
                    Me.btnOK.Enabled = True
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Runs on the worker thread and only fills the shared lists; the grid is updated later in
        ''' the completion handler. m_lstVMs is reset first, so a failed connection leaves it
        ''' Nothing and the completion handler exits without touching rows.
        ''' </summary>
        Private Sub m_bgwLoader_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_bgwLoader.DoWork
            Thread.CurrentThread.CurrentUICulture = e.Argument

            m_lstVMs = Nothing

            If (Me.m_clsEnv.Username.Length = 0) Then
                RaiseEvent FillEnvironment(Me.m_clsEnv)
            End If

            If (Not m_clsVECon.ConnectEnvironment(Me.m_clsEnv)) Then
                Exit Sub
            End If

            ' For vCloud the full list and the available list come from two separate connector
            ' calls, and stored assignments are not used to filter them.
            If (m_clsVECon.MyType = VirtualEnvironmentType.vCloud) Then
                Me.m_lstVMs = Me.m_clsVECon.GetVirtualMachinesAndTemplates(True)
                m_lstAvailable = m_clsVECon.GetVirtualMachinesAndTemplates()

            Else
                ' For other types the available list is every machine whose identifier is not
                ' already assigned. For example, machines {a, b, c} with b assigned give {a, c};
                ' with no assignments all three are offered.
                Me.m_lstVMs = Me.m_clsVECon.GetVirtualMachinesAndTemplates()
                m_lstAvailable = New Dictionary(Of String, VirtualMachine)

                If (Not m_lstAssignedVMs Is Nothing AndAlso m_lstAssignedVMs.Count > 0) Then
                    For Each vm As KeyValuePair(Of String, VirtualMachine) In m_lstVMs
                        If (Not m_lstAssignedVMs.ContainsKey(vm.Key)) Then
                            m_lstAvailable.Add(vm.Key, vm.Value)
                        End If
                    Next
                Else
                    For Each vm As KeyValuePair(Of String, VirtualMachine) In m_lstVMs
                        m_lstAvailable.Add(vm.Key, vm.Value)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs after the worker ends and fills rows automatically. For each loaded machine it
        ''' takes the first row whose chosen-name cell is empty and whose source name equals the
        ''' machine's name, ignoring case. A machine missing from m_lstAvailable leaves that row
        ''' blank. A matched machine fills the row and leaves the available list. For example, rows
        ''' "web01" and "db01" with "WEB01" available and "db01" already assigned fill only the
        ''' first row, and itemCount ends at 1.
        ''' </summary>
        Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As Object, _
                                                   ByVal e As RunWorkerCompletedEventArgs) Handles m_bgwLoader.RunWorkerCompleted
            Dim cellVMICon As CellRange
            Dim itemCount As Integer

            Try
                If (e.Error IsNot Nothing) Then
                    ' Rethrowing the worker's error sends it to the Catch below, so it is logged
                    ' like errors raised here.
                    Throw e.Error
                End If

                If (m_lstVMs Is Nothing) Then
                    Exit Sub
                End If

                With Me.flxItems
                    ' Counts data rows still to fill, so the outer loop stops once every row has a
                    ' machine.
                    itemCount = .Rows.Count - .Rows.Fixed

                    For Each vm As VirtualMachine In m_lstVMs.Values
                        If itemCount <= 0 Then
                            Exit For
                        End If

                        For Each row As Row In .Rows
                            If (String.IsNullOrEmpty(.Item(row.Index, GridCols.Computername.ToString()).ToString()) AndAlso _
                                String.Compare(.Item(row.Index, GridCols.Name.ToString()).ToString(), _
                                               vm.Name, True) = 0) Then
                                'Wenn die VM nicht in der Liste der verfügbaren VMs vorhanden ist, Eintrag leer lassen
                                If (Not m_lstAvailable.ContainsKey(vm.Identifier)) Then
                                    Exit For
                                End If

                                .Item(row.Index, GridCols.Computername.ToString()) = vm.Name
                                .Item(row.Index, GridCols.Identifier.ToString()) = vm.Identifier
                                .Rows(row.Index).UserData = vm.Copy()

                                cellVMICon = .GetCellRange(row.Index, .Cols(GridCols.IconCol.ToString()).Index)
                                If vm.IsTemplate Then cellVMICon.Image = Me.m_imgTemplate
                                itemCount -= 1

                                Me.btnOK.Enabled = True
                                m_lstAvailable.Remove(vm.Identifier)
                                Exit For
                            End If
                        Next
                    Next
                End With

            Catch excp As Exception
                ' Chooses the logging source from the connector type; types not listed fall back
                ' to the generic virtual environment source.
                Dim excpSource As vCCExceptionSource

                Select Case m_clsVECon.MyType
                    Case VirtualEnvironmentType.XenServer
                        excpSource = vCCExceptionSource.XenServerEnvironment

                    Case VirtualEnvironmentType.Hyper_V
                        excpSource = vCCExceptionSource.HyperVEnvironment

                    Case VirtualEnvironmentType.vCloud
                        excpSource = vCCExceptionSource.vCloudEnvironment

                    Case Else
                        excpSource = vCCExceptionSource.vVirtualEnvironment
                End Select

                vCCException.LogError(vCCExceptionType.Normal, _
                                      excp, _
                                      excpSource, _
                                      Me.MainResources.GetString("ErrorAssignVM"), True)

            Finally
                ' Runs on every path, including the early exit when nothing was loaded and the
                ' error path, so the modal progress form started by LoadVMs is always closed.
                VEHelperClass.StopProgressForm()
            End Try
        End Sub
#End Region

    End Class
End Namespace
