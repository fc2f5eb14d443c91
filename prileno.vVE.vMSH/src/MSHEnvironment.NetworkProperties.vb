' Converts PowerShell objects that describe networks into VEStructureItem trees for the MSH
' environment: logical networks and VM networks first become MSHLogicalNetwork and MSHVMNetwork
' models, and the VM networks are then turned into structure items. SetHostNetworkProperties
' drives the work in one pass over the input, with AddLogicalNetworkDefintionProperties,
' SetVMSubnetProperties and SetSubnetVLanProperties filling nested definitions, subnets and
' subnet-VLAN pairs. A VM network can only link to an already built logical network if that
' logical network came earlier in the input; otherwise a minimal logical network is built from the
' embedded copy. SetVMNetworkProperties repeats the VM network branch as a standalone builder that
' takes the list of known logical networks as an argument.
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports prileno.vCC.Common
Imports prileno.vVE.Common
Imports prileno.vWinCommon

Partial Public Class MSHEnvironment
    Inherits VEConnector

    '------------------------------------------------------------------------------------------------------------------
    ' SetHostNetworkProperties() - Set properties and children for VE structure items from VM network properties
    '
    Private Shared Function SetHostNetworkProperties(ByVal vmNetworkPSObjects As Collection(Of PSObject)) As List(Of VEStructureItem)
        ' A Nothing input returns Nothing rather than an empty list, so callers must check for
        ' both.
        If vmNetworkPSObjects Is Nothing Then
            Return Nothing
        End If

        ' Enumerate logical networks
        Dim logicalNetworks As New List(Of MSHLogicalNetwork)()
        ' Only VM networks reach the result; logicalNetworks serves as a lookup table for VM
        ' networks that come later in the same input.
        Dim vmNetworks As New List(Of MSHVMNetwork)()
        For Each logicalNetworkPSObject As PSObject In vmNetworkPSObjects
            ' Get the object properties
            Dim psoProps As PSMemberInfoCollection(Of PSPropertyInfo) = logicalNetworkPSObject.Properties

            ' Get properties for all networks
            Dim networkName As String = Nothing
            ' Each of the three properties may be absent, and then stays Nothing; with no
            ' ObjectType, no Case matches and the object is skipped.
            If psoProps("Name") IsNot Nothing Then
                networkName = psoProps("Name").Value.ToString()
            End If
            Dim id As String = Nothing
            If psoProps("ID") IsNot Nothing Then
                id = psoProps("ID").Value.ToString()
            End If
            Dim objectType As String = Nothing
            If psoProps("ObjectType") IsNot Nothing Then
                objectType = psoProps("ObjectType").Value.ToString()
            End If

            ' Object types other than these two exact strings are ignored, so input order decides
            ' what a VM network can find in logicalNetworks.
            Select Case objectType
                ' Create a logical network
                Case "LogicalNetwork"

                    ' Create the logical network
                    Dim logicalNetwork As New MSHLogicalNetwork(networkName, id)

                    ' Set the logical network's virtualization property
                    SetBooleanFromPSPropertyInfo(psoProps("NetworkVirtualizationEnabled"), logicalNetwork.NetworkVirtualizationEnabled)

                    ' Set the logical network's isolation property
                    SetBooleanFromPSPropertyInfo(psoProps("IsLogicalNetworkDefinitionIsolated"), logicalNetwork.IsLogicalNetworkDefinitionIsolated)

                    ' Set the logical network's logical network definitions
                    If psoProps("LogicalNetDefs") IsNot Nothing AndAlso TypeOf psoProps("LogicalNetDefs").Value Is PSObject Then
                        ' LogicalNetDefs arrives either as a wrapped ArrayList of definitions or
                        ' as one wrapped definition, so both shapes are handled.
                        Dim logicalNetDefAsPSObject As PSObject = DirectCast(psoProps("LogicalNetDefs").Value, PSObject)
                        Dim logicalNetworkDefinitionsObject As Object = logicalNetDefAsPSObject.BaseObject
                        ' Items that are not PSObjects are skipped, and the helper's False result
                        ' for wrong ObjectType values is ignored, so such entries just add
                        ' nothing.
                        If TypeOf logicalNetworkDefinitionsObject Is ArrayList Then
                            Dim logicalNetDefsArray As ArrayList = DirectCast(logicalNetworkDefinitionsObject, ArrayList)
                            For Each logicalNetDefObject As Object In logicalNetDefsArray
                                If TypeOf logicalNetDefObject Is PSObject Then
                                    Dim logicalNetDefPSObject As PSObject = DirectCast(logicalNetDefObject, PSObject)
                                    AddLogicalNetworkDefintionProperties(logicalNetDefPSObject, logicalNetwork)
                                End If
                            Next
                        Else
                            ' The single-definition case passes the wrapper itself, whose
                            ' properties are those of the one definition.
                            AddLogicalNetworkDefintionProperties(logicalNetDefAsPSObject, logicalNetwork)
                        End If
                    End If
                    ' The logical network is stored even without definitions, so later VM networks
                    ' can still link to it.
                    logicalNetworks.Add(logicalNetwork)

                    ' Create a VM network
                Case "VMNetwork"

                    ' Create the VM network an set the VM network id and name
                    Dim vmNetwork As New MSHVMNetwork(networkName, id)

                    ' Set the VM network's isolation property
                    Dim isolationTypeAsString As String = Nothing
                    ' IsolationType is left at the MSHVMNetwork default when the property is
                    ' missing or empty.
                    SetStringFromPSPropertyInfo(psoProps("IsolationType"), isolationTypeAsString)
                    If Not String.IsNullOrEmpty(isolationTypeAsString) Then
                        vmNetwork.IsolationType = MSHVMNetwork.GetVmNetworkIsolationType(isolationTypeAsString)
                    End If

                    ' Set the VM network's private vlan property
                    SetBooleanFromPSPropertyInfo(psoProps("IsPrivateVlan"), vmNetwork.IsPrivateVLan)

                    ' Set the VM network's logical network
                    If psoProps("LogicalNetwork") IsNot Nothing AndAlso TypeOf psoProps("LogicalNetwork").Value Is PSObject Then
                        ' The VM network carries an embedded copy of its logical network, and only
                        ' the ID inside that copy is used to find the full object built earlier.
                        Dim logicalNetworkPSObjectProps As PSMemberInfoCollection(Of PSPropertyInfo) = DirectCast(psoProps("LogicalNetwork").Value, PSObject).Properties
                        Dim logicalNetworkId As String = Nothing
                        SetGuidStringFromPSPropertyInfo(logicalNetworkPSObjectProps("ID"), logicalNetworkId)
                        If Not String.IsNullOrEmpty(logicalNetworkId) Then
                            ' IDs are compared by plain string equality, so both sides must use
                            ' the same textual form; the first match wins.
                            For Each logicalNetwork As MSHLogicalNetwork In logicalNetworks
                                If logicalNetwork.ID = logicalNetworkId Then
                                    vmNetwork.LogicalNetwork = logicalNetwork
                                    Exit For
                                End If
                            Next
                            ' With no earlier match, a new logical network is built from the
                            ' embedded copy's ID, Name and two flags; it has no definitions, so no
                            ' SubnetVLans are collected for it later.
                            If vmNetwork.LogicalNetwork Is Nothing Then
                                Dim logicalNetwork As New MSHLogicalNetwork()
                                logicalNetwork.ID = logicalNetworkId
                                SetStringFromPSPropertyInfo(logicalNetworkPSObjectProps("Name"), logicalNetwork.Name)
                                SetBooleanFromPSPropertyInfo(logicalNetworkPSObjectProps("NetworkVirtualizationEnabled"), logicalNetwork.NetworkVirtualizationEnabled)
                                SetBooleanFromPSPropertyInfo(logicalNetworkPSObjectProps("IsLogicalNetworkDefinitionIsolated"), logicalNetwork.IsLogicalNetworkDefinitionIsolated)
                                vmNetwork.LogicalNetwork = logicalNetwork
                            End If
                        End If
                    End If

                    ' Set the VM network's subnets
                    If psoProps("VMSubnet") IsNot Nothing AndAlso TypeOf psoProps("VMSubnet").Value Is PSObject Then
                        ' VMSubnet, like LogicalNetDefs, can be one wrapped subnet or a wrapped
                        ' ArrayList of them.
                        Dim subnetPSO As PSObject = DirectCast(psoProps("VMSubnet").Value, PSObject)
                        Dim vmSubnetObject As Object = subnetPSO.BaseObject
                        If TypeOf vmSubnetObject Is ArrayList Then
                            Dim vmSubnetsArray As ArrayList = DirectCast(vmSubnetObject, ArrayList)
                            For Each vmSubnetsObject As Object In vmSubnetsArray
                                If TypeOf vmSubnetsObject Is PSObject Then
                                    Dim vmSubnetPSObject As PSObject = DirectCast(vmSubnetsObject, PSObject)
                                    Dim vmSubnet As New MSHVMSubnet()
                                    If SetVMSubnetProperties(vmSubnetPSObject, vmSubnet, vmNetwork) Then
                                        vmNetwork.VMSubnets.Add(vmSubnet)
                                    End If
                                End If
                            Next
                        Else
                            ' A subnet is added only when SetVMSubnetProperties returns True,
                            ' which drops objects with the wrong ObjectType and subnets whose
                            ' named definition is not found.
                            Dim vmSubnet As New MSHVMSubnet()
                            If SetVMSubnetProperties(subnetPSO, vmSubnet, vmNetwork) Then
                                vmNetwork.VMSubnets.Add(vmSubnet)
                            End If
                        End If
                    End If

                    ' Add the VM network in the environment's VM network list
                    If vmNetwork.VMSubnets.Count > 0 OrElse vmNetwork.IsolationType = NetworkIsolationTypes.LogicalNetwork Then
                        ' A VM network is kept only if at least one subnet survived or its
                        ' isolation is LogicalNetwork; for example, an External network whose only
                        ' subnet was rejected is dropped completely.
                        vmNetworks.Add(vmNetwork)
                    End If
            End Select
        Next

        ' Convert to VEStructureItems and return them
        Dim vmStructureItems As New List(Of VEStructureItem)()
        ' Second pass: each kept VM network becomes one VMNetwork item, with the model placed
        ' under the "VMNetwork" key so consumers can reach the full object.
        For Each vmmNetwork As MSHVMNetwork In vmNetworks
            Dim vmNetworkStructureItem As New VEStructureItem(vmmNetwork.Name, vmmNetwork.ID, VEStructureTypes.VMNetwork)
            vmNetworkStructureItem.DisplayName = vmNetworkStructureItem.Name
            vmNetworkStructureItem.VEType = VirtualEnvironmentType.MSH
            ' Each item gets its own fresh Properties dictionary, so the Add calls below cannot
            ' hit a duplicate key.
            vmNetworkStructureItem.Properties = New Dictionary(Of String, Object)()
            vmNetworkStructureItem.Properties.Add("VMNetwork", vmmNetwork)
            vmNetworkStructureItem.NetworkIsolationType = vmmNetwork.IsolationType
            vmNetworkStructureItem.NetworkIsPrivateVLan = vmmNetwork.IsPrivateVLan
            ' The isolation type chooses the children: LogicalNetwork isolation gets one
            ' LogicalNetwork child, External and None get Subnets, and any other type gets
            ' neither.
            If vmmNetwork.IsolationType = NetworkIsolationTypes.LogicalNetwork Then
                Dim vmmLogicalNetwork As MSHLogicalNetwork = vmmNetwork.LogicalNetwork
                If vmmLogicalNetwork IsNot Nothing Then
                    Dim vmNetworkLogicalNetworkStructureItem As New VEStructureItem(vmmLogicalNetwork.Name, vmmLogicalNetwork.ID, VEStructureTypes.LogicalNetwork)
                    vmNetworkLogicalNetworkStructureItem.VEType = VirtualEnvironmentType.MSH
                    vmNetworkLogicalNetworkStructureItem.DisplayName = vmNetworkLogicalNetworkStructureItem.Name
                    vmNetworkLogicalNetworkStructureItem.Properties = New Dictionary(Of String, Object)()
                    vmNetworkLogicalNetworkStructureItem.Properties.Add("LogicalNetwork", vmmLogicalNetwork)
                    ' SubnetVLans is left unset when there are no definitions, rather than being
                    ' set to an empty list.
                    If vmmLogicalNetwork.LogicalNetworkDefinitions IsNot Nothing AndAlso vmmLogicalNetwork.LogicalNetworkDefinitions.Count > 0 Then
                        Dim subnetVLans As New List(Of VESubnetVLan)()
                        For Each vmmLogicalNetworkDefinition As MSHLogicalNetworkDefinition In vmmLogicalNetwork.LogicalNetworkDefinitions
                            If vmmLogicalNetworkDefinition.SubnetVLans IsNot Nothing Then
                                For Each vmmSubnetVLan As VESubnetVLan In vmmLogicalNetworkDefinition.SubnetVLans
                                    subnetVLans.Add(vmmSubnetVLan)
                                Next
                            End If
                        Next
                        ' The pairs of all definitions are flattened into one list; for example,
                        ' definitions with two and one pairs give three entries, in definition
                        ' order.
                        vmNetworkLogicalNetworkStructureItem.SubnetVLans = subnetVLans
                    End If
                    vmNetworkStructureItem.LogicalNetwork = vmNetworkLogicalNetworkStructureItem
                End If
            ElseIf vmmNetwork.IsolationType = NetworkIsolationTypes.External OrElse vmmNetwork.IsolationType = NetworkIsolationTypes.None Then
                ' Subnets is created even for an empty subnet list, which happens for None or
                ' External networks only when no subnet was kept, and those were filtered out
                ' above.
                Dim vmmSubnets As List(Of MSHVMSubnet) = vmmNetwork.VMSubnets
                If vmmSubnets IsNot Nothing Then
                    ' A SortedList keeps the subnet items ordered by Identifier regardless of the
                    ' input order.
                    vmNetworkStructureItem.Subnets = New SortedList(Of String, VEStructureItem)()
                    For Each vmmSubnet As MSHVMSubnet In vmmSubnets
                        Dim vmNetworkSubnetsStructureItem As New VEStructureItem(vmmSubnet.Name, vmmSubnet.ID, VEStructureTypes.VMSubnet)
                        vmNetworkSubnetsStructureItem.VEType = VirtualEnvironmentType.MSH
                        vmNetworkSubnetsStructureItem.DisplayName = vmNetworkSubnetsStructureItem.Name
                        vmNetworkSubnetsStructureItem.Properties = New Dictionary(Of String, Object)()
                        vmNetworkSubnetsStructureItem.Properties.Add("VMSubnet", vmmSubnet)
                        If vmmSubnet.SubnetVLans IsNot Nothing AndAlso vmmSubnet.SubnetVLans.Count > 0 Then
                            Dim subnetVLans As New List(Of VESubnetVLan)()
                            For Each vmmSubnetVLan As VESubnetVLan In vmmSubnet.SubnetVLans
                                subnetVLans.Add(vmmSubnetVLan)
                            Next
                            vmNetworkSubnetsStructureItem.SubnetVLans = subnetVLans
                        End If
                        ' SortedList.Add throws on a duplicate key, so subnet Identifiers must be
                        ' distinct within one VM network.
                        vmNetworkStructureItem.Subnets.Add(vmNetworkSubnetsStructureItem.Identifier, vmNetworkSubnetsStructureItem)
                    Next
                End If
            End If
            ' Every kept VM network is returned, including those whose isolation type added no
            ' children.
            vmStructureItems.Add(vmNetworkStructureItem)
        Next
        ' The list keeps the order of the VM networks in the input.
        Return vmStructureItems
    End Function

    ''' <summary>
    ''' Builds one MSHLogicalNetworkDefinition from a PSObject and appends it to logicalNetwork,
    ''' returning False without changes when the object is not a LogicalNetworkDefinition.
    ''' </summary>
    Private Shared Function AddLogicalNetworkDefintionProperties(ByVal logicalNetDefPSObject As PSObject, ByVal logicalNetwork As MSHLogicalNetwork) As Boolean
        Dim psoMemberInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo) = logicalNetDefPSObject.Properties

        Dim objectType As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("ObjectType"), objectType)
        ' The ObjectType test ignores case; a missing ObjectType leaves objectType Nothing, which
        ' never equals the string, so the object is rejected.
        If Not String.Equals(objectType, "LogicalNetworkDefinition", StringComparison.InvariantCultureIgnoreCase) Then
            Return False
        End If

        Dim logicalNetDefinition As New MSHLogicalNetworkDefinition()
        ' The back-reference is set before the definition is added, so every stored definition
        ' points to its owner.
        logicalNetDefinition.LogicalNetwork = logicalNetwork
        SetGuidStringFromPSPropertyInfo(psoMemberInfoCollection("ID"), logicalNetDefinition.ID)
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("Name"), logicalNetDefinition.Name)

        ' Set the logical network definition's host group path
        If psoMemberInfoCollection("HostGroups") IsNot Nothing AndAlso TypeOf psoMemberInfoCollection("HostGroups").Value Is PSObject Then
            ' Host groups are read only when they arrive as a wrapped ArrayList; a single wrapped
            ' host group is not added.
            Dim hostGroupsAsPSObject As PSObject = DirectCast(psoMemberInfoCollection("HostGroups").Value, PSObject)
            Dim hostGroupsPSObject As Object = hostGroupsAsPSObject.BaseObject
            If TypeOf hostGroupsPSObject Is ArrayList Then
                Dim hostGroupsArray As ArrayList = DirectCast(hostGroupsPSObject, ArrayList)
                For Each hostGroupObject As Object In hostGroupsArray
                    ' PSObject and String entries are both stored as text through ToString, so the
                    ' list holds paths and not objects.
                    If TypeOf hostGroupObject Is PSObject OrElse TypeOf hostGroupObject Is String Then
                        logicalNetDefinition.HostGroupPaths.Add(hostGroupObject.ToString())
                    End If
                Next
            End If
        End If

        ' Set the subnet - vlan properties
        If psoMemberInfoCollection("SubnetVLans") IsNot Nothing AndAlso TypeOf psoMemberInfoCollection("SubnetVLans").Value Is PSObject Then
            Dim subnetVlanAsPSObject As PSObject = DirectCast(psoMemberInfoCollection("SubnetVLans").Value, PSObject)
            Dim subnetVlanObject As Object = subnetVlanAsPSObject.BaseObject
            ' As with host groups, only the ArrayList shape is read, and each PSObject entry
            ' becomes a fully populated VESubnetVLan.
            If TypeOf subnetVlanObject Is ArrayList Then
                Dim subnetVlansArray As ArrayList = DirectCast(subnetVlanObject, ArrayList)
                For Each subnetVlanPSObject As Object In subnetVlansArray
                    If TypeOf subnetVlanPSObject Is PSObject Then
                        Dim subnetVLan As New VESubnetVLan()
                        SetSubnetVLanProperties(DirectCast(subnetVlanPSObject, PSObject), subnetVLan)
                        logicalNetDefinition.SubnetVLans.Add(subnetVLan)
                    End If
                Next
            End If
        End If

        ' The definition is appended only here, after the type check, so rejected objects never
        ' reach the logical network.
        logicalNetwork.LogicalNetworkDefinitions.Add(logicalNetDefinition)

        ' SetHostNetworkProperties ignores this result; False only tells that the object was not a
        ' definition.
        Return True
    End Function

    ''' <summary>
    ''' Copies the subnet, the two VLAN IDs and four flags from a subnet-VLAN PSObject into an
    ''' existing VESubnetVLan; properties the object lacks are left to the helpers.
    ''' </summary>
    Private Shared Sub SetSubnetVLanProperties(ByVal subnetVLanPSObject As PSObject, ByVal subnetVLan As VESubnetVLan)
        Dim pso As PSMemberInfoCollection(Of PSPropertyInfo) = subnetVLanPSObject.Properties
        SetStringFromPSPropertyInfo(pso("Subnet"), subnetVLan.Subnet)
        SetIntegerFromPSPropertyInfo(pso("VLanID"), subnetVLan.VLanID)
        SetIntegerFromPSPropertyInfo(pso("SecondaryVLanID"), subnetVLan.SecondaryVLanID)
        SetBooleanFromPSPropertyInfo(pso("IsVLanEnabled"), subnetVLan.IsVLanEnabled)
        SetBooleanFromPSPropertyInfo(pso("IsSecondaryVLanEnabled"), subnetVLan.IsSecondaryVLanEnabled)
        SetBooleanFromPSPropertyInfo(pso("SupportsDHCP"), subnetVLan.SupportsDHCP)
        SetBooleanFromPSPropertyInfo(pso("IsAssignedToVMSubnet"), subnetVLan.IsAssignedToVMSubnet)
    End Sub

    ''' <summary>
    ''' Fills a new MSHVMSubnet from a PSObject for the given VM network; returning False tells the
    ''' caller not to add it, even though some fields may already be set.
    ''' </summary>
    Private Shared Function SetVMSubnetProperties(ByVal subnetPSObject As PSObject, ByVal subnet As MSHVMSubnet, ByVal vmNetwork As MSHVMNetwork) As Boolean
        Dim psoMemberInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo) = subnetPSObject.Properties

        Dim objectType As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("ObjectType"), objectType)
        ' Case is ignored, and a missing ObjectType fails the test, as in
        ' AddLogicalNetworkDefintionProperties.
        If Not String.Equals(objectType, "VMSubnet", StringComparison.InvariantCultureIgnoreCase) Then
            Return False
        End If

        ' Set the subnet id and name
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("Name"), subnet.Name)
        SetGuidStringFromPSPropertyInfo(psoMemberInfoCollection("ID"), subnet.ID)

        ' Set the subnet network id
        SetUIntegerFromPSPropertyInfo(psoMemberInfoCollection("VMSubnetID"), subnet.VMSubnetID)

        ' Set the subnet network name
        Dim vmNetworkName As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("VMNetwork"), vmNetworkName)
        ' The back-reference to the VM network is set only when the names match ignoring case;
        ' otherwise subnet.VMNetwork keeps its default.
        If String.Equals(vmNetworkName, vmNetwork.Name, StringComparison.InvariantCultureIgnoreCase) Then
            subnet.VMNetwork = vmNetwork
        End If

        ' Set the subnet's logical network definition name
        Dim logicalNetworkDefinitionName As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("LogicalNetworkDefinition"), logicalNetworkDefinitionName)
        ' The definition is looked up only if subnet.LogicalNetwork is already set on the object
        ' passed in; nothing in this method sets it.
        If Not String.IsNullOrEmpty(logicalNetworkDefinitionName) AndAlso subnet.LogicalNetwork IsNot Nothing Then
            Dim networkDefinition As MSHLogicalNetworkDefinition = Nothing
            For Each logicalNetDef As MSHLogicalNetworkDefinition In subnet.LogicalNetwork.LogicalNetworkDefinitions
                If logicalNetworkDefinitionName = logicalNetDef.Name Then
                    networkDefinition = logicalNetDef
                    Exit For
                End If
            Next
            ' A named definition that cannot be found rejects the whole subnet, which the caller
            ' then drops.
            If networkDefinition Is Nothing Then
                Return False
            End If
            subnet.LogicalNetworkDefinition = networkDefinition
        End If

        ' Set the subnet - vlan properties and add new ones for this logical network definition without vlans
        If psoMemberInfoCollection("SubnetVLans") IsNot Nothing AndAlso TypeOf psoMemberInfoCollection("SubnetVLans").Value Is PSObject Then
            Dim subnetVlanAsPSObject As PSObject = DirectCast(psoMemberInfoCollection("SubnetVLans").Value, PSObject)
            Dim subnetVlanObject As Object = subnetVlanAsPSObject.BaseObject
            ' Only an ArrayList of entries is read; each entry is either a String such as a pair's
            ' text form or a full PSObject.
            If TypeOf subnetVlanObject Is ArrayList Then
                Dim subnetVlansArray As ArrayList = DirectCast(subnetVlanObject, ArrayList)
                For Each subnetVlanObjectPSObject As Object In subnetVlansArray
                    Dim subnetVLan As VESubnetVLan = Nothing
                    ' A string entry first tries to reuse a pair of the linked definition whose
                    ' ToString equals it, so both lists then share the same VESubnetVLan instance.
                    If TypeOf subnetVlanObjectPSObject Is String Then
                        Dim subnetVlanObjectPSObjectString As String = DirectCast(subnetVlanObjectPSObject, String)
                        If subnet.LogicalNetworkDefinition IsNot Nothing Then
                            For Each subnetVLanFromNetDef As VESubnetVLan In subnet.LogicalNetworkDefinition.SubnetVLans
                                ' The comparison uses the = operator on the text form, which must
                                ' match exactly for the pair to be reused.
                                If subnetVLanFromNetDef.ToString() = subnetVlanObjectPSObjectString Then
                                    subnetVLan = subnetVLanFromNetDef
                                    Exit For
                                End If
                            Next
                        End If
                        If subnetVLan Is Nothing Then
                            Dim subnetAndVlans() As String = subnetVlanObjectPSObjectString.Split("-"c)
                            Dim subnetAddress As String
                            Dim vlanID As Integer = 0
                            Dim secondaryVlanID As Integer = 0
                            If subnetAndVlans.Length = 1 Then
                                subnetVLan = New VESubnetVLan(subnetAndVlans(0), 0)
                                subnetVLan.IsVLanEnabled = False
                            ElseIf subnetAndVlans.Length > 1 Then
                                subnetAddress = subnetAndVlans(0)
                                ' Only the first two hyphen-separated parts are used; any further
                                ' parts are ignored.
                                Dim vlanIDs() As String = subnetAndVlans(1).Split(" "c)
                                If vlanIDs.Length > 0 Then
                                    If Integer.TryParse(vlanIDs(0), vlanID) Then
                                        subnetVLan = New VESubnetVLan(subnetAddress, vlanID)
                                        If vlanID > 0 Then
                                            subnetVLan.IsVLanEnabled = True
                                        End If
                                    End If
                                    ' The secondary VLAN is read only after the primary parsed; an
                                    ' unparsable secondary leaves the pair with its primary VLAN
                                    ' only.
                                    If subnetVLan IsNot Nothing AndAlso vlanIDs.Length > 1 Then
                                        If Integer.TryParse(vlanIDs(1), secondaryVlanID) Then
                                            subnetVLan.SecondaryVLanID = secondaryVlanID
                                            If secondaryVlanID > 0 Then
                                                subnetVLan.IsSecondaryVLanEnabled = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    ElseIf TypeOf subnetVlanObjectPSObject Is PSObject Then
                        ' PSObject entries are read field by field and never reused from the
                        ' definition.
                        Dim subnetVLanPSObject As PSObject = DirectCast(subnetVlanObjectPSObject, PSObject)
                        subnetVLan = New VESubnetVLan()
                        SetSubnetVLanProperties(subnetVLanPSObject, subnetVLan)
                    End If
                    ' Entries that yield no pair, such as unparsable strings or other types, are
                    ' skipped quietly.
                    If subnetVLan IsNot Nothing Then
                        subnet.SubnetVLans.Add(subnetVLan)
                    End If
                Next
            End If
        End If
        ' True means the subnet passed every check, even when it has no subnet-VLAN pairs.
        Return True
    End Function

    ''' <summary>
    ''' Builds an MSHVMNetwork from one PSObject, resolving its logical network against the given
    ''' list, and returns Nothing for unusable input; it applies no subnet-count or isolation
    ''' filter.
    ''' </summary>
    Private Shared Function SetVMNetworkProperties(ByVal vmNetworkPSObject As PSObject, ByVal logicalNetworks As List(Of MSHLogicalNetwork)) As MSHVMNetwork
        Dim psoMemberInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo) = vmNetworkPSObject.Properties

        ' Get the name, id, object type
        Dim networkName As String = Nothing
        Dim id As String = Nothing
        Dim objectType As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("Name"), networkName)
        SetGuidStringFromPSPropertyInfo(psoMemberInfoCollection("ID"), id)
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("ObjectType"), objectType)
        ' Unlike the inline branch above, a VM network needs a non-empty name and ID here, and the
        ' ObjectType test ignores case.
        If String.IsNullOrEmpty(networkName) OrElse String.IsNullOrEmpty(id) OrElse Not String.Equals(objectType, "VMNetwork", StringComparison.InvariantCultureIgnoreCase) Then
            Return Nothing
        End If

        ' Create the VM network an set the VM network id and name
        Dim vmNetwork As New MSHVMNetwork(networkName, id)

        ' Set the VM network's isolation property
        Dim isolationTypeAsString As String = Nothing
        SetStringFromPSPropertyInfo(psoMemberInfoCollection("IsolationType"), isolationTypeAsString)
        If Not String.IsNullOrEmpty(isolationTypeAsString) Then
            vmNetwork.IsolationType = MSHVMNetwork.GetVmNetworkIsolationType(isolationTypeAsString)
        End If

        ' Set the VM network's private vlan property
        SetBooleanFromPSPropertyInfo(psoMemberInfoCollection("IsPrivateVlan"), vmNetwork.IsPrivateVLan)

        ' Set the VM network's logical network
        If psoMemberInfoCollection("LogicalNetwork") IsNot Nothing AndAlso TypeOf psoMemberInfoCollection("LogicalNetwork").Value Is PSObject Then
            Dim logicalNetworkPSObjectProps As PSMemberInfoCollection(Of PSPropertyInfo) = DirectCast(psoMemberInfoCollection("LogicalNetwork").Value, PSObject).Properties
            Dim logicalNetworkId As String = Nothing
            SetGuidStringFromPSPropertyInfo(logicalNetworkPSObjectProps("ID"), logicalNetworkId)
            If Not String.IsNullOrEmpty(logicalNetworkId) Then
                ' The lookup is limited to logicalNetworks as passed in, so the caller decides
                ' which logical networks can be matched.
                For Each logicalNetwork As MSHLogicalNetwork In logicalNetworks
                    If logicalNetwork.ID = logicalNetworkId Then
                        vmNetwork.LogicalNetwork = logicalNetwork
                        Exit For
                    End If
                Next
                ' As in SetHostNetworkProperties, a missing match gives a new logical network with
                ' only ID, Name and two flags, and it is not added to logicalNetworks.
                If vmNetwork.LogicalNetwork Is Nothing Then
                    Dim logicalNetwork As New MSHLogicalNetwork()
                    logicalNetwork.ID = logicalNetworkId
                    SetStringFromPSPropertyInfo(logicalNetworkPSObjectProps("Name"), logicalNetwork.Name)
                    SetBooleanFromPSPropertyInfo(logicalNetworkPSObjectProps("NetworkVirtualizationEnabled"), logicalNetwork.NetworkVirtualizationEnabled)
                    SetBooleanFromPSPropertyInfo(logicalNetworkPSObjectProps("IsLogicalNetworkDefinitionIsolated"), logicalNetwork.IsLogicalNetworkDefinitionIsolated)
                    vmNetwork.LogicalNetwork = logicalNetwork
                End If
            End If
        End If

        ' Set the VM network's VM subnets
        If psoMemberInfoCollection("VMSubnet") IsNot Nothing AndAlso TypeOf psoMemberInfoCollection("VMSubnet").Value Is PSObject Then
            ' Subnets are handled in both shapes, and only those for which SetVMSubnetProperties
            ' returns True are kept.
            Dim subnetPSO As PSObject = DirectCast(psoMemberInfoCollection("VMSubnet").Value, PSObject)
            Dim vmSubnetObject As Object = subnetPSO.BaseObject
            If TypeOf vmSubnetObject Is ArrayList Then
                Dim vmSubnetsArray As ArrayList = DirectCast(vmSubnetObject, ArrayList)
                For Each vmSubnetsObject As Object In vmSubnetsArray
                    If TypeOf vmSubnetsObject Is PSObject Then
                        Dim vmSubnetPSObject As PSObject = DirectCast(vmSubnetsObject, PSObject)
                        Dim vmSubnet As New MSHVMSubnet()
                        If SetVMSubnetProperties(vmSubnetPSObject, vmSubnet, vmNetwork) Then
                            vmNetwork.VMSubnets.Add(vmSubnet)
                        End If
                    End If
                Next
            Else
                Dim vmSubnet As New MSHVMSubnet()
                If SetVMSubnetProperties(subnetPSO, vmSubnet, vmNetwork) Then
                    vmNetwork.VMSubnets.Add(vmSubnet)
                End If
            End If
        End If

        ' The network is returned even with no subnets, so any filtering is left to the caller.
        Return vmNetwork
    End Function

End Class
