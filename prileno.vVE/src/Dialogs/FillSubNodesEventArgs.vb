' Event data that carries a tree item and an initially empty list to which handlers can add that
' item's sub-items.
Namespace Dialogs

    Public Class FillSubNodesEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As TreeItemProperties)
            MyBase.New()

            Me.m_Item = item
            ' Created in the constructor, so SubItems is never Nothing.
            Me.m_SubItems = New List(Of TreeItemProperties)

        End Sub

        Private m_Item As TreeItemProperties
        Public ReadOnly Property Item() As TreeItemProperties
            Get
                Return Me.m_Item
            End Get
        End Property

        Private m_SubItems As List(Of TreeItemProperties)
        Public ReadOnly Property SubItems() As List(Of TreeItemProperties)
            Get
                Return Me.m_SubItems
            End Get
        End Property

    End Class
End Namespace
