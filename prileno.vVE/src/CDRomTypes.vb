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

  'other spellings of the same types
  None = NoCDRomDVDDrive
  CDRom = IDE
End Enum
