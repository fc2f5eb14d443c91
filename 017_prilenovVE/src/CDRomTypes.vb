''' <summary>
''' Defines the possible CDRom Types
''' </summary>
Public Enum CDRomTypes As Byte
  ''' <summary>
  ''' Zero is NoCDRomDVDDrive, so an unset Byte value means no drive.
  ''' </summary>
  NoCDRomDVDDrive = 0
  IDE = 1
  SCSI = 2
End Enum
