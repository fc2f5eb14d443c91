' Dialog for picking virtual machines from one virtual environment. Choosing an environment in the
' combo box starts a BackgroundWorker, which connects through the VEConnector and fetches a
' VEStructureItem tree; the completion handler then hands that tree to m_VeBrowser. Selecting a
' tree node fills the available list with that node's machines, rebuilds the breadcrumb tool strip
' and refreshes the search hint. Add and Remove move rows into the selected list, and
' m_AlreadySelectedVMs keeps duplicates out. Typing in the search box replaces the available list
' with matches from the selected subtree, or the whole tree, and swaps the breadcrumb path for a
' results label. Callers run Initialize before LoadData and read GetSelectedItems after the dialog
' closes.
Namespace Dialogs
Public Class SelectVMs

#Region "Constants"
    'Fixed item positions in the breadcrumb tool strip
    Private Const BREADCRUMB_IMAGE_LABEL_INDEX As Integer = 0
    ''' <summary>
    ''' LoadBreadcrumbData always rebuilds the strip in this order, and the show/hide helpers and
    ''' the SizeChanged handler find items by these positions, so all of them must change together.
    ''' Index 1 is the drop-down that receives path nodes pushed out for lack of room.
    ''' </summary>
    Private Const BREADCRUMB_ROOT_DROP_DOWN_INDEX As Integer = 1
    ''' <summary>
    ''' Index 2 is the results label, which stays hidden unless a search is running.
    ''' </summary>
    Private Const BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX As Integer = 2
    ''' <summary>
    ''' Everything from index 3 on is the path from the tree root down to the selected node; only
    ''' these items are moved into the drop-down on overflow or hidden during a search.
    ''' </summary>
    Private Const BREADCRUMB_FIRST_PATH_NODE_INDEX As Integer = 3
#End Region

#Region "Public Events"
    ''' <summary>
    ''' Raised on the BackgroundWorker thread, not the UI thread, when the chosen environment has an
    ''' empty user name, so handlers must not touch controls directly. ByRef lets a handler replace
    ''' m_SelectedEnvironment, and the worker then connects with whatever object the field holds.
    ''' </summary>
    Public Event FillEnvironment(ByRef SelectedVE As VirtualEnvironment)
#End Region

#Region "Private Members"
    ''' <summary>
    ''' Set by LoadData. The combo box stores each environment's Index as its key, and
    ''' m_EnvironmentComboBox_SelectedIndexChanged looks the environment up here by that number, so
    ''' the dictionary keys must equal the Index values.
    ''' </summary>
    Private m_Environments As Generic.Dictionary(Of Integer, VirtualEnvironment)
    Private m_MainResources As Global.System.Resources.ResourceManager
    Private m_VEConnector As VEConnector
    Private m_SelectedEnvironment As VirtualEnvironment
    ''' <summary>
    ''' Written on the worker thread in DoWork and read on the UI thread in the completion handler,
    ''' which only touches it after the worker has finished.
    ''' </summary>
    Private m_VMsAndTemplates As VEStructureItem
    Private m_NoEnvironmentSelectedText As String
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses for DoWork and RunWorkerCompleted attach to the
    ''' instance LoadVETree creates; one worker is created lazily and reused for every later
    ''' environment choice.
    ''' </summary>
    Private WithEvents m_BackgroundLoader As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Both formats are filled from MainResources in Initialize and are formatted with a single
    ''' argument, the node or environment name.
    ''' </summary>
    Private m_SearchHintFormat As String = Nothing
    Private m_SearchResultsFormat As String = Nothing
    ''' <summary>
    ''' Initialize derives the hint look from the text box's own font and keeps the original font
    ''' and colour in the text fields, so m_SearchTextBox_Enter can restore them.
    ''' </summary>
    Private m_SearchHintFont As Font = Nothing
    Private m_SearchHintForeColor As Color = Color.Transparent
    Private m_SearchTextFont As Font = Nothing
    Private m_SearchTextForeColor As Color = Color.Transparent
    ''' <summary>
    ''' True while the box shows the hint rather than user input; m_SearchTextBox_TextChanged does
    ''' nothing while it is set, so the hint text is never searched for.
    ''' </summary>
    Private m_SearchHintVisible As Boolean = False
    ''' <summary>
    ''' Holds a BuildKey key for every machine in m_SelectedVMsListView. Add skips a machine whose
    ''' key is already here and Remove drops the key, so the same machine can be picked only once,
    ''' even when it is reached through different tree nodes.
    ''' </summary>
    Private m_AlreadySelectedVMs As Generic.Dictionary(Of String, VirtualMachine)
#End Region

#Region "Private Properties"
    ''' <summary>
    ''' Creates the resource manager on first use and caches it. Initialize reads many strings
    ''' through it, and a base name that does not match the embedded resources makes GetString throw
    ''' MissingManifestResourceException.
    ''' </summary>
    Private ReadOnly Property MainResources() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(m_MainResources, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
                m_MainResources = temp
            End If
            Return m_MainResources
        End Get
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Only the duplicate-tracking dictionary is created here; the connector, captions and image
    ''' lists stay empty until Initialize runs.
    ''' </summary>
    Public Sub New()
        ' This call is required by Windows Form Designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_AlreadySelectedVMs = New Generic.Dictionary(Of String, VirtualMachine)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Sets captions, list columns, image lists and the search box for the connector's environment
    ''' type, and stores the connector for the background load. Must run before LoadData: LoadData
    ''' uses m_NoEnvironmentSelectedText and may select an environment, which starts LoadVETree and
    ''' so needs m_VEConnector.
    ''' </summary>
    Public Sub Initialize(ByVal Connector As VEConnector)
        m_VEConnector = Connector
        ' Only the three listed types get their own window icon; any other type keeps the form's
        ' current icon.
        Select Case Connector.MyType
            Case VirtualEnvironmentType.vVM
                Dim ResourceAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
                Dim VmCatStream As System.IO.Stream = ResourceAssembly.GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico")
                Icon = New System.Drawing.Icon(VmCatStream)
            Case VirtualEnvironmentType.VCXS
                Dim ResourceAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
                Dim XsCatStream As System.IO.Stream = ResourceAssembly.GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico")
                Icon = New System.Drawing.Icon(XsCatStream)
            Case VirtualEnvironmentType.VMSH
                Dim ResourceAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
                Dim VmShCatStream As System.IO.Stream = ResourceAssembly.GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico")
                Icon = New System.Drawing.Icon(VmShCatStream)
        End Select
        ' The title and the environment label are format strings that receive the type name, such
        ' as VCXS.
        Text = String.Format(MainResources.GetString("SelectVMsDialogTitle"), Connector.MyType.ToString)
        m_EnvironmentLabel.Text = String.Format(MainResources.GetString("EnvironmentLabel"), Connector.MyType.ToString)
        m_AddButton.Text() = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Add)
        m_AddButton.Enabled = False
        m_RemoveButton.Text() = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Remove)
        m_RemoveButton.Enabled = False
        m_OkButton.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.dotOk)
        m_CancelButton.Text = prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Cancel)
        ' The placeholder prompt reuses the environment label with mnemonic ampersands and colons
        ' removed, so a label such as "&Environment:" appears as "Environment" inside the prompt.
        m_NoEnvironmentSelectedText = String.Format(prileno.vCCAPI.Resources.ResourcesAccessor.StandardStrings.GetString(prileno.vCCAPI.Resources.StandardStringTypes.Please_select_A_0), m_EnvironmentLabel.Text.Replace("&", String.Empty).Replace(":", String.Empty))

        ' A width of -2 sizes each column to its header text. Ascending sorting keeps rows ordered
        ' by the first column whenever items are added, including during a search.
        With m_AvailableVMsListView
            .View = View.Details
            .CheckBoxes = False
            .LabelEdit = False
            .AllowColumnReorder = True
            .FullRowSelect = True
            .Sorting = SortOrder.Ascending
            .MultiSelect = True
            .Columns.Add(MainResources.GetString("SelectVMsVirtualMachineColumnHeader"), -2, HorizontalAlignment.Left)
            .Columns.Add(MainResources.GetString("SelectVMsHostColumnHeader"), -2, HorizontalAlignment.Left)
            .Columns.Add(MainResources.GetString("SelectVMsDescriptionColumnHeader"), -2, HorizontalAlignment.Left)
            .HeaderStyle = ColumnHeaderStyle.Clickable
        End With

        ' The selected list has one more column than the available list, the environment name at
        ' position 1. m_AddButton_Click therefore shifts host and description one place right, and
        ' GetSelectedItems returns four texts per row.
        With m_SelectedVMsListView
            .View = View.Details
            .CheckBoxes = False
            .LabelEdit = False
            .AllowColumnReorder = True
            .FullRowSelect = True
            .Sorting = SortOrder.Ascending
            .MultiSelect = True
            .Columns.Add(MainResources.GetString("SelectVMsVirtualMachineColumnHeader"), -2, HorizontalAlignment.Left)
            .Columns.Add(String.Format(MainResources.GetString("SelectVMsVirtualEnvironmentColumnHeader"), Connector.MyType.ToString), -2, HorizontalAlignment.Left)
            .Columns.Add(MainResources.GetString("SelectVMsHostColumnHeader"), -2, HorizontalAlignment.Left)
            .Columns.Add(MainResources.GetString("SelectVMsDescriptionColumnHeader"), -2, HorizontalAlignment.Left)
            .HeaderStyle = ColumnHeaderStyle.Clickable
        End With

        Dim ConnectorAssembly As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
        'ImageListe für denBaum
        Dim TreeImages As New System.Windows.Forms.ImageList
        Dim TreeImageSize As New System.Drawing.Size(16, 16)
        With TreeImages
            .ImageSize = TreeImageSize
            .ColorDepth = ColorDepth.Depth32Bit
            ' The image order is fixed: 0 environment, 1 folder, 2 datacenter, 3 VM folder, 4
            ' application, 5 resource pool, 6 cluster, 7 host. The breadcrumb copies TreeNode
            ' ImageIndex values, so BreadcrumbImages must keep the same order.
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.ve.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.folder.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.datacenter.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.folder_vm.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.application.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.resource_pool.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.cluster.ico"), TreeImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.host.ico"), TreeImageSize))
        End With
        m_VeBrowser.Initialize(TreeImages)

        'ImageListe für die Breadcrumbs
        Dim BreadcrumbImages As New System.Windows.Forms.ImageList
        BreadcrumbImages.ColorDepth = ColorDepth.Depth32Bit
        BreadcrumbImages.ImageSize = TreeImageSize
        ' All eight tree images are copied in the same order, because breadcrumb items and
        ' drop-down entries reuse each node's ImageIndex; index 0 is also the fixed image of the
        ' root label.
        BreadcrumbImages.Images.Add(TreeImages.Images(0))
        BreadcrumbImages.Images.Add(TreeImages.Images(1))
        BreadcrumbImages.Images.Add(TreeImages.Images(2))
        BreadcrumbImages.Images.Add(TreeImages.Images(3))
        BreadcrumbImages.Images.Add(TreeImages.Images(4))
        BreadcrumbImages.Images.Add(TreeImages.Images(5))
        BreadcrumbImages.Images.Add(TreeImages.Images(6))
        BreadcrumbImages.Images.Add(TreeImages.Images(7))
        BreadcrumbImages.ImageSize = TreeImageSize
        m_BreadcrumbToolStrip.ImageList = BreadcrumbImages
        m_BreadcrumbToolStrip.ShowItemToolTips = False
        m_BreadcrumbToolStrip.Renderer = New BreadcrumbToolStripRenderer

        'ImageListe für die ListViews
        Dim ListViewImages As New System.Windows.Forms.ImageList
        Dim ListViewImagesMini As New System.Windows.Forms.ImageList
        Dim ListViewImageSize As New System.Drawing.Size(16, 16)
        With ListViewImagesMini
            .ColorDepth = ColorDepth.Depth32Bit
            ' The small list and the large list hold the same six icons in the same order, so the
            ' index from GetVmListViewImageIndex is valid in either view.
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmon.ico"), ListViewImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmoff.ico"), ListViewImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmpause.ico"), ListViewImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmerror.ico"), ListViewImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmnotcreated.ico"), ListViewImageSize))
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.template.ico"), ListViewImageSize))
        End With
        Dim iconSize As Drawing.Size = New Drawing.Size(24, 24)
        With ListViewImages
            .ColorDepth = ColorDepth.Depth32Bit
            'powered on
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmon.ico"), iconSize))
            'powered off
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmoff.ico"), iconSize))
            'suspended
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmpause.ico"), iconSize))
            'In Error State
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmerror.ico"), iconSize))
            'not yet created
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.vmnotcreated.ico"), iconSize))
            'Template
            .Images.Add(New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.template.ico"), iconSize))
        End With
        m_AvailableVMsListView.SmallImageList = ListViewImagesMini
        m_AvailableVMsListView.LargeImageList = ListViewImages
        m_SelectedVMsListView.SmallImageList = ListViewImagesMini
        m_SelectedVMsListView.LargeImageList = ListViewImages

        'ImageList für den Tooolstrip
        Dim SearchImageList As New ImageList
        Dim SearchImageSize As New System.Drawing.Size(16, 16)
        With SearchImageList
            .ImageSize = SearchImageSize
            .ColorDepth = ColorDepth.Depth32Bit
            ' m_SearchTextBox_TextChanged switches between the keys "Search" and "Cancel" to show
            ' whether a search is running.
            .Images.Add("Search", New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.search.ico"), TreeImageSize))
            .Images.Add("Cancel", New System.Drawing.Icon(ConnectorAssembly.GetManifestResourceStream("prileno.vVEResources.close.ico"), TreeImageSize))
        End With
        m_SearchButton.ImageList = SearchImageList
        m_SearchButton.ImageKey = "Search"
        m_SearchButton.ImageAlign = ContentAlignment.MiddleCenter
        ' Search stays disabled until the completion handler has loaded a tree, and it is disabled
        ' again when the placeholder environment is chosen.
        m_SearchButton.Enabled = False
        m_SearchTextBox.Enabled = False
        m_SearchTextFont = m_SearchTextBox.Font
        m_SearchTextForeColor = m_SearchTextBox.ForeColor
        ' The box's normal font and colour are saved first, so the italic grey hint can be built
        ' from them and undone later.
        m_SearchHintFont = New Font(m_SearchTextFont, FontStyle.Italic)
        m_SearchHintForeColor = SystemColors.GrayText
        m_SearchHintFormat = MainResources.GetString("SearchHintMessage")
        m_SearchHintVisible = False
        m_SearchResultsFormat = MainResources.GetString("SearchResultMessage")
    End Sub

    ''' <summary>
    ''' Fills the combo box with a placeholder entry at position 0, followed by the environments
    ''' sorted by name. Each entry is a KeyValuePair whose Key is the environment Index as text and
    ''' whose Value is displayed. Setting SelectedIndex at the end raises SelectedIndexChanged,
    ''' which either starts loading the single environment or clears the dialog.
    ''' </summary>
    Public Sub LoadData(ByVal Environments As Generic.Dictionary(Of Integer, VirtualEnvironment))
        m_Environments = Environments
        m_EnvironmentComboBox.Items.Clear()
        m_EnvironmentComboBox.Items.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(String.Empty, m_NoEnvironmentSelectedText))
        Dim displayList As Generic.SortedList(Of String, VirtualEnvironment) = New Generic.SortedList(Of String, VirtualEnvironment)
        ' For example, two environments called Lab with Index 3 and 7 get the keys "Lab 3" and
        ' "Lab 7". The order compares the whole string, so "Lab 10" would come before "Lab 7".
        For Each environment As VirtualEnvironment In Environments.Values
            ' The list sorts the combo box entries by DisplayName. The index is appended to the
            ' key so that environments with the same DisplayName stay distinct.
            displayList.Add(environment.DisplayName & " " & environment.Index.ToString, environment)
        Next
        For Each environment As VirtualEnvironment In displayList.Values
            m_EnvironmentComboBox.Items.Add(New System.Collections.Generic.KeyValuePair(Of String, String)(environment.Index.ToString, environment.DisplayName))
        Next
        ' These name the KeyValuePair properties, so the box shows Value and the selection handler
        ' reads Key.
        m_EnvironmentComboBox.DisplayMember = "Value"
        m_EnvironmentComboBox.ValueMember = "Key"
        'If there is only one environment, it will be selected
        If displayList.Count = 1 Then
            ' Position 1 is the first real environment, because position 0 is the placeholder.
            m_EnvironmentComboBox.SelectedIndex = 1
            ' Else select the dummy
        Else
            m_EnvironmentComboBox.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns new ListViewItems copied from the selected list, because an item still owned by
    ''' m_SelectedVMsListView cannot be added to another ListView. Each copy keeps all four column
    ''' texts, the image index and the VirtualMachine in Tag. If the dialog was not closed with OK,
    ''' the list is empty.
    ''' </summary>
    Public Function GetSelectedItems() As List(Of ListViewItem)
        Dim Items As New List(Of ListViewItem)
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            For Each Item As ListViewItem In m_SelectedVMsListView.Items
                Dim NewItem As New ListViewItem(Item.SubItems(0).Text)
                For i = 1 To Item.SubItems.Count - 1
                    NewItem.SubItems.Add(Item.SubItems(i).Text)
                Next
                NewItem.ImageIndex = Item.ImageIndex
                NewItem.Tag = Item.Tag
                Items.Add(NewItem)
            Next
        End If
        Return Items
    End Function
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Maps a machine to a position in the ListView image lists built in Initialize. A template
    ''' always gets 5, the template icon, whatever its power state; a powered-off template therefore
    ''' also gives 5. Otherwise PoweredOn and Missed give 0, PoweredOff 1, Paused and Suspended 2,
    ''' Invalid 3, and every other state 4. The initial -1 is always overwritten.
    ''' </summary>
    Private Function GetVmListViewImageIndex(ByVal vm As VirtualMachine) As Integer
        Dim vmImageIndex As Integer = -1

        If vm.IsTemplate = True Then
            vmImageIndex = 5
        Else
            Select Case vm.PowerStatus
                Case PowerState.PoweredOn, PowerState.Missed
                    vmImageIndex = 0
                Case PowerState.PoweredOff
                    vmImageIndex = 1
                Case PowerState.Paused, PowerState.Suspended
                    vmImageIndex = 2
                Case PowerState.Invalid
                    vmImageIndex = 3
                Case Else
                    vmImageIndex = 4
            End Select
        End If
        Return vmImageIndex
    End Function

    ''' <summary>
    ''' Starts the background load for m_SelectedEnvironment and then shows the progress form, which
    ''' m_bgwLoader_RunWorkerCompleted closes in its Finally block. If a load is still running, this
    ''' call starts nothing.
    ''' </summary>
    Private Sub LoadVETree()
        If m_BackgroundLoader Is Nothing Then
            m_BackgroundLoader = New System.ComponentModel.BackgroundWorker
        End If

        m_BackgroundLoader.WorkerReportsProgress = True
        m_BackgroundLoader.WorkerSupportsCancellation = True

        If m_BackgroundLoader.IsBusy() <> True Then
            ' The UI thread's culture is passed along so DoWork can apply it to the worker thread,
            ' and resource lookups there use the same language.
            m_BackgroundLoader.RunWorkerAsync(Global.System.Threading.Thread.CurrentThread.CurrentUICulture)
            VEHelperClass.StartProgressFormModal(Me)
        End If
        Return
    End Sub

    ''' <summary>
    ''' Replaces the available list with the machines directly under the node's VEStructureItem;
    ''' machines of deeper nodes are not included. Children without a "VirtualMachine" property of
    ''' type VirtualMachine are skipped. If the node's Tag is not a VEStructureItem, the list is
    ''' left unchanged.
    ''' </summary>
    Private Sub LoadAvailableVMsAndTemplates(ByVal selectedNode As TreeNode)
        If (Not selectedNode Is Nothing) AndAlso (TypeOf selectedNode.Tag Is VEStructureItem) Then
            Dim SelectedVEStructureTreeItem As VEStructureItem = DirectCast(selectedNode.Tag, VEStructureItem)

            m_AvailableVMsListView.Items.Clear()

            If ((Not SelectedVEStructureTreeItem.VMsAndTemplates Is Nothing)) Then
                For Each VEStructureChild As VEStructureItem In SelectedVEStructureTreeItem.VMsAndTemplates.Values
                    If VEStructureChild.Properties.ContainsKey("VirtualMachine") Then
                        If TypeOf VEStructureChild.Properties.Item("VirtualMachine") Is VirtualMachine Then
                            Dim chvm As VirtualMachine = DirectCast(VEStructureChild.Properties.Item("VirtualMachine"), VirtualMachine)
                            Dim newItem As New ListViewItem(VEStructureChild.DisplayName)
                            newItem.Tag = chvm
                            Dim hostName As String = String.Empty
                            ' A machine without a host gets an empty host column instead of
                            ' failing.
                            If Not (chvm.VMHost Is Nothing) Then hostName = chvm.VMHost.Name
                            newItem.SubItems.Add(hostName)
                            newItem.SubItems.Add(chvm.Description)
                            newItem.ImageIndex = GetVmListViewImageIndex(chvm)
                            m_AvailableVMsListView.Items.Add(newItem)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the whole breadcrumb strip: the three fixed items first, then one item per node
    ''' from the tree root down to selectedNode. With Nothing, only the fixed items appear. Path
    ''' items that do not fit are moved into the root drop-down. If a search is running, the path is
    ''' hidden again behind the results label.
    ''' </summary>
    Private Sub LoadBreadcrumbData(ByVal selectedNode As TreeNode)
        ' erstmal ggf. vorhandene Elemente der ToolStrip entfernen
        m_BreadcrumbToolStrip.Items.Clear()

        'create the root entry
        Dim rootLabel As New ToolStripLabel
        With rootLabel
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .ImageScaling = ToolStripItemImageScaling.None
            .AutoSize = True
            .Margin = New Padding(0, 0, 0, 3)
        End With
        m_BreadcrumbToolStrip.Items.Add(rootLabel)
        ' 0 is the environment icon; when a path exists, it is replaced below by the icon of the
        ' selected node.
        rootLabel.ImageIndex = 0

        'create the root drop down for navigating up in the tree
        Dim rootDropDownButton As New ToolStripDropDownButton
        With rootDropDownButton
            .DisplayStyle = ToolStripItemDisplayStyle.Image
            .ImageScaling = ToolStripItemImageScaling.None
            .AutoSize = True
            .Margin = New Padding(0, 0, 0, 3)
            AddHandler .DropDownOpening, AddressOf Me.rootDropDownButton_DropDownOpening
            ' The Tag holds the tree's root node collection; rootDropDownButton_DropDownOpening
            ' lists these nodes each time the menu opens.
            .Tag = Me.m_VeBrowser.Nodes
        End With
        m_BreadcrumbToolStrip.Items.Add(rootDropDownButton)

        'create the search result label, shown when users enters text into the search textbox
        Dim searchResultsLabel As New ToolStripLabel
        With searchResultsLabel
            .DisplayStyle = ToolStripItemDisplayStyle.Text
            .ImageScaling = ToolStripItemImageScaling.None
            .AutoSize = True
            .Margin = New Padding(0, 0, 0, 3)
            ' Stays hidden until ShowBreadcrumbSearchResultsLabel gives it text.
            .Visible = False
        End With
        m_BreadcrumbToolStrip.Items.Add(searchResultsLabel)

        If Not selectedNode Is Nothing Then
            'Rekursiv Baum traversieren bis zur Wurzel und umgekehrt Breadcrumb aufbauen.
            Dim currentNode As TreeNode = selectedNode
            Dim breadcrumbNodesStack As Generic.Stack(Of TreeNode) = New Generic.Stack(Of TreeNode)
            ' Pushing from the selected node up to the root and then popping yields root-first
            ' order. Example: selecting VM-folder under Folder under Datacenter pushes VM-folder,
            ' Folder, Datacenter, and Datacenter is popped first.
            breadcrumbNodesStack.Push(currentNode)
            While Not (currentNode.Parent Is Nothing)
                breadcrumbNodesStack.Push(currentNode.Parent)
                currentNode = currentNode.Parent
            End While

            ' In breadcrumbNodesStack.Pop() liegt jetzt der Wurzelknoten des Tree, gefolgt von dessen Kinderknoten usw...
            currentNode = Nothing
            While breadcrumbNodesStack.Count > 0
                currentNode = breadcrumbNodesStack.Pop()

                'Create button for current node
                Dim newItem As ToolStripItem = Nothing
                ' A leaf node gets a plain button. A node with children gets a split button: its
                ' face selects the node, and its arrow lists the children, filled only when the
                ' menu opens.
                If (currentNode.Nodes Is Nothing) OrElse (currentNode.Nodes.Count = 0) Then
                    ' Current node does not have children, so create clickable button
                    newItem = New ToolStripButton
                    AddHandler newItem.Click, AddressOf Me.toolStripItem_Click
                Else
                    ' Create drop down button with handler to populate menu
                    Dim newSplitButton As ToolStripSplitButton = New ToolStripSplitButton
                    newSplitButton.DropDownDirection = ToolStripDropDownDirection.BelowRight
                    'Standardmäßig ist ButtonClick gleich dem Click Handler
                    AddHandler newSplitButton.ButtonClick, AddressOf Me.toolStripItem_Click
                    AddHandler newSplitButton.DropDownOpening, AddressOf Me.splitButton_DropDownOpening
                    newItem = newSplitButton
                End If

                ' Set button properites and add it to container
                With newItem
                    .AutoSize = True
                    .Margin = New Padding(0, 0, 0, 3)
                    .Text = currentNode.Text
                    .Tag = currentNode
                    .ImageIndex = currentNode.ImageIndex
                    .ImageScaling = ToolStripItemImageScaling.None
                    'Am letzten Eintrag das Symbol verändern
                    If breadcrumbNodesStack.Count = 0 Then
                        rootLabel.ImageIndex = currentNode.ImageIndex
                    End If

                    ' Path items show text only; the node icon appears only on the root label,
                    ' which takes it from the last popped node, the selected one.
                    .DisplayStyle = ToolStripItemDisplayStyle.Text
                    m_BreadcrumbToolStrip.Items.Add(newItem)
                End With
            End While

            'again, if size of the next added item is greater then the remaining space in the breadcrumb area,
            'the next added item is not placed in the drop down menu but into the breadcrumb toolstrip
            'this would cause an endless loop, so in those cases, just stop 
            Dim lastAddedItem As ToolStripItem = m_BreadcrumbToolStrip.Items(m_BreadcrumbToolStrip.Items.Count - 1)
            ' Placement None means the strip could not place the last path item. Each pass moves
            ' the leftmost path item (index 3) into the root drop-down as a menu item with the
            ' same text, Tag and image, then disposes the original. The loop ends when the last
            ' item is placed or no path items remain.
            While lastAddedItem.Placement = ToolStripItemPlacement.None
                If m_BreadcrumbToolStrip.Items.Count <= BREADCRUMB_FIRST_PATH_NODE_INDEX Then Exit While
                Dim itemToMove As ToolStripItem = m_BreadcrumbToolStrip.Items(BREADCRUMB_FIRST_PATH_NODE_INDEX)
                Dim newMenuItem As ToolStripMenuItem = New ToolStripMenuItem()
                newMenuItem.Text = itemToMove.Text
                newMenuItem.Tag = itemToMove.Tag
                newMenuItem.ImageIndex = itemToMove.ImageIndex
                newMenuItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                AddHandler newMenuItem.Click, AddressOf Me.toolStripItem_Click

                ' add dummy item to prevent empty drop down menus and to activate drop down event of breadcrumb menu item
                If TypeOf itemToMove Is ToolStripDropDownItem Then
                    newMenuItem.DropDownItems.Add(New ToolStripMenuItem("Dummy"))
                    newMenuItem.DropDownDirection = ToolStripDropDownDirection.Right
                    AddHandler newMenuItem.DropDownOpening, AddressOf Me.splitButton_DropDownOpening
                End If
                rootDropDownButton.DropDownItems.Add(newMenuItem)
                m_BreadcrumbToolStrip.Items.Remove(itemToMove)
                itemToMove.Dispose()
            End While

            'create a separator between nodes an search results and mark it as node item, so it is made invisible whenever node items are hidden
            If rootDropDownButton.HasDropDownItems Then rootDropDownButton.DropDownItems.Add(New ToolStripSeparator())
        End If

        ' Every item just created is visible, so a running search must hide the path again. While
        ' the hint is shown, the box text is not a search and is ignored.
        If Me.m_SearchHintVisible = False Then
            If Not String.IsNullOrEmpty(Me.m_SearchTextBox.Text) Then
                'A new node is selected and the search text is not empty, so search results along the new selected node must be visualized
                ShowBreadcrumbSearchResultsLabel()
                HideBreadcrumbNodeItems()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Either reruns the user's search against the new selection, or puts into the box a hint
    ''' naming the node, or the environment when no node is selected. If there is no search and no
    ''' name, nothing changes.
    ''' </summary>
    Private Sub LoadSearchTextBoxHint(ByVal selectedNode As TreeNode)
        Dim nodeName As String = Nothing
        'if a node is selected, take its name as part of hint message
        If Not selectedNode Is Nothing Then
            nodeName = selectedNode.Text
        ElseIf Not Me.m_SelectedEnvironment Is Nothing Then
            'if not selected a node so far, but an environment is selected, take the environment's name as part of the hint message
            'Use the DisplayName and not the DbName, so it matches the name displayed in the breadcrumb
            nodeName = Me.m_SelectedEnvironment.DisplayName
        End If
        If Not m_SearchHintVisible AndAlso Not String.IsNullOrEmpty(m_SearchTextBox.Text) Then
            'search text was entered, so it is kept and searched again along the new selected node
            m_SearchTextBox_TextChanged(m_SearchTextBox, EventArgs.Empty)
        ElseIf Not String.IsNullOrEmpty(nodeName) Then
            'if a node is selected, a search makes sense and a search hint can be provided
            'initalize fonts, color and text of the search text box to hint properties
            m_SearchHintVisible = True
            m_SearchTextBox.Font = m_SearchHintFont
            m_SearchTextBox.ForeColor = m_SearchHintForeColor
            m_SearchTextBox.Text = String.Format(m_SearchHintFormat, nodeName)
        End If
    End Sub

    ''' <summary>
    ''' Fills and shows the label at index 2 with the results text for the selected node, or for the
    ''' environment when no node is selected; if neither exists, the label is shown with the text it
    ''' already had. The count and type checks cover a strip that was cleared, as happens when the
    ''' placeholder environment is chosen.
    ''' </summary>
    Private Sub ShowBreadcrumbSearchResultsLabel()
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX AndAlso _
            TypeOf m_BreadcrumbToolStrip.Items(BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX) Is ToolStripLabel Then
            Dim label As ToolStripLabel = DirectCast(m_BreadcrumbToolStrip.Items(BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX), ToolStripLabel)
            If Not Me.m_VeBrowser.SelectedNode Is Nothing Then
                label.Text = String.Format(m_SearchResultsFormat, Me.m_VeBrowser.SelectedNode.Text)
            ElseIf Not Me.m_SelectedEnvironment Is Nothing Then
                'if no node is selected, an environment is selected and search searches on many results
                'Use the DisplayName and not the DbName, so it matches the name displayed in the breadcrumb
                label.Text = String.Format(m_SearchResultsFormat, Me.m_SelectedEnvironment.DisplayName)
            End If
            label.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Empties and hides the results label when the search box is cleared, with the same checks for
    ''' a cleared strip.
    ''' </summary>
    Private Sub HideBreadcrumbSearchResultsLabel()
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX AndAlso _
            TypeOf m_BreadcrumbToolStrip.Items(BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX) Is ToolStripLabel Then
            Dim label As ToolStripLabel = DirectCast(m_BreadcrumbToolStrip.Items(BREADCRUMB_SEARCH_RESULTS_LABEL_INDEX), ToolStripLabel)
            label.Text = String.Empty
            label.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Walks the root drop-down from its end. The root-level entries after the separator stay
    ''' visible, while the separator and the moved path items before it are hidden; without a
    ''' separator, nothing in the drop-down is hidden. Then every path item from index 3 on is
    ''' hidden, leaving only the image label, the drop-down and the results label.
    ''' </summary>
    Private Sub HideBreadcrumbNodeItems()
        'hides the drop down elements of the root drop down menu, so search results could be viewed without navigating 
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_ROOT_DROP_DOWN_INDEX AndAlso _
            TypeOf m_BreadcrumbToolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX) Is ToolStripDropDownItem Then
            Dim rootDropDownButton As ToolStripDropDownItem = DirectCast(m_BreadcrumbToolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX), ToolStripDropDownItem)
            ' iterate through all items of root drop down, starting at the last down until a marker (ToolStripSeparator) was found -> next step: hide all node items
            Dim markerFound As Boolean = False
            If rootDropDownButton.DropDownItems.Count > 0 Then
                For index As Integer = rootDropDownButton.DropDownItems.Count - 1 To 0 Step -1
                    Dim item As ToolStripItem = rootDropDownButton.DropDownItems(index)
                    If TypeOf item Is ToolStripSeparator Then
                        markerFound = True
                        item.Visible = False
                    ElseIf markerFound AndAlso TypeOf item Is ToolStripMenuItem AndAlso TypeOf item.Tag Is TreeNode Then
                        'all node items before the marker must be hidden
                        item.Visible = False
                    End If
                Next
            End If
        End If
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_FIRST_PATH_NODE_INDEX Then
            'the path nodes shown in the breadcrumb must be hidden as well
            For index As Integer = BREADCRUMB_FIRST_PATH_NODE_INDEX To m_BreadcrumbToolStrip.Items.Count - 1
                Dim itm As ToolStripItem = m_BreadcrumbToolStrip.Items(index)
                itm.Visible = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Undoes HideBreadcrumbNodeItems entry for entry: the same backward walk shows the separator
    ''' and the moved path items before it, and every path item from index 3 on is shown again.
    ''' </summary>
    Private Sub ShowBreadcrumbNodeItems()
        'shows the drop down elements of the root drop down menu again, after search results were viewed
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_ROOT_DROP_DOWN_INDEX AndAlso _
            TypeOf m_BreadcrumbToolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX) Is ToolStripDropDownItem Then
            Dim rootDropDownButton As ToolStripDropDownItem = DirectCast(m_BreadcrumbToolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX), ToolStripDropDownItem)
            ' iterate through all items of root drop down, starting at the last down until a marker (ToolStripSeparator) was found -> next step: show all node items
            Dim markerFound As Boolean = False
            If rootDropDownButton.DropDownItems.Count > 0 Then
                For index As Integer = rootDropDownButton.DropDownItems.Count - 1 To 0 Step -1
                    Dim item As ToolStripItem = rootDropDownButton.DropDownItems(index)
                    If TypeOf item Is ToolStripSeparator Then
                        markerFound = True
                        item.Visible = True
                    ElseIf markerFound AndAlso TypeOf item Is ToolStripMenuItem AndAlso TypeOf item.Tag Is TreeNode Then
                        'all node items before the marker must be shown
                        item.Visible = True
                    End If
                Next
            End If
        End If
        If m_BreadcrumbToolStrip.Items.Count > BREADCRUMB_FIRST_PATH_NODE_INDEX Then
            'the path nodes in the breadcrumb must be shown as well
            For index As Integer = BREADCRUMB_FIRST_PATH_NODE_INDEX To m_BreadcrumbToolStrip.Items.Count - 1
                Dim itm As ToolStripItem = m_BreadcrumbToolStrip.Items(index)
                itm.Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that appends to m_AvailableVMsListView, without clearing it, every
    ''' machine under this node and its descendants whose display name, description or host name
    ''' contains the text. String.Contains is case-sensitive, so "web" does not find "WebServer". If
    ''' a node's Tag is not a VEStructureItem, that node and its whole subtree are skipped.
    ''' </summary>
    Private Sub SearchNodeRecursive(ByVal node As TreeNode, ByVal searchText As String)
        If (Not node Is Nothing) AndAlso (TypeOf node.Tag Is VEStructureItem) Then
            Dim SelectedVEStructureTreeItem As VEStructureItem = DirectCast(node.Tag, VEStructureItem)

            If ((Not SelectedVEStructureTreeItem.VMsAndTemplates Is Nothing)) Then
                For Each VEStructureChild As VEStructureItem In SelectedVEStructureTreeItem.VMsAndTemplates.Values
                    If VEStructureChild.Properties.ContainsKey("VirtualMachine") Then
                        If TypeOf VEStructureChild.Properties.Item("VirtualMachine") Is VirtualMachine Then
                            Dim chvm As VirtualMachine = DirectCast(VEStructureChild.Properties.Item("VirtualMachine"), VirtualMachine)
                            Dim hostName As String = String.Empty
                            If Not (chvm.VMHost Is Nothing) Then hostName = chvm.VMHost.Name
                            If Not (Me.StringContains(VEStructureChild.DisplayName, searchText) OrElse _
                                    Me.StringContains(chvm.Description, searchText) OrElse _
                                    Me.StringContains(hostName, searchText)) Then
                                Continue For
                            End If
                            Dim newItem As New ListViewItem(VEStructureChild.DisplayName)
                            newItem.Tag = chvm
                            newItem.SubItems.Add(hostName)
                            newItem.SubItems.Add(chvm.Description)
                            newItem.ImageIndex = GetVmListViewImageIndex(chvm)
                            m_AvailableVMsListView.Items.Add(newItem)
                        End If
                    End If
                Next
            End If
            For Each child As TreeNode In node.Nodes
                Me.SearchNodeRecursive(child, searchText)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Nothing on either side counts as no match, so a machine without a description or host is
    ''' still tested on its other fields. An empty string2 would match every non-null string1, but
    ''' the search handler only calls this with non-empty text.
    ''' </summary>
    Private Function StringContains(ByVal string1 As String, ByVal string2 As String) As Boolean
        If string1 Is Nothing OrElse string2 Is Nothing Then Return False
        Return string1.Contains(string2)
    End Function

    ''' <summary>
    ''' Builds the key "DBIndex#DisplayName#Identifier#Name". Example: a machine with Identifier
    ''' vm-12 and Name Web in an environment with DBIndex 4 named Lab gives "4#Lab#vm-12#Web".
    ''' Without an environment, the first two parts are empty: "##vm-12#Web".
    ''' </summary>
    Private Function BuildKey(ByVal vm As VirtualMachine) As String
        Dim indexVal As String = String.Empty
        Dim nameVal As String = String.Empty
        If Not vm.VMVirtualEnvironment Is Nothing Then
            indexVal = vm.VMVirtualEnvironment.DBIndex.ToString
            nameVal = vm.VMVirtualEnvironment.DisplayName
        End If

        Return String.Format("{0}#{1}#{2}#{3}", indexVal, nameVal, vm.Identifier, vm.Name)
    End Function

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Runs on the worker thread. It adopts the caller's UI culture, lets FillEnvironment handlers
    ''' fill in a missing user name, then connects and stores the VM-and-template view in
    ''' m_VMsAndTemplates for the completion handler.
    ''' </summary>
    Private Sub m_BackgroundLoader_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles m_BackgroundLoader.DoWork
        Threading.Thread.CurrentThread.CurrentUICulture = DirectCast((e.Argument), Globalization.CultureInfo)
        If Not m_SelectedEnvironment Is Nothing Then
            ' An empty user name is the only trigger for FillEnvironment; an environment that
            ' already has a user name goes straight to the connection.
            If String.IsNullOrEmpty(m_SelectedEnvironment.Username) = True Then
                RaiseEvent FillEnvironment(m_SelectedEnvironment)
            End If
            ' Cleared before connecting, so a failed connection leaves Nothing and the completion
            ' handler skips loading the tree.
            m_VMsAndTemplates = Nothing
            If m_VEConnector.ConnectEnvironment(m_SelectedEnvironment) <> True Then
                Exit Sub
            End If
            m_VMsAndTemplates = m_VEConnector.GetVmAndTemplatesView(Nothing, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork. On success it loads the structure into m_VeBrowser,
    ''' resets the breadcrumb and the hint to the environment level, and enables searching. Errors
    ''' are logged with a source chosen by the connector's type.
    ''' </summary>
    Private Sub m_bgwLoader_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_BackgroundLoader.RunWorkerCompleted
        Try
            ' An exception thrown in DoWork arrives in e.Error and is thrown again here, so this
            ' Catch logs it as well as failures in this UI-thread block. Finally closes the
            ' progress form on every path, including the early Return.
            If Not e.Error Is Nothing Then Throw e.Error
            If Not m_VMsAndTemplates Is Nothing Then
                ' Cleared first, because the list may still show machines from the previously
                ' loaded environment.
                m_AvailableVMsListView.Items.Clear()
                m_VeBrowser.LoadData(m_VMsAndTemplates, False)
                ' Nothing as the node gives a breadcrumb with only the fixed items and a hint
                ' naming the selected environment.
                LoadBreadcrumbData(Nothing)
                LoadSearchTextBoxHint(Nothing)
                m_SearchTextBox.Enabled = True
                m_SearchButton.Enabled = True
                Return
            End If
        Catch ex As Exception
            Dim errorSource As prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource
            ' Any type other than the three listed falls back to the general browse source.
            Select Case m_VEConnector.MyType
                Case VirtualEnvironmentType.vVM
                    errorSource = prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.VE_Browse_vVM
                Case VirtualEnvironmentType.VCXS
                    errorSource = prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.VE_Browse_vCXS
                Case VirtualEnvironmentType.VMSH
                    errorSource = prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.VE_Browse_vMSH
                Case Else
                    errorSource = prileno.vCCCommonLib.ExceptionHandler.vCCExceptionSource.VE_Browse
            End Select
            prileno.vCCCommonLib.ExceptionHandler.vCCException.LogError(prileno.vCCCommonLib.ExceptionHandler.vCCExceptionType.dbErrorSQL, ex, errorSource, MainResources.GetString("ErrorAssignVM"), True)
        Finally
            VEHelperClass.StopProgressForm()
        End Try
    End Sub

    ''' <summary>
    ''' Every tree selection, whether made by mouse, breadcrumb button or drop-down entry, refreshes
    ''' the list, the breadcrumb and the hint in this order. The hint step comes last because during
    ''' a search it reruns the search, which replaces the list just loaded.
    ''' </summary>
    Private Sub m_VeBrowser_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_VeBrowser.AfterSelect
        Dim selectedNode As TreeNode = e.Node
        LoadAvailableVMsAndTemplates(selectedNode)
        LoadBreadcrumbData(selectedNode)
        LoadSearchTextBoxHint(selectedNode)
    End Sub

    ''' <summary>
    ''' Shared Click handler for breadcrumb buttons, split-button faces and drop-down menu items.
    ''' Each carries its TreeNode in Tag, and selecting that node in the tree view raises
    ''' AfterSelect, which rebuilds everything. Clicking the node that is already selected does
    ''' nothing.
    ''' </summary>
    Private Sub toolStripItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripItem Then
            Dim currentItem As ToolStripItem = DirectCast(sender, ToolStripItem)
            If TypeOf (currentItem.Tag) Is TreeNode Then
                Dim currentNode As TreeNode = DirectCast(currentItem.Tag, TreeNode)
                If currentNode.IsSelected = False Then
                    Me.m_VeBrowser.m_VirtualEnvironmentTreeView.SelectedNode = currentNode
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the root drop-down every time it opens. Menu items after the separator, or all
    ''' menu items when there is no separator, are removed and disposed, while the moved path items
    ''' above the separator stay. The root-level nodes from Tag are then appended as new menu items.
    ''' </summary>
    Private Sub rootDropDownButton_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripDropDownItem Then
            Dim dropDownButton As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
            ' remove old menu items, e.g. childs of any already selected node
            If dropDownButton.DropDownItems.Count > 0 Then
                For itemIndex As Integer = dropDownButton.DropDownItems.Count - 1 To 0 Step -1
                    Dim item As ToolStripItem = dropDownButton.DropDownItems(itemIndex)
                    If TypeOf item Is ToolStripSeparator Then
                        'stop deleting menu items, if marker was found
                        Exit For
                    ElseIf TypeOf item Is ToolStripMenuItem Then
                        dropDownButton.DropDownItems.RemoveAt(itemIndex)
                        item.Dispose()
                    End If
                Next
            End If

            'set image list as parent image list takes standard image list from toolstrip items
            dropDownButton.DropDown.ImageList = dropDownButton.GetCurrentParent.ImageList
            'insert child nodes of root node, the user could see and select other children than the root node has selected
            If TypeOf dropDownButton.Tag Is TreeNodeCollection Then
                Dim nodes As TreeNodeCollection = DirectCast(dropDownButton.Tag, TreeNodeCollection)
                For Each node As TreeNode In nodes
                    Dim newItem As New ToolStripMenuItem
                    newItem.Text = node.Text
                    newItem.Tag = node
                    newItem.ImageIndex = node.ImageIndex
                    ' Makes MenuStrip show also images
                    newItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    AddHandler newItem.Click, AddressOf Me.toolStripItem_Click
                    dropDownButton.DropDownItems.Add(newItem)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the submenu of a split button or a moved menu item from its node's direct children
    ''' each time it opens. Clear also removes the "Dummy" placeholder added in LoadBreadcrumbData.
    ''' Each child entry selects its node through toolStripItem_Click.
    ''' </summary>
    Private Sub splitButton_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf sender Is ToolStripDropDownItem Then
            Dim dropDownButton As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
            ' In any case delete all items
            dropDownButton.DropDownItems.Clear()

            'set image list as parent image list takes standard image list from toolstrip items
            dropDownButton.DropDown.ImageList = dropDownButton.GetCurrentParent.ImageList
            ' ignore any request without children
            If TypeOf dropDownButton.Tag Is TreeNode Then
                Dim treeNode As TreeNode = DirectCast(dropDownButton.Tag, TreeNode)
                If Not treeNode.Nodes Is Nothing AndAlso treeNode.Nodes.Count > 0 Then
                    For Each currentNode As TreeNode In treeNode.Nodes
                        Dim menuItem As New ToolStripMenuItem()
                        menuItem.Text = currentNode.Text
                        menuItem.Tag = currentNode
                        menuItem.ImageIndex = currentNode.ImageIndex
                        menuItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                        AddHandler menuItem.Click, AddressOf Me.toolStripItem_Click
                        dropDownButton.DropDownItems.Add(menuItem)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the breadcrumb for the new width. If path items exist, the strip is rebuilt for
    ''' the node of its last item, so items move into or back out of the drop-down. If exactly the
    ''' three fixed items remain, the whole path was moved, and the rebuild uses the deepest moved
    ''' node, the menu item just before the separator. Without a separator, as when no node is
    ''' selected, nothing is rebuilt.
    ''' </summary>
    Private Sub m_BreadcrumbToolStrip_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_BreadcrumbToolStrip.SizeChanged
        If TypeOf sender Is ToolStrip Then
            Dim toolStrip As ToolStrip = DirectCast(sender, ToolStrip)
            'if last item was added into drop down menu set breadcrump to last added entry to provide maximal breadcrumb path visualization 
            If Not toolStrip.Items Is Nothing Then
                If toolStrip.Items.Count > BREADCRUMB_FIRST_PATH_NODE_INDEX Then
                    Dim lastitem As ToolStripItem = toolStrip.Items(toolStrip.Items.Count - 1)
                    If TypeOf lastitem.Tag Is TreeNode Then
                        Dim lastnode As TreeNode = DirectCast(lastitem.Tag, TreeNode)
                        LoadBreadcrumbData(lastnode)
                    End If
                ElseIf toolStrip.Items.Count = BREADCRUMB_FIRST_PATH_NODE_INDEX Then
                    'if not the first node of a path is visible, then search for the first node in the root drop down menu and load this path, as soon as it is viewable in the breadcrumb
                    'the item <> toolstripseparator isnecessary, because it is the marker for node items in the drop down menu
                    If TypeOf toolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX) Is ToolStripDropDownItem Then
                        Dim markerFound As Boolean = False
                        Dim rootDropDownButton As ToolStripDropDownItem = DirectCast(toolStrip.Items(BREADCRUMB_ROOT_DROP_DOWN_INDEX), ToolStripDropDownItem)
                        If rootDropDownButton.DropDownItems.Count > 0 Then
                            For index As Integer = rootDropDownButton.DropDownItems.Count - 1 To 0 Step -1
                                Dim item As ToolStripItem = rootDropDownButton.DropDownItems(index)
                                If TypeOf item Is ToolStripSeparator Then
                                    markerFound = True
                                ElseIf markerFound AndAlso TypeOf item Is ToolStripMenuItem AndAlso TypeOf item.Tag Is TreeNode Then
                                    'ToolStripMenuItem shall not be a marker and the next existing node path shall be loaded in the breadcrumb
                                    Dim lastnode As TreeNode = DirectCast(item.Tag, TreeNode)
                                    LoadBreadcrumbData(lastnode)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The placeholder at position 0 and -1 (no selection) clear the breadcrumb, the list, the
    ''' search box and the tree, and forget the environment. Any other entry becomes
    ''' m_SelectedEnvironment and starts LoadVETree. The selected list and m_AlreadySelectedVMs are
    ''' kept, so machines from several environments can be collected in one session.
    ''' </summary>
    Private Sub m_EnvironmentComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_EnvironmentComboBox.SelectedIndexChanged
        If (m_EnvironmentComboBox.SelectedIndex > 0) AndAlso (TypeOf m_EnvironmentComboBox.SelectedItem Is System.Collections.Generic.KeyValuePair(Of String, String)) Then
            Dim kvp As System.Collections.Generic.KeyValuePair(Of String, String) = DirectCast(m_EnvironmentComboBox.SelectedItem, System.Collections.Generic.KeyValuePair(Of String, String))
            ' Convert.ToInt32 turns the stored Key text back into the Index that LoadData wrote.
            Me.m_SelectedEnvironment = Me.m_Environments(Convert.ToInt32(kvp.Key))
            LoadVETree()
        Else
            m_BreadcrumbToolStrip.Items.Clear()
            m_AvailableVMsListView.Items.Clear()
            Me.m_SearchTextBox.Text = String.Empty
            Me.m_SearchTextBox.Enabled = False
            Me.m_SearchButton.Enabled = False
            Me.m_VeBrowser.ClearNodes()
            m_SelectedEnvironment = Nothing
        End If
    End Sub

    ''' <summary>
    ''' GetSelectedItems returns rows only after this handler has set OK.
    ''' </summary>
    Private Sub m_OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_OkButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel makes GetSelectedItems return an empty list.
    ''' </summary>
    Private Sub m_CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Add is enabled only while at least one available machine is selected; clearing that
    ''' selection after an add disables it again.
    ''' </summary>
    Private Sub m_AvailableVMsListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AvailableVMsListView.SelectedIndexChanged
        If Not m_AvailableVMsListView.SelectedItems Is Nothing AndAlso m_AvailableVMsListView.SelectedItems.Count > 0 Then
            m_AddButton.Enabled = True
        Else
            m_AddButton.Enabled = False
        End If
    End Sub

    Private Sub m_SelectedVMsListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SelectedVMsListView.SelectedIndexChanged
        If Not m_SelectedVMsListView.SelectedItems Is Nothing AndAlso m_SelectedVMsListView.SelectedItems.Count > 0 Then
            m_RemoveButton.Enabled = True
        Else
            m_RemoveButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies each selected available machine into the selected list and inserts the current
    ''' environment's DisplayName as the second column. A machine whose BuildKey key is already
    ''' recorded is skipped without notice. The selection in the selected list is cleared first, so
    ''' afterwards only the newly added rows are highlighted.
    ''' </summary>
    Private Sub m_AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_AddButton.Click
        If Not m_AvailableVMsListView.SelectedItems Is Nothing AndAlso m_AvailableVMsListView.SelectedItems.Count > 0 Then
            m_SelectedVMsListView.SelectedItems.Clear()
            For Each selectedItem As ListViewItem In m_AvailableVMsListView.SelectedItems
                If TypeOf (selectedItem.Tag) Is VirtualMachine Then
                    Dim currentVM As VirtualMachine = DirectCast(selectedItem.Tag, VirtualMachine)
                    Dim key As String = Me.BuildKey(currentVM)
                    If m_AlreadySelectedVMs.ContainsKey(key) = False Then
                        ' The available columns are name, host and description; here they become
                        ' name, environment, host and description, so SubItems 1 and 2 move to
                        ' positions 2 and 3.
                        Dim newItem As New ListViewItem(selectedItem.SubItems(0).Text)
                        newItem.SubItems.Add(m_SelectedEnvironment.DisplayName)
                        newItem.SubItems.Add(selectedItem.SubItems(1).Text)
                        newItem.SubItems.Add(selectedItem.SubItems(2).Text)
                        newItem.ImageIndex = selectedItem.ImageIndex
                        newItem.Tag = selectedItem.Tag
                        m_SelectedVMsListView.Items.Add(newItem)
                        'Add each new added item to the selected items list, so next initiated add operation will not duplicate entries
                        newItem.Selected = True
                        m_AlreadySelectedVMs.Add(key, currentVM)
                    End If
                End If
            Next
            m_AvailableVMsListView.SelectedItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Removes every selected row together with its key in m_AlreadySelectedVMs, so the same
    ''' machine can be added again later. A row whose Tag is not a VirtualMachine is removed without
    ''' touching the dictionary.
    ''' </summary>
    Private Sub m_RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RemoveButton.Click
        If Not m_SelectedVMsListView.SelectedItems Is Nothing AndAlso m_SelectedVMsListView.SelectedItems.Count > 0 Then
            For Each selectedItem As ListViewItem In m_SelectedVMsListView.SelectedItems
                If TypeOf (selectedItem.Tag) Is VirtualMachine Then
                    Dim currentVM As VirtualMachine = DirectCast(selectedItem.Tag, VirtualMachine)
                    Dim key As String = Me.BuildKey(currentVM)
                    If m_AlreadySelectedVMs.ContainsKey(key) Then
                        m_AlreadySelectedVMs.Remove(key)
                    End If
                End If
                m_SelectedVMsListView.Items.Remove(selectedItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while the hint is shown. Empty text ends the search: the button shows the
    ''' search icon, the path returns, and the list goes back to the selected node's machines, or is
    ''' emptied when no node is selected. Any other text starts a new search: the button shows the
    ''' cancel icon, the results label replaces the path, and matches come from the selected subtree
    ''' or from every root node. Each keystroke reruns the full search.
    ''' </summary>
    Private Sub m_SearchTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SearchTextBox.TextChanged
        If (TypeOf sender Is TextBox) AndAlso Not Me.m_SearchHintVisible Then
            Dim textbox As TextBox = DirectCast(sender, TextBox)
            If String.IsNullOrEmpty(textbox.Text) Then
                'empty search, so clear list view
                Me.m_SearchButton.ImageKey = "Search"
                HideBreadcrumbSearchResultsLabel()
                ShowBreadcrumbNodeItems()
                If Not Me.m_VeBrowser.SelectedNode Is Nothing Then
                    'no new node selected, so return nodes of the selected node
                    LoadAvailableVMsAndTemplates(Me.m_VeBrowser.SelectedNode)
                Else
                    Me.m_AvailableVMsListView.Items.Clear()
                End If
            Else
                'new search, so clear list view and search the tree
                Me.m_SearchButton.ImageKey = "Cancel"
                m_AvailableVMsListView.Items.Clear()
                ShowBreadcrumbSearchResultsLabel()
                HideBreadcrumbNodeItems()
                If Not Me.m_VeBrowser.SelectedNode Is Nothing Then
                    'may be an node is selected, so search only along its path
                    SearchNodeRecursive(Me.m_VeBrowser.SelectedNode, textbox.Text)
                Else
                    'may be not a node is selected, so search the whole tree
                    For Each node As TreeNode In Me.m_VeBrowser.m_VirtualEnvironmentTreeView.Nodes
                        SearchNodeRecursive(node, textbox.Text)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The text is emptied while the flag is still True, so the resulting TextChanged is ignored;
    ''' clearing the flag first would run the empty-search branch and reload the list. The saved
    ''' font and colour then replace the hint look.
    ''' </summary>
    Private Sub m_SearchTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_SearchTextBox.Enter
        'remove search hint when a user selects the control textbox for entering a search string
        If TypeOf sender Is TextBox Then
            Dim textbox As TextBox = DirectCast(sender, TextBox)
            If Me.m_SearchHintVisible Then
                textbox.Text = String.Empty
                textbox.Font = Me.m_SearchTextFont
                textbox.ForeColor = Me.m_SearchTextForeColor
                Me.m_SearchHintVisible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only an empty box gets the hint back; text left in the box keeps its search results. The
    ''' hint names the selected node, or the environment when no node is selected.
    ''' </summary>
    Private Sub m_SearchTextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SearchTextBox.Leave
        'show search hint if a search string was skipped without searching or searching nothing
        If TypeOf sender Is TextBox Then
            Dim textbox As TextBox = DirectCast(sender, TextBox)
            If String.IsNullOrEmpty(textbox.Text) Then
                LoadSearchTextBoxHint(Me.m_VeBrowser.SelectedNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focusing the box lets m_SearchTextBox_Enter remove a visible hint. Emptying the text then
    ''' runs the empty-search branch of TextChanged, which restores the path and the node's machine
    ''' list; this is how the cancel icon ends a search.
    ''' </summary>
    Private Sub m_SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_SearchButton.Click
        'button lable will be changed to cancel if search text was provided or text is available in search text bx, so by clicking the cancel button the search text and the search results will be removed
        If Not m_SearchTextBox Is Nothing Then
            m_SearchTextBox.Focus()
            m_SearchTextBox.Text = String.Empty
        End If
    End Sub
#End Region

End Class
End Namespace
