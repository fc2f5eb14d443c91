' Turns PowerShell job objects into MSHJob instances and builds parameter strings for cmdlets that
' set up virtual COM ports, SCSI adapters, floppy drives, DVD drives and network adapters.
' SetJobProperties reads each job property by name and hands nested objects (steps, error info,
' server connection) to shared converters. Each GeneratePSParams_ function returns a run of "
' -Name value" pairs, each starting with a space, to be appended after a cmdlet name. String
' values go through EscapePSString inside double quotes. Several builders also return, through
' ByRef arguments, a lookup statement assigning a variable that the fragment references, so that
' statement must run first in the same session.
Imports System.Management.Automation

Imports prileno.vVE.Common
Imports prileno.vVE.Common.ArgsEx
Imports prileno.CC.API
Imports prileno.CC.API.Log
Imports prileno.WinCommonLib
Imports prileno.WinCommonLib.Objects
Imports prileno.WinCommonLib.Jobs
Imports prileno.WinCommonLib.Process
Imports prileno.WinCommonLib.Networking
Imports prileno.WinCommonLib.Storage

Partial Public Class MSHEnvironment
	Inherits VEConnector

#Region " Internal methods "

#Region " Job "

	''' <summary>
	''' Builds a fresh MSHJob from a job PSObject. Each property is fetched by name and copied only
	''' when present and of the expected shape, so properties the object lacks leave the matching
	''' MSHJob members at their defaults.
	''' </summary>
	Private Shared Function SetJobProperties(jobPSPbject As PSObject) As MSHJob

		' Property lookups by a name that is not present give Nothing, which is why each
		' nested-object block checks for Nothing before casting.
		Dim jobProperties As PSMemberInfoCollection(Of PSPropertyInfo) = jobPSPbject.Properties
		Dim job As MSHJob = New MSHJob()
		' AdditionalMessages
		If jobProperties("AdditionalMessages") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("AdditionalMessages"), PSMemberInfo).Value Is PSObject Then
			Dim additionalMessagesPSObject As PSObject = DirectCast(DirectCast(jobProperties("AdditionalMessages"), PSMemberInfo).Value, PSObject)
			' Only an ArrayList base object is read; any other collection type leaves
			' AdditionalMessages unset.
			If TypeOf additionalMessagesPSObject.BaseObject Is ArrayList Then
				Dim additionalMessagesArrayList As ArrayList = DirectCast(additionalMessagesPSObject.BaseObject, ArrayList)
				' Entries that are not PSObjects, or that the converter turns into Nothing, are
				' skipped without error.
				For Each additionalMessageObject As Object In additionalMessagesArrayList
					If TypeOf additionalMessageObject Is PSObject Then
						Dim additionalMessagePSObject As PSObject = DirectCast(additionalMessageObject, PSObject)
						Dim additionalMessage As MSHErrorInfo = SetErrorInfoProperties(additionalMessagePSObject)

						If additionalMessage IsNot Nothing Then
							' The list is created on the first convertible entry, so
							' AdditionalMessages stays Nothing rather than empty when there are
							' none; callers must check for Nothing.
							If job.AdditionalMessages Is Nothing Then
								job.AdditionalMessages = New List(Of MSHErrorInfo)
							End If
							job.AdditionalMessages.Add(additionalMessage)
						End If
					End If
				Next
			End If
		End If

		'CmdletName 
		SetStringFromPSPropertyInfo(jobProperties("CmdletName"), job.CmdletName)

		' CurrentStep
		If jobProperties("CurrentStep") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("CurrentStep"), PSMemberInfo).Value Is PSObject Then
			Dim currentStepPSObject As PSObject = DirectCast(DirectCast(jobProperties("CurrentStep"), PSMemberInfo).Value, PSObject)
			' CurrentStep, RootStep and each entry of Steps all pass through the same step
			' converter, so step objects share one mapping.
			Dim currentStep As MSHJobStep = SetJobStepProperties(currentStepPSObject)
			job.CurrentStep = currentStep
		End If

		'Description 
		SetStringFromPSPropertyInfo(jobProperties("Description"), job.Description)

		'EndTime 
		SetNullableDateTimeFromPSPropertyInfo(jobProperties("EndTime"), job.EndTime)

		' ErrorInfo
		If jobProperties("ErrorInfo") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("ErrorInfo"), PSMemberInfo).Value Is PSObject Then
			Dim errorInfoPSObject As PSObject = DirectCast(DirectCast(jobProperties("ErrorInfo"), PSMemberInfo).Value, PSObject)
			' ErrorInfo uses the same converter as the AdditionalMessages entries.
			Dim errorInfo As MSHErrorInfo = SetErrorInfoProperties(errorInfoPSObject)
			job.ErrorInfo = errorInfo
		End If

		'ID 
		SetGuidStringFromPSPropertyInfo(jobProperties("ID"), job.ID)

		'IsCompleted 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsCompleted"), job.IsCompleted)

		'IsFullyCached 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsFullyCached"), job.IsFullyCached)

		'IsRestartable 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsRestartable"), job.IsRestartable)

		'IsStoppable 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsStoppable"), job.IsStoppable)

		'IsViewOnly 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsViewOnly"), job.IsViewOnly)

		'IsVisible 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("IsVisible"), job.IsVisible)

		'MarkedForDeletion 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("MarkedForDeletion"), job.MarkedForDeletion)

		'Name 
		SetStringFromPSPropertyInfo(jobProperties("Name"), job.Name)

		'Owner 
		SetStringFromPSPropertyInfo(jobProperties("Owner"), job.Owner)

		'OwnerIdentifier 
		SetGuidStringFromPSPropertyInfo(jobProperties("OwnerIdentifier"), job.OwnerIdentifier)

		'Progress 
		SetStringFromPSPropertyInfo(jobProperties("Progress"), job.Progress)

		'ProgressValue 
		SetNullableIntegerFromPSPropertyInfo(jobProperties("ProgressValue"), job.ProgressValue)

		'ResultName 
		SetStringFromPSPropertyInfo(jobProperties("ResultName"), job.ResultName)

		'ResultObjectID 
		SetGuidStringFromPSPropertyInfo(jobProperties("ResultObjectID"), job.ResultObjectID)

		'ResultObjectType 
		SetStringFromPSPropertyInfo(jobProperties("ResultObjectType"), job.ResultObjectType)

		'ResultObjectTypeName 
		SetStringFromPSPropertyInfo(jobProperties("ResultObjectTypeName"), job.ResultObjectTypeName)
		' RootStep 
		If jobProperties("RootStep") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("RootStep"), PSMemberInfo).Value Is PSObject Then
			Dim rootStepPSObject As PSObject = DirectCast(DirectCast(jobProperties("RootStep"), PSMemberInfo).Value, PSObject)
			Dim rootStep As MSHJobStep = SetJobStepProperties(rootStepPSObject)
			job.RootStep = rootStep
		End If

		'ServerConnection 
		If jobProperties("ServerConnection") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("ServerConnection"), PSMemberInfo).Value Is PSObject Then
			Dim serverConnectionPSObject As PSObject = DirectCast(DirectCast(jobProperties("ServerConnection"), PSMemberInfo).Value, PSObject)
			' The server connection is converted in full by the server converter rather than kept
			' as a name.
			job.ServerConnection = SetVMMServerProperties(serverConnectionPSObject)
		End If

		'SessionOwner 
		SetStringFromPSPropertyInfo(jobProperties("SessionOwner"), job.SessionOwner)

		'Source 
		SetStringFromPSPropertyInfo(jobProperties("Source"), job.Source)

		'StartTime 
		SetNullableDateTimeFromPSPropertyInfo(jobProperties("StartTime"), job.StartTime)

		'Status 
		SetStringFromPSPropertyInfo(jobProperties("Status"), job.Status)

		'StatusString 
		SetStringFromPSPropertyInfo(jobProperties("StatusString"), job.StatusString)

		' Steps
		If jobProperties("Steps") IsNot Nothing AndAlso TypeOf DirectCast(jobProperties("Steps"), PSMemberInfo).Value Is PSObject Then
			Dim stepsPSObject As PSObject = DirectCast(DirectCast(jobProperties("Steps"), PSMemberInfo).Value, PSObject)
			' Steps follows the AdditionalMessages pattern: ArrayList only, PSObject entries only,
			' Nothing results dropped.
			If TypeOf stepsPSObject.BaseObject Is ArrayList Then
				Dim stepsArrayList As ArrayList = DirectCast(stepsPSObject.BaseObject, ArrayList)
				For Each stepObject As Object In stepsArrayList
					If TypeOf stepObject Is PSObject Then
						Dim stepPSObject As PSObject = DirectCast(stepObject, PSObject)
						Dim [step] As MSHJobStep = SetJobStepProperties(stepPSObject)

						If [step] IsNot Nothing Then
							' As with AdditionalMessages, Steps is left Nothing when no step
							' converts.
							If job.Steps Is Nothing Then
								job.Steps = New List(Of MSHJobStep)
							End If
							job.Steps.Add([step])
						End If
					End If
				Next
			End If
		End If

		'StepsLoaded 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("StepsLoaded"), job.StepsLoaded)

		'Target 
		SetStringFromPSPropertyInfo(jobProperties("Target"), job.Target)

		'TargetObjectID 
		SetGuidStringFromPSPropertyInfo(jobProperties("TargetObjectID"), job.TargetObjectID)

		'TargetObjectType 
		SetStringFromPSPropertyInfo(jobProperties("TargetObjectType"), job.TargetObjectType)

		'WasNotifiedOfCancel 
		SetNullableBooleanFromPSPropertyInfo(jobProperties("WasNotifiedOfCancel"), job.WasNotifiedOfCancel)

		Return job
	End Function

#End Region

#Region " Parameter generation "

	''' <summary>
	''' Escapes a value for use inside a double-quoted PowerShell string.
	''' </summary>
	''' <param name="value"></param>
	Private Shared Function EscapePSString(value As String) As String
		' Nothing and empty input come back unchanged, so a caller that quotes the result yields
		' "" for both.
		If String.IsNullOrEmpty(value) Then
			Return value
		End If
		' The backtick is doubled first; escaping it later would double the backticks added for
		' the other characters. For example, a"$b becomes a`"`$b. The three typographic quotes are
		' escaped because PowerShell also treats them as double-quote delimiters.
		Return value.Replace("`", "``").Replace("""", "`""").Replace("$", "`$").Replace(ChrW(&H201C), "`" & ChrW(&H201C)).Replace(ChrW(&H201D), "`" & ChrW(&H201D)).Replace(ChrW(&H201E), "`" & ChrW(&H201E))
	End Function

	''' <summary>
	''' Generates script parameters for Set-SCVirtualCOMPort cmdlet.
	''' </summary>
	''' <param name="comPort"></param>
	''' <param name="jobGroup"></param>
	''' <param name="vmmServer"></param>
	Private Shared Function GeneratePSParams_SetSCVirtualCOMPort(comPort As MSHVirtualCOMPort, jobGroup As String,
	vmmServer As String) As String

		' Nothing means nothing could be generated, while an empty string would mean no
		' parameters; callers can tell the two apart.
		Dim params As String = Nothing

		' Here a job group is required; the floppy, DVD and network builders accept an empty one.
		If comPort Is Nothing OrElse String.IsNullOrEmpty(jobGroup) Then
			Return params
		End If

		params = String.Empty
		If Not String.IsNullOrEmpty(vmmServer) Then
			params += String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
		End If
		params += String.Format(" -{0} ""{1}""", "JobGroup", EscapePSString(jobGroup))

		' Connection is compared case-insensitively, and a mode counts only if its data is set.
		' Example: Connection "HostPort", VMHostCOMPort 1, WaitForModem True, PortNumber 2 and
		' server "srv" give ' -VMMServer "srv" -JobGroup "g" -VMHostCOMPort 1 -WaitForModem $True
		' -GuestPort 2'.
		If String.Equals(comPort.Connection, "NamedPipe", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(comPort.NamedPipe) Then
			params += String.Format(" -{0} ""{1}""", "NamedPipe", EscapePSString(comPort.NamedPipe))
		ElseIf String.Equals(comPort.Connection, "HostPort", StringComparison.InvariantCultureIgnoreCase) AndAlso comPort.VMHostCOMPort.HasValue Then
			' Numeric values are written unquoted, as PowerShell integer arguments.
			params += String.Format(" -{0} {1}", "VMHostCOMPort", comPort.VMHostCOMPort.Value)

			' A Nothing WaitForModem leaves the parameter out instead of sending $False.
			If comPort.WaitForModem.HasValue Then
				If comPort.WaitForModem.Value Then
					params += String.Format(" -{0} {1}", "WaitForModem", "$True")
				Else
					params += String.Format(" -{0} {1}", "WaitForModem", "$False")
				End If
			End If
		ElseIf String.Equals(comPort.Connection, "TextFile", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(comPort.TextFile) Then
			params += String.Format(" -{0} ""{1}""", "TextFile", EscapePSString(comPort.TextFile))
		Else
			' Any other connection, including "NamedPipe" with no pipe name or "HostPort" with no
			' port, becomes -NoAttach.
			params += String.Format(" -{0}", "NoAttach")
		End If

		' GuestPort is written in every branch.
		params += String.Format(" -{0} {1}", "GuestPort", comPort.PortNumber)

		Return params
	End Function

	''' <summary>
	''' Generates script parameters for New-SCVirtualSCSIAdapter cmdlet.
	''' </summary>
	''' <param name="scsiAdapter"></param>
	''' <param name="jobGroup"></param>
	''' <param name="vmmServer"></param>
	Private Shared Function GeneratePSParams_NewVirtualSCSIAdapter(scsiAdapter As MSHVirtualScsiAdapter, jobGroup As String,
	vmmServer As String) As String

		Dim params As String = Nothing

		If scsiAdapter Is Nothing OrElse String.IsNullOrEmpty(jobGroup) Then
			Return params
		End If

		params = String.Empty
		If Not String.IsNullOrEmpty(vmmServer) Then
			params += String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
		End If
		params += String.Format(" -{0} ""{1}""", "JobGroup", EscapePSString(jobGroup))
		' AdapterID is always the fixed value 7, whatever the adapter object holds.
		params += String.Format(" -{0} {1}", "AdapterID", "7")
		If Not String.IsNullOrEmpty(scsiAdapter.SCSIControllerType) Then
			params += String.Format(" -{0} ""{1}""", "ScsiControllerType", EscapePSString(scsiAdapter.SCSIControllerType))
		Else
			' The fallback controller type is a bare enum name, so it is written without quotes.
			params += String.Format(" -{0} {1}", "ScsiControllerType", "DefaultTypeNoType")
		End If

		' A Nothing Shared value counts as False, so the share switch is always written.
		If scsiAdapter.Shared.GetValueOrDefault() Then
			params += String.Format(" -{0} $True", "ShareVirtualScsiAdapter")
		Else
			params += String.Format(" -{0} $False", "ShareVirtualScsiAdapter")
		End If

		Return params
	End Function

	''' <summary>
	''' Generates script parameters for Set-SCVirtualFloppyDrive cmdlet.
	''' </summary>
	''' <param name="floppyDrive"></param>
	''' <param name="jobGroup"></param>
	''' <param name="vmmServer"></param>
	''' <param name="getFloppyDiskCmd"></param>
	Private Shared Function GeneratePSParams_SetSCVirtualFloppyDrive(floppyDrive As MSHVirtualFloppyDrive, jobGroup As String,
	vmmServer As String, ByRef getFloppyDiskCmd As String) As String

		Dim params As String = Nothing

		' Unlike the COM port and SCSI builders, a missing job group does not stop generation;
		' JobGroup is just left out.
		If floppyDrive Is Nothing Then
			Return params
		End If

		params = String.Empty
		If Not String.IsNullOrEmpty(vmmServer) Then
			params += String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
		End If
		If Not String.IsNullOrEmpty(jobGroup) Then
			params += String.Format(" -{0} ""{1}""", "JobGroup", EscapePSString(jobGroup))
		End If

		' Any connection other than "None" with a disk object attaches media; "None" or a missing
		' disk gives -NoMedia.
		If Not String.Equals(floppyDrive.Connection, "None", StringComparison.InvariantCultureIgnoreCase) AndAlso floppyDrive.VirtualFloppyDisk IsNot Nothing Then
			If Not String.IsNullOrEmpty(floppyDrive.VirtualFloppyDisk.ID) Then
				Dim floppyDisk As MSHVirtualFloppyDisk = floppyDrive.VirtualFloppyDisk

				' The returned statement assigns $virtualFloppyDisk, which the fragment refers to
				' below, so the caller must run it before the cmdlet.
				getFloppyDiskCmd = String.Format("$virtualFloppyDisk = Get-SCVirtualFloppyDisk -{0} ""{1}""", "ID", EscapePSString(floppyDisk.ID))
				If Not String.IsNullOrEmpty(floppyDisk.Name) Then
					' The name filter narrows the ID lookup. If the names differ, the pipeline
					' outputs nothing and the variable is $null.
					getFloppyDiskCmd += String.Format("| Where-Object {{$_.Name -eq ""{0}""}}", EscapePSString(floppyDisk.Name))
				End If
				params += String.Format(" -{0} $virtualFloppyDisk", "VirtualFloppyDisk")
			End If
		Else
			' getFloppyDiskCmd is cleared so a value the caller passed in is not mistaken for a
			' lookup.
			getFloppyDiskCmd = Nothing
			params += String.Format(" -{0}", "NoMedia")
		End If

		Return params
	End Function

	''' <summary>
	''' Generates script parameters for New-SCVirtualDVDDrive cmdlet.
	''' </summary>
	''' <param name="dvdDrive"></param>
	''' <param name="jobGroup"></param>
	''' <param name="vmmServer"></param>
	Private Shared Function GeneratePSParams_NewSCVirtualDVDDrive(dvdDrive As MSHVirtualDVDDrive, jobGroup As String,
	vmmServer As String, ByRef getISOCmd As String) As String

		Dim params As String = Nothing

		' On Nothing input getISOCmd is left as the caller passed it; it is cleared only once a
		' drive is given.
		If dvdDrive Is Nothing Then
			Return params
		End If

		params = String.Empty
		If Not String.IsNullOrEmpty(vmmServer) Then
			params += String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
		End If
		If Not String.IsNullOrEmpty(jobGroup) Then
			params += String.Format(" -{0} ""{1}""", "JobGroup", EscapePSString(jobGroup))
		End If

		' Bus and LUN are written only as a pair; a drive with only one of them set gets neither.
		If dvdDrive.Bus.HasValue AndAlso dvdDrive.Lun.HasValue Then
			params += String.Format(" -{0} {1}", "Bus", dvdDrive.Bus.Value)
			params += String.Format(" -{0} {1}", "LUN", dvdDrive.Lun.Value)
		End If

		getISOCmd = Nothing
		If String.Equals(dvdDrive.Connection, "ISOImage", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(dvdDrive.ISOId) Then
			' As with the floppy disk, this statement sets $iso, which the fragment uses, so it
			' must run before the cmdlet. The optional name filter narrows the ID match.
			getISOCmd = String.Format("$iso = Get-SCISO -ID ""{0}""", EscapePSString(dvdDrive.ISOId))
			If Not String.IsNullOrEmpty(dvdDrive.ISO) Then
				getISOCmd += String.Format("| Where-Object {{$_.Name -eq ""{0}""}}", EscapePSString(dvdDrive.ISO))
			End If
			params += String.Format(" -{0} $iso", "ISO")
		ElseIf String.Equals(dvdDrive.Connection, "HostDrive", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.IsNullOrEmpty(dvdDrive.HostDrive) Then
			' Connections other than ISOImage and HostDrive, or ones missing their ID or drive,
			' add no media parameter.
			params += String.Format(" -{0} ""{1}""", "VMHostDrive", EscapePSString(dvdDrive.HostDrive))
		End If

		Return params
	End Function

	''' <summary>
	''' Generates script parameters for New-SCVirtualNetworkAdapter cmdlet.
	''' </summary>
	''' <param name="networkAdapter"></param>
	''' <param name="jobGroup"></param>
	''' <param name="vmmServer"></param>
	Private Shared Function GeneratePSParams_NewSCVirtualNetworkAdapter(networkAdapter As VENetworkAdapter, jobGroup As String,
	vmmServer As String, ByRef getVMNetworkCmd As String, ByRef getVMSubnetCmd As String) As String

		Dim params As String = Nothing

		' A Nothing adapter returns Nothing and leaves both ByRef commands as the caller passed
		' them.
		If networkAdapter IsNot Nothing Then
			params = String.Empty

			If Not String.IsNullOrEmpty(vmmServer) Then
				params += String.Format(" -{0} ""{1}""", "VMMServer", EscapePSString(vmmServer))
			End If
			If Not String.IsNullOrEmpty(jobGroup) Then
				params += String.Format(" -{0} ""{1}""", "JobGroup", EscapePSString(jobGroup))
			End If

			If networkAdapter.UseManualMacAddress Then
				If String.IsNullOrEmpty(DirectCast(networkAdapter, NetworkAdapter).MACAddress) Then
					' A manual MAC setting with no address still sends a fixed placeholder address
					' with Static type, rather than dropping to Dynamic.
					params += String.Format(" -{0} ""00:00:00:00:00:00""", "MACAddress")
				Else
					params += String.Format(" -{0} ""{1}""", "MACAddress", EscapePSString(DirectCast(networkAdapter, NetworkAdapter).MACAddress))
				End If
				params += String.Format(" -{0} Static", "MACAddressType")
			Else
				params += String.Format(" -{0} Dynamic", "MACAddressType")
			End If

			If networkAdapter.VLanEnabled Then
				params += String.Format(" -{0} $True", "VLanEnabled")
				' VLanID is written only when VLAN is enabled.
				params += String.Format(" -{0} {1}", "VLanID", networkAdapter.VLanID)
			Else
				params += String.Format(" -{0} $False", "VLanEnabled")
			End If

			' Only the Synthetic controller type adds a switch; any other type adds nothing.
			If networkAdapter.NetWorkControllerType = NetworkControllerTypes.Synthetic Then
				params += String.Format(" -{0}", "Synthetic")
			End If

			' The nullable switches below follow one rule: Nothing leaves the parameter out, a
			' value writes $True or $False.
			If networkAdapter.VMNetworkOptimizationEnabled.HasValue Then
				If networkAdapter.VMNetworkOptimizationEnabled.Value Then
					params += String.Format(" -{0} $True", "EnableVMNetworkOptimization")
				Else
					params += String.Format(" -{0} $False", "EnableVMNetworkOptimization")
				End If
			End If

			If networkAdapter.MACAddressSpoofingEnabled.HasValue Then
				If networkAdapter.MACAddressSpoofingEnabled.Value Then
					params += String.Format(" -{0} $True", "EnableMACAddressSpoofing")
				Else
					params += String.Format(" -{0} $False", "EnableMACAddressSpoofing")
				End If
			End If

			If networkAdapter.GuestIPNetworkVirtualizationUpdatesEnabled.HasValue Then
				If networkAdapter.GuestIPNetworkVirtualizationUpdatesEnabled.Value Then
					params += String.Format(" -{0} $True", "EnableGuestIPNetworkVirtualizationUpdates")
				Else
					params += String.Format(" -{0} $False", "EnableGuestIPNetworkVirtualizationUpdates")
				End If
			End If

			' Empty address types fall back to an unquoted Dynamic.
			If Not String.IsNullOrEmpty(networkAdapter.IPv4AddressType) Then
				params += String.Format(" -{0} ""{1}""", "IPv4AddressType", EscapePSString(networkAdapter.IPv4AddressType))
			Else
				params += String.Format(" -{0} {1}", "IPv4AddressType", "Dynamic")
			End If

			If Not String.IsNullOrEmpty(networkAdapter.IPv6AddressType) Then
				params += String.Format(" -{0} ""{1}""", "IPv6AddressType", EscapePSString(networkAdapter.IPv6AddressType))
			Else
				params += String.Format(" -{0} {1}", "IPv6AddressType", "Dynamic")
			End If

			' Both commands are cleared first so that, with no network ID, the caller gets Nothing
			' for each and no network parameters are written.
			getVMNetworkCmd = Nothing
			getVMSubnetCmd = Nothing
			If Not String.IsNullOrEmpty(networkAdapter.NetworkId) Then
				' This statement sets $vmNetwork, which the -VMNetwork value references, so it
				' must run before the cmdlet.
				getVMNetworkCmd = String.Format("$vmNetwork = Get-SCVMNetwork -ID ""{0}""", EscapePSString(networkAdapter.NetworkId))
				If Not String.IsNullOrEmpty(networkAdapter.NetworkName) Then
					' When a name is known, the network found by ID is also filtered by
					' name.
					getVMNetworkCmd += String.Format("| Where-Object {{$_.Name -eq ""{0}""}}", EscapePSString(networkAdapter.NetworkName))
				End If
				params += String.Format(" -{0} $vmNetwork", "VMNetwork")

				If Not String.IsNullOrEmpty(networkAdapter.VMSubnetName) Then
					' The subnet is looked up by name and matched against the adapter's network ID
					' string, not against $vmNetwork, so it needs no order relative to the network
					' lookup. It runs only when a network ID is present.
					getVMSubnetCmd = String.Format("$vmSubnet = Get-SCVMSubnet -Name ""{0}"" | Where-Object {{$_.VMNetwork.ID -eq ""{1}""}}", EscapePSString(networkAdapter.VMSubnetName), EscapePSString(networkAdapter.NetworkId))
					params += String.Format(" -{0} $vmSubnet", "VMSubnet")
				End If
			End If
		End If

		' The result is Nothing only when the adapter is Nothing; otherwise it always has at least
		' the MAC, VLAN and address type parameters.
		Return params

	End Function

#End Region

#End Region

End Class
