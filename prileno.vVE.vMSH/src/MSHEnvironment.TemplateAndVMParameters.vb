' Builds the parameter text for PowerShell cmdlets that create templates, VM configurations and
' virtual machines, and that store a VM to a library share. Each shared function appends " -Param
' value" pieces in a fixed order and returns Nothing when a required input is empty, so the caller
' can tell "cannot build" apart from an empty fragment. Object-valued parameters name PowerShell
' variables such as $sourceTemplate, which the prerequisite commands returned by reference must
' assign earlier in the same session. Credentials built from plain passwords come back as
' name/PSCredential pairs, and their keys match the $-variables used in the text.
Imports System.Management.Automation
Imports prileno.vDatacenters
Imports prileno.vVE.GuestCustomization

Partial Public Class MSHEnvironment
    Inherits VEConnector

    ''' <summary>
    ''' Puts a backtick before each character that is special inside a PowerShell double-quoted
    ''' string. These are the backtick itself, $, the straight double quote and the three
    ''' typographic double quotes, which PowerShell also accepts as quote delimiters. For example,
    ''' a"b$c becomes a`"b`$c. Nothing is returned unchanged, and an empty string gives an empty
    ''' string. Every quoted value in this class goes through this function before it is placed
    ''' between "" in a command.
    ''' </summary>
    Private Shared Function EscapePSDoubleQuotedString(value As String) As String
        If value Is Nothing Then Return value
        Dim sb As New System.Text.StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                ' Without a backtick, U+201C, U+201D or U+201E would end the string early, just as
                ' a straight double quote would.
                Case "`"c, "$"c, """"c, ChrW(&H201C), ChrW(&H201D), ChrW(&H201E)
                    sb.Append("`"c)
            End Select
            sb.Append(c)
        Next
        Return sb.ToString()
    End Function

#Region "GeneratePSParams_NewSCVMConfiguration / GeneratePSParams_NewSCVMTemplate"

    ''' <summary>
    ''' Builds the parameters for creating a template, plus the Get-* commands that must run first
    ''' to fill the variables the parameters refer to. Returns Nothing when newTemplateName is
    ''' empty. powerShellCredentials is created only when a specified credential is needed and is
    ''' otherwise appended to, so earlier entries in a list passed in are kept and the list may stay
    ''' Nothing.
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCVMTemplate(sourceTemplate As VirtualMachine, newHardwareProfileName As String, guestOSProperties As GuestCustomizationProperties, newTemplateName As String, newTemplateDescription As String, newVirtualMachineName As String, jobGroup As String, vmmServer As String, ByRef getPrerequisiteCmds As List(Of String), ByRef powerShellCredentials As List(Of KeyValuePair(Of String, PSCredential))) As String

        ' Assigned before the early return, so the caller always gets a non-null list, even when
        ' the result is Nothing.
        getPrerequisiteCmds = New List(Of String)

        Dim psParams As String = Nothing
        If String.IsNullOrEmpty(newTemplateName) Then Return Nothing

        psParams = String.Empty
        ' jobGroup is inserted verbatim, without quotes or escaping, so it must already be valid
        ' argument text, such as a GUID or a variable.
        If Not String.IsNullOrEmpty(jobGroup) Then psParams &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
        psParams &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuotedString(newTemplateName))
        If Not String.IsNullOrEmpty(newTemplateDescription) Then psParams &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuotedString(newTemplateDescription))

        ' This is set only when the source template carries a profile of this type. When it is
        ' non-null, it is the only source for the vAdimistratorAccount credentials, and it
        ' overrides guestOSProperties for the answer file, unattend settings and OU, even when it
        ' has none of those set.
        Dim sourceGuestOSProfile As MSHGuestOSProfile = Nothing
        If sourceTemplate IsNot Nothing Then
            If TypeOf sourceTemplate.GuestOSProfile Is MSHGuestOSProfile Then sourceGuestOSProfile = sourceTemplate.GuestOSProfile
            ' Without an Identifier, the template contributes only its guest OS profile, and
            ' -VMTemplate is left out.
            If Not String.IsNullOrEmpty(sourceTemplate.Identifier) Then
                Dim getSourceTemplateCmd As String = "$sourceTemplate = Get-SCVMTemplate" 'the Get-SCVMTemplate command without parameters returns the same templates as those shown in VMM console - shared, but not own; else again taking the VMs published to Library Server
                If Not String.IsNullOrEmpty(vmmServer) Then getSourceTemplateCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                getSourceTemplateCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(sourceTemplate.Identifier))
                ' When a name is also known, both filters must match. For example, ID X with name
                ' "A" on a template now called "B" leaves $sourceTemplate null.
                If Not String.IsNullOrEmpty(sourceTemplate.Name) Then getSourceTemplateCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuotedString(sourceTemplate.Name)) ' if one uses -ID, getSourceTemplateCmd already returns a specific template object (here, SCVMTemplate)
                getPrerequisiteCmds.Add(getSourceTemplateCmd)
                ' This refers to $sourceTemplate, so the command added just above must run before
                ' the cmdlet, in the same runspace.
                psParams &= String.Format(" -{0} $sourceTemplate", "VMTemplate")
            End If
        End If

        ' The hardware profile is found only by name through Where-Object. Several profiles with
        ' that name make $newHardwareProfile a collection, and none makes it null.
        If Not String.IsNullOrEmpty(newHardwareProfileName) Then
            Dim getNewHardwareProfileCmd As String = "$newHardwareProfile = Get-SCHardwareProfile"
            If Not String.IsNullOrEmpty(vmmServer) Then getNewHardwareProfileCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
            getNewHardwareProfileCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuotedString(newHardwareProfileName))
            getPrerequisiteCmds.Add(getNewHardwareProfileCmd)
            psParams &= String.Format(" -{0} $newHardwareProfile", "HardwareProfile")
        End If

        ' The name check always passes here because of the early return. Everything below applies
        ' only when guest OS properties are given.
        If guestOSProperties IsNot Nothing AndAlso Not String.IsNullOrEmpty(newTemplateName) Then
            ' Each of the three modes yields $localAdministratorCredential, either through a
            ' Get-SCRunAsAccount prerequisite or as a PSCredential handed back. Any other mode, or
            ' a missing ID or admin name, leaves out -LocalAdministratorCredential entirely.
            If guestOSProperties.AdminCredentialTypeToUse = CredentialUseType.vAdimistratorAccount Then
                ' vAdimistratorAccount reuses the run-as account already stored on the source
                ' template's profile. Without a source profile, this mode adds nothing.
                If sourceGuestOSProfile IsNot Nothing AndAlso sourceGuestOSProfile.AdminPasswordRunAsAccount IsNot Nothing AndAlso Not String.IsNullOrEmpty(sourceGuestOSProfile.AdminPasswordRunAsAccount.ID) Then
                    Dim sourceAdminPasswordRunAsAccount As MSHRunAsAccount = sourceGuestOSProfile.AdminPasswordRunAsAccount
                    Dim getLocalAdministratorCredentialCmd As String = "$localAdministratorCredential = Get-SCRunAsAccount"
                    If Not String.IsNullOrEmpty(vmmServer) Then getLocalAdministratorCredentialCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                    If Not String.IsNullOrEmpty(sourceAdminPasswordRunAsAccount.Name) Then getLocalAdministratorCredentialCmd &= String.Format(" -Name ""{0}""", EscapePSDoubleQuotedString(sourceAdminPasswordRunAsAccount.Name))
                    ' -ID is always part of the lookup, and -Name is added only when known, which
                    ' narrows it further.
                    getLocalAdministratorCredentialCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(sourceAdminPasswordRunAsAccount.ID))
                    getPrerequisiteCmds.Add(getLocalAdministratorCredentialCmd)
                    psParams &= String.Format(" -{0} $localAdministratorCredential", "LocalAdministratorCredential")
                End If
            ElseIf guestOSProperties.AdminCredentialTypeToUse = CredentialUseType.SpecifiedCredential Then
                If Not String.IsNullOrEmpty(guestOSProperties.Admin) Then
                    ' The password is copied one character at a time into a SecureString. A
                    ' missing password gives an empty SecureString rather than skipping the
                    ' credential, because only the admin name is required.
                    Dim adminSecurePassword As New Security.SecureString
                    If Not String.IsNullOrEmpty(guestOSProperties.AdminPassword) Then
                        For Each c As Char In guestOSProperties.AdminPassword
                            adminSecurePassword.AppendChar(c)
                        Next
                    End If
                    ' Once made read-only, the SecureString can no longer be changed by anything
                    ' that later receives the PSCredential.
                    adminSecurePassword.MakeReadOnly()
                    Dim adminCredential As New PSCredential(guestOSProperties.Admin, adminSecurePassword)
                    If powerShellCredentials Is Nothing Then powerShellCredentials = New List(Of KeyValuePair(Of String, PSCredential))
                    ' The key must stay "localAdministratorCredential" to match the
                    ' $localAdministratorCredential reference below, because no prerequisite
                    ' command assigns it in this mode. Passing the object keeps the password out
                    ' of the generated command text.
                    powerShellCredentials.Add(New KeyValuePair(Of String, PSCredential)("localAdministratorCredential", adminCredential))
                    psParams &= String.Format(" -{0} $localAdministratorCredential", "LocalAdministratorCredential")
                End If
            ElseIf guestOSProperties.AdminCredentialTypeToUse = CredentialUseType.RunAsAccount Then
                ' This mode takes the account ID, and an optional name, from guestOSProperties
                ' instead of from the source profile.
                If Not String.IsNullOrEmpty(guestOSProperties.AdminPasswordRunAsAccountId) Then
                    Dim getLocalAdministratorCredentialCmd As String = "$localAdministratorCredential = Get-SCRunAsAccount"
                    If Not String.IsNullOrEmpty(vmmServer) Then getLocalAdministratorCredentialCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                    If Not String.IsNullOrEmpty(guestOSProperties.AdminPasswordRunAsAccount) Then getLocalAdministratorCredentialCmd &= String.Format(" -Name ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.AdminPasswordRunAsAccount))
                    getLocalAdministratorCredentialCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.AdminPasswordRunAsAccountId))
                    getPrerequisiteCmds.Add(getLocalAdministratorCredentialCmd)
                    psParams &= String.Format(" -{0} $localAdministratorCredential", "LocalAdministratorCredential")
                End If
            End If

            ' Autologon needs the flag, a credential ID and a count of at least 1. A count of 0 or
            ' less drops all autologon parameters. The count is written unquoted, so 3 gives "
            ' -AutoLogonCount 3".
            If guestOSProperties.AutoLogon AndAlso Not String.IsNullOrEmpty(guestOSProperties.AutoLogonCredentialId) AndAlso guestOSProperties.AutoLogonNumber > 0 Then
                Dim autoLogonRunAsAccount As String = "$autologonRunAs = Get-SCRunAsAccount"
                If Not String.IsNullOrEmpty(vmmServer) Then autoLogonRunAsAccount &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                If Not String.IsNullOrEmpty(guestOSProperties.AutoLogonCredential) Then autoLogonRunAsAccount &= String.Format(" -Name ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.AutoLogonCredential))
                autoLogonRunAsAccount &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.AutoLogonCredentialId))
                getPrerequisiteCmds.Add(autoLogonRunAsAccount)
                psParams &= String.Format(" -{0} $autologonRunAs", "AutoLogonCredential")
                psParams &= String.Format(" -{0} {1}", "AutoLogonCount", guestOSProperties.AutoLogonNumber)
            End If

            ' A workgroup takes precedence: when both a workgroup and a domain are set, only
            ' -Workgroup is emitted. -Domain is written only together with a resolved credential,
            ' so a credential branch that finds nothing drops the domain join completely.
            If Not String.IsNullOrEmpty(guestOSProperties.WorkgroupToJoin) Then
                psParams &= String.Format(" -{0} ""{1}""", "Workgroup", EscapePSDoubleQuotedString(guestOSProperties.WorkgroupToJoin))
            ElseIf Not String.IsNullOrEmpty(guestOSProperties.DomainToJoin) Then
                If guestOSProperties.JoinDomainCredentialTypeToUse = CredentialUseType.vAdimistratorAccount Then
                    If sourceGuestOSProfile IsNot Nothing AndAlso sourceGuestOSProfile.JoinDomainRunAsAccount IsNot Nothing AndAlso Not String.IsNullOrEmpty(sourceGuestOSProfile.JoinDomainRunAsAccount.ID) Then
                        Dim sourceJoinDomainRunAsAccount As MSHRunAsAccount = sourceGuestOSProfile.JoinDomainRunAsAccount
                        Dim getDomainJoinCredentialCmd As String = "$domainJoinCredential = Get-SCRunAsAccount"
                        If Not String.IsNullOrEmpty(vmmServer) Then getDomainJoinCredentialCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                        If Not String.IsNullOrEmpty(sourceJoinDomainRunAsAccount.Name) Then getDomainJoinCredentialCmd &= String.Format(" -Name ""{0}""", EscapePSDoubleQuotedString(sourceJoinDomainRunAsAccount.Name))
                        getDomainJoinCredentialCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(sourceJoinDomainRunAsAccount.ID))
                        getPrerequisiteCmds.Add(getDomainJoinCredentialCmd)
                        ' -Domain and -DomainJoinCredential are always added as a pair in each of
                        ' the three branches.
                        psParams &= String.Format(" -{0} ""{1}""", "Domain", EscapePSDoubleQuotedString(guestOSProperties.DomainToJoin))
                        psParams &= String.Format(" -{0} $domainJoinCredential", "DomainJoinCredential")
                    End If
                ElseIf guestOSProperties.JoinDomainCredentialTypeToUse = CredentialUseType.SpecifiedCredential Then
                    If Not String.IsNullOrEmpty(guestOSProperties.DomainAdminName) Then
                        ' This uses the same SecureString conversion as the local administrator:
                        ' an empty password is allowed, and the string is frozen before wrapping.
                        Dim domainAdminSecurePassword As New Security.SecureString
                        If Not String.IsNullOrEmpty(guestOSProperties.DomainAdminPassword) Then
                            For Each c As Char In guestOSProperties.DomainAdminPassword
                                domainAdminSecurePassword.AppendChar(c)
                            Next
                        End If
                        domainAdminSecurePassword.MakeReadOnly()
                        Dim domainAdminCredential As New PSCredential(guestOSProperties.DomainAdminName, domainAdminSecurePassword)
                        If powerShellCredentials Is Nothing Then powerShellCredentials = New List(Of KeyValuePair(Of String, PSCredential))
                        ' The key must stay "domainJoinCredential" to match the
                        ' $domainJoinCredential reference written just after it.
                        powerShellCredentials.Add(New KeyValuePair(Of String, PSCredential)("domainJoinCredential", domainAdminCredential))
                        psParams &= String.Format(" -{0} ""{1}""", "Domain", EscapePSDoubleQuotedString(guestOSProperties.DomainToJoin))
                        psParams &= String.Format(" -{0} $domainJoinCredential", "DomainJoinCredential")
                    End If
                ElseIf guestOSProperties.JoinDomainCredentialTypeToUse = CredentialUseType.RunAsAccount Then
                    If Not String.IsNullOrEmpty(guestOSProperties.JoinDomainRunAsAccountId) Then
                        Dim getDomainJoinCredentialCmd As String = "$domainJoinCredential = Get-SCRunAsAccount"
                        If Not String.IsNullOrEmpty(vmmServer) Then getDomainJoinCredentialCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                        If Not String.IsNullOrEmpty(guestOSProperties.JoinDomainRunAsAccount) Then getDomainJoinCredentialCmd &= String.Format(" -Name ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.JoinDomainRunAsAccount))
                        getDomainJoinCredentialCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.JoinDomainRunAsAccountId))
                        getPrerequisiteCmds.Add(getDomainJoinCredentialCmd)
                        psParams &= String.Format(" -{0} ""{1}""", "Domain", EscapePSDoubleQuotedString(guestOSProperties.DomainToJoin))
                        psParams &= String.Format(" -{0} $domainJoinCredential", "DomainJoinCredential")
                    End If
                End If
            End If

            'answer file
            If sourceGuestOSProfile IsNot Nothing Then
                ' The answer file is looked up by SharePath. When the source profile has no
                ' script, -AnswerFile $null is emitted explicitly. Without a source profile and
                ' with no path, the parameter is left out instead.
                If sourceGuestOSProfile.SysprepScript IsNot Nothing AndAlso Not String.IsNullOrEmpty(sourceGuestOSProfile.SysprepScript.SharePath) Then
                    Dim getAnswerFileCmd As String = "$answerFile = Get-Script"
                    If Not String.IsNullOrEmpty(vmmServer) Then getAnswerFileCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                    getAnswerFileCmd &= String.Format(" | Where-Object {{$_.SharePath -eq ""{0}""}}", EscapePSDoubleQuotedString(sourceGuestOSProfile.SysprepScript.SharePath))
                    getPrerequisiteCmds.Add(getAnswerFileCmd)
                    psParams &= String.Format(" -{0} $answerFile", "AnswerFile")
                    ' A Boolean formatted after $ becomes $True or $False, which PowerShell reads
                    ' as a boolean literal. For example, True gives " -MergeAnswerFile $True".
                    If sourceGuestOSProfile.MergeAnswerFile.HasValue Then psParams &= String.Format(" -{0} ${1}", "MergeAnswerFile", sourceGuestOSProfile.MergeAnswerFile.Value)
                Else
                    psParams &= String.Format(" -{0} $null", "AnswerFile")
                End If
            Else
                If Not String.IsNullOrEmpty(guestOSProperties.SysprepScriptSharePath) Then
                    Dim getAnswerFileCmd As String = "$answerFile = Get-Script"
                    If Not String.IsNullOrEmpty(vmmServer) Then getAnswerFileCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                    getAnswerFileCmd &= String.Format(" | Where-Object {{$_.SharePath -eq ""{0}""}}", EscapePSDoubleQuotedString(guestOSProperties.SysprepScriptSharePath))
                    getPrerequisiteCmds.Add(getAnswerFileCmd)
                    psParams &= String.Format(" -{0} $answerFile", "AnswerFile")
                End If
            End If

            'unattendSettings
            If sourceGuestOSProfile IsNot Nothing Then
                If sourceGuestOSProfile.UnattendSettings IsNot Nothing AndAlso sourceGuestOSProfile.UnattendSettings.Count > 0 Then
                    ' The dictionary must be created before the Add lines that follow, which is
                    ' why they are queued in this order. Each key and value is escaped separately.
                    ' The source profile's settings replace guestOSProperties' settings; the two
                    ' are not merged.
                    getPrerequisiteCmds.Add("$unattendSettings = New-Object 'System.Collections.Generic.Dictionary[String,String]'")
                    For Each unattendSetting As KeyValuePair(Of String, String) In sourceGuestOSProfile.UnattendSettings
                        getPrerequisiteCmds.Add(String.Format("$unattendSettings.Add(""{0}"", ""{1}"")", EscapePSDoubleQuotedString(unattendSetting.Key), EscapePSDoubleQuotedString(unattendSetting.Value)))
                    Next
                    psParams &= String.Format(" -{0} $unattendSettings", "UnattendSettings")
                End If
            Else
                ' An empty or missing dictionary adds no prerequisites and no -UnattendSettings.
                If guestOSProperties.UnattendSettings IsNot Nothing AndAlso guestOSProperties.UnattendSettings.Count > 0 Then
                    getPrerequisiteCmds.Add("$unattendSettings = New-Object 'System.Collections.Generic.Dictionary[String,String]'")
                    For Each unattendSetting As KeyValuePair(Of String, String) In guestOSProperties.UnattendSettings
                        getPrerequisiteCmds.Add(String.Format("$unattendSettings.Add(""{0}"", ""{1}"")", EscapePSDoubleQuotedString(unattendSetting.Key), EscapePSDoubleQuotedString(unattendSetting.Value)))
                    Next
                    psParams &= String.Format(" -{0} $unattendSettings", "UnattendSettings")
                End If
            End If

            ' The operating system is looked up by ID, and the lookup is skipped entirely when
            ' only a name is known.
            If Not String.IsNullOrEmpty(guestOSProperties.OperatingSystemId) Then
                Dim getOperatingSystemCmd As String = "$operatingSystem = Get-SCOperatingSystem"
                If Not String.IsNullOrEmpty(vmmServer) Then getOperatingSystemCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
                getOperatingSystemCmd &= String.Format(" -ID ""{0}""", EscapePSDoubleQuotedString(guestOSProperties.OperatingSystemId))
                ' When a name is given, both the ID and the name must match, or $operatingSystem is null.
                If Not String.IsNullOrEmpty(guestOSProperties.OperatingSystem) Then getOperatingSystemCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuotedString(guestOSProperties.OperatingSystem))
                getPrerequisiteCmds.Add(getOperatingSystemCmd)
                psParams &= String.Format(" -{0} $operatingSystem", "OperatingSystem")
            End If

            ' In Custom mode with an empty name, nothing is emitted. MatchTargetObjectName copies
            ' newVirtualMachineName and adds nothing when that is empty. Other modes never emit
            ' -ComputerName.
            If guestOSProperties.ComputerNamingMode = ComputerNamingMode.Custom Then
                If Not String.IsNullOrEmpty(guestOSProperties.ComputerName) Then
                    psParams &= String.Format(" -{0} ""{1}""", "ComputerName", EscapePSDoubleQuotedString(guestOSProperties.ComputerName))
                End If
            ElseIf guestOSProperties.ComputerNamingMode = ComputerNamingMode.MatchTargetObjectName AndAlso Not String.IsNullOrEmpty(newVirtualMachineName) Then
                psParams &= String.Format(" -{0} ""{1}""", "ComputerName", EscapePSDoubleQuotedString(newVirtualMachineName))
            End If

            If Not String.IsNullOrEmpty(guestOSProperties.RegisteredOwnerName) Then psParams &= String.Format(" -{0} ""{1}""", "FullName", EscapePSDoubleQuotedString(guestOSProperties.RegisteredOwnerName))
            If Not String.IsNullOrEmpty(guestOSProperties.RegisteredOwnerOrganization) Then psParams &= String.Format(" -{0} ""{1}""", "OrganizationName", EscapePSDoubleQuotedString(guestOSProperties.RegisteredOwnerOrganization))
            ' A product key is sent only when UseProductKeySpecifiedInTemplate is explicitly
            ' False. A null or True value suppresses it even when a key is present.
            If guestOSProperties.UseProductKeySpecifiedInTemplate.HasValue AndAlso Not guestOSProperties.UseProductKeySpecifiedInTemplate.Value AndAlso Not String.IsNullOrEmpty(guestOSProperties.ProductKey) Then psParams &= String.Format(" -{0} ""{1}""", "ProductKey", EscapePSDoubleQuotedString(guestOSProperties.ProductKey))

            ' The time zone is written as its numeric Index, unquoted, and not as a name.
            If guestOSProperties.TimeZone IsNot Nothing Then psParams &= String.Format(" -{0} {1}", "TimeZone", guestOSProperties.TimeZone.Index)
            Dim runOnceCommands As String() = guestOSProperties.RunOnceCommands
            If runOnceCommands IsNot Nothing AndAlso runOnceCommands.Length > 0 Then
                ' Run-once commands form a comma-separated PowerShell array argument. For example,
                ' {"a","b"} gives -GuiRunOnceCommands "a", "b", while a single command gives just
                ' "a".
                psParams &= String.Format(" -{0} ""{1}""", "GuiRunOnceCommands", EscapePSDoubleQuotedString(runOnceCommands(0)))
                If runOnceCommands.Length > 1 Then
                    For iRunOnce As Integer = 1 To runOnceCommands.Length - 1
                        psParams &= String.Format(", ""{0}""", EscapePSDoubleQuotedString(runOnceCommands(iRunOnce)))
                    Next
                End If
            End If

            ' The OU follows the same precedence as the answer file: a source profile, even one
            ' with no OU, hides guestOSProperties' value.
            If sourceGuestOSProfile IsNot Nothing Then
                If Not String.IsNullOrEmpty(sourceGuestOSProfile.DomainJoinOrganizationalUnit) Then psParams &= String.Format(" -{0} ""{1}""", "DomainJoinOrganizationalUnit", EscapePSDoubleQuotedString(sourceGuestOSProfile.DomainJoinOrganizationalUnit))
            Else
                If Not String.IsNullOrEmpty(guestOSProperties.DomainJoinOrganizationalUnit) Then psParams &= String.Format(" -{0} ""{1}""", "DomainJoinOrganizationalUnit", EscapePSDoubleQuotedString(guestOSProperties.DomainJoinOrganizationalUnit))
            End If
        End If

        ' A non-null result always starts with a space and always contains -Name, so it can be
        ' appended directly after the cmdlet name.
        Return psParams
    End Function

    ''' <summary>
    ''' Builds the template lookup and the parameters for creating a VM configuration. When
    ''' templateName is empty, it returns Nothing and leaves getSCVMTemplateCmd as the caller passed
    ''' it. templateVariableName is inserted verbatim and must include the leading $. For example,
    ''' "$t" with name "Web" gives "$t = Get-SCVMTemplate -All | Where-Object {$_.Name -eq "Web"}"
    ''' and " -VMTemplate $t".
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCVMConfiguration(templateName As String, templateVariableName As String, vmName As String, vmmServer As String, ByRef getSCVMTemplateCmd As String) As String
        Dim psParams As String = Nothing
        If Not String.IsNullOrEmpty(templateName) Then
            psParams = String.Empty
            getSCVMTemplateCmd = String.Format("{0} = Get-SCVMTemplate -All", templateVariableName) '"all" option in this case returns all the templates (not just the ones from Library Server), so the following "Where-Object" statemente would be equivalent to some search in Library conatining a restricted condition: VMM Server=<vmmServer> (could be omitted as the commandlet would access that VMMServer anyway) and Name=<templateName>
            If Not String.IsNullOrEmpty(vmmServer) Then getSCVMTemplateCmd &= String.Format(" -VMMServer ""{0}""", EscapePSDoubleQuotedString(vmmServer))
            ' The template is chosen by name only, so duplicate names make the variable a
            ' collection.
            getSCVMTemplateCmd &= String.Format(" | Where-Object {{$_.Name -eq ""{0}""}}", EscapePSDoubleQuotedString(templateName))
            psParams &= String.Format(" -{0} {1}", "VMTemplate", templateVariableName)
            ' Unlike the VM builders below, this one treats the VM name as optional.
            If Not String.IsNullOrEmpty(vmName) Then psParams &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuotedString(vmName))
        End If
        Return psParams
    End Function

    ''' <summary>
    ''' Builds the parameters for creating a VM from a configuration variable. Both the variable and
    ''' the VM name are required; otherwise it returns Nothing. vmConfigurationVariable is inserted
    ''' verbatim, so it must be a $-variable that the caller has already assigned.
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCVirtualMachineFromVmConfiguration(vmConfigurationVariable As String, vmName As String, vmDescription As String, powerOnVM As Boolean, returnImmediately As Nullable(Of Boolean), runAsynchronously As Nullable(Of Boolean), blockDynamicOptimization As Nullable(Of Boolean), startAction As String, stopAction As String, delayStartSeconds As Nullable(Of Integer), jobGroup As String, jobVariable As String) As String
        Dim psParams As String = Nothing
        If Not String.IsNullOrEmpty(vmConfigurationVariable) AndAlso Not String.IsNullOrEmpty(vmName) Then

            psParams = String.Empty
            If Not String.IsNullOrEmpty(jobGroup) Then psParams &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
            If Not String.IsNullOrEmpty(jobVariable) Then psParams &= String.Format(" -{0} ""{1}""", "JobVariable", EscapePSDoubleQuotedString(jobVariable))
            psParams &= String.Format(" -{0} {1}", "VMConfiguration", vmConfigurationVariable)
            psParams &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuotedString(vmName))
            If Not String.IsNullOrEmpty(vmDescription) Then psParams &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuotedString(vmDescription))
            If powerOnVM Then psParams &= String.Format(" -{0}", "StartVM")
            ' ReturnImmediately and RunAsynchronously are mutually exclusive here. When both are
            ' True, only ReturnImmediately is emitted, and False or null values add nothing.
            If returnImmediately.HasValue AndAlso returnImmediately.Value Then
                psParams &= String.Format(" -{0}", "ReturnImmediately")
            ElseIf runAsynchronously.HasValue AndAlso runAsynchronously.Value Then
                psParams &= String.Format(" -{0}", "RunAsynchronously")
            End If
            ' This is written as $True or $False. A null value leaves the cmdlet's default in
            ' place.
            If blockDynamicOptimization.HasValue Then psParams &= String.Format(" -{0} ${1}", "BlockDynamicOptimization", blockDynamicOptimization.Value)
            If Not String.IsNullOrEmpty(startAction) Then psParams &= String.Format(" -{0} ""{1}""", "StartAction", EscapePSDoubleQuotedString(startAction))
            If Not String.IsNullOrEmpty(stopAction) Then psParams &= String.Format(" -{0} ""{1}""", "StopAction", EscapePSDoubleQuotedString(stopAction))
            ' The number is written unquoted, so 30 gives " -DelayStartSeconds 30".
            If delayStartSeconds.HasValue Then psParams &= String.Format(" -{0} {1}", "DelayStartSeconds", delayStartSeconds.Value)

        End If
        Return psParams
    End Function

#End Region

#Region "New-SCVirtualMachine"

    ''' <summary>
    ''' Builds the parameters for creating a VM from an existing VM onto a host. The VM variable,
    ''' host variable, path and name are all required, or the result is Nothing. Both variables are
    ''' inserted raw, while the path and name are quoted and escaped.
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCVirtualMachineFromVm(vmVariable As String, vmHostVariable As String, vmPath As String, vmName As String, vmDescription As String, powerOnVM As Boolean, returnImmediately As Nullable(Of Boolean), runAsynchronously As Nullable(Of Boolean), startAction As String, stopAction As String, delayStartSeconds As Nullable(Of Integer), jobGroup As String, jobVariable As String) As String
        Dim psParams As String = Nothing
        If Not String.IsNullOrEmpty(vmVariable) AndAlso Not String.IsNullOrEmpty(vmHostVariable) AndAlso Not String.IsNullOrEmpty(vmPath) AndAlso Not String.IsNullOrEmpty(vmName) Then

            psParams = String.Empty
            If Not String.IsNullOrEmpty(jobGroup) Then psParams &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
            If Not String.IsNullOrEmpty(jobVariable) Then psParams &= String.Format(" -{0} ""{1}""", "JobVariable", EscapePSDoubleQuotedString(jobVariable))
            psParams &= String.Format(" -{0} {1}", "VM", vmVariable)
            psParams &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuotedString(vmName))
            psParams &= String.Format(" -{0} {1}", "VMHost", vmHostVariable)
            psParams &= String.Format(" -{0} ""{1}""", "Path", EscapePSDoubleQuotedString(vmPath))
            If Not String.IsNullOrEmpty(vmDescription) Then psParams &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuotedString(vmDescription))
            ' powerOnVM is a plain Boolean, so -StartVM is added only when it is True.
            If powerOnVM Then psParams &= String.Format(" -{0}", "StartVM")
            ' This follows the same precedence as the configuration builder: ReturnImmediately
            ' wins over RunAsynchronously.
            If returnImmediately.HasValue AndAlso returnImmediately.Value Then
                psParams &= String.Format(" -{0}", "ReturnImmediately")
            ElseIf runAsynchronously.HasValue AndAlso runAsynchronously.Value Then
                psParams &= String.Format(" -{0}", "RunAsynchronously")
            End If
            If Not String.IsNullOrEmpty(startAction) Then psParams &= String.Format(" -{0} ""{1}""", "StartAction", EscapePSDoubleQuotedString(startAction))
            If Not String.IsNullOrEmpty(stopAction) Then psParams &= String.Format(" -{0} ""{1}""", "StopAction", EscapePSDoubleQuotedString(stopAction))
            If delayStartSeconds.HasValue Then psParams &= String.Format(" -{0} {1}", "DelayStartSeconds", delayStartSeconds.Value)

        End If
        Return psParams
    End Function

#End Region

#Region "Send-SCVirtualMachine"

    ''' <summary>
    ''' Builds the parameters for storing a VM on a library server share. The VM variable, library
    ''' server variable, share path and name are all required; otherwise it returns Nothing. Unlike
    ''' the other builders, it can add -ErrorAction, and it has no StartVM switch.
    ''' </summary>
    Private Shared Function GeneratePSParams_NewSCVirtualMachineFromVmToLibrary(vmVariable As String, vmLibraryServerVariable As String, vmSharePath As String, vmName As String, vmDescription As String, returnImmediately As Nullable(Of Boolean), runAsynchronously As Nullable(Of Boolean), startAction As String, stopAction As String, delayStartSeconds As Nullable(Of Integer), jobGroup As String, jobVariable As String, errorAction As String) As String
        Dim psParams As String = Nothing
        If Not String.IsNullOrEmpty(vmVariable) AndAlso Not String.IsNullOrEmpty(vmLibraryServerVariable) AndAlso Not String.IsNullOrEmpty(vmSharePath) AndAlso Not String.IsNullOrEmpty(vmName) Then
            'not necessary here to check whether returnImmediately xor runAsynchronously is successfully set because it is checked in a previous step when generating the running of the New-SCVirtualMachine command

            psParams = String.Empty
            If Not String.IsNullOrEmpty(jobGroup) Then psParams &= String.Format(" -{0} {1}", "JobGroup", jobGroup)
            If Not String.IsNullOrEmpty(jobVariable) Then psParams &= String.Format(" -{0} ""{1}""", "JobVariable", EscapePSDoubleQuotedString(jobVariable))
            ' The ErrorAction value is quoted and escaped, for example " -ErrorAction "Stop"".
            If Not String.IsNullOrEmpty(errorAction) Then psParams &= String.Format(" -{0} ""{1}""", "ErrorAction", EscapePSDoubleQuotedString(errorAction))
            psParams &= String.Format(" -{0} {1}", "VM", vmVariable)
            psParams &= String.Format(" -{0} ""{1}""", "Name", EscapePSDoubleQuotedString(vmName))
            psParams &= String.Format(" -{0} {1}", "LibraryServer", vmLibraryServerVariable)
            psParams &= String.Format(" -{0} ""{1}""", "SharePath", EscapePSDoubleQuotedString(vmSharePath))
            If Not String.IsNullOrEmpty(vmDescription) Then psParams &= String.Format(" -{0} ""{1}""", "Description", EscapePSDoubleQuotedString(vmDescription))
            ' When both flags are True, only ReturnImmediately is written.
            If returnImmediately.HasValue AndAlso returnImmediately.Value Then
                psParams &= String.Format(" -{0}", "ReturnImmediately")
            ElseIf runAsynchronously.HasValue AndAlso runAsynchronously.Value Then
                psParams &= String.Format(" -{0}", "RunAsynchronously")
            End If
            If Not String.IsNullOrEmpty(startAction) Then psParams &= String.Format(" -{0} ""{1}""", "StartAction", EscapePSDoubleQuotedString(startAction))
            If Not String.IsNullOrEmpty(stopAction) Then psParams &= String.Format(" -{0} ""{1}""", "StopAction", EscapePSDoubleQuotedString(stopAction))
            If delayStartSeconds.HasValue Then psParams &= String.Format(" -{0} {1}", "DelayStartSeconds", delayStartSeconds.Value)

        End If
        ' Nothing means a required input was empty. A non-null result always includes -VM, -Name,
        ' -LibraryServer and -SharePath.
        Return psParams
    End Function

#End Region

End Class
