' Shows a hierarchy of VEStructureItem objects in a wrapped TreeView and gives each node an icon
' based on the item's type. LoadData first clears the tree. It then either adds the root as a
' single top node or lists the root's children at top level. Next it walks every level through the
' recursive AddChildNodes and expands the whole tree. Icon indices 0 to 7 refer to the ImageList
' passed to Initialize. The tree's selection is re-raised as this control's own AfterSelect event,
' and VEErrorDescription is a separate holder for error details.
Namespace Controls
Public Class VEBrowser

    Public Sub New()
       MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Events"

	'AfterSelect event
	Public Event AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

#End Region

#Region "Properties"

	Public Property ImageList() As System.Windows.Forms.ImageList
		Get
			Return m_VirtualEnvironmentTreeView.ImageList
		End Get
		Set(ByVal Value As System.Windows.Forms.ImageList)
			m_VirtualEnvironmentTreeView.ImageList = Value
		End Set
	End Property

	Public Property SelectedNode() As System.Windows.Forms.TreeNode
		Get
			Return m_VirtualEnvironmentTreeView.SelectedNode
		End Get
		Set(ByVal Value As System.Windows.Forms.TreeNode)
			m_VirtualEnvironmentTreeView.SelectedNode = Value
		End Set
	End Property

	Public ReadOnly Property Nodes() As System.Windows.Forms.TreeNodeCollection
		Get
			Return m_VirtualEnvironmentTreeView.Nodes
		End Get
	End Property

#End Region

#Region "Methods"

	Public Sub Initialize(ByVal veImageList As ImageList)
		ImageList = veImageList
	End Sub

	'The Display method for the TreeView
	Public Sub LoadData(ByVal rootItem As VEStructureItem, ByVal displayRootNode As Boolean)
		'Clear Everything
		m_VirtualEnvironmentTreeView.Nodes.Clear()
		'Add Root here (break if null)
		If rootItem Is Nothing Then
			' The tree has already been cleared, so a Nothing root leaves it empty.
			Exit Sub
		End If
		Dim nodes As TreeNodeCollection
		' The root node is labelled with Name, but every other node uses DisplayName.
		If displayRootNode Then
			Dim rootNode As TreeNode = Nothing
			rootNode = m_VirtualEnvironmentTreeView.Nodes.Add(rootItem.Identifier, rootItem.Name)
			rootNode.ImageIndex = GetImageIndex(rootItem)
			rootNode.SelectedImageIndex = rootNode.ImageIndex
			rootNode.Tag = rootItem
			nodes = rootNode.Nodes
		Else
			nodes = m_VirtualEnvironmentTreeView.Nodes
		End If
		Dim childItem As VEStructureItem
		For Each childKey As String In rootItem.Childs.Keys
			childItem = CType(rootItem.Childs(childKey), VEStructureItem)
			' The item's Identifier becomes the node key, so nodes can be found by key in the
			' Nodes collection.
			Dim childNode As TreeNode = nodes.Add(childItem.Identifier, childItem.DisplayName)
			childNode.ImageIndex = GetImageIndex(childItem)
			' The selected image matches the normal one, so a node's icon stays the same when it
			' is selected.
			childNode.SelectedImageIndex = childNode.ImageIndex
			' Tag keeps the item so that AfterSelect handlers can read it back from e.Node.Tag.
			childNode.Tag = childItem
			AddChildNodes(childNode, childItem)
		Next
		' Expanding only after the whole build means every level is visible at once.
		m_VirtualEnvironmentTreeView.ExpandAll()
	End Sub

	Public Sub ClearNodes()
		m_VirtualEnvironmentTreeView.Nodes.Clear()
	End Sub

	'A recursive function to add objects and then all its children and so on ..
	Private Sub AddChildNodes(ByVal node As TreeNode, ByVal item As VEStructureItem)
		'add all the childs for this item
		If Not item.Childs Is Nothing Then
			Dim childItem As VEStructureItem
			For Each childKey As String In item.Childs.Keys
				childItem = CType(item.Childs(childKey), VEStructureItem)
				Dim newNode As TreeNode = node.Nodes.Add(childItem.Identifier, childItem.DisplayName)
				newNode.ImageIndex = GetImageIndex(childItem)
				newNode.SelectedImageIndex = newNode.ImageIndex
				newNode.Tag = childItem
				AddChildNodes(newNode, childItem)
			Next
		End If
	End Sub

	Private Function GetImageIndex(ByVal item As VEStructureItem) As Integer
		' Every branch overwrites -1. For example, vServerVirtual gives 3, vSite and vSiteCluster
		' share 1, and any other type gives 0.
		Dim imageIndex As Integer = -1
		Select Case item.MyType
			Case VEStructureTypes.vSite, VEStructureTypes.vSiteCluster
				imageIndex = 1
			Case VEStructureTypes.vServer
				imageIndex = 2
			Case VEStructureTypes.vServerVirtual
				imageIndex = 3
			Case VEStructureTypes.vResourcePool
				imageIndex = 4
			Case VEStructureTypes.vVirtualMachine
				imageIndex = 5
			Case VEStructureTypes.vManagementUnit
				imageIndex = 6
			Case VEStructureTypes.vGroup
				imageIndex = 7
			Case Else
				imageIndex = 0
		End Select
		Return imageIndex
	End Function

#End Region

   Private Sub m_VirtualEnvironmentTreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles m_VirtualEnvironmentTreeView.AfterSelect
      ' The original sender is passed on, so handlers receive the inner TreeView rather than this
      ' control.
      RaiseEvent AfterSelect(sender, e)
   End Sub

End Class

Public Class VEErrorDescription
   Public Sub New()
	End Sub

   Public Property TitleFormat As String = Nothing
   Public Property TitleFormatParams As String() = Nothing
   Public Property ErrorMessage As String = Nothing
	Public Property Exception As Exception

End Class

End Namespace
