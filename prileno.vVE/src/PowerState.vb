''' <summary>
''' State of a virtual machine
''' </summary>
Public Enum PowerState As Byte
  ''' <summary>
  ''' Unknown is zero, so an unset Byte value reads as Unknown.
  ''' </summary>
  Unknown = 0

  'Normal Processing 
  PowerOn = 1
  PowerOff = 2
  Suspended = 3
  Paused = 4

  'In Processing
  Resuming = 5

  'Errors
  Failed = 6
  Missed = 7
  vmDeleted = 8

  'other spellings of the same states
  [On] = PowerOn
  PoweredOn = PowerOn
  vmPoweredOn = PowerOn
  Running = PowerOn
  ACTIVE = PowerOn
  Off = PowerOff
  PoweredOff = PowerOff
  vmPoweredOff = PowerOff
  INACTIVE = PowerOff
  vmSuspended = Suspended
  vmPaused = Paused
  Transitioning = Resuming
  STARTING = Resuming
  Error_ = Failed
  Invalid = Failed
End Enum
