' TaskStatus gives the state of a task, and TaskSuccessEvent names the action to run once a task
' has succeeded. Most members are aliases that share the number of a main value, so comparisons go
' by number, not by name.
Imports prileno.vCCAPI

''' <summary>
''' Task Status values
''' </summary>
Public Enum TaskStatus
  '0-99
  [Unknown] = -1
  ''' <summary>
  ''' TaskStatus is backed by Integer so that Unknown can be -1. A TaskStatus that is never assigned
  ''' is therefore 0, which is Queued, not Unknown.
  ''' </summary>
  Queued = 0
  Running = 1
  [Success] = 2
  [ErrorOccurred] = 3
  Cancelled = 4

  '100-999 IDataAccess Errors
  TaskNotFound = 100
  ''' <summary>
  ''' These values are 5 and 6, so they belong to the 0 to 99 state range even though they are
  ''' listed below TaskNotFound.
  ''' </summary>
  FinishedWithFollowUpTasks = 5
  ErrorHandled = 6

  'other spellings of the same states
  None = Unknown
  TaskUnknown = Unknown
  Pending = Queued
  Waiting = Queued
  Idle = Queued
  InProgress = Running
  TaskRunning = Running
  Complete = Success
  Completed = Success
  Finished = Success
  TaskDone = Success
  vtsCompleted = Success
  [Error] = ErrorOccurred
  Errors = ErrorOccurred
  Failed = ErrorOccurred
  FinishedWithError = ErrorOccurred
  TaskError = ErrorOccurred
  vtsError = ErrorOccurred
  ''' <summary>
  ''' vtsWarning is equal to ErrorOccurred, so a warning counts as a failure in any check against
  ''' ErrorOccurred.
  ''' </summary>
  vtsWarning = ErrorOccurred
  Canceled = Cancelled
  TaskCanceled = Cancelled
  vtsCanceled = Cancelled
  Expired = TaskNotFound
End Enum

''' <summary>
''' Possible Events if Task has been successfully finished
''' </summary>
Public Enum TaskSuccessEvent As Byte
  ''' <summary>
  ''' The numbers 8 and 11 are not assigned here, so casting them gives a value with no name.
  ''' </summary>
  [None] = 0
  PowerStateRefresh = 1
  RefreshVMProperties = 2
  PowerOnAndRefreshProperties = 3
  SendVMPropertiesAfterClone = 4
  SendVMPropertiesAfterCreate = 5
  StartFollowUp = 6
  NotifyDeleted = 7
  tseDestroyVM = 9
  StartFollowUpFinished = 10
  RemoveObjectFromStorage = 12

  'other spellings of the same events
  Clone = StartFollowUp
  ''' <summary>
  ''' tseCloneVM and CloneNICScriptCreated equal StartFollowUp (6), while tseCloneVMComplete equals
  ''' SendVMPropertiesAfterClone (4).
  ''' </summary>
  tseCloneVM = StartFollowUp
  CloneNICScriptCreated = StartFollowUp
  tseCloneVMComplete = SendVMPropertiesAfterClone
  tseCreateVMComplete = SendVMPropertiesAfterCreate
  tseDeleteVM = NotifyDeleted
  tsePoweredon = PowerStateRefresh
  tseFailoverComplete = RefreshVMProperties
  EnableDisableVMHA = RefreshVMProperties
End Enum
