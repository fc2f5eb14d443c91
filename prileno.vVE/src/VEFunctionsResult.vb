''' <summary>
''' Defines the possible results of VE functions 
''' </summary>
Public Enum VEFunctionsResult As Byte
  ''' <summary>
  ''' Unknown is 0, the default of this Byte enum, so a result that is never set reads as Unknown.
  ''' </summary>
  Unknown = 0

  'Step 1
  ConnectionFailed = 1
  'Step 2
  PermissionFailed = 2
  'Step 3
  PowerStateFailed = 3
  'Step 4
  VMToolsFailed = 4

  ''' <summary>
  ''' Complete (100) and ErrorOccurred (250) stand apart, so ObjectNotFound and NotSupported
  ''' continue the low codes at 5 and 6.
  ''' </summary>
  Complete = 100
  ErrorOccurred = 250
  ObjectNotFound = 5
  NotSupported = 6

  'other spellings of the same results
  Success = Complete
  Successful = Complete
  FunctionCompleted = Complete
  Executed = Complete
  vecReturnValueOK = Complete
  Error_Connection = ConnectionFailed
  Unable_To_Connect = ConnectionFailed
  LackOfPermissions = PermissionFailed
  Permission_Error = PermissionFailed
  NoPowerState = PowerStateFailed
  WrongPowerstate = PowerStateFailed
  vecIllegalPowerStateChange = PowerStateFailed
  VMToolsMissing = VMToolsFailed
  VMToolsNeeded = VMToolsFailed
  Error_ObjectNotFound = ObjectNotFound
  Failed = ErrorOccurred
  DidNotFinish = ErrorOccurred
  ''' <summary>
  ''' All of these failure spellings become ErrorOccurred (250), so the specific cause cannot be
  ''' told apart once the value is stored or compared.
  ''' </summary>
  IsDeployed_Error = ErrorOccurred
  Error_SetSpecification = ErrorOccurred
  vecFailed = ErrorOccurred
  vecFunctionFailed = ErrorOccurred
  vecCannotComplete = ErrorOccurred
  vecUnexpectedError = ErrorOccurred
End Enum
