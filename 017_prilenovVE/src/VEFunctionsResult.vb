''' <summary>
''' Defines the possible results of VE functions 
''' </summary>
Public Enum VEFunctionsResult As Byte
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
  ''' Values 1 to 4 name the failed step, in step order.
  ''' </summary>
  Complete = 100
  ErrorOccurred = 250
End Enum
