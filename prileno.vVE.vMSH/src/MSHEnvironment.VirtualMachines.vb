Option Strict On
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Text
Imports System.Threading
Imports prileno.API.vCC
Imports System.ComponentModel

Partial Public Class MSHEnvironment
    Inherits VEConnector

    ' ************************************************************************************************
    ' Establishes a Connection to the specified VMM Server and returns true or false
    ' Versucht eine Verbindung zum angegebenen VMM Server herzustellen
    ' ************************************************************************************************
    Protected Overrides Function ConnectTheEnvironment(
                                                        ByVal EnvironmentAddress As String,
                                                        ByVal Username As String,
                                                        ByVal Password As String,
                                                        ByVal Port As Integer) As Boolean

        ' Becomes True when the credentials passed in differ from those of the last established
        ' connection. It decides both whether a new snapshot of the settings is taken and whether
        ' an existing PowerShell helper is re-initialised.
        Dim bNewEnvironmentToConnect As Boolean = False
        ' Check if already connected
        With m_clsEnvironment
            ' The connection counts as unchanged only when a user name was given and all four
            ' values match both the current settings and the snapshot in m_ConnectedEnvironment.
            ' An empty user name always sets the flag, even if the stored credentials would match.
            If Username.Length <> 0 AndAlso
                .ServerAddress = EnvironmentAddress AndAlso
                .Username = Username AndAlso
                .Password = Password AndAlso
                .Port = Port AndAlso
                m_ConnectedEnvironment Is Nothing = False AndAlso
                m_ConnectedEnvironment.ServerAddress = EnvironmentAddress AndAlso
                m_ConnectedEnvironment.Username = Username AndAlso
                m_ConnectedEnvironment.Password = Password AndAlso
                m_ConnectedEnvironment.Port = Port Then
                ' Authentication is still identical
            Else
                bNewEnvironmentToConnect = True
            End If
        End With

        ' An empty or missing user name means "reuse the stored credentials". The password is
        ' replaced together with it, so a password passed alongside an empty user name is ignored.
        If String.IsNullOrEmpty(Username) Then
            Username = m_clsEnvironment.Username
            Password = m_clsEnvironment.Password
        End If
        ' The settings are overwritten before the snapshot and helper use them, so both see the
        ' address, port and credentials of this call.
        With m_clsEnvironment
            .Password = Password
            .Username = Username
            .ServerAddress = EnvironmentAddress
            .Port = Port
        End With

        ' Copy stores a separate snapshot, and the next call compares against it. Without this
        ' step every later call would compare against m_clsEnvironment, which was just overwritten
        ' and would always match.
        If bNewEnvironmentToConnect = True Then
            m_ConnectedEnvironment = m_clsEnvironment.Copy
        End If

        ' The helper is created once. Afterwards it is re-initialised only when the connection
        ' data changed, so repeated calls with the same data keep the existing PowerShell session.
        If m_PowerShellHelper Is Nothing Then
            m_PowerShellHelper = New CPowershellHelper(m_clsEnvironment)
        Else
            If bNewEnvironmentToConnect = True Then
                m_PowerShellHelper.Init(m_clsEnvironment)
            End If
        End If

        ' without PowerShell no SCVMM connection is possible
        Try
            ' PrepareForSCVMM returning False becomes an exception whose message includes the
            ' address. A failed preparation therefore never returns False to the caller.
            If m_PowerShellHelper.PrepareForSCVMM = False Then
                Throw New Exception(String.Format(MSHResources.GetString("ErrorPowerShellConnect"), EnvironmentAddress))
            End If
        Catch ex As Exception
            Throw ex
        End Try

        ' Any exception raised while setting ConnectedAddress is ignored, so it cannot turn an
        ' otherwise successful connect into a failure.
        Try
            ConnectedAddress = EnvironmentAddress
        Catch ex As Exception

        End Try

        ' The result is True whenever execution reaches this point; every failure above surfaces
        ' as an exception instead.
        Return True

    End Function

    ' *******
    Public Overrides Function DeleteVM(ByVal VMObject As VirtualMachine) As Boolean
        ' *******

        Dim VM As VirtualMachine = Nothing

        ' The lookup prefers the identifier and falls back to the name only when the identifier is
        ' empty. If both are empty, VM stays Nothing and the method returns False.
        If String.IsNullOrEmpty(VMObject.Identifier) = False Then
            VM = GetVirtualMachineOrTemplate(VMObject.Identifier, False)
        ElseIf String.IsNullOrEmpty(VMObject.Name) = False Then
            VM = GetVirtualMachineOrTemplateByName(VMObject.Name, False)
        End If

        ' Only an object the server still reports can be deleted, which also provides its
        ' IsTemplate flag, power state and identifier for the script.
        If VM Is Nothing Then
            ' Nothing to delete... Cannot delete unknown objects...
            Return False
        End If

        ' try to reconnect
        If m_PowerShellHelper Is Nothing OrElse m_PowerShellHelper.IsPowerShellAvailable = False Then
            ' ConnectEnvironment is tried once when the helper is missing or PowerShell is
            ' unavailable. If that fails, nothing is sent to the server.
            If Me.ConnectEnvironment = False Then
                Return False
            End If
        End If

        ' --- DO IT -----------------------------------------------------------

        ' --- if powered on and VM -> think the user knows what he's doing.
        ' --- Power Off and delete VM 

        Dim sbTaskFollowupSteps As New StringBuilder

        ' Only the On state adds a stop step. Any other power state goes straight to removal.
        Select Case VM.PowerStatus
            Case PowerState.On
                ' shutdown VM
                sbTaskFollowupSteps.AppendFormat(My.Resources.PSSC_Get_VM_ByID, VM.Identifier)
                sbTaskFollowupSteps.Append("|")
                ' The VM fetched by identifier is piped into Stop-VM, which runs asynchronously
                ' and stores its job in $job. The next line uses that job to wait before removal,
                ' within the same script.
                sbTaskFollowupSteps.AppendLine("Stop-VM -ErrorAction Stop -RunAsynchronously -jobvariable job")
                ' The wait template receives the literal text "$job.ID" as its job reference.
                ' PowerShell resolves it when the script runs, together with the two numeric
                ' arguments 10 and 1.
                sbTaskFollowupSteps.AppendFormat(My.Resources.PSSC_WaitForJob_ByID, "$job.ID", 10, 1)
                sbTaskFollowupSteps.AppendLine()
        End Select

        ' delete VM oder Template
        If VM.IsTemplate = True Then
            ' The removal step is chosen by IsTemplate, because templates and VMs use different
            ' removal templates. Both take the identifier, not the name.
            sbTaskFollowupSteps.AppendFormat(My.Resources.PSSC_Remove_TemplateAsynchron, VM.Identifier)
        Else
            sbTaskFollowupSteps.AppendFormat(My.Resources.PSSC_Remove_VirtualMachineAsynchron, VM.Identifier)
        End If
        ' The stop, wait and removal steps are sent as one script, so the removal runs only after
        ' the wait line within the same invocation.
        Dim res As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(sbTaskFollowupSteps.ToString, False)

        ' Task tracking only happens when s_bSendEvents is set. Otherwise the removal is submitted
        ' and nobody watches its job.
        If s_bSendEvents = True Then
            ' The job is taken from the last returned object. When the script also stopped the VM,
            ' earlier objects come from the stop step and the removal job is expected last.
            If res Is Nothing = False Then
                If res.Count > 0 Then
                    ' *** according VMM2012 each CmdLet has to have an Task watched as long as Microsoft is not watching it itself...
                    ' Identify the last PSObject o(ne must be the job...)
                    If res(res.Count - 1).Properties("ID") Is Nothing = False Then
                        ' if we have an ID, setup an task for the follow-up
                        Dim TaskIdentifier As String = res(res.Count - 1).Properties("ID").Value.ToString
                        ' EVENT: RAISING - due to connect_Backgroundworker
                        EventCloneVMTaskIdentifier(TaskIdentifier)
                        ' Task eintragen
                        StartMonitoringJob(New TaskEntry(TaskIdentifier, VM.Identifier, VMObject.Name, VMObject.DBIndex, m_clsEnvironment, TaskSuccessEvent.RemoveObjectFromStorage))
                    End If
                End If
            End If
        End If

        ' True only means the removal script was submitted. Whether the job succeeds is reported
        ' later through the monitored task.
        Return True

    End Function

    ' ************************************************************************************************
    ' Initiates the Disconnect from VMM Server
    ' Initiert das Trennen von der VMM Verbindung
    ' ************************************************************************************************
    Public Overrides Sub DisconnectEnvironment()

    End Sub

    ''' <summary>
    ''' Joins the enum's member names in the order System.Enum.GetNames returns them. For example,
    ''' an enum with members A and B and the separator ";" gives "A;B".
    ''' </summary>
    Private Function GetEnumNamesAsOneString(ByVal p_Enum As Type, ByVal p_Seperator As Char) As String
        GetEnumNamesAsOneString = String.Join(CStr(p_Seperator), System.Enum.GetNames(p_Enum))
    End Function

    ''' <summary>
    ''' Convenience overload that reads the children with the base property set only.
    ''' </summary>
    Protected Overrides Function GetObjectChilds(
                                                    ByVal StartObject As VEStructureItem,
                                                    ByVal ChildType As ObjectTypes
                                                    ) As Dictionary(Of String, VirtualMachine)
        Return GetObjectChilds(StartObject, ChildType, False)
    End Function

    ''' <summary>
    ''' Queries the server for VMs, templates or both, depending on ChildType. AllInfos chooses
    ''' between the extended and base property lists. The results are converted with SetVMProperties
    ''' and keyed by identifier. Progress is reported through EventObjectChildCount and one
    ''' EventStepReadObjectChilds per returned object.
    ''' </summary>
    Protected Overrides Function GetObjectChilds(
                                                    ByVal StartObject As VEStructureItem,
                                                    ByVal ChildType As ObjectTypes,
                                                    ByVal AllInfos As Boolean
                                                    ) As Dictionary(Of String, VirtualMachine)

        ' The empty dictionary is what a failed reconnect returns. When the queries return no
        ' objects, Nothing is returned instead, so callers must handle both cases.
        GetObjectChilds = New Dictionary(Of String, VirtualMachine)

        ' try to reconnect
        If m_PowerShellHelper Is Nothing OrElse m_PowerShellHelper.IsPowerShellAvailable = False Then
            If Me.ConnectEnvironment = False Then
                Return GetObjectChilds
            End If
        End If

        Dim VM As VirtualMachine

        Dim PSObjectsVMs As Collection(Of PSObject) = Nothing
        Dim PSObjectsVMTemplates As Collection(Of PSObject) = Nothing
        Dim Count As Integer
        Dim Commandstring As String

        ' ObjectTypes.All runs both the VM query and the template query. Any other type leaves its
        ' collection Nothing.
        If ChildType = ObjectTypes.VirtualMachine Or ChildType = ObjectTypes.All Then
            '*** for: ObjectTypes.VirtualMachine
            ' Daten von der VMM-Schnittstelle abholen
            If AllInfos = True Then
                Commandstring = String.Format(My.Resources.PSSC_Get_VM_Select, c_VmPropertyNamesExtended)
            Else
                Commandstring = String.Format(My.Resources.PSSC_Get_VM_Select, c_VmPropertyNamesBase)
            End If
            PSObjectsVMs = m_PowerShellHelper.ExecuteCommand(Commandstring, False)
        End If

        If ChildType = ObjectTypes.All Or ChildType = ObjectTypes.Template Then
            '*** for: ObjectTypes.Template
            If AllInfos = True Then
                Commandstring = String.Format(My.Resources.PSSC_Get_Template_Select, c_VMTemplatePropertyNamesExtended)
            Else
                Commandstring = String.Format(My.Resources.PSSC_Get_Template_Select, c_VMTemplatePropertyNamesBase)
            End If
            PSObjectsVMTemplates = m_PowerShellHelper.ExecuteCommand(Commandstring, False)
        End If
        ' The total is the sum of the non-empty collections. For example, 3 VMs and 2 templates
        ' give 5, and 3 VMs with no templates give 3. If both collections are empty or Nothing,
        ' the method returns Nothing before any event is raised.
        If (PSObjectsVMs IsNot Nothing AndAlso PSObjectsVMs.Count > 0) AndAlso (PSObjectsVMTemplates IsNot Nothing AndAlso PSObjectsVMTemplates.Count > 0) Then
            Count = PSObjectsVMs.Count + PSObjectsVMTemplates.Count
        ElseIf PSObjectsVMs IsNot Nothing AndAlso PSObjectsVMs.Count > 0 Then
            Count = PSObjectsVMs.Count
        ElseIf PSObjectsVMTemplates IsNot Nothing AndAlso PSObjectsVMTemplates.Count > 0 Then
            Count = PSObjectsVMTemplates.Count
        Else
            Return Nothing
        End If

        Try
            ' Exceptions from the count event are swallowed, so an event handler cannot stop the
            ' enumeration.
            EventObjectChildCount(Count)
        Catch ex As Exception
        End Try

        ' A progress step is raised for every PSObject, including ones SetVMProperties turns into
        ' Nothing, so the number of steps always equals the count announced above.
        If PSObjectsVMs IsNot Nothing AndAlso PSObjectsVMs.Count > 0 Then
            For Each PSObject As PSObject In PSObjectsVMs
                ' Event für den Fortschritt-Balken auslösen
                MyBase.EventStepReadObjectChilds()
                ' Objekt Daten holen
                VM = SetVMProperties(PSObject, ObjectTypes.VirtualMachine, m_PowerShellHelper, AllInfos)
                ' Dictionary.Add throws ArgumentException when an identifier is already present,
                ' for example when a VM and a template report the same identifier.
                If VM Is Nothing = False Then
                    GetObjectChilds.Add(VM.Identifier, VM)
                End If
            Next
        End If

        If PSObjectsVMTemplates IsNot Nothing AndAlso PSObjectsVMTemplates.Count > 0 Then
            For Each PSObject As PSObject In PSObjectsVMTemplates
                ' Event für den Fortschritt-Balken auslösen
                MyBase.EventStepReadObjectChilds()
                ' Objekt Daten holen
                VM = SetVMProperties(PSObject, ObjectTypes.Template, m_PowerShellHelper, AllInfos)
                If VM Is Nothing = False Then
                    GetObjectChilds.Add(VM.Identifier, VM)
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Runs a command on the given helper and returns only the first object, after announcing the
    ''' total number of objects through EventObjectChildCount. It returns Nothing when the helper is
    ''' Nothing, when PowerShell is not available on it, or when the command yields no objects.
    ''' </summary>
    Private Shared Function GetFirstPSObject(Commandstring As String, ByRef p_PowerShellHelperPrepared As CPowershellHelper) As PSObject

        ' bDoConnect is True only when the helper is Nothing. Together with the check below, this
        ' means both a missing helper and an unavailable helper end in Nothing, and no reconnect
        ' is attempted here.
        Dim bDoConnect As Boolean = False

        If p_PowerShellHelperPrepared Is Nothing Then
            bDoConnect = True
        End If

        ' try to reconnect
        If p_PowerShellHelperPrepared Is Nothing OrElse p_PowerShellHelperPrepared.IsPowerShellAvailable = False Then
            If p_PowerShellHelperPrepared Is Nothing OrElse bDoConnect = False Then
                Return Nothing
            End If
        End If

        ' Daten von der VMM-Schnittstelle abholen
        Dim PSObjectsVMs As Collection(Of PSObject) = p_PowerShellHelperPrepared.ExecuteCommand(Commandstring, False)
        If PSObjectsVMs IsNot Nothing AndAlso PSObjectsVMs.Count > 0 Then
            Try
                ' Exceptions from the count event are swallowed, so an event handler cannot
                ' prevent the first object from being returned.
                EventObjectChildCount(PSObjectsVMs.Count)
            Catch ex As Exception
            End Try

            ' The loop returns on its first iteration, which yields element 0 of the collection.
            For Each sscPSO As PSObject In PSObjectsVMs
                Return sscPSO
            Next
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Looks up by identifier through this instance's helper. The shared overload below does the
    ''' work.
    ''' </summary>
    Public Overrides Function GetVirtualMachineOrTemplate(ByVal p_VMIdentifier As String, ByVal p_AllProperties As Boolean) As VirtualMachine
        Return GetVirtualMachineOrTemplateViaPSHelper(Me.m_PowerShellHelper, p_VMIdentifier, p_AllProperties)
    End Function

    ''' <summary>
    ''' Searches VMs first and templates second, both by identifier and with the base or extended
    ''' property list. Certain server errors on either query are treated as "not found here" rather
    ''' than failures. A VM hit is returned as ObjectTypes.VirtualMachine, a template hit as
    ''' ObjectTypes.Template, and Nothing when neither query yields an object.
    ''' </summary>
    Private Shared Function GetVirtualMachineOrTemplateViaPSHelper(p_PowershellHelper As CPowershellHelper, p_VMIdentifier As String, ByVal p_AllProperties As Boolean) As VirtualMachine
        ' Daten von der VMM-Schnittstelle abholen
        Dim ssPSOem As PSObject = Nothing
        Dim Commandstring As String

        If p_AllProperties = True Then
            Commandstring = String.Format(My.Resources.PSSC_Get_VM_ByID_Select, p_VMIdentifier, c_VmPropertyNamesExtended)
        Else
            Commandstring = String.Format(My.Resources.PSSC_Get_VM_ByID_Select, p_VMIdentifier, c_VmPropertyNamesBase)
        End If

        Try
            ssPSOem = GetFirstPSObject(Commandstring, p_PowershellHelper)
        Catch ex1 As MSHPowerShellInvocationException
            ' On the VM query, error identifiers containing "System.InvalidCastException" or
            ' "2915" are tolerated, and ssPSOem stays Nothing so the template query is tried. Any
            ' other remote error is rethrown. A wrapper whose inner exception is not a
            ' RemoteException is not rethrown here.
            If ex1.InnerException IsNot Nothing AndAlso TypeOf ex1.InnerException Is System.Management.Automation.RemoteException Then
                Dim ex2 As System.Management.Automation.RemoteException = TryCast(ex1.InnerException, System.Management.Automation.RemoteException)
                If ex2.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException") Then
                    ' error in property "Generation"
                ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("2915") Then
                    ' error in migration
                Else
                    ' error not expected
                    Throw
                End If
            End If
        Catch ex1 As Management.Automation.RemoteException
            ' The same tolerance applies when a RemoteException arrives unwrapped.
            Select Case True
                Case ex1.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException")
                    ' error in property "Generation"
                Case ex1.ErrorRecord.FullyQualifiedErrorId.Contains("2915")
                    ' error in migration probably for VMs
                Case Else
                    Throw
            End Select
        End Try

        ' A VM result ends the search, so the template query runs only when no VM was found or its
        ' error was tolerated.
        If ssPSOem IsNot Nothing Then
            Return SetVMProperties(ssPSOem, ObjectTypes.VirtualMachine, p_PowershellHelper, p_AllProperties)
        End If

        '---------
        If p_AllProperties = True Then
            Commandstring = String.Format(My.Resources.PSSC_Get_Template_ByID_Select, p_VMIdentifier, c_VMTemplatePropertyNamesExtended)
        Else
            Commandstring = String.Format(My.Resources.PSSC_Get_Template_ByID_Select, p_VMIdentifier, c_VMTemplatePropertyNamesBase)
        End If

        Try
            ssPSOem = GetFirstPSObject(Commandstring, p_PowershellHelper)
        Catch ex1 As MSHPowerShellInvocationException
            ' The template query is stricter than the VM query. "System.InvalidCastException" is
            ' rethrown, "2915" and "801" are tolerated and lead to Nothing, and a wrapper without
            ' an inner exception is rethrown.
            If ex1.InnerException IsNot Nothing Then
                If TypeOf ex1.InnerException Is System.Management.Automation.RemoteException Then
                    Dim ex2 As System.Management.Automation.RemoteException = TryCast(ex1.InnerException, System.Management.Automation.RemoteException)
                    If ex2.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException") Then
                        ' there is maybe an error in property "Generation"
                        Throw
                    ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("2915") Then
                        ' there is maybe an error in migration probably for Templates
                    ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("801") Then
                        ' there is maybe an error in property JobGroups 
                    Else
                        ' error not expected
                        Throw
                    End If
                End If
            Else
                ' error not expected
                Throw
            End If
        Catch ex1 As Management.Automation.RemoteException
            ' The same rules apply to an unwrapped RemoteException: InvalidCastException is
            ' rethrown, while "2915" and "801" are tolerated.
            Select Case True
                Case ex1.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException")
                    ' error in property "Generation"
                    Throw
                Case ex1.ErrorRecord.FullyQualifiedErrorId.Contains("2915")
                    ' error in migration probably for Templates
                Case ex1.ErrorRecord.FullyQualifiedErrorId.Contains("801")
                    ' there is maybe an error in property JobGroups 
                Case Else
                    Throw
            End Select
        End Try

        If ssPSOem IsNot Nothing Then
            Return SetVMProperties(ssPSOem, ObjectTypes.Template, p_PowershellHelper, p_AllProperties)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Looks up by name through this instance's helper. The shared overload below does the work.
    ''' </summary>
    Public Overrides Function GetVirtualMachineOrTemplateByName(ByVal p_VMName As String, ByVal p_AllProperties As Boolean) As VirtualMachine
        Return GetVirtualMachineOrTemplateByNameViaPSHelper(Me.m_PowerShellHelper, p_VMName, p_AllProperties)
    End Function

    ''' <summary>
    ''' Same VM-then-template search as the identifier lookup, but matched by name. The name is
    ''' escaped for a single-quoted PowerShell string. Unlike the identifier lookup, only
    ''' MSHPowerShellInvocationException is filtered here, and an unwrapped RemoteException
    ''' propagates to the caller.
    ''' </summary>
    Public Shared Function GetVirtualMachineOrTemplateByNameViaPSHelper(p_PowershellHelper As CPowershellHelper, VMName As String, AllProperties As Boolean) As VirtualMachine
        Try
            Dim ssPSOem As PSObject = Nothing
            Dim Commandstring As String

            If AllProperties = True Then
                ' EscapeSingleQuotedStringContent doubles single quotes, so a name such as a'b is
                ' inserted as a''b and stays inside the quoted literal of the template.
                Commandstring = String.Format(My.Resources.PSSC_Get_VM_ByName_Select, CodeGeneration.EscapeSingleQuotedStringContent(VMName), c_VmPropertyNamesExtended)
            Else
                Commandstring = String.Format(My.Resources.PSSC_Get_VM_ByName_Select, CodeGeneration.EscapeSingleQuotedStringContent(VMName), c_VmPropertyNamesBase)
            End If

            Try
                ssPSOem = GetFirstPSObject(Commandstring, p_PowershellHelper)
            Catch ex1 As MSHPowerShellInvocationException
                If ex1.InnerException IsNot Nothing AndAlso TypeOf ex1.InnerException Is System.Management.Automation.RemoteException Then
                    Dim ex2 As System.Management.Automation.RemoteException = TryCast(ex1.InnerException, System.Management.Automation.RemoteException)
                    If ex2.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException") Then
                        ' error in property "Generation"
                    ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("2915") Then
                        ' error in migration
                    Else
                        ' error not expected
                        Throw
                    End If
                End If
            End Try

            ' A VM match is returned without running the template query.
            If ssPSOem IsNot Nothing Then
                Return SetVMProperties(ssPSOem, ObjectTypes.VirtualMachine, p_PowershellHelper, AllProperties)
            End If

            '---------
            If AllProperties = True Then
                Commandstring = String.Format(My.Resources.PSSC_Get_Template_ByName_Select, CodeGeneration.EscapeSingleQuotedStringContent(VMName), c_VMTemplatePropertyNamesExtended)
            Else
                Commandstring = String.Format(My.Resources.PSSC_Get_Template_ByName_Select, CodeGeneration.EscapeSingleQuotedStringContent(VMName), c_VMTemplatePropertyNamesBase)
            End If

            Try
                ssPSOem = GetFirstPSObject(Commandstring, p_PowershellHelper)
            Catch ex1 As MSHPowerShellInvocationException
                ' Template errors follow the same rules as in the identifier lookup:
                ' InvalidCastException is rethrown, "2915" and "801" yield Nothing, and a wrapper
                ' without an inner exception is rethrown.
                If ex1.InnerException IsNot Nothing Then
                    If TypeOf ex1.InnerException Is System.Management.Automation.RemoteException Then
                        Dim ex2 As System.Management.Automation.RemoteException = TryCast(ex1.InnerException, System.Management.Automation.RemoteException)
                        If ex2.ErrorRecord.FullyQualifiedErrorId.Contains("System.InvalidCastException") Then
                            ' there is maybe an error in property "Generation"
                            Throw
                        ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("2915") Then
                            ' there is maybe an error in migration probably for Templates
                        ElseIf ex2.ErrorRecord.FullyQualifiedErrorId.Contains("801") Then
                            ' there is maybe an error in property JobGroups 
                        Else
                            ' error not expected
                            Throw
                        End If
                    End If
                Else
                    ' error not expected
                    Throw
                End If
            End Try

            If ssPSOem IsNot Nothing Then
                Return SetVMProperties(ssPSOem, ObjectTypes.Template, p_PowershellHelper, AllProperties)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' The outer handler rethrows with the original stack, so every exception not tolerated
            ' above reaches the caller unchanged.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Uses the helper passed in rather than the instance field, so shared code can call it. The
    ''' template or VM command is chosen by IsTemplate and formatted with the identifier.
    ''' </summary>
    Private Shared Function GetVirtualNetworkAdaptersByID(
                                                            p_PowerShellHelper As CPowershellHelper,
                                                            ByVal VMorTemplateID As String,
                                                            ByVal IsTemplate As Boolean
                                                            ) As Collection(Of PSObject)

        Dim CommandString As String
        If IsTemplate = True Then
            CommandString = String.Format(My.Resources.PSSC_Get_NetworkAdaptersOfTemplate_ByID, VMorTemplateID)
        Else
            CommandString = String.Format(My.Resources.PSSC_Get_NetworkAdaptersOfVM_ByID, VMorTemplateID)
        End If

        Dim ssDRV As Collection(Of PSObject) = p_PowerShellHelper.ExecuteCommand(CommandString, False)

        Return ssDRV

    End Function

    ''' <summary>
    ''' The SCSI, DVD and COM port queries below share this pattern. IsTemplate selects the template
    ''' or VM command, the name is formatted into it, and the instance helper runs it.
    ''' </summary>
    Private Function GetVirtualSCSIAdaptersByVMName(
                                                        ByVal VMorTemplateName As String,
                                                        ByVal IsTemplate As Boolean
                                                        ) As Collection(Of PSObject)

        Dim CommandString As String
        If IsTemplate = True Then
            CommandString = String.Format(My.Resources.PSSC_Get_SCSIAdaptersOfTemplate_ByName, VMorTemplateName)
        Else
            CommandString = String.Format(My.Resources.PSSC_Get_SCSIAdaptersOfVM_ByName, VMorTemplateName)
        End If

        Dim ssDRV As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(CommandString, False)

        Return ssDRV

    End Function

    Private Function GetVirtualDVDDrivesByVMName(
                                                ByVal VMorTemplateName As String,
                                                ByVal IsTemplate As Boolean
                                                ) As Collection(Of PSObject)

        Dim CommandString As String
        If IsTemplate = True Then
            CommandString = String.Format(My.Resources.PSSC_Get_DVDDrivesOfTemplate_ByName, VMorTemplateName)
        Else
            CommandString = String.Format(My.Resources.PSSC_Get_DVDDrivesOfVM_ByName, VMorTemplateName)
        End If

        Dim ssDRV As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(CommandString, False)

        Return ssDRV

    End Function

    Private Function GetVirtualCOMPortsByVMName(
                                               ByVal VMorTemplateName As String,
                                               ByVal IsTemplate As Boolean
                                               ) As Collection(Of PSObject)

        Dim CommandString As String
        If IsTemplate = True Then
            CommandString = String.Format(My.Resources.PSSC_Get_COMPortsOfTemplate_ByName, VMorTemplateName)
        Else
            CommandString = String.Format(My.Resources.PSSC_Get_COMPortsOfVM_ByName, VMorTemplateName)
        End If

        Dim ssDRV As Collection(Of PSObject) = m_PowerShellHelper.ExecuteCommand(CommandString, False)

        Return ssDRV

    End Function

    ''' <summary>
    ''' Asks the guest for the values of the given keys and returns them as strings keyed by name.
    ''' It returns an empty dictionary when vmName is empty or no keys are given, without calling
    ''' PowerShell.
    ''' </summary>
    Private Shared Function ReadGuestInfo(
                                            p_PowerShellHelper As CPowershellHelper,
                                            ByVal vmName As String,
                                            ByVal keys As String()
                                         ) As Dictionary(Of String, String)

        Dim robj As New Dictionary(Of String, String)
        If String.IsNullOrEmpty(vmName) = False AndAlso keys Is Nothing = False AndAlso keys.Length > 0 Then
            ' generate keyset
            Dim keyset As String = String.Empty
            ' Builds the inside of a PowerShell hashtable literal with every key mapped to $null,
            ' doubling single quotes in each key. For example, the keys a and b'c produce
            ' 'a'=$null;'b''c'=$null.
            For Each key As String In keys
                If String.IsNullOrEmpty(keyset) Then
                    keyset = "'" + key.Replace("'", "''") + "'=$null"
                Else
                    keyset += ";'" + key.Replace("'", "''") + "'=$null"
                End If
            Next

            ' With the braces added, the example becomes @{'a'=$null;'b''c'=$null}, which the
            ' read-guest-info template receives as its second argument.
            keyset = "@{" + keyset + "}"

            Dim commandstring As String = String.Format(My.Resources.PSSC_Read_GuestInfo, vmName, keyset)

            Dim result As Collection(Of PSObject) = p_PowerShellHelper.ExecuteCommand(commandstring, False)

            Dim mshLogObject As PSObject
            Dim mshLogObjectBase As Object
            Dim mshLogObjectDataHash As Hashtable

            Dim tp As Type
            Dim mshMapStringObject As PSObject

            For Each mshLogObject In result

                ' Only result objects with a KvpMap property whose value is a PSObject wrapping a
                ' Hashtable contribute. Every other object is skipped silently.
                If mshLogObject.Properties("KvpMap") IsNot Nothing AndAlso TypeOf mshLogObject.Properties("KvpMap").Value Is PSObject Then

                    mshMapStringObject = DirectCast(mshLogObject.Properties("KvpMap").Value, PSObject)

                    mshLogObjectBase = mshMapStringObject.BaseObject
                    tp = mshLogObjectBase.GetType

                    If TypeOf mshLogObjectBase Is Hashtable Then

                        mshLogObjectDataHash = DirectCast(mshLogObjectBase, Hashtable)
                        ' Keys and values are stored as their ToString text, and a null value is
                        ' stored as Nothing. Because of the indexer assignment, a key returned by
                        ' several result objects keeps the value from the last one.
                        For Each Key As Object In mshLogObjectDataHash.Keys
                            If mshLogObjectDataHash.Item(Key) IsNot Nothing Then
                                robj(Key.ToString) = mshLogObjectDataHash.Item(Key).ToString
                            Else
                                robj(Key.ToString) = Nothing
                            End If
                        Next
                    End If
                End If
            Next

        End If

        Return robj

    End Function

    ''' <summary>
    ''' The overloads without Asynchron request the state change asynchronously, as True is passed.
    ''' The same holds for shutdown, pause and reset below.
    ''' </summary>
    Public Overrides Function GuestSystemReboot(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.RebootVM, True)
    End Function

    Public Overrides Function GuestSystemReboot(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.RebootVM, Asynchron)
    End Function

    Public Overrides Function GuestSystemShutdown(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.ShutdownVM, True)
    End Function

    Public Overrides Function GuestSystemShutdown(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.ShutdownVM, Asynchron)
    End Function

    ''' <summary>
    ''' Existence is decided by the name lookup with base properties only. Exceptions the lookup
    ''' rethrows propagate instead of producing False.
    ''' </summary>
    Public Overrides Function IsExistsVMOrTemplate(Name As String) As Boolean
        If GetVirtualMachineOrTemplateByName(Name, False) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Works on a copy of the task list so the list can change while the text is built. It returns
    ''' Nothing when the copy is Nothing or empty. Only StartFollowUpFinished tasks add a line, so a
    ''' non-empty list with no such task yields an empty StringBuilder.
    ''' </summary>
    Public Shared Function GetTaskListReadable() As StringBuilder

        Dim lstTaskCopy As List(Of TaskEntry) = CopyTaskList()

        If lstTaskCopy Is Nothing Then
            Return Nothing
        ElseIf lstTaskCopy.Count = 0 Then
            Return Nothing
        Else
            GetTaskListReadable = New StringBuilder
            For Each taskItem As TaskEntry In lstTaskCopy
                Select Case taskItem.SuccessEvent
                    Case TaskSuccessEvent.StartFollowUpFinished
                        GetTaskListReadable.AppendLine(taskItem.VMName & ": " & MSHResources.GetString("TaskDescriptionStartFollowUp"))
                End Select
            Next
        End If

        Return GetTaskListReadable

    End Function

    ''' <summary>
    ''' Registers a task and makes sure the shared BackgroundWorker is running to monitor the task
    ''' list. A worker that has sent no heartbeat for more than 30 seconds is replaced by a new one.
    ''' </summary>
    Public Shared Sub StartMonitoringJob(ByVal TaskItem As TaskEntry)

        ' The task is added even when the method exits early below, so a task added from a
        ' background thread still enters the shared list.
        If TaskItem IsNot Nothing Then
            ' add Task to list
            EnsureTaskListIsCreated()
            AddToTasklist(TaskItem)
        End If

        ' Do not start monitoring from a background thread or without tasks
        If Not (System.Threading.Thread.CurrentThread.IsBackground = False AndAlso (m_lstTasks Is Nothing = False AndAlso m_lstTasks.Count > 0)) Then
            ' there is nothing to do...
            Exit Sub
        End If

        ' In case the BGW works but sends no events we regard the Task as cancelling and stop it
        If Not m_bgwMonitoringJob Is Nothing AndAlso m_bgwMonitoringJob.IsBusy Then
            ' m_Heartbeat is compared in whole seconds. For example, a busy worker last heard from
            ' 45 seconds ago is cancelled and discarded, while one heard from 20 seconds ago is
            ' kept.
            If DateTime.Now.Subtract(m_Heartbeat).TotalSeconds > 30 Then
                m_bgwMonitoringJob.CancelAsync()
                ' The handlers are detached before the reference is dropped, so events from the
                ' cancelled worker no longer reach the shared handlers.
                RemoveHandler m_bgwMonitoringJob.DoWork, AddressOf m_bgwMonitoringjob_DoWork
                RemoveHandler m_bgwMonitoringJob.ProgressChanged, AddressOf m_bgwMonitoringJob_ProgressChanged
                RemoveHandler m_bgwMonitoringJob.RunWorkerCompleted, AddressOf m_bgwMonitoringjob_RunWorkerCompleted
                m_bgwMonitoringJob = Nothing
            End If
        End If

        ' A new worker is created only when none exists or the stale one was just discarded.
        ' Progress reporting and cancellation are enabled so the heartbeat and the cancellation
        ' above work.
        If m_bgwMonitoringJob Is Nothing Then
            m_bgwMonitoringJob = New BackgroundWorker()
            m_bgwMonitoringJob.WorkerReportsProgress = True
            m_bgwMonitoringJob.WorkerSupportsCancellation = True
            AddHandler m_bgwMonitoringJob.DoWork, AddressOf m_bgwMonitoringjob_DoWork
            AddHandler m_bgwMonitoringJob.ProgressChanged, AddressOf m_bgwMonitoringJob_ProgressChanged
            AddHandler m_bgwMonitoringJob.RunWorkerCompleted, AddressOf m_bgwMonitoringjob_RunWorkerCompleted
        End If

        With m_bgwMonitoringJob
            .WorkerReportsProgress = True
            .WorkerSupportsCancellation = True
            ' RunWorkerAsync is only called on an idle worker, because it throws
            ' InvalidOperationException while the worker is busy. The five-second sleep then
            ' blocks the calling foreground thread after each start.
            If .IsBusy = False Then
                .RunWorkerAsync()
                System.Threading.Thread.Sleep(5000)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Default overload: the pause is requested asynchronously.
    ''' </summary>
    Public Overrides Function PauseVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.PauseVM, True)
    End Function

    Public Overrides Function PauseVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.PauseVM, Asynchron)
    End Function

    ''' <summary>
    ''' Default overload: the reset is requested asynchronously.
    ''' </summary>
    Public Overrides Function ResetVM(ByVal VMObject As VirtualMachine) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.ResetVM, True)
    End Function

    Public Overrides Function ResetVM(ByVal VMObject As VirtualMachine, ByVal Asynchron As Boolean) As VEFunctionsResult
        Return Me.RequestStateChange(VMObject, VMRequestedStateChange.ResetVM, Asynchron)
    End Function

End Class
