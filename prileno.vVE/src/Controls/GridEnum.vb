Imports prileno.vCCCommonLib.Grid

Namespace Controls
  ''' <summary>
  ''' Members number consecutively from Fixed = 0, so inserting one shifts every later value.
  ''' </summary>
  Public Enum GridCols As Byte
    Fixed = 0
    ID
    Name
    Description
    HostCPU
    Memory
    GuestMemory
    DatastoreCapacity
    DatastoreFreeSpace
    PowerStatus
    OSSystem
    UsedCPUMhz
    SelectCol
    EnvironmentName
    HostName
    ToolsStatus
    Parent
    GroupTree
    ObjectName
    vCPU
    UsedStorage
    ProvisionedStorage
    NotSharedStorage
    ''' <summary>
    ''' As the last member, ShowDetails gets 23; the Byte base caps any values added later at 255.
    ''' </summary>
    ShowDetails
  End Enum

  ''' <summary>
  ''' No member sets a value, so numbering starts at 0, and GridStyles.SelectCol (0) differs from
  ''' GridCols.SelectCol (12).
  ''' </summary>
  Friend Enum GridStyles As Byte
    SelectCol
    LockedCol
    EditableCol
#Region "properties concerning database objects, so the grid might act different?"
    ''' <summary>
    ''' StatusCol is 3 and IconCol is 4.
    ''' </summary>
    StatusCol
    IconCol
#End Region

  End Enum
End Namespace
