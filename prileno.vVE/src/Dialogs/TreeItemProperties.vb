Imports System.Collections.Generic

Namespace Dialogs

''' <summary>
''' Represents a item in the nodes instanced
''' </summary>
''' <remarks>
''' Since this class holds all information required for arranging the tree
''' the nodes provides, some information is explicitly assigned there to 
''' that node is enabled or disabled
''' </remarks>
Public Class TreeItemProperties
    ''' <summary>
    ''' Node type names
    ''' </summary>
    Public Enum TreeItemType
        ''' <summary>
        ''' Server computer
        ''' </summary>
        Server
        ''' <summary>
        ''' Specified Share on this box
        ''' </summary>
        Share
        ''' <summary>
        ''' Disk volume
        ''' </summary>
        DiskVolume
        ''' <summary>
        ''' A folder child below a share
        ''' </summary>
        Folder
        ''' <summary>
        ''' Identifies a error message from the background thread which collects the tree items
        ''' </summary>
        ErrorItem
    End Enum

    ''' <summary>
    ''' Displayable Name of the tree item
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' Name displayed in the treeview node
    ''' </summary>
    Public DisplayName As String
    ''' <summary>
    ''' Node type
    ''' </summary>
    Public NodeType As TreeItemType
    ''' <summary>
    ''' Any useful pointer
    ''' </summary>
    Public Tag As Object
    ''' <summary>
    ''' Pointer to a parent node
    ''' </summary>
    Public ParentItem As TreeItemProperties
    ''' <summary>
    ''' A pointer to the children of a selected node
    ''' </summary>
    Public ReadOnly SubItems As List(Of TreeItemProperties)
    ''' <summary>
    ''' Indicates if this item should be enabled
    ''' </summary>
    Public IsEnabled As Boolean
    ''' <summary>
    ''' Indicates if this object has child objects
    ''' </summary>
    Public HasSubItemsMaybe As Boolean

    ''' <summary>
    ''' Initializes the class with required values
    ''' </summary>
    ''' <param name="Name">Specifies the name of the item</param>
    ''' <param name="DisplayName">Specifies the displayname whic should be set as node text later</param>
    ''' <param name="NodeType">Specifies the node type id for the icon info</param>
    ''' <param name="Tag">Specifies a tag with any information which should be connected at this node</param>
    Public Sub New(ByVal Name As String, ByVal DisplayName As String, ByVal NodeType As TreeItemType, ByVal Tag As Object)
        Me.Name = Name
        Me.DisplayName = DisplayName
        Me.NodeType = NodeType
        Me.Tag = Tag
        Me.ParentItem = Nothing
        Me.SubItems = New List(Of TreeItemProperties)
        Me.IsEnabled = True
        Me.HasSubItemsMaybe = True
    End Sub

    ''' <summary>
    ''' Returns the full path to this item
    ''' </summary>
    Public Function GetPath() As String
        ' Walks up through Share and Folder parents and stops after the first item of any other
        ' type. For example, Server "srv" > Share "data" > Folder "docs" gives "\\srv\data\docs".
        ' A Share or Folder chain with no parent gives a path without the "\\" prefix.
        Dim sPath As String = String.Empty
        Dim oActualItem As TreeItemProperties = Me
        While oActualItem IsNot Nothing
            ' An item with an empty Name adds nothing to the path, and the next ancestor then
            ' starts it.
            If String.IsNullOrEmpty(sPath) Then
                sPath = oActualItem.Name
            Else
                ' Trailing backslashes are trimmed from ancestors, so a volume named "C:\"
                ' followed by "docs" gives "C:\docs" rather than "C:\\docs". The starting item's
                ' own Name is not trimmed.
                sPath = String.Format("{0}\{1}", oActualItem.Name.TrimEnd(CChar("\")), sPath)
            End If
            'Add the server entry
            If oActualItem.NodeType = TreeItemType.Server Then
                ' Leading backslashes are removed first, so a server name stored as "\\srv" still
                ' yields exactly two backslashes.
                sPath = String.Format("\\{0}", sPath.TrimStart(CChar("\")))
            End If

            If oActualItem.NodeType = TreeItemType.Folder OrElse oActualItem.NodeType = TreeItemType.Share Then
                oActualItem = oActualItem.ParentItem
            Else
                oActualItem = Nothing
            End If
        End While

        Return sPath
    End Function
End Class

End Namespace
