' Converts PowerShell result objects into typed profile objects. Each converter reads the
' PSObject's ObjectType property first and decides whether to build a named profile, build an
' unnamed one, or return Nothing. It then copies scalar properties through the
' SetXxxFromPSPropertyInfo helpers, which fill the target they are given. Nested PSObjects, such
' as server connections, run-as accounts, operating systems, scripts and device lists, go to their
' own Set…Properties converters. The guest OS converter calls SetRunAsAccountProperties for each
' of its three credential properties.
Imports System.Management.Automation

Partial Public Class MSHEnvironment
    Inherits VEConnector

    ''' <summary>
    ''' Sets the hardware profile properties.
    ''' </summary>
    ''' <param name="hardwareProfilePSObject">The hardware profile PSObject.</param>
    ''' <returns>A configured hardware profile object or Nothing if the PSObject is not a hardware profile.</returns>
    Private Shared Function SetHardwareProfileProperties(
        ByVal hardwareProfilePSObject As PSObject) As MSHHardwareProfile
        ' Locals are declared up front and assigned later, so a local such as
        ' virtualFloppyDriveDiskDevice only holds a value once it is set below.
        Dim nestedPSObject As PSObject
        Dim propertyInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo)
        Dim objectType As String
        Dim id As String
        Dim name As String
        Dim hardwareProfile As MSHHardwareProfile
        Dim virtualCOMPortsList As ArrayList
        Dim virtualCOMPortsPsObj As PSObject
        Dim collectionItem As Object
        Dim virtualCOMPortItem As PSObject
        Dim virtualCOMPort As MSHVirtualCOMPort
        Dim virtualSCSIAdaptersList As ArrayList
        Dim virtualSCSIAdaptersPsObj As PSObject
        Dim virtualSCSIAdapter As MSHVirtualScsiAdapter
        Dim virtualDVDDrivesList As ArrayList
        Dim virtualDVDDrivesPsObj As PSObject
        Dim virtualDVDDrive As MSHVirtualDVDDrive
        Dim virtualFloppyDriveDevice As MSHVirtualFloppyDrive
        Dim virtualFloppyDriveDiskDevice As PSObject
        Dim virtualFloppyDrivePsobj As PSObject

        ' PSObject.Properties looks up members by name and gives Nothing for a name the object
        ' lacks, so every nested lookup below checks for Nothing before reading .Value.
        propertyInfoCollection = hardwareProfilePSObject.Properties

        objectType = Nothing
        ' objectType is cleared first and then filled by the helper, so a missing ObjectType
        ' property leaves it Nothing and falls through to the final Else.
        SetStringFromPSPropertyInfo(propertyInfoCollection("ObjectType"), objectType)

        hardwareProfile = Nothing
        ' The comparison ignores case, so "hardwareprofile" or "VM" match as well. This differs
        ' from the guest OS converter, which compares case-sensitively.
        If String.Equals(objectType, "HardwareProfile", StringComparison.InvariantCultureIgnoreCase) Then

            id = Nothing
            name = Nothing
            SetStringFromPSPropertyInfo(propertyInfoCollection("Name"), name)
            SetGuidStringFromPSPropertyInfo(propertyInfoCollection("ID"), id)

            ' A real profile must have both a non-empty name and a GUID-formatted ID. For example,
            ' ObjectType "HardwareProfile" with an empty Name returns Nothing even though the type
            ' matched.
            If String.IsNullOrEmpty(id) OrElse String.IsNullOrEmpty(name) Then
                Return Nothing
            Else
                ' The constructor receives the name and ID, so they are not read again below.
                ' Description is read only on this branch.
                hardwareProfile = New MSHHardwareProfile(name, id)

                SetStringFromPSPropertyInfo(propertyInfoCollection("Description"), hardwareProfile.Description)
            End If

        ElseIf String.Equals(objectType, "Template", StringComparison.InvariantCultureIgnoreCase) OrElse
               String.Equals(objectType, "VM", StringComparison.InvariantCultureIgnoreCase) Then
            ' Templates and VMs carry hardware settings but are not profiles themselves, so they
            ' get an unnamed profile with no description. The shared property copying below still
            ' applies to them.
            hardwareProfile = New MSHHardwareProfile()

        Else
            ' Any other or missing ObjectType gives Nothing before any property is read, so
            ' callers must check for Nothing.
            Return Nothing
        End If

        ' From here on, both the named and the unnamed branch reach this point with a non-Nothing
        ' hardwareProfile. Each helper is handed the matching property entry, which may be Nothing
        ' when the source object lacks that name.
        SetStringArrayFromPSPropertyInfo(propertyInfoCollection("BootOrder"), hardwareProfile.BootOrder)
        SetStringFromPSPropertyInfo(propertyInfoCollection("CapabilityProfile"), hardwareProfile.CapabilityProfile)
        ' The helper's type must match the target field. CPU count and the NUMA per-node maximums
        ' use Byte helpers, while CPUMax and CPUReserve use Integer ones.
        SetNullableByteFromPSPropertyInfo(propertyInfoCollection("CPUCount"), hardwareProfile.CPUCount)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("CPUMax"), hardwareProfile.CPUMax)
        SetNullableByteFromPSPropertyInfo(propertyInfoCollection("CPUPerVirtualNumaNodeMaximum"), hardwareProfile.CPUPerVirtualNumaNodeMaximum)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("CPUReserve"), hardwareProfile.CPUReserve)
        SetStringFromPSPropertyInfo(propertyInfoCollection("CPUType"), hardwareProfile.CPUType)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("DiskIO"), hardwareProfile.DiskIO)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("DynamicMemoryBufferPercentage"), hardwareProfile.DynamicMemoryBufferPercentage)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("DynamicMemoryEnabled"), hardwareProfile.DynamicMemoryEnabled)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("DynamicMemoryMaximumMB"), hardwareProfile.DynamicMemoryMaximumMB)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("DynamicMemoryMinimumMB"), hardwareProfile.DynamicMemoryMinimumMB)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("ExpectedCPUUtilization"), hardwareProfile.ExpectedCPUUtilization)
        SetStringFromPSPropertyInfo(propertyInfoCollection("FirstBootDevice"), hardwareProfile.FirstBootDevice)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("Generation"), hardwareProfile.Generation)
        ' HAVMPriority is the only field in this method read through the unsigned-integer helper.
        SetNullableUIntegerFromPSPropertyInfo(propertyInfoCollection("HAVMPriority"), hardwareProfile.HAVMPriority)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("IsDRProtectionRequired"), hardwareProfile.IsDRProtectionRequired)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("IsHighlyAvailable"), hardwareProfile.IsHighlyAvailable)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("LimitCPUForMigration"), hardwareProfile.LimitCPUForMigration)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("LimitCPUFunctionality"), hardwareProfile.LimitCPUFunctionality)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("Memory"), hardwareProfile.Memory)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("MemoryPerVirtualNumaNodeMaximumMB"), hardwareProfile.MemoryPerVirtualNumaNodeMaximumMB)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("MemoryWeight"), hardwareProfile.MemoryWeight)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("MonitorMaximumCount"), hardwareProfile.MonitorMaximumCount)
        SetStringFromPSPropertyInfo(propertyInfoCollection("MonitorResolutionMaximum"), hardwareProfile.MonitorResolutionMaximum)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("NetworkUtilization"), hardwareProfile.NetworkUtilization)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("NumaIsolationRequired"), hardwareProfile.NumaIsolationRequired)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("NumLockEnabled"), hardwareProfile.NumLockEnabled)
        SetStringFromPSPropertyInfo(propertyInfoCollection("Owner"), hardwareProfile.Owner)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("RecoveryPointObjective"), hardwareProfile.RecoveryPointObjective)
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("RelativeWeight"), hardwareProfile.RelativeWeight)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("SecureBootEnabled"), hardwareProfile.SecureBootEnabled)

        ' The server connection is converted only when the property holds a nested PSObject.
        ' Otherwise ServerConnection keeps whatever the constructor gave it.
        If propertyInfoCollection("ServerConnection") IsNot Nothing AndAlso TypeOf propertyInfoCollection("ServerConnection").Value Is PSObject Then
            nestedPSObject = DirectCast(propertyInfoCollection("ServerConnection").Value, PSObject)
            hardwareProfile.ServerConnection = SetVMMServerProperties(nestedPSObject)
        End If

        ' UserRoleID goes through the GUID helper, the same as the profile ID above.
        SetStringFromPSPropertyInfo(propertyInfoCollection("UserRole"), hardwareProfile.UserRole)
        SetGuidStringFromPSPropertyInfo(propertyInfoCollection("UserRoleID"), hardwareProfile.UserRoleID)
        SetNullableByteFromPSPropertyInfo(propertyInfoCollection("VirtualNumaNodesPerSocketMaximum"), hardwareProfile.VirtualNumaNodesPerSocketMaximum)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("VirtualVideoAdapterEnabled"), hardwareProfile.VirtualVideoAdapterEnabled)
        SetStringFromPSPropertyInfo(propertyInfoCollection("VMMServer"), hardwareProfile.VMMServer)

        ' Device collections arrive as a PSObject that wraps an ArrayList. A value of any other
        ' shape is ignored, and the profile's list stays as constructed.
        If propertyInfoCollection("VirtualCOMPorts") IsNot Nothing AndAlso TypeOf propertyInfoCollection("VirtualCOMPorts").Value Is PSObject Then
            virtualCOMPortsPsObj = DirectCast(propertyInfoCollection("VirtualCOMPorts").Value, PSObject)

            ' Only an ArrayList base object is handled. Other collection types, such as a plain
            ' array, are skipped entirely.
            If virtualCOMPortsPsObj.BaseObject IsNot Nothing AndAlso TypeOf virtualCOMPortsPsObj.BaseObject Is ArrayList Then
                virtualCOMPortsList = DirectCast(virtualCOMPortsPsObj.BaseObject, ArrayList)

                ' Items keep their source order. A non-PSObject item, or one the COM port
                ' converter rejects by returning Nothing, is dropped without error. For example,
                ' three items with one rejected give two ports.
                For Each collectionItem In virtualCOMPortsList
                    If TypeOf collectionItem Is PSObject Then
                        virtualCOMPortItem = DirectCast(collectionItem, PSObject)
                        ' The converter returns Nothing for items it cannot map, which is what the
                        ' check below guards against.
                        virtualCOMPort = SetVirtualCOMPortProperties(virtualCOMPortItem)

                        If virtualCOMPort IsNot Nothing Then
                            hardwareProfile.VirtualCOMPorts.Add(virtualCOMPort)
                        End If
                    End If
                Next
            End If
        End If

        ' SCSI adapters follow the same wrap, filter and convert pattern as the COM ports.
        If propertyInfoCollection("VirtualSCSIAdapters") IsNot Nothing AndAlso TypeOf propertyInfoCollection("VirtualSCSIAdapters").Value Is PSObject Then
            virtualSCSIAdaptersPsObj = DirectCast(propertyInfoCollection("VirtualSCSIAdapters").Value, PSObject)

            If virtualSCSIAdaptersPsObj.BaseObject IsNot Nothing AndAlso TypeOf virtualSCSIAdaptersPsObj.BaseObject Is ArrayList Then
                virtualSCSIAdaptersList = DirectCast(virtualSCSIAdaptersPsObj.BaseObject, ArrayList)

                For Each collectionItem In virtualSCSIAdaptersList
                    If TypeOf collectionItem Is PSObject Then
                        virtualSCSIAdapter = SetVirtualSCSIAdapterProperties(DirectCast(collectionItem, PSObject))

                        If virtualSCSIAdapter IsNot Nothing Then
                            hardwareProfile.VirtualSCSIAdapters.Add(virtualSCSIAdapter)
                        End If
                    End If
                Next
            End If
        End If

        ' DVD drives follow the same pattern, with the converted drives appended to
        ' VirtualDVDDrives.
        If propertyInfoCollection("VirtualDVDDrives") IsNot Nothing AndAlso TypeOf propertyInfoCollection("VirtualDVDDrives").Value Is PSObject Then
            virtualDVDDrivesPsObj = DirectCast(propertyInfoCollection("VirtualDVDDrives").Value, PSObject)

            If virtualDVDDrivesPsObj.BaseObject IsNot Nothing AndAlso TypeOf virtualDVDDrivesPsObj.BaseObject Is ArrayList Then
                virtualDVDDrivesList = DirectCast(virtualDVDDrivesPsObj.BaseObject, ArrayList)

                For Each collectionItem In virtualDVDDrivesList
                    If TypeOf collectionItem Is PSObject Then
                        virtualDVDDrive = SetVirtualDVDDriveProperties(DirectCast(collectionItem, PSObject))

                        If virtualDVDDrive IsNot Nothing Then
                            hardwareProfile.VirtualDVDDrives.Add(virtualDVDDrive)
                        End If
                    End If
                Next
            End If
        End If

        ' The floppy disk is read before the drive because it is passed into the drive converter.
        ' Resetting it to Nothing means a missing or non-PSObject disk property passes Nothing
        ' rather than an unassigned local.
        virtualFloppyDriveDiskDevice = Nothing
        If propertyInfoCollection("VirtualFloppyDisk") IsNot Nothing AndAlso TypeOf propertyInfoCollection("VirtualFloppyDisk").Value Is PSObject Then
            virtualFloppyDriveDiskDevice = DirectCast(propertyInfoCollection("VirtualFloppyDisk").Value, PSObject)

        End If

        ' The floppy is a single device, not a list, so it is assigned directly when the converter
        ' returns an object. If it returns Nothing, the profile's existing value is left
        ' unchanged.
        If propertyInfoCollection("VirtualFloppyDrive") IsNot Nothing AndAlso TypeOf propertyInfoCollection("VirtualFloppyDrive").Value Is PSObject Then
            virtualFloppyDrivePsobj = DirectCast(propertyInfoCollection("VirtualFloppyDrive").Value, PSObject)

            ' The disk object, or Nothing, is handed to the drive converter together with the
            ' drive itself.
            virtualFloppyDriveDevice = SetVirtualFloppyDriveProperties(virtualFloppyDrivePsobj, virtualFloppyDriveDiskDevice)

            If virtualFloppyDriveDevice IsNot Nothing Then
                hardwareProfile.VirtualFloppyDrive = virtualFloppyDriveDevice
            End If

        End If

        ' A non-Nothing result here is either a named hardware profile or an unnamed template or
        ' VM profile, and callers can tell them apart only by the name and ID they carry.
        Return hardwareProfile
    End Function

    ''' <summary>
    ''' Sets the guest OS profile properties.
    ''' </summary>
    ''' <param name="guestOSProfilePSObject">The guest OS profile PSObject.</param>
    ''' <returns>A configured guest OS profile object or Nothing if the PSObject is not a guest OS profile.</returns>
    Private Shared Function SetGuestOSProfileProperties(
        ByVal guestOSProfilePSObject As PSObject) As MSHGuestOSProfile
        ' Locals cover the three credential objects, the operating system, the server connection,
        ' the server feature list and the sysprep script, each converted by its own helper.
        Dim propertyInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo)
        Dim objectType As String
        Dim id As String
        Dim name As String
        Dim guestOSProfile As MSHGuestOSProfile
        Dim credential As MSHRunAsAccount
        Dim credentialPSObject As PSObject
        Dim autoLogonkCredential As MSHRunAsAccount
        Dim autoLogonCredentialPSObject As PSObject
        Dim joinDomainCredential As MSHRunAsAccount
        Dim joinDomainCredentialPSObject As PSObject
        Dim operatingSystemPSObject As PSObject
        Dim operatingSystem As MSHOperatingSystem
        Dim metadataPSObject As PSObject
        Dim serverFeaturesPsObj As PSObject
        Dim serverFeaturesList As ArrayList
        Dim collectionItem As Object
        Dim serverFeaturePsObj As PSObject
        Dim serverFeature As MSHServerFeature
        Dim sysprepScriptPSObject As PSObject
        Dim sysprepScript As MSHScript

        ' Missing property names again give Nothing from the indexer, and every nested read below
        ' guards against that.
        propertyInfoCollection = guestOSProfilePSObject.Properties

        objectType = Nothing
        ' The ObjectType value decides between a named profile, an unnamed template profile, and
        ' Nothing.
        SetStringFromPSPropertyInfo(propertyInfoCollection("ObjectType"), objectType)

        guestOSProfile = Nothing

        ' String.Equals without a comparison type is ordinal and case-sensitive, so only the exact
        ' spelling "GuestOSProfile" matches here.
        If String.Equals(objectType, "GuestOSProfile") Then
            id = Nothing
            name = Nothing
            SetStringFromPSPropertyInfo(propertyInfoCollection("Name"), name)
            SetGuidStringFromPSPropertyInfo(propertyInfoCollection("ID"), id)

            ' As with hardware profiles, a missing name or an ID that is not a GUID rejects the
            ' whole object.
            If String.IsNullOrEmpty(id) OrElse String.IsNullOrEmpty(name) Then
                Return Nothing
            Else
                guestOSProfile = New MSHGuestOSProfile(name, id)
                SetStringFromPSPropertyInfo(propertyInfoCollection("Description"), guestOSProfile.Description)
            End If
        ElseIf String.Equals(objectType, "Template") Then
            ' Only "Template", in exact case, gets an unnamed guest OS profile. A "VM" object
            ' returns Nothing here, unlike in the hardware converter.
            guestOSProfile = New MSHGuestOSProfile()
        Else
            ' Any other or missing ObjectType returns Nothing before any settings are copied.
            Return Nothing
        End If

        'Set Properties
        SetStringFromPSPropertyInfo(propertyInfoCollection("Admin"), guestOSProfile.Admin)
        ' Only the fact that a password exists is copied as a Boolean flag, not the password
        ' itself.
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("AdminPasswordHasValue"), guestOSProfile.AdminPasswordHasValue)

        ' The credential field receives whatever SetRunAsAccountProperties returns, which is
        ' Nothing when the nested object is not a valid run-as account.
        If propertyInfoCollection("AdminPasswordRunAsAccount") IsNot Nothing AndAlso TypeOf propertyInfoCollection("AdminPasswordRunAsAccount").Value Is PSObject Then
            credentialPSObject = DirectCast(propertyInfoCollection("AdminPasswordRunAsAccount").Value, PSObject)
            credential = SetRunAsAccountProperties(credentialPSObject)
            guestOSProfile.AdminPasswordRunAsAccount = credential
        End If

        ' AutoLogonCount uses the unsigned-integer helper, and AutoLogonCredential is converted
        ' just like the admin account.
        SetNullableUIntegerFromPSPropertyInfo(propertyInfoCollection("AutoLogonCount"), guestOSProfile.AutoLogonCount)
        If propertyInfoCollection("AutoLogonCredential") IsNot Nothing AndAlso TypeOf propertyInfoCollection("AutoLogonCredential").Value Is PSObject Then
            autoLogonCredentialPSObject = DirectCast(propertyInfoCollection("AutoLogonCredential").Value, PSObject)
            autoLogonkCredential = SetRunAsAccountProperties(autoLogonCredentialPSObject)
            guestOSProfile.AutoLogonCredential = autoLogonkCredential
        End If

        SetStringFromPSPropertyInfo(propertyInfoCollection("ComputerName"), guestOSProfile.ComputerName)
        SetStringFromPSPropertyInfo(propertyInfoCollection("DNSDomainName"), guestOSProfile.DNSDomainName)
        SetStringFromPSPropertyInfo(propertyInfoCollection("DomainAdmin"), guestOSProfile.DomainAdmin)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("DomainAdminPasswordHasValue"), guestOSProfile.DomainAdminPasswordHasValue)
        SetStringFromPSPropertyInfo(propertyInfoCollection("DomainJoinOrganizationalUnit"), guestOSProfile.DomainJoinOrganizationalUnit)
        SetStringFromPSPropertyInfo(propertyInfoCollection("FullName"), guestOSProfile.FullName)
        ' GuiRunOnceCommands is copied as a string array through the same helper used for
        ' BootOrder.
        SetStringArrayFromPSPropertyInfo(propertyInfoCollection("GuiRunOnceCommands"), guestOSProfile.GuiRunOnceCommands)
        SetStringFromPSPropertyInfo(propertyInfoCollection("JoinDomain"), guestOSProfile.JoinDomain)

        If propertyInfoCollection("JoinDomainRunAsAccount") IsNot Nothing AndAlso TypeOf propertyInfoCollection("JoinDomainRunAsAccount").Value Is PSObject Then
            joinDomainCredentialPSObject = DirectCast(propertyInfoCollection("JoinDomainRunAsAccount").Value, PSObject)
            joinDomainCredential = SetRunAsAccountProperties(joinDomainCredentialPSObject)
            guestOSProfile.JoinDomainRunAsAccount = joinDomainCredential
        End If

        SetStringFromPSPropertyInfo(propertyInfoCollection("JoinWorkgroup"), guestOSProfile.JoinWorkgroup)
        SetStringFromPSPropertyInfo(propertyInfoCollection("KeyFile"), guestOSProfile.KeyFile)
        SetStringFromPSPropertyInfo(propertyInfoCollection("KeyString"), guestOSProfile.KeyString)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("MergeAnswerFile"), guestOSProfile.MergeAnswerFile)

        ' The operating system is converted by its own helper, and its result is stored even if
        ' that result is Nothing.
        If propertyInfoCollection("OperatingSystem") IsNot Nothing AndAlso TypeOf propertyInfoCollection("OperatingSystem").Value Is PSObject Then
            operatingSystemPSObject = DirectCast(propertyInfoCollection("OperatingSystem").Value, PSObject)
            operatingSystem = SetOperatingSystemProperties(operatingSystemPSObject)
            guestOSProfile.OperatingSystem = operatingSystem
        End If

        SetStringFromPSPropertyInfo(propertyInfoCollection("OrgName"), guestOSProfile.OrgName)
        SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("ProductKeyHasValue"), guestOSProfile.ProductKeyHasValue)

        ' The server connection goes through SetVMMServerProperties, just as it does for hardware
        ' profiles.
        If propertyInfoCollection("ServerConnection") IsNot Nothing AndAlso TypeOf propertyInfoCollection("ServerConnection").Value Is PSObject Then
            metadataPSObject = DirectCast(propertyInfoCollection("ServerConnection").Value, PSObject)
            guestOSProfile.ServerConnection = SetVMMServerProperties(metadataPSObject)
        End If

        ' Server features use the same ArrayList unwrapping as the hardware device lists.
        ' Non-PSObject items and items the converter rejects are dropped.
        If propertyInfoCollection("ServerFeatures") IsNot Nothing AndAlso TypeOf propertyInfoCollection("ServerFeatures").Value Is PSObject Then
            serverFeaturesPsObj = DirectCast(propertyInfoCollection("ServerFeatures").Value, PSObject)

            If serverFeaturesPsObj.BaseObject IsNot Nothing AndAlso TypeOf serverFeaturesPsObj.BaseObject Is ArrayList Then
                serverFeaturesList = DirectCast(serverFeaturesPsObj.BaseObject, ArrayList)

                For Each collectionItem In serverFeaturesList
                    If TypeOf collectionItem Is PSObject Then
                        serverFeaturePsObj = DirectCast(collectionItem, PSObject)
                        serverFeature = SetServerFeatureProperties(serverFeaturePsObj)

                        If serverFeature IsNot Nothing Then
                            guestOSProfile.ServerFeatures.Add(serverFeature)
                        End If
                    End If
                Next
            End If
        End If

        ' The sysprep script is converted by SetScriptProperties whenever the property holds a
        ' nested PSObject.
        If propertyInfoCollection("SysprepScript") IsNot Nothing AndAlso TypeOf propertyInfoCollection("SysprepScript").Value Is PSObject Then
            sysprepScriptPSObject = DirectCast(propertyInfoCollection("SysprepScript").Value, PSObject)
            sysprepScript = SetScriptProperties(sysprepScriptPSObject)
            guestOSProfile.SysprepScript = sysprepScript
        End If

        ' TimeZone is kept as a nullable integer and not interpreted here.
        SetNullableIntegerFromPSPropertyInfo(propertyInfoCollection("TimeZone"), guestOSProfile.TimeZone)
        ' UnattendSettings is copied with the Hashtable helper, so its keys and values pass
        ' through unchanged.
        SetHashtableFromPSPropertyInfo(propertyInfoCollection("UnattendSettings"), guestOSProfile.UnattendSettings)
        SetStringFromPSPropertyInfo(propertyInfoCollection("UserRole"), guestOSProfile.UserRole)
        SetGuidStringFromPSPropertyInfo(propertyInfoCollection("UserRoleID"), guestOSProfile.UserRoleID)

        ' The result is Nothing, a named guest OS profile, or an unnamed template profile.
        Return guestOSProfile
    End Function

    ''' <summary>
    ''' Sets the run-as account properties.
    ''' </summary>
    ''' <param name="runAsAccountPSObject">The run-as account PSObject.</param>
    ''' <returns>A configured run-as account object or Nothing if the PSObject is not a run-as account.</returns>
    Private Shared Function SetRunAsAccountProperties(
        ByVal runAsAccountPSObject As PSObject) As MSHRunAsAccount
        ' Builds a run-as account from a PSObject, or returns Nothing if the object does not
        ' describe one.
        Dim propertyInfoCollection As PSMemberInfoCollection(Of PSPropertyInfo)
        Dim runAsAccount As MSHRunAsAccount
        Dim objectType As String
        Dim id As String
        Dim name As String

        ' Missing properties again give Nothing, and the helpers leave their targets as Nothing in
        ' that case.
        propertyInfoCollection = runAsAccountPSObject.Properties

        ' All three locals are cleared so that absent properties leave them Nothing and fail the
        ' check below.
        objectType = Nothing
        name = Nothing
        id = Nothing

        ' Type, name and ID are all read before any decision, because the single check below needs
        ' all three.
        SetStringFromPSPropertyInfo(propertyInfoCollection("ObjectType"), objectType)
        SetStringFromPSPropertyInfo(propertyInfoCollection("Name"), name)
        SetGuidStringFromPSPropertyInfo(propertyInfoCollection("ID"), id)

        ' Unlike the profile converters, a wrong type and missing identity fields are rejected in
        ' one combined condition. For example, ObjectType "runasaccount" with a name and a GUID
        ' passes, while the correct type without an ID fails.
        If Not String.Equals(objectType, "RunAsAccount", StringComparison.InvariantCultureIgnoreCase) OrElse
                String.IsNullOrEmpty(id) OrElse
                String.IsNullOrEmpty(name) Then
            Return Nothing
        Else
            ' Name and ID go into the constructor. The remaining fields are copied only for
            ' accepted accounts.
            runAsAccount = New MSHRunAsAccount(name, id)

            ' These are descriptive fields only, and no secret value is read from the source
            ' object.
            SetStringFromPSPropertyInfo(propertyInfoCollection("Description"), runAsAccount.Description)
            SetStringFromPSPropertyInfo(propertyInfoCollection("Domain"), runAsAccount.Domain)
            SetNullableBooleanFromPSPropertyInfo(propertyInfoCollection("IsBuiltIn"), runAsAccount.IsBuiltIn)
            SetStringFromPSPropertyInfo(propertyInfoCollection("UserName"), runAsAccount.UserName)
            SetStringFromPSPropertyInfo(propertyInfoCollection("UserRole"), runAsAccount.UserRole)
            SetGuidStringFromPSPropertyInfo(propertyInfoCollection("UserRoleID"), runAsAccount.UserRoleId)
        End If

        ' Either the populated account or, through the early Return, Nothing.
        Return runAsAccount
    End Function

End Class
