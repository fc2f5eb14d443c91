' Queries a System Center Virtual Machine Manager server through PowerShell for inventory data:
' guest operating systems, Run As accounts, host volumes and folders, networks, hosts and jobs. It
' also moves a VM and builds parameter text for network adapter changes. The querying methods
' share m_PowerShellHelper and call ConnectEnvironment first whenever it is missing or reports
' PowerShell unavailable. Each then runs a command text from My.Resources, usually with
' identifiers passed through EscapePSString, and turns the returned PSObjects into connector items
' through the Set...Properties converters. GetDatastoreFolderPathParts calls
' GetDatastoreSubFolders once per path level to build a linked chain of path parts. Several
' inherited overrides do no work here and return Nothing or CannotStart.
Imports prileno.WinCommonLib.Win32API
Imports prileno.vVE.vMSH.VMMCommonLib.Commands
Imports System.Collections.ObjectModel
Imports System.Text
Imports prileno.vVE.vMSH.CPowershellHelper
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Security
Imports System.Reflection
Imports System.IO

Partial Public Class MSHEnvironment
    Inherits VEConnector

#Region "Variables"


    ' CPowerShellHelper

#End Region

#Region "Methods"

#Region "Methods - Overrides                -------------------"


    ''' <summary>
    ''' Builds PowerShell parameter text for the adapter held in the PowerShell variable
    ''' networkAdapterVariable; every part starts with a space, so the result can be appended
    ''' straight after a cmdlet name. The two ByRef outputs receive statements that assign
    ''' $vmNetwork and $vmSubnet, which the returned text refers to, so a caller must run them first
    ''' in the same session. When Nothing is returned, both ByRef outputs keep whatever values the
    ''' caller passed in.
    ''' </summary>
    Private Shared Function GeneratePSParams_SetSCVirtualNetworkAdapter(ByVal networkAdapterVariable As String, ByVal networkAdapter As VENetworkAdapter, ByVal jobGroup As String, ByVal vmmServer As String, _
                            ByRef getVMNetworkCmd As String, ByRef getVMSubnetCmd As String) As String
        Dim retString As String = Nothing
        ' An empty variable name or a missing adapter skips everything and returns Nothing;
        ' otherwise the result starts as an empty string and is only appended to.
        If Not String.IsNullOrEmpty(networkAdapterVariable) AndAlso networkAdapter IsNot Nothing Then
            retString = String.Empty
            'VMM Server
            If Not String.IsNullOrEmpty(vmmServer) Then
                ' The server name is quoted and escaped because it is a literal value.
                retString &= String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
            End If

            'JobGroup
            If Not String.IsNullOrEmpty(jobGroup) Then
                ' The job group is inserted as given, without quotes or escaping, so the caller
                ' must pass it in a form PowerShell accepts.
                retString &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
            End If

            'VirtualNetworkAdapter (Variable)
            retString &= String.Format(" -{0} {1}", "VirtualNetworkAdapter", networkAdapterVariable)

            'MACAddress
            If networkAdapter.UseManualMacAddress Then
                If String.IsNullOrEmpty(networkAdapter.MACAddress) Then
                    ' A manual MAC setting with no address still sends a fixed all-zero address
                    ' together with the Static type.
                    retString &= String.Format(" -{0} ""{1}""", "MACAddress", "00:00:00:00:00:00")
                Else
                    retString &= String.Format(" -{0} ""{1}""", "MACAddress", EscapePSString(networkAdapter.MACAddress))
                End If
                retString &= String.Format(" -{0} Static", "MACAddressType")
            Else
                ' Without a manual address, only the Dynamic type is sent and MACAddress is
                ' omitted.
                retString &= String.Format(" -{0} Dynamic", "MACAddressType")
            End If

            'network setting
            'VLanEnabled
            If networkAdapter.VLanEnabled Then
                retString &= String.Format(" -{0} $True", "VLanEnabled")
                ' VLanID is written through its default string form and is only sent when VLAN is
                ' enabled.
                retString &= String.Format(" -{0} {1}", "VLanID", networkAdapter.VLanID)
            Else
                retString &= String.Format(" -{0} $False", "VLanEnabled")
            End If

            'VMNetworkOptimizationEnabled
            If networkAdapter.VMNetworkOptimizationEnabled.HasValue Then
                If networkAdapter.VMNetworkOptimizationEnabled.Value Then
                    retString &= String.Format(" -{0} $True", "EnableVMNetworkOptimization")
                Else
                    retString &= String.Format(" -{0} $False", "EnableVMNetworkOptimization")
                End If
            End If

            'MACAddressSpoofingEnabled
            If networkAdapter.MACAddressSpoofingEnabled.HasValue Then
                If networkAdapter.MACAddressSpoofingEnabled.Value Then
                    retString &= String.Format(" -{0} $True", "EnableMACAddressSpoofing")
                Else
                    retString &= String.Format(" -{0} $False", "EnableMACAddressSpoofing")
                End If
            End If

            'GuestIPNetworkVirtualizationUpdatesEnabled
            If networkAdapter.GuestIPNetworkVirtualizationUpdatesEnabled.HasValue Then
                If networkAdapter.GuestIPNetworkVirtualizationUpdatesEnabled.Value Then
                    retString &= String.Format(" -{0} $True", "EnableGuestIPNetworkVirtualizationUpdates")
                Else
                    retString &= String.Format(" -{0} $False", "EnableGuestIPNetworkVirtualizationUpdates")
                End If
            End If

            'IPv4AddressType
            If Not String.IsNullOrEmpty(networkAdapter.IPv4AddressType) Then
                ' The address type text is inserted unquoted, and an empty value falls back to
                ' Dynamic, so the parameter is always present.
                retString &= String.Format(" -{0} {1}", "IPv4AddressType", networkAdapter.IPv4AddressType)
            Else
                retString &= String.Format(" -{0} {1}", "IPv4AddressType", "Dynamic")
            End If

            'IPv6AddressType
            If Not String.IsNullOrEmpty(networkAdapter.IPv6AddressType) Then
                retString &= String.Format(" -{0} {1}", "IPv6AddressType", networkAdapter.IPv6AddressType)
            Else
                retString &= String.Format(" -{0} {1}", "IPv6AddressType", "Dynamic")
            End If

            ' Both lookup outputs are cleared here, so a caller can test them for Nothing to
            ' decide which lookup statements to run.
            getVMNetworkCmd = Nothing
            getVMSubnetCmd = Nothing
            'VMNetwork
            If Not String.IsNullOrEmpty(networkAdapter.NetworkId) Then
                ' Example: NetworkId "n1" and NetworkName "Prod" give $vmNetwork = Get-SCVMNetwork
                ' -ID "n1" -Name "Prod"; the name is only added when it is set.
                getVMNetworkCmd = String.Format("$vmNetwork = Get-SCVMNetwork -ID ""{0}""", EscapePSString(networkAdapter.NetworkId))
                If Not String.IsNullOrEmpty(networkAdapter.NetworkName) Then
                    getVMNetworkCmd &= String.Format(" -Name ""{0}""", EscapePSString(networkAdapter.NetworkName))
                End If
                ' The VMNetwork parameter refers to the variable, not a literal, which is why
                ' getVMNetworkCmd must run earlier.
                retString &= String.Format(" -{0} $vmNetwork", "VMNetwork")

                'VMSubnet
                If Not String.IsNullOrEmpty(networkAdapter.VMSubnetName) Then
                    ' A subnet is only looked up when a network ID exists. The doubled braces
                    ' become single braces in String.Format, giving Where-Object {$_.VMNetwork.ID
                    ' -eq "..."}, which keeps only same-named subnets that belong to that network.
                    getVMSubnetCmd = String.Format("$vmSubnet = Get-SCVMSubnet -Name ""{0}"" | Where-Object {{$_.VMNetwork.ID -eq ""{1}""}}", EscapePSString(networkAdapter.VMSubnetName), EscapePSString(networkAdapter.NetworkId))
                    retString &= String.Format(" -{0} $vmSubnet", "VMSubnet")
                End If
            End If
        End If
        ' Example: an adapter with no options set returns " -VirtualNetworkAdapter $nic
        ' -MACAddressType Dynamic -VLanEnabled $False -IPv4AddressType Dynamic -IPv6AddressType
        ' Dynamic".
        Return retString
    End Function
    ''' <summary>
    ''' Returns Nothing when no connection can be made, but an empty list when the command returns
    ''' no objects, so callers can tell the two cases apart.
    ''' </summary>
    Public Function GetGuestOperatingSystems() As List(Of MSHOperatingSystem)

        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable = False) Then
            If Not ConnectEnvironment() Then Return Nothing
        End If

        Dim PsResults As ObjectModel.Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(My.Resources.PSSC_Get_AllOperatingSystems, False)
        Dim retList As New List(Of MSHOperatingSystem)
        Dim retOperatingSystem As MSHOperatingSystem

        If (PsResults IsNot Nothing) AndAlso (PsResults.Count > 0) Then
            For Each PsObj As PSObject In PsResults
                ' The converter returns Nothing for objects that are not operating systems or that
                ' lack a name or ID; those objects are skipped.
                retOperatingSystem = SetOperatingSystemProperties(PsObj)
                If retOperatingSystem IsNot Nothing Then
                    retList.Add(retOperatingSystem)
                End If
            Next
        End If

        Return retList

    End Function
    ''' <summary>
    ''' Works like GetGuestOperatingSystems: Nothing on connection failure, an empty list when there
    ''' are no results, and unconvertible objects dropped.
    ''' </summary>
    Public Function GetRunAsAccounts() As List(Of MSHRunAsAccount)
        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable = False) Then
            If Not ConnectEnvironment() Then Return Nothing
        End If
        Dim PsResults As ObjectModel.Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(My.Resources.PSSC_Get_AllRunAsAccounts, False)
        Dim retList As New List(Of MSHRunAsAccount)
        Dim retAccount As MSHRunAsAccount

        If (PsResults IsNot Nothing) AndAlso (PsResults.Count > 0) Then
            For Each PsObj As PSObject In PsResults
                retAccount = SetRunAsAccountProperties(PsObj)
                If retAccount IsNot Nothing Then
                    retList.Add(retAccount)
                End If
            Next
        End If

        Return retList
    End Function

    ''' <summary>
    ''' Converts one PSObject into an MSHOperatingSystem, reading ObjectType, Name and ID first and
    ''' accepting the object only if all three pass the check below.
    ''' </summary>
    Private Shared Function SetOperatingSystemProperties(ByVal operatingSystemPSObject As PSObject) As MSHOperatingSystem

        If operatingSystemPSObject Is Nothing Then Return Nothing
        Dim propertyCollection As PSMemberInfoCollection(Of PSPropertyInfo) = operatingSystemPSObject.Properties()
        Dim OsType As String = Nothing
        Dim OsId As String = Nothing
        Dim OsName As String = Nothing
        Dim retOperatingSystem As MSHOperatingSystem

        SetStringFromPSPropertyInfo(propertyCollection("ObjectType"), OsType)
        SetStringFromPSPropertyInfo(propertyCollection("Name"), OsName)
        ' The ID goes through the GUID-specific helper, not the plain string one, unlike Name and
        ' ObjectType.
        SetGuidStringFromPSPropertyInfo(propertyCollection("ID"), OsId)

        ' The type check ignores case, so "operatingsystem" passes. A missing or empty Name or ID
        ' returns Nothing even when the type matches.
        If (Not String.Equals(OsType, "OperatingSystem", StringComparison.InvariantCultureIgnoreCase)) OrElse _
                String.IsNullOrEmpty(OsName) OrElse String.IsNullOrEmpty(OsId) Then Return Nothing

        retOperatingSystem = New MSHOperatingSystem(OsName, OsId)
        ' These properties are passed to ByRef parameters; Visual Basic copies the property value
        ' in and writes the helper's result back through the setter after the call.
        SetBooleanFromPSPropertyInfo(propertyCollection("AllowsOrgNameInSysprep"), retOperatingSystem.AllowsOrgNameInSysprep)
        SetStringFromPSPropertyInfo(propertyCollection("Architecture"), retOperatingSystem.Architecture)
        SetStringFromPSPropertyInfo(propertyCollection("Description"), retOperatingSystem.Description)
        SetStringFromPSPropertyInfo(propertyCollection("Edition"), retOperatingSystem.Edition)
        SetBooleanFromPSPropertyInfo(propertyCollection("IsApplicationDeploymentAllowed"), retOperatingSystem.IsApplicationDeploymentAllowed)
        SetBooleanFromPSPropertyInfo(propertyCollection("IsCustomizationAllowed"), retOperatingSystem.IsCustomizationAllowed)
        SetBooleanFromPSPropertyInfo(propertyCollection("IsWindows"), retOperatingSystem.IsWindows)
        SetStringFromPSPropertyInfo(propertyCollection("OSType"), retOperatingSystem.OSType)
        SetStringFromPSPropertyInfo(propertyCollection("ProductType"), retOperatingSystem.ProductType)
        SetBooleanFromPSPropertyInfo(propertyCollection("RequiresAdministratorAccountNameInSysprep"), retOperatingSystem.RequiresAdministratorAccountNameInSysprep)
        SetBooleanFromPSPropertyInfo(propertyCollection("RequiresPIDInSysprep"), retOperatingSystem.RequiresPIDInSysprep)
        SetBooleanFromPSPropertyInfo(propertyCollection("RequiresXMLSysprepFormat"), retOperatingSystem.RequiresXMLSysprepFormat)
        SetStringFromPSPropertyInfo(propertyCollection("Version"), retOperatingSystem.Version)

        Return retOperatingSystem

    End Function

    ''' <summary>
    ''' These hierarchy overrides have no implementation here and always return Nothing.
    ''' </summary>
    Public Overrides Function GetVMFolders(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)

        Return Nothing

    End Function
    Public Overrides Function GetInventoryPath(ByVal virtualMachine As VirtualMachine) As System.Collections.Generic.List(Of VEStructureItem)

        Return Nothing

    End Function
    Public Overrides Function GetVmAndTemplatesView(ByVal StartObject As VEStructureItem, ByVal AllProperties As Boolean) As VEStructureItem

        Return Nothing

    End Function

    Public Overrides Function GetInventoryPath(ByVal host As VEHost) As List(Of VEStructureItem)

        Return Nothing

    End Function
    ''' <summary>
    ''' Lists the disk volumes of the host named by ParentIdentifier, keyed by each volume's
    ''' Identifier. Returns an empty list, not Nothing, when the connection fails.
    ''' </summary>
    Public Overrides Function GetDatastores(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)
        Dim PsResults As ObjectModel.Collection(Of PSObject)
        Dim volumes As New SortedList(Of String, VEStructureItem)

        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable() = False) Then
            If Not ConnectEnvironment() Then Return volumes
        End If

        PsResults = Nothing
        ' Only the first returned object is examined; any further results are ignored.
        PsResults = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_VMHostVolume, EscapePSString(ParentIdentifier)), False)
        If (PsResults IsNot Nothing) AndAlso (PsResults.Count > 0) AndAlso (PsResults(0).Properties IsNot Nothing) Then
            Dim MemberInfo As PSMemberInfoCollection(Of PSPropertyInfo) = PsResults.Item(0).Properties
            ' DiskVolumes is expected to be a PSObject wrapping an ArrayList; any other shape
            ' leaves the list empty without an error.
            If (MemberInfo("DiskVolumes") IsNot Nothing) AndAlso (TypeOf (MemberInfo("DiskVolumes").Value) Is PSObject) Then
                Dim PsObj As PSObject = DirectCast(MemberInfo("DiskVolumes").Value, PSObject)
                If TypeOf (PsObj.BaseObject) Is ArrayList Then
                    Dim VolumesList As ArrayList = DirectCast(PsObj.BaseObject, ArrayList)
                    For Each volumeObject As Object In VolumesList
                        If TypeOf volumeObject Is PSObject Then
                            ' Entries in the ArrayList that are not PSObjects, and volumes the
                            ' converter rejects, are skipped.
                            Dim datastoreObj As VEStructureItem = SetDatastoreProperties(DirectCast(volumeObject, PSObject))
                            If datastoreObj IsNot Nothing Then
                                volumes.Add(datastoreObj.Identifier, datastoreObj)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        Return volumes
    End Function
    ''' <summary>
    ''' Returns the names of the directories directly under folderPath on a VM host or library
    ''' server. Returns Nothing when the connection fails or when host has any other type, because
    ''' psResults then stays Nothing.
    ''' </summary>
    Public Overrides Function GetDatastoreSubFolders(ByVal host As VEStructureItem, ByVal folderPath As String) As System.Collections.Generic.List(Of String)
        Dim retList As List(Of String) = Nothing
        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable = False) Then
            If Not ConnectEnvironment() Then Return retList
        End If
        Dim psResults As ObjectModel.Collection(Of PSObject) = Nothing
        'get sub folders for VMHost
        If host.MyType = VEHelperClasses.VEStructureTypes.VMHost Then
            psResults = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_SubFoldersOfVMHost, EscapePSString(host.Identifier), EscapePSString(folderPath)), False)
            ' for library server
        ElseIf host.MyType = VEHelperClasses.VEStructureTypes.LibraryServer Then
            psResults = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_SubFoldersOfLibraryServer, EscapePSString(host.Identifier), EscapePSString(folderPath)), False)
        End If
        ' psResults will in most cases not be nothing
        If psResults IsNot Nothing Then
            retList = New List(Of String)
            Dim strAttributes As String
            For Each psObj As PSObject In psResults
                ' An entry counts as a folder when the text of its Attributes contains
                ' "Directory". Because this is a substring test, an attribute list that includes
                ' Directory among other values also counts. Entries without Attributes or Filename
                ' are ignored.
                If psObj.Properties("Attributes") IsNot Nothing AndAlso psObj.Properties("Attributes").Value IsNot Nothing Then
                    strAttributes = psObj.Properties("Attributes").Value.ToString
                    If strAttributes.Contains("Directory") AndAlso psObj.Properties("Filename") IsNot Nothing AndAlso psObj.Properties("Filename").Value IsNot Nothing Then
                        retList.Add(psObj.Properties("Filename").Value.ToString)
                    End If
                End If
            Next
        End If
        Return retList
    End Function
    ''' <summary>
    ''' Splits folderPath into a chain of VEFilePathPart nodes, starting at the datastore. Each
    ''' level lists all its subfolders in Childs and links the one named in the path as ChildPart.
    ''' If a named folder does not exist, errorMessage is set and folderPath is cut back to the
    ''' deepest existing folder. A listing exception is returned through ex and added as an
    ''' ErrorMessage part.
    ''' </summary>
    Public Overrides Function GetDatastoreFolderPathParts(ByVal hostItem As VEStructureItem, ByVal dataStoreItem As VEStructureItem, ByRef folderPath As String, ByRef errorMessage As String, ByRef ex As System.Exception) As VEFilePathPart

        ' Needs a non-empty path, a datastore name and a host; otherwise Nothing is returned and
        ' the ByRef arguments are left unchanged.
        If Not String.IsNullOrEmpty(folderPath) AndAlso Not String.IsNullOrEmpty(dataStoreItem.Name) AndAlso hostItem IsNot Nothing Then
            ' check for SCVMM volume path
            Dim actFolderPath As String = ""
            Dim restString As String = folderPath
            Dim retPartList As VEFilePathPart = New VEFilePathPart
            retPartList.Name = dataStoreItem.Name
            If hostItem.MyType = VEHelperClasses.VEStructureTypes.VMHost Then
                retPartList.PathPartType = VEHelperClasses.VEFilePathPartType.PhysicalDrive
                ' For a VM host, the datastore name itself is the path prefix that is stripped
                ' below.
                actFolderPath = retPartList.Name
            ElseIf hostItem.MyType = VEHelperClasses.VEStructureTypes.LibraryServer Then
                retPartList.PathPartType = VEHelperClasses.VEFilePathPartType.LibraryServerShare
                ' For a library server the prefix is the UNC share root; for example, host "lib1"
                ' with share "Lib" gives "\\lib1\Lib\". Any other host type leaves the prefix
                ' empty, so nothing is stripped.
                actFolderPath = String.Format("\\{0}\{1}\", hostItem.Name, retPartList.Name)
            End If
            ' Removes as many characters as the prefix has, without comparing them. Example:
            ' "\\lib1\Lib\ISO\Win" minus "\\lib1\Lib\" leaves "ISO\Win"; TrimStart then removes
            ' any leading backslashes left over.
            restString = restString.Remove(0, actFolderPath.Length)
            restString = restString.TrimStart(CChar("\"))
            Dim currentPart As VEFilePathPart = retPartList
            ' Each pass lists the folders of actFolderPath and then moves one level down, but only
            ' into a child chosen as ChildPart.
            While currentPart IsNot Nothing
                ' get all childs
                Dim nextFolderName As String = ""
                Dim nextFolderGUID As String = ""
                Dim nextFolderPath As String = ""
                Dim nextRestString As String = ""

                ' Takes the next path segment. With "ISO\Win", nextFolderName is "ISO",
                ' nextRestString is "Win", and nextFolderPath is the current path plus "\ISO".
                ' When nothing is left, the name stays empty, so no child is selected.
                If restString.Length > 0 Then
                    Dim i As Integer = restString.IndexOf("\"c)
                    If i < 0 Then
                        nextFolderName = restString
                        nextRestString = String.Empty
                    Else
                        nextFolderName = restString.Substring(0, i)
                        nextRestString = restString.Remove(0, i + 1)
                    End If
                    nextFolderPath = String.Format("{0}\{1}", actFolderPath.TrimEnd("\"c), nextFolderName)
                End If

                Dim folderNames As List(Of String) = Nothing
                Try
                    ' The folder listing runs for the current path, not for nextFolderPath; the
                    ' next segment is then searched among these results.
                    folderNames = GetDatastoreSubFolders(hostItem, actFolderPath)
                Catch iex As Exception
                    ex = iex
                    ' add error path part
                    Dim erPart As New VEFilePathPart
                    erPart.PathPartType = VEHelperClasses.VEFilePathPartType.ErrorMessage
                    erPart.Name = iex.Message
                    erPart.ParentPart = currentPart
                    currentPart.ChildPart = erPart
                    ' Ends the loop. folderNames is still Nothing here, so the Else branch below
                    ' also clears currentPart.
                    currentPart = Nothing
                End Try

                ' A Nothing listing (no connection, or a host type other than VMHost or
                ' LibraryServer) ends the walk with no error part and no errorMessage.
                If folderNames IsNot Nothing Then
                    If folderNames.Count > 0 Then
                        For Each subName As String In folderNames
                            Dim actPart As New VEFilePathPart
                            actPart.PathPartType = VEHelperClasses.VEFilePathPartType.Folder
                            actPart.ParentPart = currentPart
                            actPart.Name = subName
                            currentPart.Childs.Add(actPart)
                            ' The path segment is matched against folder names ignoring case under
                            ' the current culture; every folder is still added to Childs whether
                            ' it matches or not.
                            If Not String.IsNullOrEmpty(nextFolderName) AndAlso String.Equals(nextFolderName, subName, StringComparison.CurrentCultureIgnoreCase) Then
                                currentPart.ChildPart = actPart
                            End If
                        Next
                    Else
                        ' An empty listing marks the node as having no children for the caller's
                        ' tree display.
                        currentPart.HasChildsMaybe = False
                    End If

                    ' A named segment with no matching folder is reported. ChildPart is Nothing in
                    ' this case, so the step below ends the loop at the last folder that exists.
                    If (Not String.IsNullOrEmpty(nextFolderName)) AndAlso (currentPart.ChildPart Is Nothing) Then
                        Dim nentry As String = String.Empty
                        If hostItem.MyType = VEHelperClasses.VEStructureTypes.LibraryServer Then
                            errorMessage = String.Format(MSHResources.GetString("ErrorLibraryFolderNotFound"), actFolderPath, nextFolderName, hostItem.Name)
                        Else
                            errorMessage = String.Format(MSHResources.GetString("ErrorHostFolderNotFound"), actFolderPath, nextFolderName, hostItem.Name)
                        End If
                        folderPath = actFolderPath ' change folderPath to last valid path
                    End If

                    ' Steps down to the matched folder and carries the precomputed path and
                    ' remaining text into the next pass.
                    currentPart = currentPart.ChildPart
                    actFolderPath = nextFolderPath
                    restString = nextRestString
                Else
                    currentPart = Nothing
                End If
            End While
            Return retPartList

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The single-argument overload always treats the parent as a VM host.
    ''' </summary>
    Public Overrides Function GetNetworks(ByVal ParentIdentifier As String) As SortedList(Of String, VEStructureItem)
        Return GetNetworks(ParentIdentifier, VEHelperClasses.VEStructureTypes.VMHost)
    End Function
    Public Overrides Function GetNetworks(ByVal ParentIdentifier As String, ByVal ParentObjectType As VEHelperClasses.VEStructureTypes) As SortedList(Of String, VEStructureItem)

        Dim networks As New SortedList(Of String, VEStructureItem)

        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable() = False) Then
            If Not ConnectEnvironment() Then Return networks
        End If
        Dim PsResults As ObjectModel.Collection(Of PSObject) = Nothing
        ' add networks for VMHost
        If ParentObjectType = VEHelperClasses.VEStructureTypes.VMHost Then
            PsResults = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_VMNetworkItemsOfHost, EscapePSString(ParentIdentifier)), False)
            ' add networks for LibraryServer e.g. VMM. On VMM Library Servers aren't linked to VMHosts.
        ElseIf ParentObjectType = VEHelperClasses.VEStructureTypes.LibraryServer Then
            PsResults = m_PowerShellHelper.ExecuteCommand(My.Resources.PSSC_Get_VMNetworkItemsAll, False)
        End If
        Dim networkItems As List(Of VEStructureItem) = SetHostNetworkProperties(PsResults)
        ' Items with the same Identifier are kept only once, the first one winning, so
        ' SortedList.Add never meets a duplicate key.
        For Each vr As VEStructureItem In networkItems
            If Not networks.ContainsKey(vr.Identifier) Then
                networks.Add(vr.Identifier, vr)
            End If
        Next

        Return networks

    End Function

    Public Overrides Function GetInfrastructureChilds(ByVal StartObject As VEStructureItem) As VEStructureItem

        Return Nothing

    End Function
    ''' <summary>
    ''' Cloning to a template is not supported by this connector and always reports CannotStart.
    ''' </summary>
    Public Overrides Function CloneToTemplate(ByVal Sources As PropertiesToCommit, ByVal NameOfTemplate As String) As CloneCreateResults

        Return CloneCreateResults.CannotStart

    End Function
    ''' <summary>
    ''' Moves the VM to the target's host (and its files to the target's path, when one is given).
    ''' The move runs as a job; its completion refreshes the VM's properties.
    ''' </summary>
    Public Overrides Function MigrateVM(ByVal VMObject As VirtualMachine, ByVal Target As PropertiesToCommit) As Boolean
        ' The connection is checked before the arguments, so a missing VM or target still triggers
        ' a connection attempt.
        If (Me.m_PowerShellHelper Is Nothing OrElse Not Me.m_PowerShellHelper.IsPowerShellAvailable) Then
            If Not Me.ConnectEnvironment() Then Return False
        End If
        If VMObject Is Nothing OrElse Target Is Nothing OrElse Target.Host Is Nothing OrElse String.IsNullOrEmpty(Target.Host.Identifier) Then Return False

        Dim path As String = String.Empty
        ' The optional file path is placed inside single quotes after escaping and is left out
        ' entirely when no path is given.
        If Not String.IsNullOrEmpty(Target.SCVMMFilePath) Then path = String.Format(" -Path '{0}'", EscapePSString(Target.SCVMMFilePath))
        Dim commands As String() = {String.Format(My.Resources.PSSC_Get_VM_ByID, EscapePSString(VMObject.Identifier)),
                                    String.Format(My.Resources.PSSC_Move_VM_Asynchron, EscapePSString(Target.Host.Identifier), path)}
        Try
            ' Both statements run together, so the move command can use the VM fetched by the
            ' first command.
            Dim result As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = Me.m_PowerShellHelper.ExecuteCommands(commands)
            If result Is Nothing OrElse result.Count = 0 Then Return False
            ' The last result object is taken as the move job, and its ID as the job GUID. A
            ' missing ID property throws, which the Catch below turns into False.
            Dim jobguid As String = result(result.Count - 1).Properties("ID").Value.ToString
            ' The job is only announced and monitored when events are enabled. Its completion is
            ' tracked as tseFailoverComplete for this VM.
            If Not String.IsNullOrEmpty(jobguid) AndAlso VEConnector.s_bSendEvents Then
                EventCloneVMTaskIdentifier(jobguid)
                Me.StartMonitoringJob(New TaskEntry(jobguid, VMObject.Identifier, VMObject.Name, VMObject.DBIndex, m_clsEnvironment, TaskSuccessEvent.tseFailoverComplete))
            End If
            ' True means the move command returned objects; it does not wait for the job itself to
            ' finish.
            Return True
        Catch ex As Exception
            Me.LastErrorDescription = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' no cluster for VM objects no function required
    ''' </summary>
    Public Overrides Function GetObjectCluster(ByVal ChildObject As VEStructureItem) As VEStructureItem

        Return Nothing

    End Function

    Public Overrides Function GetObjectDatacenter(ByVal ChildObject As VEStructureItem) As VEStructureItem

        Return Nothing

    End Function
    ''' <summary>
    ''' Loads one VM host, including its networks, or one library server by identifier. Returns
    ''' Nothing for an empty identifier, another host type, no matching object or no connection.
    ''' </summary>
    Public Overrides Function GetHost(ByVal hostIdentifier As String, ByVal hostType As VEHelperClasses.VEStructureTypes) As VEStructureItem

        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable = False) Then
            If Not ConnectEnvironment() Then Return Nothing
        End If

        Dim PsHost As PSObject = Nothing
        Dim PsLibraryServer As ObjectModel.Collection(Of PSObject) = Nothing
        If Not String.IsNullOrEmpty(hostIdentifier) Then
            If hostType = VEHelperClasses.VEStructureTypes.VMHost Then
                ' The host query selects only the property names in c_HostPropertyNamesBase, and
                ' the first match is used.
                Dim PsResults As ObjectModel.Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_Host_By_ID_Select, EscapePSString(hostIdentifier), c_HostPropertyNamesBase), False)
                If PsResults IsNot Nothing AndAlso PsResults.Count > 0 Then
                    PsHost = PsResults.Item(0)

                End If
            ElseIf hostType = VEHelperClasses.VEStructureTypes.LibraryServer Then
                PsLibraryServer = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_LibraryServer_By_ID, EscapePSString(hostIdentifier)), False)
            End If
        End If


        Dim retHostItem As VEStructureItem = Nothing
        If PsHost IsNot Nothing Then
            retHostItem = SetHostProperties(PsHost)
            If retHostItem IsNot Nothing Then
                ' Networks are fetched in a second query and attached as a SortedList keyed by
                ' Identifier, dropping duplicate identifiers.
                Dim networks As ObjectModel.Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_VMNetworkItemsOfHost, EscapePSString(retHostItem.Identifier)), False)
                Dim networkItems As List(Of VEStructureItem) = SetHostNetworkProperties(networks)
                retHostItem.Networks = New SortedList(Of String, VEStructureItem)
                For Each vr As VEStructureItem In networkItems
                    If Not retHostItem.Networks.ContainsKey(vr.Identifier) Then
                        retHostItem.Networks.Add(vr.Identifier, vr)
                    End If
                Next
            End If
        ElseIf PsLibraryServer IsNot Nothing Then
            ' Only the first converted library server is returned.
            Dim libraryServerList As List(Of VEStructureItem) = SetLibraryServerProperties(PsLibraryServer)
            If libraryServerList IsNot Nothing AndAlso libraryServerList.Count > 0 Then
                retHostItem = libraryServerList.Item(0)
            End If
        End If
        Dim operatingsystems As List(Of MSHOperatingSystem) = GetGuestOperatingSystems()
        Return retHostItem

    End Function

    ''' <summary>
    ''' Returns SCVMM jobs started after the ShowAfterDate filter value, optionally only those for
    ''' one TaskEntityId, numbered from 1 in the order PowerShell returns them. The Flags and
    ''' ShowAfterDate keys must be present, because the Dictionary indexer throws for a missing key.
    ''' </summary>
    Public Overrides Function GetTasks(ByVal Filter As System.Collections.Generic.Dictionary(Of VEHelperClasses.SearchOptions, String)) As System.Collections.Generic.SortedList(Of Integer, VEHelperClasses.TaskItemComplete)

        Dim nstart As Integer
        Dim nmaxCount As Integer
        Dim retTaskList As New SortedList(Of Integer, TaskItemComplete)

        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper.IsPowerShellAvailable = False) Then
            If Not ConnectEnvironment() Then Return retTaskList
        End If

        Dim objTaskItem As New TaskItemComplete
        Dim vMCollection As ObjectModel.Collection(Of PSObject)

        ' Flags picks the size limit. Any other value leaves nmaxCount at 0, which nIndex
        ' (starting at 1) never equals, so every matching job is then returned.
        Select Case Convert.ToInt32(Filter.Item(VEHelperClasses.SearchOptions.Flags))
            Case GetTasksFlag.ShowLastEntries200 ' 200 last entries
                nmaxCount = 200
            Case GetTasksFlag.ShowLastEntries50 ' 50 last entries
                nmaxCount = 50
            Case GetTasksFlag.ShowLastEntries20 ' 20 last entries
                nmaxCount = 20
        End Select


        ' The filter stores the start date as a Windows file time string; FromFileTime turns it
        ' into local time.
        Dim fromDate As DateTime = DateTime.FromFileTime(Convert.ToInt64(Filter.Item(VEHelperClasses.SearchOptions.ShowAfterDate)))
        Dim numDays As String = "get-scjob -newest (24*"
        ' The -newest argument is 24 times the number of days from fromDate to today, plus one
        ' day. Example: a date two days ago gives Days = 2 and the text "get-scjob -newest (24*3)
        ' ".
        numDays = numDays + CStr(Date.Today.Subtract(fromDate.Date).Days + 1) + ") "
        ' The where-object clause then keeps only jobs that started after fromDate and, when an
        ' entity ID is given, whose TargetObjectID equals it.
        If (Filter.ContainsKey(VEHelperClasses.SearchOptions.TaskEntityId)) AndAlso (Not String.IsNullOrEmpty(Filter.Item(VEHelperClasses.SearchOptions.TaskEntityId))) Then
            numDays = numDays + (String.Format("|where-object{{$_.starttime -gt (get-date ""{0}"") -and $_.TargetObjectID -eq ""{1}""}}", fromDate.ToString, EscapePSString(Filter.Item(VEHelperClasses.SearchOptions.TaskEntityId))))
        Else
            numDays = numDays + (String.Format("|where-object{{$_.starttime -gt (get-date ""{0}"")}}", fromDate.ToString))
        End If

        vMCollection = m_PowerShellHelper.ExecuteCommand(numDays, False)

        ' nIndex becomes the list key, so keys run 1, 2, 3 in result order and only count jobs
        ' that are kept.
        Dim nIndex As Integer = 1
        If (vMCollection IsNot Nothing) AndAlso (vMCollection.Count > 0) Then
            For Each pso As PSObject In vMCollection
                objTaskItem = New TaskItemComplete
                For Each propInfo As PSPropertyInfo In pso.Properties
                    Select Case propInfo.Name
                        Case "ErrorInfo"
                            ' The raw ErrorInfo text is turned into a readable message by
                            ' GetReadableSCVMMError.
                            objTaskItem.ErrorMessage = GetReadableSCVMMError(propInfo.Value.ToString())
                            'Property "ID" = Task Id
                        Case "ID"
                            objTaskItem.TaskIdentifier = propInfo.Value.ToString()
                        Case "Owner"
                            objTaskItem.ReasonUsername = propInfo.Value.ToString()
                        Case "ProgressValue"
                            objTaskItem.Progress = Convert.ToInt32(propInfo.Value)
                        Case "Name"
                            objTaskItem.TaskDescription = propInfo.Value.ToString()
                        Case "TargetName"
                            ' entity type e.g. VM name 
                            If propInfo.Value IsNot Nothing Then objTaskItem.EntityName = propInfo.Value.ToString()
                        Case "ResultName", "TargetName"
                            If propInfo.Value IsNot Nothing Then objTaskItem.EntityName = propInfo.Value.ToString()
                        ' Whichever of ResultObjectID and TargetObjectID comes later in the
                        ' property order overwrites the entity identifier; Nothing values never
                        ' overwrite.
                        Case "ResultObjectID", "TargetObjectID"
                            ' if state is inprogress Property ResultID will be nothing!
                            If propInfo.Value IsNot Nothing Then objTaskItem.EntityIdentifier = propInfo.Value.ToString()
                        Case "ResultObjectTypeName"
                            If propInfo.Value IsNot Nothing Then objTaskItem.EntityObjectToString = propInfo.Value.ToString()
                        Case "StartTime"
                            objTaskItem.StartTime = Convert.ToDateTime(propInfo.Value)
                        Case "EndTime"
                            objTaskItem.EndTime = Convert.ToDateTime(propInfo.Value)
                        Case "StatusString"
                            objTaskItem.StateDescription = propInfo.Value.ToString()
                        Case "Status"
                            ' Completed and SucceedWithInfo both count as done; any status not
                            ' listed becomes TaskUnknown.
                            Select Case propInfo.Value.ToString()
                                Case "Completed", "SucceedWithInfo"
                                    objTaskItem.State = TaskStatus.TaskDone
                                Case "Failed"
                                    objTaskItem.State = TaskStatus.TaskError
                                Case "Running"
                                    objTaskItem.State = TaskStatus.TaskRunning
                                Case "Canceled"
                                    objTaskItem.State = TaskStatus.TaskCanceled
                                Case Else
                                    objTaskItem.State = TaskStatus.TaskUnknown
                            End Select
                    End Select
                Next
                ' Jobs without a Name are skipped and do not use up an index.
                If (Not String.IsNullOrEmpty(objTaskItem.TaskDescription)) Then
                    retTaskList.Add(nIndex, objTaskItem)
                    ' Stops once the limit is reached; for example, with the 20-entry flag the
                    ' loop exits after key 20 is added.
                    If nIndex = nmaxCount Then
                        Exit For
                    Else
                        nIndex += 1
                    End If
                End If

            Next
        End If

        Return retTaskList

    End Function

#End Region

#End Region

End Class
