' Builds the PowerShell text used to create a VMM hardware profile from an MSHHardwareProfile, as
' one partial piece of MSHEnvironment. GeneratePSParams_NewSCHardwareProfile turns each set
' profile value into a " -Name value" fragment. For the CPU type and the capability profile it
' also returns separate lookup commands through ByRef arguments. Those lookups assign $cpuType and
' $capabilityProfile, which the returned fragment refers to, so the caller must run them in the
' same session before New-SCHardwareProfile. Each caller-supplied string placed inside double
' quotes passes through EscapePSDoubleQuoted first.
Partial Public Class MSHEnvironment
    Inherits VEConnector


#Region "Utility Methods"

#Region "Hardware Profile Utility Methods"

    ''' <summary>
    ''' Returns only the parameter list, not the cmdlet name, which the caller adds in front.
    ''' Optional values left as Nothing or empty produce no parameter, so the cmdlet falls back to
    ''' its own defaults for them.
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCHardwareProfile(ByVal hardwareProfile As MSHHardwareProfile, ByVal newProfileName As String, _
            ByVal newProfileDescription As String, ByVal jobGroup As String, ByVal vmmServer As String, ByRef getCPUTypeCmd As String, ByRef getCapabilityProfileCmd As String) As String
        ' Stays Nothing when the inputs are unusable, letting the caller tell "cannot create"
        ' (Nothing) apart from "no options" (empty string).
        Dim CmdletOptionsStr As String = Nothing

        'if hardwareProfile or newProfileName is nothing, then consider the profile cannot be created
        If hardwareProfile IsNot Nothing AndAlso Not String.IsNullOrEmpty(newProfileName) Then
            ' Starting at String.Empty rather than Nothing means even a profile with no set values
            ' yields a non-null result. Each fragment below begins with its own space, so the
            ' fragments can simply be concatenated.
            CmdletOptionsStr = String.Empty

            'gather parameters for the New-SCHardwareProfile cmdlet
            If Not String.IsNullOrEmpty(vmmServer) Then
                ' The server name, like every quoted value here, is escaped so a quote or $ in it
                ' cannot end the string early or expand a variable.
                CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "VMMServer", EscapePSDoubleQuoted(vmmServer))
            End If

            If Not String.IsNullOrEmpty(jobGroup) Then
                ' The job group is written as is, without quotes or escaping, unlike the other
                ' string values.
                CmdletOptionsStr &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
            End If

            'Use name and description passed in
            CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuoted(newProfileName))
            ' The explicit description wins. The check further down falls back to the profile's
            ' own Description only when this one is empty, so -Description is emitted at most
            ' once.
            If Not String.IsNullOrEmpty(newProfileDescription) Then
                CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuoted(newProfileDescription))
            End If

            ' The CPU type is given by name, but the option refers to an object, so a separate
            ' lookup command is built and only the variable name goes into the option string. If
            ' the name is empty, getCPUTypeCmd is left untouched and keeps whatever the caller
            ' passed in.
            If Not String.IsNullOrEmpty(hardwareProfile.CPUType) Then
                getCPUTypeCmd = "$cpuType = Get-SCCPUType"
                If Not String.IsNullOrEmpty(vmmServer) Then
                    ' The lookup is aimed at the same server as the cmdlet, so the object is
                    ' resolved where the profile will be created.
                    getCPUTypeCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuoted(vmmServer))
                End If
                ' The doubled braces are String.Format escapes that emit literal braces, giving a
                ' script block such as {$_.Name -eq "X"}. Where-Object keeps every matching
                ' object, so $cpuType may hold none, one or several.
                getCPUTypeCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuoted(hardwareProfile.CPUType))
                CmdletOptionsStr &= String.Format(" -{0} $cpuType", "CPUType")
            End If

            ' Same pattern as the CPU type: the lookup goes to getCapabilityProfileCmd, and the
            ' option refers to $capabilityProfile.
            If Not String.IsNullOrEmpty(hardwareProfile.CapabilityProfile) Then
                getCapabilityProfileCmd = "$capabilityProfile = Get-SCCapabilityProfile"
                If Not String.IsNullOrEmpty(vmmServer) Then
                    getCapabilityProfileCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuoted(vmmServer))
                End If
                getCapabilityProfileCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuoted(hardwareProfile.CapabilityProfile))
                CmdletOptionsStr &= String.Format(" -{0} $capabilityProfile", "CapabilityProfile")
            End If

            ' Builds a comma-separated list of quoted names, which PowerShell reads as an array.
            ' For example, {"A", "B"} becomes -BootOrder "A", "B". An empty array is skipped just
            ' like Nothing.
            If hardwareProfile.BootOrder IsNot Nothing AndAlso hardwareProfile.BootOrder.Length > 0 Then
                Dim psBootOrderList As String = Nothing
                For Each psBootOrder As String In hardwareProfile.BootOrder
                    ' Nothing marks the first element, so no comma is written before it.
                    If psBootOrderList IsNot Nothing Then
                        psBootOrderList &= String.Format(", ""{0}""", EscapePSDoubleQuoted(psBootOrder))
                    Else
                        psBootOrderList = String.Format("""{0}""", EscapePSDoubleQuoted(psBootOrder))
                    End If
                Next
                CmdletOptionsStr &= String.Format(" -{0} {1}", "BootOrder", psBootOrderList)
            End If

            If hardwareProfile.CPUCount IsNot Nothing Then
                ' Nullable values are appended through Value and formatted by String.Format using
                ' the current culture's default formatting.
                CmdletOptionsStr &= String.Format(" -{0} {1}", "CPUCount", hardwareProfile.CPUCount.Value)
            End If

            If hardwareProfile.ExpectedCPUUtilization IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "CPUExpectedUtilizationPercent", hardwareProfile.ExpectedCPUUtilization.Value)
            End If

            ' Booleans get a $ prefix because Boolean.ToString gives "True" or "False", which
            ' turns the argument into PowerShell's $True or $False.
            If hardwareProfile.LimitCPUForMigration IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "CPULimitForMigration", hardwareProfile.LimitCPUForMigration.Value)
            End If

            If hardwareProfile.LimitCPUFunctionality IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "CPULimitFunctionality", hardwareProfile.LimitCPUFunctionality.Value)
            End If

            If hardwareProfile.CPUMax IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "CPUMaximumPercent", hardwareProfile.CPUMax.Value)
            End If

            ' The per-NUMA-node limits are emitted only when NUMA isolation is explicitly True.
            ' With False or unset they are dropped even if they have values, while
            ' NumaIsolationRequired itself is written whenever it has a value.
            If hardwareProfile.NumaIsolationRequired IsNot Nothing AndAlso hardwareProfile.NumaIsolationRequired.Value Then
                If hardwareProfile.CPUPerVirtualNumaNodeMaximum IsNot Nothing Then
                    CmdletOptionsStr &= String.Format(" -{0} {1}", "CPUPerVirtualNumaNodeMaximum", hardwareProfile.CPUPerVirtualNumaNodeMaximum.Value)
                End If
            End If

            If hardwareProfile.RelativeWeight IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "CPURelativeWeight", hardwareProfile.RelativeWeight.Value)
            End If

            If hardwareProfile.CPUReserve IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "CPUReserve", hardwareProfile.CPUReserve.Value)
            End If

            ' Fallback to the profile's own description, used only when no explicit description
            ' was supplied above.
            If Not String.IsNullOrEmpty(hardwareProfile.Description) AndAlso String.IsNullOrEmpty(newProfileDescription) Then
                CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuoted(hardwareProfile.Description))
            End If

            If hardwareProfile.DiskIO IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "DiskIops", hardwareProfile.DiskIO.Value)
            End If

            If hardwareProfile.IsDRProtectionRequired IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "DRProtectionRequired", hardwareProfile.IsDRProtectionRequired.Value)
            End If

            If hardwareProfile.DynamicMemoryEnabled IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "DynamicMemoryEnabled", hardwareProfile.DynamicMemoryEnabled.Value)
            End If

            If hardwareProfile.DynamicMemoryBufferPercentage IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "DynamicMemoryBufferPercentage", hardwareProfile.DynamicMemoryBufferPercentage.Value)
            End If

            If hardwareProfile.DynamicMemoryMaximumMB IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "DynamicMemoryMaximumMB", hardwareProfile.DynamicMemoryMaximumMB.Value)
            End If

            If hardwareProfile.DynamicMemoryMinimumMB IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "DynamicMemoryMinimumMB", hardwareProfile.DynamicMemoryMinimumMB.Value)
            End If

            If Not String.IsNullOrEmpty(hardwareProfile.FirstBootDevice) Then
                CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "FirstBootDevice", EscapePSDoubleQuoted(hardwareProfile.FirstBootDevice))
            End If

            If hardwareProfile.Generation IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "Generation", hardwareProfile.Generation.Value)
            End If

            If hardwareProfile.HAVMPriority IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "HAVMPriority", hardwareProfile.HAVMPriority.Value)
            End If

            If hardwareProfile.IsHighlyAvailable IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "HighlyAvailable", hardwareProfile.IsHighlyAvailable.Value)
            End If

            If hardwareProfile.Memory IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "MemoryMB", hardwareProfile.Memory.Value)
            End If

            If hardwareProfile.NumaIsolationRequired IsNot Nothing AndAlso hardwareProfile.NumaIsolationRequired.Value Then
                If hardwareProfile.MemoryPerVirtualNumaNodeMaximumMB IsNot Nothing Then
                    CmdletOptionsStr &= String.Format(" -{0} {1}", "MemoryPerVirtualNumaNodeMaximumMB", hardwareProfile.MemoryPerVirtualNumaNodeMaximumMB.Value)
                End If
            End If

            If hardwareProfile.MemoryWeight IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "MemoryWeight", hardwareProfile.MemoryWeight.Value)
            End If

            If hardwareProfile.MonitorMaximumCount IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "MonitorMaximumCount", hardwareProfile.MonitorMaximumCount.Value)
            End If

            If Not String.IsNullOrEmpty(hardwareProfile.MonitorResolutionMaximum) Then
                CmdletOptionsStr &= String.Format(" -{0} ""{1}""", "MonitorMaximumResolution", EscapePSDoubleQuoted(hardwareProfile.MonitorResolutionMaximum))
            End If

            If hardwareProfile.NetworkUtilization IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} {1}", "NetworkUtilizationMbps", hardwareProfile.NetworkUtilization.Value)
            End If

            ' Emitted for both True and False, unlike the three NUMA limits that depend on it
            ' being True.
            If hardwareProfile.NumaIsolationRequired IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "NumaIsolationRequired", hardwareProfile.NumaIsolationRequired.Value)
            End If

            If hardwareProfile.NumLockEnabled IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "NumLock", hardwareProfile.NumLockEnabled.Value)
            End If

            If hardwareProfile.RecoveryPointObjective IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "RecoveryPointObjective", hardwareProfile.RecoveryPointObjective.Value)
            End If

            If hardwareProfile.SecureBootEnabled IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "SecureBootEnabled", hardwareProfile.SecureBootEnabled.Value)
            End If

            If hardwareProfile.NumaIsolationRequired IsNot Nothing AndAlso hardwareProfile.NumaIsolationRequired.Value Then
                If hardwareProfile.VirtualNumaNodesPerSocketMaximum IsNot Nothing Then
                    CmdletOptionsStr &= String.Format(" -{0} {1}", "VirtualNumaNodesPerSocketMaximum", hardwareProfile.VirtualNumaNodesPerSocketMaximum.Value)
                End If
            End If

            If hardwareProfile.VirtualVideoAdapterEnabled IsNot Nothing Then
                CmdletOptionsStr &= String.Format(" -{0} ${1}", "VirtualVideoAdapterEnabled", hardwareProfile.VirtualVideoAdapterEnabled.Value)
            End If
        End If

        ' Nothing if hardwareProfile was Nothing or newProfileName was empty; otherwise a string
        ' that is either empty or starts with a space.
        Return CmdletOptionsStr
    End Function

    'escapes a value for use inside a double-quoted PowerShell string
    Private Shared Function EscapePSDoubleQuoted(ByVal value As String) As String
        ' Nothing passes straight through; String.Format renders a Nothing argument as an empty
        ' string.
        If value Is Nothing Then Return Nothing
        ' Backticks must be doubled first, otherwise the backticks added for quotes and dollar
        ' signs would be doubled too. For example, a"b$c`d becomes a"b$c``d, then a`"b$c``d, then
        ' a`"b`$c``d, which PowerShell reads as the original text with no variable expansion and
        ' no early end of the string.
        Return value.Replace("`", "``").Replace("""", "`""").Replace("$", "`$")
    End Function

#End Region

#End Region

End Class
