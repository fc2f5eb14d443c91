' Plain record of one network adapter's settings: a MAC address plus IPv4 and IPv6 address, mask
' and gateway arrays, all unchecked public fields.
Namespace GuestCustomization
    Public Class NetworkAdapterIpSetting
        Public MacAddress As String
        Public IPv4Address As String
        Public IPv4SubnetMask As String
        Public IPv4Gateways() As String
        Public IPv6Address As String
        Public IPv6SubnetMask As String
        Public IPv6Gateways() As String
    End Class
End Namespace
