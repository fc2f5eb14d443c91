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
End Enum
