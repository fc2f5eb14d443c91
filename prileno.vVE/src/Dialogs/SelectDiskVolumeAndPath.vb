' Shows a tree of server, disk volume and folder items and lets the user pick one below the root.
' LoadData builds nodes from an item hierarchy that is already filled. Nodes whose children are
' not yet known get a single placeholder child, so the tree shows them as expandable. When such a
' node is expanded, ExpandNode raises FillSubNodesEvent so the host can supply the children, then
' replaces the placeholder with real nodes. LoadData records each node it creates against its
' item, which lets SelectedItem map an item back to a node. Initialize should run before LoadData,
' because it sets the placeholder caption and the image list that later nodes use.
Option Explicit On
Option Strict On

Imports System.Resources
Imports prileno.vCCAPI
Imports prileno.vCCAPI.Resources

Namespace Dialogs

    Public Delegate Sub FillSubNodesEventHandler(ByVal sender As Object, ByVal e As FillSubNodesEventArgs)

    Public Class SelectDiskVolumeAndPath
        ''' <summary>
        ''' Raised by ExpandNode with args for the node's item; after the handlers return,
        ''' ExpandNode reads the SubItems collection of the args to build the child nodes.
        ''' </summary>
        Public Event FillSubNodesEvent As FillSubNodesEventHandler

        Private m_resMain As ResourceManager
        Private m_SavedCursor As Cursor = Nothing
        ''' <summary>
        ''' Used as the node key of the placeholder child; ExpandNode treats a node as unfilled
        ''' exactly when its only child has this key.
        ''' </summary>
        Private Const DUMMY_NODE_NAME = "#dummy#"
        Private m_DummyNodeDisplayName As String = String.Empty

        'This hashtable holds the references to the nodes that have been added to the TreeView.
        'They are needed to select the SelectedNode according to SelectedItem property
        Private m_TreeNodesOfTreeItems As New Dictionary(Of TreeItemProperties, TreeNode)

        ''' <summary>
        ''' Created lazily from the vVEResources assembly on first read, so the assembly is loaded
        ''' only when a string is needed; the setter lets a different manager be supplied.
        ''' </summary>
        Private Property MainResources() As ResourceManager
            Get
                If (m_resMain Is Nothing) Then
                    m_resMain = New ResourceManager("prileno.vVEResources.MainStringResources", System.Reflection.Assembly.Load("vVEResources"))
                End If
                Return m_resMain
            End Get
            Set(ByVal value As ResourceManager)
                m_resMain = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns Nothing for nodes without an item tag, such as error nodes, as well
        ''' as when nothing is selected.
        ''' </summary>
        Public Property SelectedItem() As TreeItemProperties
            Get
                If (m_FolderPathTreeView.SelectedNode IsNot Nothing AndAlso TypeOf (m_FolderPathTreeView.SelectedNode.Tag) Is TreeItemProperties) Then
                    Return DirectCast(m_FolderPathTreeView.SelectedNode.Tag, TreeItemProperties)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As TreeItemProperties)
                If (value Is Nothing) Then
                    m_FolderPathTreeView.SelectedNode = Nothing
                ElseIf (m_TreeNodesOfTreeItems.ContainsKey(value)) Then
                    m_FolderPathTreeView.SelectedNode = m_TreeNodesOfTreeItems.Item(value)
                Else
                    ' The item has no recorded node, so collect it and its ancestors on a stack
                    ' until an ancestor with a recorded node is found; that node becomes the
                    ' starting point.
                    Dim itemStack = New Stack(Of TreeItemProperties)
                    Dim nextItemProperties = value
                    Dim nextTreeNode As TreeNode = Nothing
                    ' Example: selecting C, whose parent B has no node but whose grandparent A
                    ' does, pushes C and then B and starts at A's node, so B pops before C. If no
                    ' ancestor has a node, nextTreeNode stays Nothing and the selection is left
                    ' unchanged.
                    While (nextItemProperties IsNot Nothing)
                        itemStack.Push(nextItemProperties)
                        If (nextItemProperties.ParentItem IsNot Nothing AndAlso m_TreeNodesOfTreeItems.ContainsKey(nextItemProperties.ParentItem)) Then
                            nextTreeNode = m_TreeNodesOfTreeItems.Item(nextItemProperties.ParentItem)
                            nextItemProperties = Nothing
                        Else
                            nextItemProperties = nextItemProperties.ParentItem
                        End If
                    End While

                    ' Walk down one level per pass: fill and expand the current node, then look
                    ' for the child matching the next item by Name and NodeType. Children filled
                    ' through the event may be different objects from the requested items, so
                    ' identity cannot be used.
                    While (nextTreeNode IsNot Nothing)
                        ExpandNode(nextTreeNode, False)
                        Dim nextItemToSelect = itemStack.Pop
                        Dim continueLoop = True
                        For Each nextNode As TreeNode In nextTreeNode.Nodes
                            If (TypeOf (nextNode.Tag) Is TreeItemProperties) Then
                                Dim nodeItemProperties = DirectCast(nextNode.Tag, TreeItemProperties)
                                If (nodeItemProperties.Name = nextItemToSelect.Name AndAlso nodeItemProperties.NodeType = nextItemToSelect.NodeType) Then
                                    nextTreeNode = nextNode
                                    continueLoop = False
                                    Exit For
                                End If
                            End If
                        Next
                        ' No child matched, so select the deepest node reached and stop; the
                        ' closest existing ancestor ends up selected.
                        If (continueLoop) Then
                            m_FolderPathTreeView.SelectedNode = nextTreeNode
                            nextTreeNode = Nothing
                        Else
                            ' Matched with nothing left on the stack, so the target is reached;
                            ' otherwise the next pass continues from the matched child.
                            If (itemStack.Count = 0) Then
                                m_FolderPathTreeView.SelectedNode = nextTreeNode
                                nextTreeNode.Expand()
                                nextTreeNode = Nothing
                            End If
                        End If
                    End While
                End If
            End Set
        End Property

        ''' <summary>
        ''' Icons are set only for the three listed environment types, and any other type keeps the
        ''' current form icon.
        ''' </summary>
        Public Sub Initialize(ByVal ServerName As String, ByVal VEType As VirtualEnvironmentType)
            Select Case VEType
                Case VirtualEnvironmentType.vVM
                    Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vvmcategorie.ico"))
                Case VirtualEnvironmentType.vCXS
                    Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vcxscategorie.ico"))
                Case VirtualEnvironmentType.vMSH
                    Me.Icon = New Icon(System.Reflection.Assembly.Load("vVEResources").GetManifestResourceStream("prileno.vVEResources.vmshcategorie.ico"))
            End Select

            Me.Text = MainResources.GetString("TitleSelectDiskVolumeAndPathDialog")
            ' The header resource is a format string whose placeholder receives ServerName.
            m_HeaderLabel.Text = String.Format(MainResources.GetString("HeaderSelectDiskVolumeAndPathDialog"), ServerName)
            m_DummyNodeDisplayName = MainResources.GetString("TreeViewSubNodeDummyName")
            m_OkButton.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.OK)
            m_CancelButton.Text = ResourcesAccessor.StandardStrings.GetString(StandardStringTypes.Cancel)

            Dim resourceAsm As System.Reflection.Assembly = System.Reflection.Assembly.Load("vVEResources")
            Dim imageSize As New Size(16, 16)

            ' The order in which images are added fixes the indices GetImageIndex returns: 0 host,
            ' 1 disk volume, 2 folder, 3 error.
            Dim imgList As New ImageList()
            imgList.ImageSize = imageSize
            imgList.ColorDepth = ColorDepth.Depth32Bit
            imgList.Images.Add(New Icon(resourceAsm.GetManifestResourceStream("prileno.vVEResources.host.ico"), imageSize))
            imgList.Images.Add(New Icon(resourceAsm.GetManifestResourceStream("prileno.vVEResources.folder_vm.ico"), imageSize))
            imgList.Images.Add(New Icon(resourceAsm.GetManifestResourceStream("prileno.vVEResources.folder.ico"), imageSize))
            imgList.Images.Add(New Icon(resourceAsm.GetManifestResourceStream("prileno.vVEResources.error.ico"), imageSize))

            m_FolderPathTreeView.ImageList = imgList
            m_FolderPathTreeView.StateImageList = imgList
        End Sub

        ''' <summary>
        ''' Clears the tree and the node map, then builds nodes depth-first from rootItem using a
        ''' stack of nodes whose items already have SubItems; a Nothing root leaves the tree empty.
        ''' </summary>
        Public Sub LoadData(ByVal rootItem As TreeItemProperties)
            m_FolderPathTreeView.Nodes.Clear()
            m_TreeNodesOfTreeItems.Clear()

            If (rootItem IsNot Nothing) Then
                Dim hostNode = m_FolderPathTreeView.Nodes.Add(rootItem.Name, rootItem.DisplayName)
                hostNode.Tag = rootItem
                hostNode.ImageIndex = GetImageIndex(rootItem)
                hostNode.SelectedImageIndex = hostNode.ImageIndex

                Dim nodeStack = New Stack(Of TreeNode)
                ' A root without known children always gets a placeholder, whatever
                ' HasSubItemsMaybe says, so expanding it asks the host for children.
                If (rootItem.SubItems.Count > 0) Then
                    nodeStack.Push(hostNode)
                Else
                    hostNode.Nodes.Add(DUMMY_NODE_NAME, m_DummyNodeDisplayName)
                End If
                m_TreeNodesOfTreeItems.Add(rootItem, hostNode)
                While (nodeStack.Count > 0)
                    Dim nextNode = nodeStack.Pop
                    Dim nextItemProperties = TryCast(nextNode.Tag, TreeItemProperties)
                    If (nextItemProperties IsNot Nothing) Then
                        For Each childItemProperties In nextItemProperties.SubItems
                            Dim newNode = nextNode.Nodes.Add(childItemProperties.Name, childItemProperties.DisplayName)
                            newNode.Tag = childItemProperties
                            newNode.ImageIndex = GetImageIndex(childItemProperties)
                            newNode.SelectedImageIndex = newNode.ImageIndex
                            ' Disabled items are greyed and get neither children nor a
                            ' placeholder, so they cannot be expanded, but they are still recorded
                            ' in the map.
                            If (childItemProperties.IsEnabled) Then
                                If (childItemProperties.SubItems.Count > 0) Then
                                    nodeStack.Push(newNode)
                                ElseIf (childItemProperties.HasSubItemsMaybe) Then
                                    newNode.Nodes.Add(DUMMY_NODE_NAME, m_DummyNodeDisplayName)
                                End If
                            Else
                                newNode.ForeColor = SystemColors.InactiveCaption
                            End If
                            ' Dictionary.Add throws ArgumentException if an equal item was already
                            ' added, so the hierarchy must not repeat an item.
                            m_TreeNodesOfTreeItems.Add(childItemProperties, newNode)
                        Next childItemProperties
                    End If
                End While
            End If
        End Sub

        ''' <summary>
        ''' Any node type not listed, such as a folder, falls to index 2.
        ''' </summary>
        Private Function GetImageIndex(ByVal item As TreeItemProperties) As Integer
            Select Case item.NodeType
                Case TreeItemProperties.TreeItemType.Server
                    Return 0
                Case TreeItemProperties.TreeItemType.DiskVolume
                    Return 1
                Case TreeItemProperties.TreeItemType.ErrorItem
                    Return 3
                Case Else
                    Return 2
            End Select
        End Function

        ''' <summary>
        ''' Only a node whose sole child is the placeholder is filled. When calledFromExpandedEvent
        ''' is True the tree is already expanding the node, so Expand is not called again.
        ''' </summary>
        Private Sub ExpandNode(ByVal node As TreeNode, ByVal calledFromExpandedEvent As Boolean)
            If (node IsNot Nothing) Then
                If (node.Nodes.Count = 1 AndAlso node.Nodes.Item(0).Name = DUMMY_NODE_NAME) Then
                    'First create an instance of the event args for the current node 
                    'because we have to do something because we don't have Childs.
                    If (TypeOf (node.Tag) Is TreeItemProperties) Then
                        ' Nodes without an item tag, such as error nodes, are never filled.
                        Dim eventArgs = New FillSubNodesEventArgs(DirectCast(node.Tag, TreeItemProperties))

                        'We save the Cursor in cas the code of the event uses it to return an error that should be displayed to the user
                        Dim oldCursor = Me.Cursor
                        Try
                            'Now wen can safely set the Cursor
                            Me.Cursor = Cursors.WaitCursor

                            'Bubble back up to our client code with the current value plus our node. 
                            'If there are values under the current node then add them
                            RaiseEvent FillSubNodesEvent(Me, eventArgs)

                            ' Children are cleared only after the handlers return. If the handlers
                            ' supply no SubItems, the node is left childless and is not expanded.
                            node.Nodes.Clear()
                            If (eventArgs.SubItems.Count > 0) Then
                                For Each nextChildItemProperties In eventArgs.SubItems
                                    Dim newNode = node.Nodes.Add(nextChildItemProperties.Name, nextChildItemProperties.DisplayName)
                                    newNode.Tag = nextChildItemProperties
                                    newNode.ImageIndex = GetImageIndex(nextChildItemProperties)
                                    newNode.SelectedImageIndex = newNode.ImageIndex
                                    ' Error items never get a placeholder, so they cannot be
                                    ' expanded further.
                                    If (nextChildItemProperties.HasSubItemsMaybe AndAlso nextChildItemProperties.NodeType <> TreeItemProperties.TreeItemType.ErrorItem) Then
                                        'if the item has subitems add a dummy node to create an expandable 
                                        newNode.Nodes.Add(DUMMY_NODE_NAME, m_DummyNodeDisplayName)
                                    End If
                                Next
                                If (Not calledFromExpandedEvent) Then
                                    node.Expand()
                                End If
                            End If
                        Catch ex As Exception
                            ' A failing handler or node build replaces the children with one
                            ' untagged error node showing the exception message. Because it has no
                            ' tag, selecting it disables OK.
                            Dim errorMessage = String.Format(MainResources.GetString("ErrorWhileBrowsingFolder"), ex.Message)
                            node.Nodes.Clear()
                            Dim errorNode = node.Nodes.Add(errorMessage)
                            errorNode.ImageIndex = 3
                            errorNode.SelectedImageIndex = 3

                            If (Not calledFromExpandedEvent) Then
                                node.Expand()
                            End If
                        Finally
                            ' Runs on both paths, so the wait cursor never outlives the call.
                            Me.Cursor = oldCursor
                        End Try
                    End If
                ElseIf (Not calledFromExpandedEvent) Then
                    ' An already filled node is expanded directly so that SelectedItem can descend
                    ' through it.
                    node.Expand()
                End If
            End If
        End Sub

        Private Sub m_CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_CancelButton.Click
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End Sub

        Private Sub m_OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_OkButton.Click
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        ''' <summary>
        ''' Also fires when ExpandNode itself calls Expand. By then the placeholder has been
        ''' replaced, so this nested call does nothing.
        ''' </summary>
        Private Sub m_FolderPathTreeView_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_FolderPathTreeView.AfterExpand
            ExpandNode(e.Node, True)
        End Sub

        ''' <summary>
        ''' OK is enabled only for tagged nodes below the root, so neither the root server node nor
        ''' an error node can be confirmed.
        ''' </summary>
        Private Sub m_FolderPathTreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles m_FolderPathTreeView.AfterSelect
            If (e.Node.Level = 0 OrElse Not TypeOf (e.Node.Tag) Is TreeItemProperties) Then
                m_OkButton.Enabled = False
            Else
                m_OkButton.Enabled = True
            End If
        End Sub

    End Class
End Namespace
