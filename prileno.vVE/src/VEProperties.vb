''' <summary>
''' Properties which are
''' </summary>
Public Enum VEProperties As Byte
  ''' <summary>
  ''' None is the only member, so any other value is undefined here.
  ''' </summary>
  None = 0


End Enum
