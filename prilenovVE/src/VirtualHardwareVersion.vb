' Unknown is 0, ESX versions take 100–104, and Hyper-V generations take 200–201; Gen1 and Gen2
' alias those.
#Region "VirtualHardwareVersion"
Public Enum VirtualHardwareVersion
    Unknown
    EsxVmVersion4 = 100
    EsxVmVersion7 = 101
    EsxVmVersion8 = 102
    EsxVmVersion9 = 103
    EsxVmVersion10 = 104

    HyperVGeneration1 = 200
    HyperVGenertaion2 = 201

    'other spellings of the same versions
    Gen1 = HyperVGeneration1
    Gen2 = HyperVGenertaion2
End Enum
#End Region
