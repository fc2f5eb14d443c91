Namespace GuestCustomization
    Public Enum GuestServerLicenseMode
        perSeat
        perServer
    End Enum
    Public Enum ComputerNamingMode
        UseComputerName
        UseVirtualMachineName
    End Enum
    Public Enum ObtainIPAddress
        DynamicalViaDHCP
        StaticalFromGeneralTab
    End Enum
    Public Enum ObtainDNSServerAddress
        DynamicalViaDHCP
        StaticalFromTemplate
    End Enum
    Public Enum CredentialUseType
        OffTemplate
        ExplicitlySpecified
        RunAsAccount
    End Enum
    ''' <summary>
    ''' Windows is 0, so an unset value of this type reads as Windows rather than Unsupported.
    ''' </summary>
    Public Enum GuestOsFamily
        Windows
        Unsupported
    End Enum
End Namespace
