''' <summary>
''' Describes the possible results of a clone/create question
''' </summary>
Public Enum CloneCreateResults As Byte
  ''' <summary>
  ''' UnKnown is 0, the default of this Byte enum, so a result that is never assigned reads as
  ''' UnKnown, None or NotCloned.
  ''' </summary>
  UnKnown = 0

  DatastoreMissing = 1
  ParentFolderMissing = 2
  ResourcePoolMissing = 3
  PermissionMissing = 4
  SourceVMMissing = 5
  WrongPowerState = 6

  ''' <summary>
  ''' Complete (100) and ErrorOccurred (250) stand apart from the running codes 1 to 30, so new
  ''' codes can go on from 31 without clashing, as long as they stay within the Byte range of 0 to
  ''' 255.
  ''' </summary>
  Complete = 100
  ErrorOccurred = 250
  WorkStarted = 7
  Pending = 8
  NameNotAvailable = 9
  NameNotValid = 10
  InvalidParameters = 11
  VMExists = 12
  VirtualDiskExists = 13
  SnapshotAlreadyExists = 14
  NoConnection = 15
  NoHostConnection = 16
  NoVMAvailable = 17
  NoStorage = 18
  NotValidateError = 19
  NotReadyToConnect = 20
  NotReadyToCreate = 21
  LiveMigrationDisabled = 22
  ProblemWithNetwork = 23
  Inside4HMachines = 24
  SourceFailed = 25
  NewVMCreated = 26
  CreateAndDeleteFailed = 27
  CloneFailedForAll = 28
  CloneTaskFailed = 29
  CannotStart = 30

  'other spellings of the same results
  None = UnKnown
  ''' <summary>
  ''' Each alias takes its target's number, so it compares equal to that target. ToString on a
  ''' shared value may return any of its names.
  ''' </summary>
  NotCloned = UnKnown
  Successful = Complete
  Successfully = Complete
  Sucess = Complete
  AllSucceeded = Complete
  Cloning_completed = Complete
  NoError = Complete
  VMIsPoweredOn = WrongPowerState
  Machine_Not_Found_In_Inventory = SourceVMMissing
  CannotConnectToEnvironment = NoConnection
  Fail = ErrorOccurred
  UnknownError = ErrorOccurred
  Clone_Unknown_Failure = ErrorOccurred
End Enum
