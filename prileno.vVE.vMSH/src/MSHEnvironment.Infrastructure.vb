' Reads the hosts, library servers, library shares and job state of a PowerShell-managed
' virtualization environment and maps the returned PSObjects into TaskItemComplete and
' VEStructureItem objects. The public entry points share the field m_PowerShellHelper. Each checks
' that the helper exists and that PowerShell is available, calls ConnectEnvironment if not, and
' only then runs commands. GetTaskStatus hands the job lookup to a shared worker that queries
' Get-SCJob and translates the status strings. GetEnvironmentInfrastructure builds a flat list of
' hosts and library servers: each host gets its network items, disk-volume datastores and filtered
' VM paths through the shared Set helpers, and each library server gets its shares. The create and
' convert overrides do no work and return False.
Imports System.Text
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Language

Imports prileno.vVE.General
Imports prileno.vCC.Common.Classes
Imports prileno.vCC

Partial Public Class MSHEnvironment
    Inherits VEConnector


#Region "  MyMethods"

#Region "Modify"

    ''' <summary>
    ''' Does nothing and returns False, so callers always see a failed creation for this environment
    ''' type.
    ''' </summary>
    Public Overrides Function CreateVM(ByVal CreateProperties As CreatePropertiesToCommit) As Boolean
        Return False
    End Function

#End Region


    ''' <summary>
    ''' Task Status
    ''' </summary>
    ''' <param name="p_TaskIdentifier">Task Identifier</param>
    ''' <param name="p_ObjectIdentifier">Object Identifier not used, work with p_TaskIdentifier</param>
    ''' <param name="p_ObjectType"></param>
    ''' <returns>Tthe task status of a task and referenced information</returns>
    ''' <remarks>TaskType, TaskOrigin, TaskName, TaskItemBoundTyp, TaskStatusType, Progress, Start, End, EntityName, TaskDescription, StateDescription, StateDetails</remarks>
    Public Overrides Function GetTaskStatus(p_TaskIdentifier As String, p_ObjectIdentifier As String, p_ObjectType As VEStructureTypes) As TaskItem
        'Task Type is not relevant because default is from VEJobs

        'Initialize Generic Taskstatus
        Dim returnData As New TaskItemComplete
        ' An empty identifier returns a blank task item with the default state, before any
        ' connection attempt is made.
        If String.IsNullOrEmpty(p_TaskIdentifier) Then
            Return returnData
        End If
        returnData.TaskIdentifier = p_TaskIdentifier

        'Without a powershellhelper, this environment is not connected
        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper IsNot Nothing AndAlso Not m_PowerShellHelper.IsPowerShellAvailable()) Then
            ' ConnectEnvironment is expected to leave a usable m_PowerShellHelper behind. If it
            ' reports failure, the error text is filled with this connector's type and the
            ' configured server address.
            If Not ConnectEnvironment() Then
                'If one of the connections is not available, set connection error
                returnData.ErrorMessage = String.Format(MainResources.GetString("ErrorConnectEnvironment"), MyType.ToString(), m_clsEnvironment.ServerAddress)
                returnData.State = TaskStatus.Errors
                Return returnData
            End If
        End If

        ' The connected helper is passed explicitly so the shared worker needs no instance state.
        Return GetTaskStatusViaPSHelper(m_PowerShellHelper, p_TaskIdentifier, p_ObjectIdentifier, p_ObjectType)
    End Function

    ''' <summary>
    ''' Runs Get-SCJob for one job ID and merges the selected job properties into a
    ''' TaskItemComplete. Missing results map to Expired and exceptions map to Errors. Because it is
    ''' Shared, it works with whatever helper the caller supplies.
    ''' </summary>
    Private Shared Function GetTaskStatusViaPSHelper(p_PowershellHelper As CPowershellHelper, p_TaskIdentifier As String, p_ObjectIdentifier As String, p_ObjectType As VEStructureTypes) As TaskItem
        'Initialize Generic Taskstatus
        Dim returnData As New TaskItemComplete
        If String.IsNullOrEmpty(p_TaskIdentifier) Then
            Return returnData
        End If

        Dim command As New StringBuilder
        Try
            returnData.TaskIdentifier = p_TaskIdentifier
            ' The ID is escaped for a single-quoted PowerShell literal, so a quote inside the ID
            ' cannot end the string early. Select-Object limits the output to the property names
            ' in c_JobPropertyNamesExtended, which SetJobProperties then reads.
            command.AppendFormat("Get-SCJob -ID '{0}' | Select-Object -Property {1}", CodeGeneration.EscapeSingleQuotedStringContent(p_TaskIdentifier), c_JobPropertyNamesExtended)
            If p_PowershellHelper Is Nothing Then
                ' Unlike the caller's error path, this format call supplies only an empty string
                ' as its argument, because no environment details are available here.
                returnData.ErrorMessage = String.Format(MainResources.GetString("ErrorConnectEnvironment"), String.Empty)
                returnData.State = TaskStatus.Errors
                Return returnData
            End If
            Dim collJobPSObject As Collection(Of PSObject) = p_PowershellHelper.ExecuteCommand(command.ToString(), False)

            ' A null result, an empty result or a null last element is treated as an expired job
            ' that the server no longer knows, rather than as an error.
            If collJobPSObject Is Nothing OrElse collJobPSObject.Count = 0 OrElse collJobPSObject(collJobPSObject.Count - 1) Is Nothing Then
                'The job seems to be expired and no longer available
                returnData.State = TaskStatus.Expired
                Return returnData
            End If

            ' If several objects come back, each one overwrites the fields set by the previous
            ' one, so the last non-empty value wins.
            For Each jobPSObject As PSObject In collJobPSObject
                Dim resultHostGroupItem As MSHJob = SetJobProperties(jobPSObject)

                If resultHostGroupItem IsNot Nothing Then
                    If resultHostGroupItem.StartTime.HasValue Then returnData.StartTime = resultHostGroupItem.StartTime.Value
                    If resultHostGroupItem.EndTime.HasValue Then returnData.EndTime = resultHostGroupItem.EndTime.Value

                    If Not String.IsNullOrEmpty(resultHostGroupItem.Name) Then returnData.TaskDescription = resultHostGroupItem.Name
                    ' When both are present, Description replaces Name as the task description,
                    ' because it is assigned second.
                    If Not String.IsNullOrEmpty(resultHostGroupItem.Description) Then returnData.TaskDescription = resultHostGroupItem.Description
                    If Not String.IsNullOrEmpty(resultHostGroupItem.ResultName) Then returnData.EntityName = resultHostGroupItem.ResultName
                    If Not String.IsNullOrEmpty(resultHostGroupItem.ResultObjectID) Then returnData.EntityIdentifier = resultHostGroupItem.ResultObjectID
                    If Not String.IsNullOrEmpty(resultHostGroupItem.Owner) Then returnData.ReasonUsername = resultHostGroupItem.Owner
                    If Not String.IsNullOrEmpty(resultHostGroupItem.Status) Then
                        ' Server status strings are mapped onto TaskStatus. SucceedWithInfo counts
                        ' as Completed, and any string not listed here gives None. An empty status
                        ' leaves the state untouched.
                        Select Case resultHostGroupItem.Status
                            Case "Completed", "SucceedWithInfo"
                                returnData.State = TaskStatus.Completed
                            Case "Failed"
                                returnData.State = TaskStatus.Errors
                            Case "Running"
                                returnData.State = TaskStatus.InProgress
                            Case "Canceled"
                                returnData.State = TaskStatus.Canceled
                            Case Else
                                returnData.State = TaskStatus.None
                        End Select
                    End If
                    If resultHostGroupItem.ProgressValue.HasValue Then
                        returnData.Progress = resultHostGroupItem.ProgressValue.Value
                    End If

                    ' Builds the error text from up to three parts. For example, StatusString
                    ' "Failed", code "42", Problem "Disk full" and RecommendedAction "Free space"
                    ' give "Failed (42): Disk full", two newlines, then "Free space". The prefix
                    ' appears only when both the status string and the code are non-empty.
                    If resultHostGroupItem.ErrorInfo IsNot Nothing Then
                        Dim errorText As String = String.Empty
                        If Not String.IsNullOrEmpty(resultHostGroupItem.StatusString) AndAlso Not String.IsNullOrEmpty(resultHostGroupItem.ErrorInfo.ErrorCodeString) Then
                            errorText = String.Format("{0} ({1}): ", resultHostGroupItem.StatusString, resultHostGroupItem.ErrorInfo.ErrorCodeString)
                        End If
                        If Not String.IsNullOrEmpty(resultHostGroupItem.ErrorInfo.Problem) Then
                            errorText &= resultHostGroupItem.ErrorInfo.Problem
                        End If
                        If Not String.IsNullOrEmpty(resultHostGroupItem.ErrorInfo.RecommendedAction) Then
                            errorText &= String.Format("{0}{0}{1}", Environment.NewLine, resultHostGroupItem.ErrorInfo.RecommendedAction)
                        End If
                        returnData.ErrorMessage = errorText
                    End If
                    ' StateDescription is taken from StatusString whether or not error information
                    ' exists.
                    If Not String.IsNullOrEmpty(resultHostGroupItem.StatusString) Then returnData.StateDescription = resultHostGroupItem.StatusString
                End If
            Next
        Catch ex As Exception
            ' Any exception during the query or the mapping turns the item into an error. Fields
            ' already copied before the exception stay set.
            returnData.ErrorMessage = ex.Message
            returnData.State = TaskStatus.Errors
        End Try

        Return returnData
    End Function

    ''' <summary>
    ''' Does nothing and returns False, so template-to-VM conversion is never performed here.
    ''' </summary>
    Public Overrides Function ConvertTemplateInVM(ParentStructureItems As PropertiesToCommit, VMObject As VirtualMachine) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Does nothing and returns False, so VM-to-template conversion is never performed here.
    ''' </summary>
    Public Overrides Function ConvertVMInTemplate(VMObject As VirtualMachine) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Get InfrastructureInformation of the Environment
    ''' </summary>
    ''' <returns>SortedList(Of String, VEStructureItem) with all Infrastructure element of an Environment, all values=nothing and no exception</returns>
    ''' <remarks>Host and Datasore information</remarks>
    Public Overrides Function GetEnvironmentInfrastructure() As SortedList(Of String, VEStructureItem)
        ' Keyed by identifier, with hosts and library servers stored side by side. Library shares
        ' are not top-level entries; they hang under their server's Datastores.
        Dim r_EnvironmentInfrastructure As New SortedList(Of String, VEStructureItem)

        ' If the connection cannot be established, an empty list is returned instead of an
        ' exception, as the doc comment promises.
        If (m_PowerShellHelper Is Nothing) OrElse (m_PowerShellHelper IsNot Nothing AndAlso Not m_PowerShellHelper.IsPowerShellAvailable()) Then
            If Not ConnectEnvironment() Then
                Return r_EnvironmentInfrastructure
            End If
        End If

        'Host Objects
        Dim hostPSObjects As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_AllHosts_Select_Sort, c_HostPropertyNamesBase, c_HostPropertyNamesSort), False)
        'Library Server Objects
        Dim libraryServerPSObjects As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(My.Resources.PSSC_Get_AllLibraryServers, False)
        'Library Share Objects
        Dim libraryShareObjects As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(My.Resources.PSSC_Get_AllLibraryShares, False)

        If hostPSObjects IsNot Nothing AndAlso hostPSObjects.Count > 0 Then
            For Each hostPSObject As PSObject In hostPSObjects
                Dim resultHostItem As VEStructureItem = SetHostProperties(hostPSObject)
                If resultHostItem IsNot Nothing Then
                    ' One extra PowerShell call per valid host fetches its network items, with the
                    ' host identifier inserted into the resource command text.
                    Dim networkObjects As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(String.Format(My.Resources.PSSC_Get_VMNetworkItemsOfHost, resultHostItem.Identifier), False)
                    Dim resultHostNetworkItems As List(Of VEStructureItem) = SetHostNetworkProperties(networkObjects)
                    If resultHostItem.Networks Is Nothing Then resultHostItem.Networks = New SortedList(Of String, VEStructureItem)
                    For Each resultHostNetworkItem As VEStructureItem In resultHostNetworkItems
                        ' Network items with the same identifier are added once; later duplicates
                        ' are skipped.
                        If Not resultHostItem.Networks.ContainsKey(resultHostNetworkItem.Identifier) Then resultHostItem.Networks.Add(resultHostNetworkItem.Identifier, resultHostNetworkItem)
                    Next
                    r_EnvironmentInfrastructure.Add(resultHostItem.Identifier, resultHostItem)
                End If
            Next
        End If

        ' Maps a server name to its item so that shares, which reference their server by name, can
        ' be attached in the loop below. Plain string keys make this match case-sensitive.
        Dim libraryServerDictionary As New Dictionary(Of String, VEStructureItem)
        'Fill r_EnvironmentInfrastructure and keep link to Library Objects fort Library Shares
        If libraryServerPSObjects IsNot Nothing AndAlso libraryServerPSObjects.Count > 0 Then
            Dim strLibraryServerName As String
            Dim strLibraryServerIdentifier As String
            For Each libraryServerPSObject As PSObject In libraryServerPSObjects
                Dim psmicLibraryServer As PSMemberInfoCollection(Of PSPropertyInfo) = libraryServerPSObject.Properties
                strLibraryServerName = Nothing
                strLibraryServerIdentifier = Nothing
                SetStringFromPSPropertyInfo(psmicLibraryServer.Item("Name"), strLibraryServerName)
                SetGuidStringFromPSPropertyInfo(psmicLibraryServer.Item("ID"), strLibraryServerIdentifier)
                If Not String.IsNullOrEmpty(strLibraryServerName) AndAlso Not String.IsNullOrEmpty(strLibraryServerIdentifier) Then
                    Dim newLibraryServer As New VEStructureItem(strLibraryServerName, strLibraryServerIdentifier, VEStructureTypes.Infrastructure)
                    newLibraryServer.VEType = VirtualEnvironmentType.vMSH
                    newLibraryServer.DisplayName = newLibraryServer.Name
                    r_EnvironmentInfrastructure.Add(newLibraryServer.Identifier, newLibraryServer)
                    ' Keyed by Name, not Identifier, because a share's LibraryServer property
                    ' carries the server name.
                    libraryServerDictionary.Add(newLibraryServer.Name, newLibraryServer)
                End If
            Next
        End If

        'Assign Library Shares to linked Library Server
        If libraryShareObjects IsNot Nothing AndAlso libraryShareObjects.Count > 0 Then

            For Each libraryShare As PSObject In libraryShareObjects
                Dim psmicLibraryShare As PSMemberInfoCollection(Of PSPropertyInfo) = libraryShare.Properties

                Dim strLibraryShareName As String
                Dim strLibraryShareIdentifier As String
                strLibraryShareName = Nothing
                SetStringFromPSPropertyInfo(psmicLibraryShare.Item("Name"), strLibraryShareName)
                strLibraryShareIdentifier = Nothing
                SetGuidStringFromPSPropertyInfo(psmicLibraryShare.Item("ID"), strLibraryShareIdentifier)
                If Not String.IsNullOrEmpty(strLibraryShareName) AndAlso Not String.IsNullOrEmpty(strLibraryShareIdentifier) Then
                    ' A share becomes a Datastore item. Its display name is "Name (Path)" when a
                    ' path exists, for example "MSSCVMMLibrary (\\lib01\MSSCVMMLibrary)",
                    ' otherwise just the name.
                    Dim newLibraryShare As New VEStructureItem(strLibraryShareName, strLibraryShareIdentifier, VEStructureTypes.Datastore)
                    newLibraryShare.VEType = VirtualEnvironmentType.vMSH
                    Dim strSharePath As String = Nothing
                    SetStringFromPSPropertyInfo(psmicLibraryShare.Item("Path"), strSharePath)
                    If Not String.IsNullOrEmpty(strSharePath) Then
                        newLibraryShare.DisplayName = String.Format("{0} ({1})", newLibraryShare.Name, strSharePath)
                    Else
                        newLibraryShare.DisplayName = newLibraryShare.Name
                    End If

                    Dim strLibraryServerName As String = Nothing
                    SetStringFromPSPropertyInfo(psmicLibraryShare.Item("LibraryServer"), strLibraryServerName)
                    ' Shares whose server name is empty or was not returned by the server query
                    ' are not added anywhere in the result.
                    If Not String.IsNullOrEmpty(strLibraryServerName) AndAlso libraryServerDictionary.ContainsKey(strLibraryServerName) Then
                        Dim myLibraryServer As VEStructureItem = libraryServerDictionary(strLibraryServerName)
                        ' Datastores is created on the first share, so servers without shares keep
                        ' Nothing here.
                        If myLibraryServer.Datastores Is Nothing Then myLibraryServer.Datastores = New SortedList(Of String, VEStructureItem)
                        myLibraryServer.Datastores.Add(newLibraryShare.Identifier, newLibraryShare)
                    End If
                End If
            Next
        End If

        Return r_EnvironmentInfrastructure
    End Function

    ''' <summary>
    ''' Maps one host PSObject to a Host item with capacities, a display name, its VMHostVolume
    ''' datastores, VM paths that lie on those volumes, and per-VM memory limits. It returns Nothing
    ''' when the name or ID is missing, which makes the caller skip the host.
    ''' </summary>
    Private Shared Function SetHostProperties(hostPSObject As PSObject) As VEStructureItem
        If hostPSObject Is Nothing Then Return Nothing
        Dim hostPSMIC As PSMemberInfoCollection(Of PSPropertyInfo) = hostPSObject.Properties
        Dim hostName As String = Nothing
        Dim hostIdentifier As String = Nothing
        SetStringFromPSPropertyInfo(hostPSMIC.Item("Name"), hostName)
        SetGuidStringFromPSPropertyInfo(hostPSMIC.Item("ID"), hostIdentifier)
        If String.IsNullOrEmpty(hostName) OrElse String.IsNullOrEmpty(hostIdentifier) Then
            Return Nothing
        End If

        Dim newVMHostItem As New VEStructureItem(hostName, hostIdentifier, VEStructureTypes.Host)
        newVMHostItem.VEType = VirtualEnvironmentType.vMSH
        Dim ultotalstoragecapacity As ULong = 0
        SetULongFromPSPropertyInfo(hostPSMIC.Item("TotalStorageCapacity"), ultotalstoragecapacity)
        ' Bytes are converted to GB with two decimals. For example, 536870912000 / 1024 / 1024 /
        ' 1024 = 500.00. The ULong division yields a Double, which is then converted to Decimal. A
        ' zero or missing value leaves CapacityTotal at its default.
        If ultotalstoragecapacity > 0 Then newVMHostItem.CapacityTotal = Math.Round(Convert.ToDecimal(ultotalstoragecapacity / 1024 / 1024 / 1024), 2)

        Dim ulavailablestoragecapacity As ULong = 0
        SetULongFromPSPropertyInfo(hostPSMIC.Item("AvailableStorageCapacity"), ulavailablestoragecapacity)
        If ulavailablestoragecapacity > 0 Then
            ' Free space is stored both in KB, for example 1073741824 bytes gives 1048576, and in
            ' GB with two decimals, for example 1.00.
            newVMHostItem.CapacityFreeInKB = Convert.ToInt64(ulavailablestoragecapacity / 1024)
            newVMHostItem.CapacityFree = Math.Round(Convert.ToDecimal(ulavailablestoragecapacity / 1024 / 1024 / 1024), 2)
        End If

        Dim strVirtualizationPlatform As String = String.Empty
        SetStringFromPSPropertyInfo(hostPSMIC.Item("VirtualizationPlatform"), strVirtualizationPlatform)
        ' Display name pattern: "Name (Platform) <FreeSpace text> free (total) <unit>". Capacities
        ' that were not set show their default values.
        newVMHostItem.DisplayName = String.Format("{0} ({1}) {2} {3} ({4}) {5}", newVMHostItem.Name, strVirtualizationPlatform, MSHResources.GetString("FreeSpace"), newVMHostItem.CapacityFree, newVMHostItem.CapacityTotal, MSHResources.GetString("DatastoreUnit"))

        ' Always created, even when empty, so the path filter below can iterate it without a null
        ' check.
        newVMHostItem.Datastores = New SortedList(Of String, VEStructureItem)
        ' DiskVolumes is used only when its value is a PSObject wrapping an ArrayList. Any other
        ' shape leaves the host with no datastores.
        If hostPSMIC.Item("DiskVolumes") IsNot Nothing AndAlso TypeOf DirectCast(hostPSMIC.Item("DiskVolumes"), PSMemberInfo).Value Is PSObject Then
            Dim datastoreCommandResult As PSObject = CType(DirectCast(hostPSMIC.Item("DiskVolumes"), PSMemberInfo).Value, PSObject)
            If TypeOf datastoreCommandResult.BaseObject Is ArrayList Then
                For Each datastoreObject As Object In CType(datastoreCommandResult.BaseObject, ArrayList)
                    If TypeOf datastoreObject Is PSObject Then
                        Dim datastoreItem As VEStructureItem = SetDatastoreProperties(CType(datastoreObject, PSObject))
                        ' SetDatastoreProperties returns Nothing for non-VMHostVolume entries or
                        ' entries without a name or ID, so those are skipped.
                        If datastoreItem IsNot Nothing Then newVMHostItem.Datastores.Add(datastoreItem.Identifier, datastoreItem)
                    End If
                Next
            End If
        End If

        Dim hostDatastoreUNC As New List(Of String)
        For Each hostDatastore As VEStructureItem In newVMHostItem.Datastores.Values
            ' Volume names are normalized to exactly one trailing backslash, for example "D:" and
            ' "D:\\" both become "D:\", so that the prefix test below compares whole path
            ' segments.
            hostDatastoreUNC.Add(String.Format("{0}\", hostDatastore.Name.TrimEnd("\"c)))
        Next

        'Determine VMPaths
        If hostPSMIC.Item("VMPaths") IsNot Nothing AndAlso TypeOf DirectCast(hostPSMIC.Item("VMPaths"), PSMemberInfo).Value Is PSObject Then
            Dim hostVMPaths As PSObject = CType(DirectCast(hostPSMIC.Item("VMPaths"), PSMemberInfo).Value, PSObject)
            If TypeOf hostVMPaths.BaseObject Is ArrayList Then
                Dim arlVMPaths As ArrayList = DirectCast(hostVMPaths.BaseObject, ArrayList)

                ' Properties is created lazily, and an existing VMPaths list is reused instead of
                ' replaced.
                If newVMHostItem.Properties Is Nothing Then newVMHostItem.Properties = New Dictionary(Of String, Object)
                Dim vmPaths As List(Of String) = Nothing
                If newVMHostItem.Properties.ContainsKey("VMPaths") Then
                    vmPaths = CType(newVMHostItem.Properties("VMPaths"), List(Of String))
                Else
                    vmPaths = New List(Of String)
                    newVMHostItem.Properties("VMPaths") = vmPaths
                End If

                For Each vmPathsObject As Object In arlVMPaths
                    Dim vmPathString As String = vmPathsObject.ToString
                    Dim vmPathStringUNC As String = String.Format("{0}\", vmPathString.TrimEnd("\"c))
                    Dim isRegularDatastore As Boolean = False
                    For Each hostDatastoreString As String In hostDatastoreUNC
                        ' A VM path is kept only if, after the same normalization, it starts with
                        ' a host volume. For example, "D:\VMs" becomes "D:\VMs\" and matches
                        ' volume "D:\". "D:\Data" does not match a volume "D:\Dat", because
                        ' "D:\Data\" does not start with "D:\Dat\".
                        If vmPathStringUNC.StartsWith(hostDatastoreString) Then
                            isRegularDatastore = True
                            Exit For
                        End If
                    Next

                    ' The original path string is stored, not the normalized form with a trailing
                    ' backslash.
                    If isRegularDatastore Then vmPaths.Add(vmPathString)
                Next
            End If
        End If

        Dim uxminimummemory As ULong = 0
        Dim uxmaximummemory As ULong = 0
        Dim uxsuggestedmaximummemory As ULong = 0
        SetULongFromPSPropertyInfo(hostPSMIC.Item("MinimumMemoryPerVM"), uxminimummemory)
        SetULongFromPSPropertyInfo(hostPSMIC.Item("MaximumMemoryPerVM"), uxmaximummemory)
        SetULongFromPSPropertyInfo(hostPSMIC.Item("SuggestedMaximumMemoryPerVM"), uxsuggestedmaximummemory)

        ' Memory limits are stored only when at least one of them is positive, and each one is
        ' stored only if it is positive. Convert.ToInt32 throws OverflowException for values above
        ' Int32.MaxValue.
        If uxminimummemory > 0 OrElse uxmaximummemory > 0 OrElse uxsuggestedmaximummemory > 0 Then
            If newVMHostItem.Properties Is Nothing Then newVMHostItem.Properties = New Dictionary(Of String, Object)
            If uxminimummemory > 0 Then newVMHostItem.Properties("MinimumMemoryPerVM") = Convert.ToInt32(uxminimummemory)
            If uxmaximummemory > 0 Then newVMHostItem.Properties("MaximumMemoryPerVM") = Convert.ToInt32(uxmaximummemory)
            If uxsuggestedmaximummemory > 0 Then newVMHostItem.Properties("SuggestedMaximumMemoryPerVM") = Convert.ToInt32(uxsuggestedmaximummemory)
        End If

        Return newVMHostItem
    End Function

    ''' <summary>
    ''' Maps one disk-volume PSObject to a Datastore item. The argument must not be Nothing, because
    ''' its Properties are read immediately.
    ''' </summary>
    Private Shared Function SetDatastoreProperties(diskVolumePSObject As PSObject) As VEStructureItem
        Dim psmicDiskVoulume As PSMemberInfoCollection(Of PSPropertyInfo) = diskVolumePSObject.Properties

        Dim strDiskVolumeName As String = Nothing
        Dim strDiskVolumeIdentifier As String = Nothing
        Dim strDiskVolumeObjectType As String = Nothing
        SetStringFromPSPropertyInfo(psmicDiskVoulume.Item("Name"), strDiskVolumeName)
        SetGuidStringFromPSPropertyInfo(psmicDiskVoulume.Item("ID"), strDiskVolumeIdentifier)
        SetStringFromPSPropertyInfo(psmicDiskVoulume.Item("ObjectType"), strDiskVolumeObjectType)

        ' Only objects whose ObjectType equals "VMHostVolume", compared case-insensitively, and
        ' that have both a name and an ID become datastores.
        If String.IsNullOrEmpty(strDiskVolumeName) OrElse String.IsNullOrEmpty(strDiskVolumeIdentifier) OrElse Not String.Equals(strDiskVolumeObjectType, "VMHostVolume", StringComparison.InvariantCultureIgnoreCase) Then
            Return Nothing
        End If

        Dim newDatastore As New VEStructureItem(strDiskVolumeName, strDiskVolumeIdentifier, VEStructureTypes.Datastore)
        newDatastore.VEType = VirtualEnvironmentType.vMSH

        Dim ulcapacity As ULong = 0
        SetULongFromPSPropertyInfo(psmicDiskVoulume.Item("Capacity"), ulcapacity)
        ' Same byte-to-GB conversion as for hosts, for example 107374182400 bytes gives 100.00.
        If ulcapacity > 0 Then newDatastore.CapacityTotal = Math.Round(Convert.ToDecimal(ulcapacity / 1024 / 1024 / 1024), 2)

        Dim ulfreespace As ULong = 0
        SetULongFromPSPropertyInfo(psmicDiskVoulume.Item("FreeSpace"), ulfreespace)
        If ulfreespace > 0 Then
            newDatastore.CapacityFreeInKB = Convert.ToInt64(ulfreespace / 1024)
            newDatastore.CapacityFree = Math.Round(Convert.ToDecimal(ulfreespace / 1024 / 1024 / 1024), 2)
        End If

        Dim blnIsSanMigrationPossible As Boolean = False
        SetBooleanFromPSPropertyInfo(psmicDiskVoulume.Item("IsSANMigrationPossible"), blnIsSanMigrationPossible)
        ' The parsed flag is written straight into the datastore's IsAvailableForPlacement, which
        ' then controls the display-name branch below.
        SetBooleanFromPSPropertyInfo(psmicDiskVoulume.Item("IsAvailableForPlacement"), newDatastore.IsAvailableForPlacement)
        Dim strVolumeName As String = Nothing
        SetStringFromPSPropertyInfo(psmicDiskVoulume.Item("VolumeLabel"), strVolumeName)
        Dim displayName As String = String.Empty
        ' With a volume label the display starts "Label (Name)", for example "Data (D:\)". Without
        ' a label it is just the name.
        If String.IsNullOrEmpty(strVolumeName) Then
            displayName = strDiskVolumeName
        Else
            displayName = String.Format("{0} ({1})", strVolumeName, strDiskVolumeName)
        End If
        Dim freeSpaceString As String = String.Format(MSHResources.GetString("FreeSpaceFromTotalSpaceWithUnits"), newDatastore.CapacityFree, newDatastore.CapacityTotal, MSHResources.GetString("DatastoreUnit"))
        ' The SAN-migration note is appended after the free/total text, separated by a comma.
        If blnIsSanMigrationPossible Then freeSpaceString = String.Format("{0}, {1}", freeSpaceString, MSHResources.GetString("SanMigrationPossible"))
        If newDatastore.IsAvailableForPlacement Then
            newDatastore.DisplayName = String.Format("{0} [{1}]", displayName, freeSpaceString)
        Else
            ' Volumes not available for placement get an extra parenthesized note after the
            ' bracketed capacity text.
            newDatastore.DisplayName = String.Format("{0} [{1}] ({2})", displayName, freeSpaceString, MSHResources.GetString("NotAvailableForPlacement"))
        End If

        Return newDatastore
    End Function

    ''' <summary>
    ''' Builds library servers from one mixed collection of server and share objects, told apart by
    ''' ObjectType. A server must come before its shares in the collection, because each share is
    ''' attached at the moment it is read. The returned list holds only servers; shares are
    ''' reachable through each server's Datastores. A null input returns Nothing.
    ''' </summary>
    Private Shared Function SetLibraryServerProperties(libraryServersAndShares As Collection(Of PSObject)) As List(Of VEStructureItem)
        If libraryServersAndShares Is Nothing Then Return Nothing

        Dim dicLibraryServers As New SortedList(Of String, VEStructureItem)
        Dim returnList As New List(Of VEStructureItem)

        For Each libraryServerOrShare As PSObject In libraryServersAndShares
            Dim psmicLibraryServerOrShare As PSMemberInfoCollection(Of PSPropertyInfo) = libraryServerOrShare.Properties
            Dim strObjectType As String = Nothing
            SetStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("ObjectType"), strObjectType)
            Select Case strObjectType
                Case "LibraryServer"
                    Dim strLibraryServerName As String = Nothing
                    Dim strLibraryServerIdentifier As String = Nothing
                    SetStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("Name"), strLibraryServerName)
                    SetGuidStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("ID"), strLibraryServerIdentifier)
                    If Not String.IsNullOrEmpty(strLibraryServerName) AndAlso Not String.IsNullOrEmpty(strLibraryServerIdentifier) Then
                        Dim newLibraryServer As New VEStructureItem(strLibraryServerName, strLibraryServerIdentifier, VEStructureTypes.Infrastructure)
                        newLibraryServer.VEType = VirtualEnvironmentType.vMSH

                        ' The lowercased name is the key, so share-to-server matching here ignores
                        ' case. A later server with the same name replaces the earlier one in the
                        ' lookup, although both stay in the returned list.
                        dicLibraryServers(newLibraryServer.Name.ToLower) = newLibraryServer
                        returnList.Add(newLibraryServer)
                    End If
                Case "LibraryShare"
                    Dim strLibraryShareName As String = Nothing
                    Dim strLibraryShareIdentifier As String = Nothing
                    SetStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("Name"), strLibraryShareName)
                    SetGuidStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("ID"), strLibraryShareIdentifier)
                    If Not String.IsNullOrEmpty(strLibraryShareName) AndAlso Not String.IsNullOrEmpty(strLibraryShareIdentifier) Then
                        Dim newLibraryShare As New VEStructureItem(strLibraryShareName, strLibraryShareIdentifier, VEStructureTypes.Datastore)
                        newLibraryShare.VEType = VirtualEnvironmentType.vMSH
                        Dim strSharePath As String = Nothing
                        SetStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("Path"), strSharePath)
                        If Not String.IsNullOrEmpty(strSharePath) Then
                            newLibraryShare.DisplayName = String.Format("{0} ({1})", newLibraryShare.Name, strSharePath)
                        Else
                            newLibraryShare.DisplayName = newLibraryShare.Name
                        End If

                        Dim strLibraryServerName As String = Nothing
                        SetStringFromPSPropertyInfo(psmicLibraryServerOrShare.Item("LibraryServer"), strLibraryServerName)
                        If Not String.IsNullOrEmpty(strLibraryServerName) Then
                            Dim strLibraryServerNameKey As String = strLibraryServerName.ToLower
                            If dicLibraryServers.ContainsKey(strLibraryServerNameKey) Then
                                Dim myLibraryServer As VEStructureItem = dicLibraryServers(strLibraryServerNameKey)
                                If myLibraryServer.Datastores Is Nothing Then myLibraryServer.Datastores = New SortedList(Of String, VEStructureItem)
                                ' Shares whose server is unknown or not yet seen are left out of
                                ' the result.
                                myLibraryServer.Datastores.Add(newLibraryShare.Identifier, newLibraryShare)
                            End If
                        End If
                    End If
            End Select
        Next

        Return returnList
    End Function

#End Region

End Class
