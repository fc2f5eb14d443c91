''' <summary>
''' Defines supported virtual environment versions
''' </summary>
Public Enum VirtualEnvironmentVersion As Byte
  Unknown = 0

  VMware_2_5_0 = 1
  VMware_3_5_0 = 2
  VMware_4_0_0 = 3
  VMware_4_1_0 = 4

  VMware_5_0_0 = 5
  VMware_5_1_0 = 6
  VMWare_vSphere6 = 7

  ''' <summary>
  ''' Citrix 81 and Microsoft 161 carry no release; only VMware versions are told apart.
  ''' </summary>
  Citrix = 81
  Microsoft = 161
End Enum
