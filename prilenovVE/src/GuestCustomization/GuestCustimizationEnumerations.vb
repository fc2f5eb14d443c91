' Defines the option sets for guest customization: license mode, computer naming, IP and DNS
' address sources, credential source and guest OS family. Most of these enums add extra names that
' are aliases of an earlier member, so any spelling compares equal to its target. Converting such
' a value back to text may return any of its names.
Namespace GuestCustomization
    Public Enum GuestServerLicenseMode
        perSeat
        perServer
    End Enum
    Public Enum ComputerNamingMode
        UseComputerName
        UseVirtualMachineName

        'other spellings of the same modes
        Custom = UseComputerName
        ''' <summary>
        ''' Each alias takes its target's value, so Custom, ExplicitName and UserDefined all equal
        ''' 0, and UseVmName equals 1.
        ''' </summary>
        ExplicitName = UseComputerName
        UserDefined = UseComputerName
        MatchTargetObjectName = UseVirtualMachineName
        UseVmName = UseVirtualMachineName
    End Enum
    Public Enum ObtainIPAddress
        DynamicalViaDHCP
        StaticalFromGeneralTab

        'other spellings of the same ways
        ObtainIPAddressViaDHCP = DynamicalViaDHCP
        DontObtainIPAddressViaDHCP = StaticalFromGeneralTab
        FixedIPAddress = StaticalFromGeneralTab
    End Enum
    Public Enum ObtainDNSServerAddress
        DynamicalViaDHCP
        StaticalFromTemplate

        'other spellings of the same ways
        ObtainDNSServerAddressViaDHCP = DynamicalViaDHCP
        DontObtainDNSServerAddressViaDHCP = StaticalFromTemplate
    End Enum
    Public Enum CredentialUseType
        OffTemplate
        ExplicitlySpecified
        RunAsAccount

        'other spellings of the same types
        FromTemplate = OffTemplate
        UseCredentialFromTemplate = OffTemplate
        vAdimistratorAccount = OffTemplate
        Explicit = ExplicitlySpecified
        SpecifiedCredential = ExplicitlySpecified
        UseManuallySpecifiedCredential = ExplicitlySpecified
        UseRunAsAccount = RunAsAccount
    End Enum
    Public Enum GuestOsFamily
        ''' <summary>
        ''' Windows is 0, so an unset GuestOsFamily variable reads as Windows.
        ''' </summary>
        Windows
        Unsupported
        Reserved
    End Enum
End Namespace
