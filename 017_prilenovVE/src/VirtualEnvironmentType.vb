''' <summary>
''' Defines the supported virtual environment types
''' </summary>
Public Enum VirtualEnvironmentType As Byte
  ''' <summary>
  ''' None is zero, the default of an unset Byte field.
  ''' </summary>
  None = 0
  VMware = 1
  Citrix = 2
  Microsoft = 3
End Enum
