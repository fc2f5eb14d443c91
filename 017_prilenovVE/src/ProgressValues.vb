''' <summary>
''' Defines specified progress values
''' </summary>
Public Enum ProgressValues
  ''' <summary>
  ''' Codes group by range: up to 100 for progress, 150s for errors, 200s for cancel or item
  ''' change.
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
End Enum
