''' <summary>
''' Types which defines the current VMTools installation and running status
''' </summary>
Public Enum VMToolsStatus As Byte
  NotInstalled = 0
  NotRunning = 1
  ToolsOld = 2
  ToolsOk = 3
  ''' <summary>
  ''' A zeroed value reads as NotInstalled; Unknown sits at the Byte maximum 255.
  ''' </summary>
  Unknown = 255

  'other spellings of the same states
  invalid = Unknown
  TOOLSSTATUS_GT = ToolsOk
  vmToolsInstalled = ToolsOk
  vmToolsNeedsUpgrade = ToolsOld
End Enum
