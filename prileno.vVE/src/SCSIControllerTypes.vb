''' <summary>
''' Possible SCSI Controller Types
''' </summary>
Public Enum SCSIControllerTypes As Byte
  ''' <summary>
  ''' Same numbering as the comment on VESettings.CreateTemplateSCSIControllerType, 0 to 4.
  ''' </summary>
  None = 0
  BusLogicParallel = 1
  LSILogicParallel = 2
  LSILogicSAS = 3
  VMwareParavirtual = 4
End Enum
