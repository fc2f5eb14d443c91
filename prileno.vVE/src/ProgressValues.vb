''' <summary>
''' Defines specified progress values
''' </summary>
Public Enum ProgressValues
  ''' <summary>
  ''' Values are grouped by kind, not by declaration order: 1 to 16 are start and step values, 50 to
  ''' 53 item loading, 100 to 102 finishing, 150 to 152 errors, and 200 to 204 cancellation.
  ''' </summary>
  Start = 1
  BeginLoad = 10
  NextLoop = 11
  AddVMOrTempateRow = 50
  LoadVM = 51
  RefreshProperties = 52
  Finish = 100

  ErrorOccurred = 150 'General Error
  VMNotFound = 151

  Canceled = 200
  ItemChanged = 201
  BackgroundworkerStarted = 2
  LoadingMainStarted = 3
  StartProcess = 4
  Running = 12
  StepPerformed = 13
  ChangeValue = 14
  IncreaseProgress = 15
  IncreaseProgressMax = 16
  IncreaseProgressAndAddItem = 53
  LoadingComplete = 101
  BackgroundworkerFinished = 102
  LoadVeStructureException = 152
  BackgroundworkerCancelled = 202
  BackgroundworkerCancelledByButton = 203
  BackgroundworkerCancelledByTree = 204

  'other spellings of the same values
  Finished = Finish
  ''' <summary>
  ''' ExceptionAbort is the general error 150, not LoadVeStructureException (152).
  ''' </summary>
  ExceptionAbort = ErrorOccurred
  Cancel = Canceled
  Cancelled = Canceled
End Enum
