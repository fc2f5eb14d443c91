''' <summary>
''' Kind of one part of a file path on a host or library server (see VEFilePathPart)
''' </summary>
Public Enum VEFilePathPartType
  Unspecified = 0
  PhysicalDrive = 1
  LibraryServerShare = 2
  Folder = 3
  ErrorOccurred = 4
  ErrorMessage = ErrorOccurred
End Enum
