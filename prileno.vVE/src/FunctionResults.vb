''' <summary>
''' Describes the possible function results
''' </summary>
Public Enum FunctionResults As Byte
  Unknown = 0

  FileNotFound = 1
  CannotConnectEnvironment = 2

  VersionNotSupported = 3

  ConsolePrerequisitesNotInstalled = 4

  Complete = 100
  ''' <summary>
  ''' General errors sit at 250 and up, apart from the specific failures 1 to 4.
  ''' </summary>
  ErrorOccurred = 250
  COMErrorOccurred = 251

  'other spellings of the same results
  Success = Complete
End Enum
