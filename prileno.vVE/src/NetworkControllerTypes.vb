''' <summary>
''' The possible Network Controller Types
''' </summary>
Public Enum NetworkControllerTypes As Byte
  None = 0
  E1000 = 1
  VMXNET2 = 2
  VMXNET3 = 3
  Flexible = 4
  HyperVLegacy = 5
  HyperV = 6
  E1000e = 7
  ''' <summary>
  ''' VMXNET is 8, not next to VMXNET2 and VMXNET3; match by value.
  ''' </summary>
  VMXNET = 8

  'other spellings of the same types
  Generation1 = HyperVLegacy
  Generation2 = HyperV
  Synthetic = HyperV
  vNIC_Synthetic = HyperV
  VIRTIO = HyperV
  vNIC_External = E1000
End Enum
