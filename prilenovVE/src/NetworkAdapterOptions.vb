' Holds the settings of one virtual network adapter and converts them to and from a single
' delimited string. ToString writes the adapter fields, then the attached network, optionally
' followed by a logical network or first subnet and its first VLAN entry. FromString splits that
' string and rebuilds the object, choosing the shape from the number of fields. Clear resets the
' fields and runs before every parse, so a rejected string leaves a blank adapter. Copy duplicates
' the fields and takes the network from its own Copy method.
Imports System.Collections.Generic
Imports System.Text

Public Class NetworkAdapterOptions

    ''' <summary>
    ''' Field delimiter shared by ToString and FromString, so no serialized value may contain this
    ''' character. A MAC address or network name that did would shift every later field and change
    ''' the count, making FromString misread or reject the string.
    ''' </summary>
    Private Const PROPERTIES_SEPARATOR As Char = "µ"c  'Not ASCII.

    '----------------------------------------------------------------------------
    ' Properties
    '----------------------------------------------------------------------------
    Public AdapterType As NetworkControllerTypes
    Public ConnectAtPowerOn As Boolean
    Public WakeOnLanEnabled As Boolean
    Public UseMACAddress As Boolean
    Public MACAddress As String
    Public Network As VEStructureItem

    '----------------------------------------------------------------------------
    ' Constructors
    '----------------------------------------------------------------------------
    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Builds the adapter by parsing the string through FromString. An empty string or unexpected
    ''' field count therefore gives the same defaults as New().
    ''' </summary>
    Public Sub New(ByVal SerializedClass As String)
        FromString(SerializedClass)
    End Sub

    '----------------------------------------------------------------------------
    ' Methods
    '----------------------------------------------------------------------------
    Public Sub FromString(ByVal SerializedClass As String)
        ' Reset first so every field ends at its default when the string is rejected. A parse
        ' exception part way through leaves the fields already assigned in place.
        Clear()
        If String.IsNullOrEmpty(SerializedClass) Then Exit Sub
        Dim MyProperties() As String = SerializedClass.Split(PROPERTIES_SEPARATOR)
        ' Only the counts ToString can produce are accepted: 5 with no network, 8 for a plain
        ' network and 9 for a network of another type. 13 means a logical network or subnet, and
        ' 16 that entry plus a VLAN. Any other count returns silently with the cleared defaults.
        If MyProperties.Length <> 5 AndAlso MyProperties.Length <> 8 AndAlso MyProperties.Length <> 9 AndAlso MyProperties.Length <> 13 AndAlso MyProperties.Length <> 16 Then Exit Sub
        ' Field 0 is the enum's decimal value as written by ToString("d"). Convert.ToByte throws
        ' on non-numeric text or a value outside 0 to 255.
        Me.AdapterType = CType(Convert.ToByte(MyProperties(0)), NetworkControllerTypes)
        Me.ConnectAtPowerOn = VELogicHelperClass.StringToBoolean(MyProperties(1))
        Me.WakeOnLanEnabled = VELogicHelperClass.StringToBoolean(MyProperties(2))
        Me.UseMACAddress = VELogicHelperClass.StringToBoolean(MyProperties(3))
        Me.MACAddress = MyProperties(4)
        'MyProperties.Length 13 o 16 --> Network
        'MyProperties.Length 9 --> Network.StructureItemType La estructura no tiene Network
        'MyProperties.Length 5 --> Network Nothing
        If MyProperties.Length = 5 OrElse MyProperties.Length = 13 OrElse MyProperties.Length = 16 Then
            If MyProperties.Length = 5 Then
                Me.Network = Nothing
            Else
                'LogicalNetwork Extraído del serializado
                Dim NetworkTmpType As VEStructureTypes = CType([Enum].Parse(GetType(VEStructureTypes), MyProperties(8)), VEStructureTypes)
                Dim NetworkTmp As New VEStructureItem(MyProperties(5), MyProperties(6), NetworkTmpType)
                NetworkTmp.DisplayName = MyProperties(7)
                Dim LogicalNetworkTmpType As VEStructureTypes = CType([Enum].Parse(GetType(VEStructureTypes), MyProperties(12)), VEStructureTypes)
                Dim LogicalNetworkTmp = New VEStructureItem(MyProperties(9), MyProperties(10), LogicalNetworkTmpType)
                Dim LogicalNetworkRange As String = MyProperties(11)
                'Creamos la red lógica con los valores en base a si son una subred o no --> cuenta con una subnet o no
                'No creamos el Range.
                If LogicalNetworkTmpType = VEStructureTypes.LogicalNetwork Then
                    NetworkTmp.LogicalNetwork = LogicalNetworkTmp
                ElseIf LogicalNetworkTmpType = VEStructureTypes.SubNet Then
                    NetworkTmp.Subnets = New SortedList(Of String, VEStructureItem)
                    NetworkTmp.Subnets.Add(LogicalNetworkTmp.Identifier, LogicalNetworkTmp)
                End If
                'Revisamos si tiene SubnetVLan.
                If MyProperties.Length = 16 Then
                    'Metemos el Subnet VLAn
                    Dim NetworkVlan As New VESubnetVLan
                    ' Fields 13 to 15 are the subnet, primary and secondary VLAN IDs. Example:
                    ' "12" and "x" give VLanID 12 with IsVLanEnabled True, and SecondaryVLanID 0
                    ' with its flag left at the default. "0" or a negative number also leaves the
                    ' flag unset.
                    NetworkVlan.Subnet = MyProperties(13)
                    Dim vlanId As New Integer()
                    vlanId = -1
                    If Int32.TryParse(MyProperties(14), vlanId) Then
                        NetworkVlan.VLanID = vlanId
                    Else
                        NetworkVlan.VLanID = 0
                    End If
                    If NetworkVlan.VLanID > 0 Then
                        NetworkVlan.IsVLanEnabled = True
                    End If
                    Dim secondaryVlanId As New Integer()
                    secondaryVlanId = -1
                    If Int32.TryParse(MyProperties(15), secondaryVlanId) Then
                        NetworkVlan.SecondaryVLanID = secondaryVlanId
                    Else
                        NetworkVlan.SecondaryVLanID = 0
                    End If
                    If NetworkVlan.SecondaryVLanID > 0 Then
                        NetworkVlan.IsSecondaryVLanEnabled = True
                    End If
                    ' The VLAN is attached to the nested entry, matching ToString, which reads it
                    ' from the logical network or first subnet.
                    LogicalNetworkTmp.SubnetVLans = New List(Of VESubnetVLan)
                    LogicalNetworkTmp.SubnetVLans.Add(NetworkVlan)
                End If
                Me.Network = NetworkTmp
            End If
        ElseIf MyProperties.Length = 9 Then
            ' Nine fields: a network whose type is not Network and that has no nested entry; field
            ' 8 supplies the type.
            Dim structureTypeAux = CType([Enum].Parse(GetType(VEStructureTypes), MyProperties(8)), VEStructureTypes)
            Me.Network = New VEStructureItem(MyProperties(5), MyProperties(6), structureTypeAux)
            Me.Network.DisplayName = MyProperties(7)
        Else
            ' Eight fields: ToString omits the type only when it is VEStructureTypes.Network, so
            ' that value is restored here.
            Me.Network = New VEStructureItem(MyProperties(5), MyProperties(6), VEStructureTypes.Network)
            Me.Network.DisplayName = MyProperties(7)
        End If
    End Sub

    Public Sub Clear()
        Me.AdapterType = NetworkControllerTypes.None
        Me.ConnectAtPowerOn = False
        Me.MACAddress = String.Empty
        Me.Network = Nothing
        Me.UseMACAddress = False
        Me.WakeOnLanEnabled = False
    End Sub

    ''' <summary>
    ''' Field-by-field copy. The network comes from its own Copy method and stays Nothing when the
    ''' source has none.
    ''' </summary>
    Public Function Copy() As NetworkAdapterOptions
        Dim ret As New NetworkAdapterOptions()
        With ret
            .AdapterType = Me.AdapterType
            .ConnectAtPowerOn = Me.ConnectAtPowerOn
            .MACAddress = Me.MACAddress
            If Network IsNot Nothing Then .Network = Me.Network.Copy()
            .UseMACAddress = Me.UseMACAddress
            .WakeOnLanEnabled = Me.WakeOnLanEnabled
        End With
        Return ret
    End Function

    Public Overrides Function ToString() As String
        Dim strbuilder As New StringBuilder
        With strbuilder
            .Append(Me.AdapterType.ToString("d"))
            .Append(String.Concat(PROPERTIES_SEPARATOR, VELogicHelperClass.BooleanToString(Me.ConnectAtPowerOn)))
            .Append(String.Concat(PROPERTIES_SEPARATOR, VELogicHelperClass.BooleanToString(Me.WakeOnLanEnabled)))
            .Append(String.Concat(PROPERTIES_SEPARATOR, VELogicHelperClass.BooleanToString(Me.UseMACAddress)))
            .Append(String.Concat(PROPERTIES_SEPARATOR, Me.MACAddress))
            ' Field count written from here on: 8 for a network of type Network with no nested
            ' entry, and 9 for any other type. A logical network or subnet makes 13, and 16 when
            ' that entry has a VLAN; FromString depends on exactly these counts.
            If Me.Network IsNot Nothing Then
                .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.Name))
                .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.Identifier))
                .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.DisplayName))
                If Me.Network.LogicalNetwork IsNot Nothing Then
                    ' The network's type is written even when it is Network, then the logical
                    ' network's four fields. Only the first SubnetVLans entry is written, adding
                    ' three fields.
                    .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.MyType.ToString))
                    Dim LogicalNetworkTmp = Me.Network.LogicalNetwork
                    .Append(String.Concat(PROPERTIES_SEPARATOR, LogicalNetworkTmp.Name))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, LogicalNetworkTmp.Identifier))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, LogicalNetworkTmp.DisplayName))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, LogicalNetworkTmp.MyType.ToString))
                    If LogicalNetworkTmp.SubnetVLans IsNot Nothing AndAlso LogicalNetworkTmp.SubnetVLans.Count > 0 Then
                        Dim NetworkVLAN = LogicalNetworkTmp.SubnetVLans.Item(0)
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.Subnet))
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.VLanID))
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.SecondaryVLanID))
                    End If
                ElseIf Me.Network.Subnets IsNot Nothing AndAlso Me.Network.Subnets.Count > 0 Then
                    .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.MyType.ToString))
                    ' A logical network takes precedence, so subnets are written only when
                    ' LogicalNetwork is Nothing. Then only the subnet with the first key in
                    ' SortedList order is written, and later subnets and VLAN entries are dropped
                    ' from the string.
                    Dim subNet = Me.Network.Subnets.Item(Me.Network.Subnets.Keys(0))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, subNet.Name))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, subNet.Identifier))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, subNet.DisplayName))
                    .Append(String.Concat(PROPERTIES_SEPARATOR, subNet.MyType.ToString))
                    If subNet.SubnetVLans IsNot Nothing AndAlso subNet.SubnetVLans.Count > 0 Then
                        Dim NetworkVLAN = subNet.SubnetVLans.Item(0)
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.Subnet))
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.VLanID))
                        .Append(String.Concat(PROPERTIES_SEPARATOR, NetworkVLAN.SecondaryVLanID))
                    End If
                ElseIf Me.Network.MyType <> VEStructureTypes.Network Then
                    .Append(String.Concat(PROPERTIES_SEPARATOR, Me.Network.MyType.ToString))
                End If
            End If
        End With
        Return strbuilder.ToString
    End Function

End Class
