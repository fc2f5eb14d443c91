' Shows a dialog for choosing a storage target: a standalone datastore or a datastore cluster,
' plus, for a cluster, optionally one datastore inside it. Initialize must run first; it loads
' resource strings, builds the columns of both list views, lists every storage item except
' datastores that belong to a listed cluster, and preselects the first row. Changing the storage
' selection refills the lower datastore list and sets the checkbox and list enabling, asking
' handlers of CanUseDrsRecommendation whether a cluster's DRS placement may be used. Header clicks
' re-sort either list with the nested comparer, and GetSelectedItem reports the final choice from
' the current selection and checkbox state.
Imports prileno.vVE.Controls

Namespace Dialogs
Public Class SelectStorageAndDatastore

    ''' <summary>
    ''' Sorts list view rows by one column in the given direction; columns 1 and 2 compare as
    ''' numbers so capacities order by value, e.g. "100.00" after "20.00", where a plain text
    ''' comparison would put "100.00" first.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements System.Collections.IComparer

        ''' <summary>
        ''' Index into SubItems; index 0 is the item text itself, so column 0 compares names.
        ''' </summary>
        Private m_Column As Integer
        Private m_Sorting As SortOrder
        ''' <summary>
        ''' The suffix appended to capacity text, including its leading space, removed before
        ''' parsing.
        ''' </summary>
        Private m_CapacityUnit As String

        Sub New(ByVal column As Integer, ByVal sorting As SortOrder, ByVal capacityUnit As String)
            m_Column = column
            m_Sorting = sorting
            m_CapacityUnit = capacityUnit

        End Sub

        ''' <summary>
        ''' Returns a negative, zero or positive value in the requested direction; a SortOrder of
        ''' None or an unparsable capacity yields 0, leaving those rows unordered relative to each
        ''' other.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim stringX As String = DirectCast(x, ListViewItem).SubItems(m_Column).Text
            Dim stringY As String = DirectCast(y, ListViewItem).SubItems(m_Column).Text
            ' In both list views columns 1 and 2 hold total and free capacity, as built in
            ' Initialize.
            If m_Column = 1 OrElse m_Column = 2 Then
                'capacity
                If Not String.IsNullOrEmpty(m_CapacityUnit) Then
                    'remove unit from string
                    If stringX.EndsWith(m_CapacityUnit) Then
                        ' Strips the unit so that, with unit " U", "20.00 U" becomes "20.00" and
                        ' can be parsed as a decimal.
                        stringX = stringX.Remove(stringX.Length - m_CapacityUnit.Length)
                    End If
                    If stringY.EndsWith(m_CapacityUnit) Then
                        stringY = stringY.Remove(stringY.Length - m_CapacityUnit.Length)
                    End If
                End If
                'parse values
                Dim decX As Decimal = 0
                Dim decY As Decimal = 0
                ' If either text fails to parse, neither branch returns and the pair falls through
                ' to 0.
                If Decimal.TryParse(stringX, decX) AndAlso Decimal.TryParse(stringY, decY) Then
                    'compare
                    Select Case m_Sorting
                        Case SortOrder.Ascending
                            Return Decimal.Compare(decX, decY)
                        Case SortOrder.Descending
                            Return Decimal.Compare(decY, decX)
                    End Select
                End If
            Else
                ' Name, type and DRS columns use String.Compare, which is culture-sensitive and
                ' case-sensitive.
                Select Case m_Sorting
                    Case SortOrder.Ascending
                        Return String.Compare(stringX, stringY)
                    Case SortOrder.Descending
                        Return String.Compare(stringY, stringX)
                End Select
            End If

            ' Reached for SortOrder.None or when a capacity value could not be parsed.
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Raised synchronously by CanUseRecommendation; a handler decides by setting
    ''' CanUseStorageDrsRecommendation on the shared args, and with several handlers the last value
    ''' written stands.
    ''' </summary>
    Public Event CanUseDrsRecommendation As CanUseDrsRecommendationEventHandler
    Public Delegate Sub CanUseDrsRecommendationEventHandler(ByVal sender As Object, ByVal e As CanUseStorageDrsRecommendationEventArgs)

    Private m_resMain As Resources.ResourceManager

    ''' <summary>
    ''' Stays empty until Initialize sets it; the same suffix is used when formatting capacities and
    ''' when the comparer strips them.
    ''' </summary>
    Private m_CapacityUnit As String = String.Empty

    ''' <summary>
    ''' -1 matches no column, so the first header click on any column sorts ascending.
    ''' </summary>
    Private m_SelectStorageLastSortedColumn As Integer = -1
    Private m_SelectStorageSorting As SortOrder

    Private m_SelectDatastoreLastSortedColumn As Integer = -1
    Private m_SelectDatastoreSorting As SortOrder

    ''' <summary>
    ''' Handed to the event args for the recommendation check; Nothing when the three-argument
    ''' Initialize overload is used.
    ''' </summary>
    Private m_SelectedVirtualMachines As List(Of VirtualMachine)

    ''' <summary>
    ''' Returns Nothing with no storage row selected; for a cluster with the checkbox checked and a
    ''' datastore row selected it returns that datastore, otherwise the selected storage row's item,
    ''' which is the cluster itself when DRS placement is left on.
    ''' </summary>
    Friend ReadOnly Property GetSelectedItem() As VEStructureItem
        Get
            Dim selectedItem As VEStructureItem = Nothing
            If Me.m_SelectStorageListView.SelectedItems.Count > 0 AndAlso TypeOf Me.m_SelectStorageListView.SelectedItems(0).Tag Is VEStructureItem Then
                Dim selectedStorage As VEStructureItem = DirectCast(Me.m_SelectStorageListView.SelectedItems(0).Tag, VEStructureItem)
                If selectedStorage.MyType = VEStructureTypes.DatastoreCluster AndAlso Me.m_DisableStorageDRSCheckBox.Checked AndAlso Me.m_SelectDatastoreListView.SelectedItems.Count > 0 AndAlso TypeOf Me.m_SelectDatastoreListView.SelectedItems(0).Tag Is VEStructureItem Then
                    selectedItem = DirectCast(Me.m_SelectDatastoreListView.SelectedItems(0).Tag, VEStructureItem)
                Else
                    selectedItem = selectedStorage
                End If
            End If
            Return selectedItem
        End Get
    End Property

    ''' <summary>
    ''' Loaded on first use from the vVEResources assembly and cached in m_resMain for every later
    ''' lookup.
    ''' </summary>
    Private Property MainResources() As Resources.ResourceManager
        Get
            If m_resMain Is Nothing Then
                m_resMain = New Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
            End If
            Return m_resMain
        End Get
        Set(ByVal Value As Resources.ResourceManager)
            m_resMain = Value
        End Set
    End Property

    ''' <summary>
    ''' Same as the four-argument overload with no virtual machine list.
    ''' </summary>
    Public Sub Initialize(ByVal ValueLabel As String, ByVal VEType As VirtualEnvironmentType, ByVal SelectObjects As SortedList(Of String, VEStructureItem))
        Me.Initialize(ValueLabel, VEType, SelectObjects, Nothing)
    End Sub

    ''' <summary>
    ''' Each call appends columns and rows to both list views, and sets the icon, title, labels and
    ''' capacity unit from resources.
    ''' </summary>
    Public Sub Initialize(ByVal ValueLabel As String, ByVal VEType As VirtualEnvironmentType, ByVal SelectObjects As SortedList(Of String, VEStructureItem), ByVal selectedVirtualMachines As List(Of VirtualMachine))
        m_SelectedVirtualMachines = selectedVirtualMachines

        'set icon
        Select Case VEType
            ' Any other environment type leaves the form's icon as it was.
            Case VirtualEnvironmentType.vvm
                Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
            Case VirtualEnvironmentType.vcxs
                Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
            Case VirtualEnvironmentType.vvap
                Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
        End Select

        'set title
        Me.Text = String.Format(Me.MainResources.GetString("SelectPropertyDialogTitle"), ValueLabel.Replace(":", String.Empty).Replace("&", String.Empty))


        'set labels
        Me.m_SelectStorageLabel.Text = Me.MainResources.GetString("SelectStorageLabel")
        Me.m_SelectDatastoreLabel.Text = Me.MainResources.GetString("SelectDatastoreLabel")
        Me.m_DisableStorageDRSLabel.Text = Me.MainResources.GetString("DisableStorageDRSCheckBox")

        'set button labels
        Me.m_CancelButton.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel)
        ' The OK button is captioned with the standard Apply string.
        Me.m_OkButton.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Apply)

        'set capacity unit
        Me.m_CapacityUnit = " " & Me.MainResources.GetString("DatastoreUnit")

        'setup select storage list view
        Me.m_SelectStorageListView.View = View.Details
        ' Single, non-editable, full-row selection keeps SelectedItems(0) as the one row every
        ' handler and GetSelectedItem read.
        Me.m_SelectStorageListView.CheckBoxes = False
        Me.m_SelectStorageListView.LabelEdit = False
        Me.m_SelectStorageListView.AllowColumnReorder = True
        Me.m_SelectStorageListView.FullRowSelect = True
        ' With Sorting set and no ListViewItemSorter, rows sort by their name text; a header click
        ' later installs the column comparer.
        Me.m_SelectStorageListView.Sorting = SortOrder.Ascending
        Me.m_SelectStorageListView.MultiSelect = False

        ' Create columns for the items and subitems. 
        Me.m_SelectStorageListView.Columns.Add(Me.MainResources.GetString("SelectStorageNameColumnHeader"), -2, HorizontalAlignment.Left)
        ' A width of -2 sizes each column to its header text.
        Me.m_SelectStorageListView.Columns.Add(Me.MainResources.GetString("SelectStorageCapacityColumnHeader"), -2, HorizontalAlignment.Right)
        Me.m_SelectStorageListView.Columns.Add(Me.MainResources.GetString("SelectStorageCapacityFreeColumnHeader"), -2, HorizontalAlignment.Right)
        ' Column 3: PhysicalStorageType (just text)
        Me.m_SelectStorageListView.Columns.Add(Me.MainResources.GetString("SelectStorageTypeColumnHeader"), -2, HorizontalAlignment.Left)
        ' Only the storage list gets this fifth DRS column; the datastore list has four, so its
        ' comparer never receives column 4.
        Me.m_SelectStorageListView.Columns.Add(Me.MainResources.GetString("SelectStorageStorageDRSColumnHeader"), -2, HorizontalAlignment.Left)
        Me.m_SelectStorageListView.HeaderStyle = ColumnHeaderStyle.Clickable

        'create imagelist
        Dim imgListVM As New ImageList
        ' Image index 0 is the datastore icon and index 1 the cluster icon, matching the indexes
        ' passed when rows are created below.
        imgListVM.Images.Add(New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.datastore.ico")))
        imgListVM.Images.Add(New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.datastoreCluster.ico")))
        Me.m_SelectStorageListView.LargeImageList = imgListVM
        Me.m_SelectStorageListView.SmallImageList = imgListVM

        'setup select datastore list view
        Me.m_SelectDatastoreListView.View = View.Details
        Me.m_SelectDatastoreListView.CheckBoxes = False
        Me.m_SelectDatastoreListView.LabelEdit = False
        Me.m_SelectDatastoreListView.AllowColumnReorder = True
        Me.m_SelectDatastoreListView.FullRowSelect = True
        Me.m_SelectDatastoreListView.Sorting = SortOrder.Ascending
        Me.m_SelectDatastoreListView.MultiSelect = False

        ' Create columns for the items and subitems. 
        Me.m_SelectDatastoreListView.Columns.Add(Me.MainResources.GetString("SelectDatastoreNameColumnHeader"), -2, HorizontalAlignment.Left)
        Me.m_SelectDatastoreListView.Columns.Add(Me.MainResources.GetString("SelectDatastoreCapacityColumnHeader"), -2, HorizontalAlignment.Right)
        Me.m_SelectDatastoreListView.Columns.Add(Me.MainResources.GetString("SelectDatastoreCapacityFreeColumnHeader"), -2, HorizontalAlignment.Right)
        ' Column 3: PhysicalStorageType (just text)
        Me.m_SelectDatastoreListView.Columns.Add(Me.MainResources.GetString("SelectDatastoreTypeColumnHeader"), -2, HorizontalAlignment.Left)
        Me.m_SelectDatastoreListView.HeaderStyle = ColumnHeaderStyle.Clickable

        'Datastores in clusters
        Dim storageiestofdatastores As New SortedList(Of String, VEStructureItem)
        ' First pass maps the identifier of each datastore inside any cluster to the first cluster
        ' containing it; only the keys are used afterwards, and a datastore in two clusters keeps
        ' its first mapping.
        For Each storage As VEStructureItem In SelectObjects.Values
            If storage.MyType = VEStructureTypes.DatastoreCluster Then
                For Each datastore As VEStructureItem In storage.Datastores.Values
                    If Not storageiestofdatastores.ContainsKey(datastore.Identifier) Then
                        storageiestofdatastores.Add(datastore.Identifier, storage)
                    End If
                Next
            End If
        Next

        For Each storage As VEStructureItem In SelectObjects.Values
            ' Skips items whose identifier is a cluster member; e.g. with cluster C holding A and
            ' B, plus standalone A and D, the list shows C and D, and A is reachable only through
            ' C.
            If Not storageiestofdatastores.ContainsKey(storage.Identifier) Then
                Dim storageLvI As ListViewItem
                If storage.MyType = VEStructureTypes.DatastoreCluster Then
                    storageLvI = New ListViewItem(storage.Name, 1)
                Else
                    storageLvI = New ListViewItem(storage.Name, 0)
                End If
                storageLvI.Tag = storage
                ' Capacities are written with the "F" format and the unit suffix, the exact shape
                ' the comparer strips and parses back.
                storageLvI.SubItems.Add(storage.CapacityTotal.ToString("F") & Me.m_CapacityUnit)
                storageLvI.SubItems.Add(storage.CapacityFree.ToString("F") & Me.m_CapacityUnit)
                storageLvI.SubItems.Add(storage.PhysicalStorageType)
                ' The DRS state text appears only for clusters; plain datastores get an empty cell
                ' so every row has five columns.
                If storage.MyType = VEStructureTypes.DatastoreCluster Then
                    If storage.IsDRSEnabled Then
                        storageLvI.SubItems.Add(Me.MainResources.GetString("ValueStorageDRSEnabled"))
                    Else
                        storageLvI.SubItems.Add(Me.MainResources.GetString("ValueSelectStorageDRSDisabled"))
                    End If
                Else
                    storageLvI.SubItems.Add(String.Empty)
                End If
                Me.m_SelectStorageListView.Items.Add(storageLvI)
            End If
        Next

        ' Only preselects the first row; filling the datastore list and setting the checkbox are
        ' left to the SelectedIndexChanged handler.
        If Me.m_SelectStorageListView.Items.Count > 0 Then
            Me.m_SelectStorageListView.Items.Item(0).Selected = True
        End If
    End Sub

    Private Sub m_OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_OkButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub m_CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the lower part of the dialog whenever the storage selection changes, including when
    ''' it becomes empty.
    ''' </summary>
    Private Sub m_SelectStorageListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SelectStorageListView.SelectedIndexChanged
        If TypeOf sender Is ListView Then
            Dim listView As ListView = DirectCast(sender, ListView)
            If listView.SelectedItems.Count > 0 AndAlso TypeOf listView.SelectedItems(0).Tag Is VEStructureItem Then
                Dim selectedStorage As VEStructureItem = DirectCast(listView.SelectedItems(0).Tag, VEStructureItem)
                ' For a cluster, its datastores are appended without clearing first; clearing
                ' happens in the other branches, including the no-selection branch reached when a
                ' previous row is deselected.
                If selectedStorage.MyType = VEStructureTypes.DatastoreCluster Then
                    'fill select datastore list view with datastores of the selected datastore cluster
                    If selectedStorage.Datastores IsNot Nothing Then
                        For Each datastore As VEStructureItem In selectedStorage.Datastores.Values
                            Dim datastoreLvI As New ListViewItem(datastore.Name)
                            datastoreLvI.Tag = datastore
                            datastoreLvI.SubItems.Add(datastore.CapacityTotal.ToString("F") & Me.m_CapacityUnit)
                            datastoreLvI.SubItems.Add(datastore.CapacityFree.ToString("F") & Me.m_CapacityUnit)
                            datastoreLvI.SubItems.Add(datastore.PhysicalStorageType)
                            Me.m_SelectDatastoreListView.Items.Add(datastoreLvI)
                        Next

                        ' Columns are resized to header width after each refill so they match the
                        ' newly added rows.
                        Me.m_SelectDatastoreListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
                    End If

                    ' DRS placement is offered only when the cluster has DRS on and a handler of
                    ' CanUseDrsRecommendation agrees; otherwise a datastore must be picked by
                    ' hand.
                    If selectedStorage.IsDRSEnabled AndAlso Me.CanUseRecommendation(selectedStorage) Then
                        'enable auto datatore select
                        Me.m_DisableStorageDRSCheckBox.Enabled = True
                        ' Enabled is set before Checked, so the CheckedChanged handler runs and
                        ' also disables the datastore list.
                        Me.m_DisableStorageDRSCheckBox.Checked = False

                        'disable and clear datastore select
                        Me.m_SelectDatastoreListView.Enabled = False
                        ' Clearing the selection makes GetSelectedItem fall back to the cluster
                        ' even if the checkbox is checked later without a new pick.
                        Me.m_SelectDatastoreListView.SelectedItems.Clear()
                    Else
                        'disable auto datatore select
                        Me.m_DisableStorageDRSCheckBox.Enabled = False
                        ' Here the checkbox is disabled before being checked, so CheckedChanged
                        ' ignores the change and this branch enables the list and preselects the
                        ' first datastore itself.
                        Me.m_DisableStorageDRSCheckBox.Checked = True

                        'enable datastore select
                        Me.m_SelectDatastoreListView.Enabled = True
                        If Me.m_SelectDatastoreListView.Items.Count > 0 Then
                            Me.m_SelectDatastoreListView.Items(0).Selected = True
                        End If
                    End If
                Else
                    'disable auto datatore select
                    Me.m_DisableStorageDRSCheckBox.Enabled = False
                    ' A plain datastore needs no second choice, so the checkbox is reset and
                    ' GetSelectedItem returns the storage row's item.
                    Me.m_DisableStorageDRSCheckBox.Checked = False

                    'disable and clear datastore select
                    Me.m_SelectDatastoreListView.Enabled = False
                    Me.m_SelectDatastoreListView.Items.Clear()
                    Me.m_SelectDatastoreListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
                End If
            Else
                ' No row selected: the lower list and checkbox are reset so no stale datastore can
                ' be returned.
                Me.m_SelectDatastoreListView.Items.Clear()
                Me.m_SelectDatastoreListView.Enabled = False
                Me.m_DisableStorageDRSCheckBox.Enabled = False
                Me.m_DisableStorageDRSCheckBox.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds args from the cluster and the stored virtual machine list, raises the event and
    ''' returns whatever the handlers left in CanUseStorageDrsRecommendation.
    ''' </summary>
    Private Function CanUseRecommendation(ByVal datastoreCluster As VEStructureItem) As Boolean
        Dim e As New CanUseStorageDrsRecommendationEventArgs(datastoreCluster, Me.m_SelectedVirtualMachines)
        RaiseEvent CanUseDrsRecommendation(Me, e)
        Return e.CanUseStorageDrsRecommendation
    End Function


    ''' <summary>
    ''' Acts only while the checkbox is enabled, so programmatic changes made on a disabled checkbox
    ''' in the selection handler have no effect here.
    ''' </summary>
    Private Sub m_DisableStorageDRSCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DisableStorageDRSCheckBox.CheckedChanged
        If TypeOf sender Is CheckBox Then
            Dim checkBox As CheckBox = DirectCast(sender, CheckBox)
            If checkBox.Enabled Then
                ' Checked means manual placement: the datastore list is enabled and its first row
                ' preselected so a datastore is always chosen when any exist.
                If checkBox.Checked Then
                    'enable datastore select
                    Me.m_SelectDatastoreListView.Enabled = True
                    If Me.m_SelectDatastoreListView.Items.Count > 0 Then
                        Me.m_SelectDatastoreListView.Items(0).Selected = True
                    End If
                Else
                    'disable and clear datastore select
                    Me.m_SelectDatastoreListView.SelectedItems.Clear()
                    ' Unchecked returns to DRS placement, so the manual pick is dropped and the
                    ' list locked.
                    Me.m_SelectDatastoreListView.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking the label toggles the checkbox like a bound label, but never while the checkbox is
    ''' disabled.
    ''' </summary>
    Private Sub m_DisableStorageDRSLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DisableStorageDRSLabel.Click
        If Me.m_DisableStorageDRSCheckBox.Enabled Then
            Me.m_DisableStorageDRSCheckBox.Checked = Not Me.m_DisableStorageDRSCheckBox.Checked
        End If
    End Sub

    ''' <summary>
    ''' Clicking the same column flips the direction and a new column starts ascending; e.g. column
    ''' 1, then 1 again, then 0 gives ascending, descending, ascending.
    ''' </summary>
    Private Sub m_SelectStorageListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles m_SelectStorageListView.ColumnClick
        If Me.m_SelectStorageLastSortedColumn = e.Column Then
            If Me.m_SelectStorageSorting = SortOrder.Ascending Then
                Me.m_SelectStorageSorting = SortOrder.Descending
            Else
                Me.m_SelectStorageSorting = SortOrder.Ascending
            End If
        Else
            Me.m_SelectStorageSorting = SortOrder.Ascending
        End If
        Me.m_SelectStorageLastSortedColumn = e.Column
        ' Assigning a new sorter makes the list view re-sort its rows immediately with the chosen
        ' column and direction.
        Me.m_SelectStorageListView.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.m_SelectStorageSorting, Me.m_CapacityUnit)
    End Sub

    Private Sub m_SelectDatastoreListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles m_SelectDatastoreListView.ColumnClick
        If Me.m_SelectDatastoreLastSortedColumn = e.Column Then
            If Me.m_SelectDatastoreSorting = SortOrder.Ascending Then
                Me.m_SelectDatastoreSorting = SortOrder.Descending
            Else
                Me.m_SelectDatastoreSorting = SortOrder.Ascending
            End If
        Else
            Me.m_SelectDatastoreSorting = SortOrder.Ascending
        End If
        Me.m_SelectDatastoreLastSortedColumn = e.Column
        ' Mirrors the storage list's header handling with its own last column and direction state,
        ' so each list remembers its sort independently.
        Me.m_SelectDatastoreListView.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.m_SelectDatastoreSorting, Me.m_CapacityUnit)
    End Sub
End Class
End Namespace
