''' <summary>
''' Defines the possible options for creating new virtual disks
''' </summary>
Public Enum VirtualDiskOptions As Byte
  ''' <summary>
  ''' None (zero) is the unset default, separate from DoNotCreateVirtualDisk.
  ''' </summary>
  None = 0
  CreateNewVirtualDisk = 1
  DoNotCreateVirtualDisk = 2

  'other spellings of the same options
  CreateDisk = CreateNewVirtualDisk
  CreateWithOutDisk = DoNotCreateVirtualDisk
End Enum
