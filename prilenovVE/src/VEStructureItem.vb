Imports prileno.WinCommonLib.Networking

''' <summary>
''' Each constant holds text identical to its own name, so referring to the constant always yields
''' the same key string.
''' </summary>
Public Class VEStructureItemPropertyNames
  Public Const VMPaths As String = "VMPaths"
  Public Const VMNetwork As String = "VMNetwork"
  Public Const VMSubnet As String = "VMSubnet"
  Public Const LogicalNetwork As String = "LogicalNetwork"
  Public Const SCVMMFilePathParts As String = "SCVMMFilePathParts"
  Public Const MinimumMemoryPerVM As String = "MinimumMemoryPerVM"
  Public Const MaximumMemoryPerVM As String = "MaximumMemoryPerVM"
  Public Const SuggestedMaximumMemoryPerVM As String = "SuggestedMaximumMemoryPerVM"
End Class

''' <summary>
''' A node in a tree of items: child items sit in several string-keyed sorted lists, and Properties
''' holds extra values by key.
''' </summary>
Public Class VEStructureItem
  Implements ICloneable

  Public VEType As VirtualEnvironmentType
  Public MyType As VEStructureTypes
  ''' <summary>
  ''' Backing fields for Name, DisplayName and Identifier; the Name and Identifier properties pass
  ''' values through unchanged.
  ''' </summary>
  Private m_Name As String
  Private m_Display As String
  Private m_Identifier As String
  Public CapacityFreeInKB As Long
  Public CapacityTotal As Decimal
  Public CapacityFree As Decimal
  Public Properties As Dictionary(Of String, Object)
  ''' <summary>
  ''' Each sorted list keeps entries ordered by key, and Add rejects a duplicate key. Values must
  ''' not be Nothing, since Copy calls Copy on each one and would throw a NullReferenceException.
  ''' </summary>
  Public Childs As SortedList(Of String, VEStructureItem)
  Public VMsAndTemplates As SortedList(Of String, VEStructureItem)
  Public VMFolders As SortedList(Of String, VEStructureItem)
  Public Networks As SortedList(Of String, VEStructureItem)
  Public Datastores As SortedList(Of String, VEStructureItem)
  Public VAppsAndResPools As SortedList(Of String, VEStructureItem)
  Public Subnets As SortedList(Of String, VEStructureItem)
  ''' <summary>
  ''' Unlike the sorted lists, this list keeps insertion order and allows duplicates; Copy copies
  ''' each entry with VESubnetVLan.Copy.
  ''' </summary>
  Public SubnetVLans As List(Of VESubnetVLan)
  ''' <summary>
  ''' Held as a full item, not a key, so Copy makes a separate copy of it: two items that share one
  ''' LogicalNetwork instance get two distinct copies after copying.
  ''' </summary>
  Public LogicalNetwork As VEStructureItem
  Public NetworkIsolationType As NetworkIsolationTypes
  Public NetworkIsPrivateVLan As Boolean
  Public IsAccessible As Boolean
  Public IsDRSEnabled As Boolean
  Public CapacityFreeLargest As Decimal
  Public PhysicalStorageType As String
  Public IsAvailableForPlacement As Boolean

#Region "Properties"

  ''' <summary>
  ''' Falls back to Name while no display name is set, so after Clear it follows Name.
  ''' </summary>
  Public Property DisplayName As String
    Get
      ' IsNullOrEmpty treats Nothing and an empty string alike, so DisplayName never returns an
      ' empty string while Name is non-empty.
      If String.IsNullOrEmpty(m_Display) Then
        Return Me.Name
      End If
      Return m_Display
    End Get
    Set(ByVal value As String)
      m_Display = value
    End Set
  End Property

  Public Property Name As String
    Get
      Return m_Name
    End Get
    Set(ByVal value As String)
      m_Name = value
    End Set
  End Property

  Public Property Identifier As String
    Get
      Return m_Identifier
    End Get
    Set(ByVal value As String)
      m_Identifier = value
    End Set
  End Property

#End Region
#Region "Constructors"
  Public Sub New()
    Me.Clear()
  End Sub

  ''' <summary>
  ''' Clear runs first so that every other member takes its reset value, and the three arguments are
  ''' then written over it. DisplayName stays unset, so it reads back as ObjectName.
  ''' </summary>
  Public Sub New(ByVal ObjectName As String, ByVal ObjectIdentifier As String, ByVal ObjectType As VEStructureTypes)
    Me.Clear()
    Me.Name = ObjectName
    Me.Identifier = ObjectIdentifier
    Me.MyType = ObjectType
  End Sub
#End Region
#Region "Public Methods"

  ''' <summary>
  ''' Resets every member. Collections become Nothing rather than empty, so callers must check
  ''' them before use. IsAccessible and IsAvailableForPlacement reset to True.
  ''' </summary>
  Public Sub Clear()
    Me.IsAccessible = True
    Me.VEType = VirtualEnvironmentType.None
    Me.MyType = VEStructureTypes.UnKnown
    Me.Identifier = String.Empty
    Me.Name = String.Empty
    ' This goes through the property setter, so m_Display ends up as an empty string rather than
    ' Nothing.
    Me.DisplayName = String.Empty
    Me.Childs = Nothing
    Me.Properties = Nothing
    Me.Networks = Nothing
    Me.Subnets = Nothing
    Me.SubnetVLans = Nothing
    Me.LogicalNetwork = Nothing
    Me.NetworkIsolationType = NetworkIsolationTypes.Unspecified
    Me.NetworkIsPrivateVLan = False
    Me.VMFolders = Nothing
    Me.VMsAndTemplates = Nothing
    Me.Datastores = Nothing
    Me.VAppsAndResPools = Nothing
    Me.CapacityFree = 0
    Me.CapacityTotal = 0
    Me.CapacityFreeInKB = 0
    Me.CapacityFreeLargest = 0
    Me.IsDRSEnabled = False
    Me.PhysicalStorageType = String.Empty
    Me.IsAvailableForPlacement = True
  End Sub
  ''' <summary>
  ''' Returns the deep copy built by Copy.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Return Me.Copy()
  End Function
  ''' <summary>
  ''' Builds a deep copy. Each child collection is rebuilt and its items are copied recursively,
  ''' while collections that are Nothing stay Nothing. The items must form a tree: a cycle through
  ''' any collection or through LogicalNetwork recurses without end.
  ''' </summary>
  Public Function Copy() As VEStructureItem
    ' The constructor runs Clear, so any field not assigned below would keep its reset value;
    ' every field is assigned here.
    Dim VSI As New VEStructureItem
    With VSI
      .IsAccessible = Me.IsAccessible
      .VEType = Me.VEType
      .Name = Me.Name
      .Identifier = Me.Identifier
      ' This reads through the getter, so an empty display name is copied as the current Name.
      ' Renaming the copy later will not change its DisplayName.
      .DisplayName = Me.DisplayName
      .MyType = Me.MyType
      .CapacityFree = Me.CapacityFree
      .CapacityTotal = Me.CapacityTotal
      .CapacityFreeInKB = Me.CapacityFreeInKB
      .CapacityFreeLargest = Me.CapacityFreeLargest
      .IsDRSEnabled = Me.IsDRSEnabled
      .PhysicalStorageType = Me.PhysicalStorageType

      If Me.Childs IsNot Nothing Then
        ' Keys are re-added one by one into a list with the default comparer, in the source's
        ' sorted order.
        .Childs = New SortedList(Of String, VEStructureItem)
        For Each ChildKey As String In Me.Childs.Keys
          ' Each child's Copy recurses into its own lists, so the whole subtree below it is
          ' duplicated.
          .Childs.Add(ChildKey, Me.Childs.Item(ChildKey).Copy)
        Next
      End If
      If Me.Properties IsNot Nothing Then
        ' This is a new dictionary, but its object values are the same instances as in the
        ' source item.
        .Properties = New Dictionary(Of String, Object)
        For Each PropKey As String In Me.Properties.Keys
          .Properties.Add(PropKey, Me.Properties.Item(PropKey))
        Next
      End If
      If Me.Datastores IsNot Nothing Then
        .Datastores = New SortedList(Of String, VEStructureItem)
        For Each DS As String In Me.Datastores.Keys
          .Datastores.Add(DS, Me.Datastores.Item(DS).Copy)
        Next
      End If
      If Me.Networks IsNot Nothing Then
        .Networks = New SortedList(Of String, VEStructureItem)
        For Each NWKey As String In Me.Networks.Keys
          .Networks.Add(NWKey, Me.Networks(NWKey).Copy)
        Next
      End If
      If Me.VMFolders IsNot Nothing Then
        .VMFolders = New SortedList(Of String, VEStructureItem)
        For Each VMFldrKey As String In Me.VMFolders.Keys
          .VMFolders.Add(VMFldrKey, Me.VMFolders.Item(VMFldrKey).Copy)
        Next
      End If
      If Me.VMsAndTemplates IsNot Nothing Then
        .VMsAndTemplates = New SortedList(Of String, VEStructureItem)
        For Each VMTmplKey As String In Me.VMsAndTemplates.Keys
          .VMsAndTemplates.Add(VMTmplKey, Me.VMsAndTemplates.Item(VMTmplKey).Copy)
        Next
      End If
      If Me.VAppsAndResPools IsNot Nothing Then
        .VAppsAndResPools = New SortedList(Of String, VEStructureItem)
        For Each VMTmplKey As String In Me.VAppsAndResPools.Keys
          .VAppsAndResPools.Add(VMTmplKey, Me.VAppsAndResPools.Item(VMTmplKey).Copy)
        Next
      End If
      If Me.Subnets IsNot Nothing Then
        .Subnets = New SortedList(Of String, VEStructureItem)
        For Each SNKey As String In Me.Subnets.Keys
          .Subnets.Add(SNKey, Me.Subnets(SNKey).Copy)
        Next
      End If
      If Me.SubnetVLans IsNot Nothing Then
        .SubnetVLans = New List(Of VESubnetVLan)
        For Each vLan As VESubnetVLan In Me.SubnetVLans
          ' VESubnetVLan.Copy rebuilds each entry through its seven-argument constructor, so the
          ' copied entries share nothing with the source.
          .SubnetVLans.Add(vLan.Copy)
        Next
      End If
      If Me.LogicalNetwork IsNot Nothing Then
        ' The recursion also follows the logical network's own lists and its own LogicalNetwork.
        .LogicalNetwork = Me.LogicalNetwork.Copy
      End If
      .NetworkIsolationType = Me.NetworkIsolationType
      .NetworkIsPrivateVLan = Me.NetworkIsPrivateVLan
      .IsAvailableForPlacement = Me.IsAvailableForPlacement
    End With
    Return VSI
  End Function
  ''' <summary>
  ''' Returns Name, not DisplayName.
  ''' </summary>
  Public Overrides Function ToString() As String
    ' A fresh item gives an empty string here, since Clear sets Name to String.Empty.
    Return Me.Name
  End Function
#End Region
End Class
