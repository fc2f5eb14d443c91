''' <summary>
''' A node in a tree of disk volume folders, holding its host and datastore items and its name, with
''' a link back to its parent and child folders kept sorted by string key.
''' </summary>
Public Class VEDiskVolumeFolder
  Public Host As VEStructureItem
  Public Datastore As VEStructureItem
  Public Name As String
  Public ParentFolder As VEDiskVolumeFolder
  Public ReadOnly SubFolders As SortedList(Of String, VEDiskVolumeFolder)

  Public Sub New()
    Me.New(String.Empty)
  End Sub
  Public Sub New(id As String)
    Me.Host = Nothing
    Me.Datastore = Nothing
    Me.Name = String.Empty
    Me.ParentFolder = Nothing
    Me.SubFolders = New SortedList(Of String, VEDiskVolumeFolder)
  End Sub
End Class
