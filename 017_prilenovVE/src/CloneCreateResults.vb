''' <summary>
''' Describes the possible results of a clone/create question
''' </summary>
Public Enum CloneCreateResults As Byte
  UnKnown = 0

  ''' <summary>
  ''' Values 1 to 6 each name one missing precondition; Complete is 100, errors 250.
  ''' </summary>
  DatastoreMissing = 1
  ParentFolderMissing = 2
  ResourcePoolMissing = 3
  PermissionMissing = 4
  SourceVMMissing = 5
  WrongPowerState = 6

  Complete = 100
  ErrorOccurred = 250
End Enum
