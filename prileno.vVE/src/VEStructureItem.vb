''' <summary>
''' Represents a node in a tree describing a virtual environment, with a name, identifier, type,
''' capacity figures, a property bag, and child nodes grouped into sorted collections keyed by
''' string. Both constructors call Clear, which leaves every collection as Nothing, so callers must
''' create a collection before adding to it. Clone copies the node and recursively clones every
''' child node, giving an independent subtree. Property values are shared by reference rather than
''' copied. Copy returns the same clone already cast to this type.
''' </summary>
Public Class VEStructureItem
  Implements ICloneable

  Public VEType As VirtualEnvironmentType
  Public MyType As VEStructureTypes
  Public CapacityFreeInKB As Long
  Public CapacityTotal As Decimal
  Public CapacityFree As Decimal

  Private m_Name As String
  Private m_Display As String
  Private m_Identifier As String
  Public Properties As Dictionary(Of String, Object)

  Public Childs As SortedList(Of String, VEStructureItem)
  Public VMsAndTemplates As SortedList(Of String, VEStructureItem)
  Public VMFolders As SortedList(Of String, VEStructureItem)
  Public Networks As SortedList(Of String, VEStructureItem)
  Public Datastores As SortedList(Of String, VEStructureItem)

  Public IsAccessible As Boolean

  ''' <summary>
  ''' Falls back to Name when no display text is set, so a node named "ds1" with no display text
  ''' shows "ds1".
  ''' </summary>
  Public Property DisplayName() As String
    Get
      If String.IsNullOrEmpty(m_Display) Then Return Name
      Return m_Display
    End Get
    Set(ByVal value As String)
      m_Display = value
    End Set
  End Property
  Public Property Name() As String
    Get
      Return m_Name
    End Get

    Set(ByVal value As String)
      m_Name = value
    End Set
  End Property


  Public Property Identifier() As String
    Get
      Return m_Identifier
    End Get
    Set(ByVal value As String)
      m_Identifier = value
    End Set
  End Property

#Region "Constructors"
  Public Sub New()
    Clear()
  End Sub
  Public Sub New(ByVal ObjectName As String, ByVal ObjectIdentifier As String, ByVal ObjectType As VEStructureTypes)
    Clear()
    Name = ObjectName
    Identifier = ObjectIdentifier
    MyType = ObjectType
  End Sub
#End Region
#Region "Methods (5)"
  Public Sub Clear()
    IsAccessible = True
    VEType = VirtualEnvironmentType.None
    MyType = VEStructureTypes.UnKnown
    Identifier = String.Empty
    Name = String.Empty
    ' After Clear the display text is empty, so DisplayName reports Name until a display value is
    ' assigned.
    DisplayName = String.Empty
    Childs = Nothing
    Properties = Nothing
    Networks = Nothing
    VMFolders = Nothing
    VMsAndTemplates = Nothing
    Datastores = Nothing
    ' Assigning Nothing to these numeric fields sets them to zero.
    CapacityFree = Nothing
    CapacityTotal = Nothing
    CapacityFreeInKB = Nothing
  End Sub
  Public Function Clone() As Object Implements ICloneable.Clone
    ' The new node starts cleared, so a collection is only created below when the source has one,
    ' and a Nothing collection stays Nothing in the copy.
    Dim TmpNew As New VEStructureItem

    With TmpNew
      .IsAccessible = IsAccessible
      .VEType = VEType
      .Name = Name
      .Identifier = Identifier
      ' This reads through the getter, so a source without display text gives the copy an explicit
      ' display equal to Name; renaming the copy later leaves its DisplayName unchanged.
      .DisplayName = DisplayName
      .MyType = MyType
      .CapacityFree = CapacityFree
      .CapacityTotal = CapacityTotal
      .CapacityFreeInKB = CapacityFreeInKB

      If Childs IsNot Nothing Then
        .Childs = New SortedList(Of String, VEStructureItem)
        For Each TmpKey As String In Childs.Keys
          ' Each child clones its own subtree, so the whole tree below this node is copied. Keys
          ' are reused unchanged, so the sort order is preserved.
          .Childs.Add(TmpKey, DirectCast(Childs.Item(TmpKey).Clone, VEStructureItem))
        Next
      End If

      If Properties IsNot Nothing Then
        .Properties = New Dictionary(Of String, Object)
        For Each TmpKey As String In Properties.Keys
          ' Only the dictionary is new. The values are the same object references, so a mutable
          ' value changed through the clone also changes in the original.
          .Properties.Add(TmpKey, Properties.Item(TmpKey))
        Next
      End If

      If Datastores IsNot Nothing Then
        .Datastores = New SortedList(Of String, VEStructureItem)
        For Each TmpKey As String In Datastores.Keys
          .Datastores.Add(TmpKey, DirectCast(Datastores.Item(TmpKey).Clone, VEStructureItem))
        Next
      End If

      If Networks IsNot Nothing Then
        .Networks = New SortedList(Of String, VEStructureItem)
        For Each TmpKey As String In Networks.Keys
          .Networks.Add(TmpKey, DirectCast(Networks.Item(TmpKey).Clone, VEStructureItem))
        Next
      End If

      If VMFolders IsNot Nothing Then
        .VMFolders = New SortedList(Of String, VEStructureItem)
        For Each TmpKey As String In VMFolders.Keys
          .VMFolders.Add(TmpKey, DirectCast(VMFolders.Item(TmpKey).Clone, VEStructureItem))
        Next
      End If

      If VMsAndTemplates IsNot Nothing Then
        .VMsAndTemplates = New SortedList(Of String, VEStructureItem)
        For Each TmpKey As String In VMsAndTemplates.Keys
          .VMsAndTemplates.Add(TmpKey, DirectCast(VMsAndTemplates.Item(TmpKey).Clone, VEStructureItem))
        Next
      End If

    End With

    Return TmpNew
  End Function

  ''' <summary>
  ''' Returns the clone already cast to this type, so callers need no cast of their own.
  ''' </summary>
  Public Function Copy() As VEStructureItem
    Return DirectCast(Clone, VEStructureItem)
  End Function

#End Region

End Class
