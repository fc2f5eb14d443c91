' Answers several connector calls with fixed results, cancels a job by passing its GUID through a
' PowerShell stop pipeline, and copies a template. The copy builds a PropertiesToCommit from the
' source machine, hands it to CloneVM and, for synchronous calls, polls the job in WaitForCopyJob
' until it reaches an end state. GetReadableSCVMMError turns error text that ends in a
' parenthesised code into a resource message with placeholder tags removed. CancelTask calls
' ConnectEnvironment when the shared m_PowerShellHelper is missing or reports PowerShell as
' unavailable. Private key constants and enums sit beside these, and MSHErrorInfo and
' MSHGuestOSProfile carry error details and guest OS settings as plain properties.
Imports prileno.Tools.WindowsTools
Imports System.Management
Imports System.Management.Automation
Imports System.Collections.ObjectModel
Imports prileno.vCC.CC.Cloud.Common
Imports prileno.vCC.CC.Cloud.Common.Compute
Imports prileno.vCC.CC.Cloud.Common.CloudService


Partial Public Class MSHEnvironment
    Inherits VEConnector


#Region "VEAdapterInterface members"

    ''' <summary>
    ''' Returns a new, empty sorted list on every call and never reads Filter, so callers get no
    ''' events from this environment whatever they pass.
    ''' </summary>
    Public Overloads Overrides Function GetEvents(ByVal Filter As Dictionary(Of SearchOptions, String)) As System.Collections.Generic.SortedList(Of Integer, VEEvent)
        Dim retVal As New System.Collections.Generic.SortedList(Of Integer, VEEvent)

        Return retVal
    End Function

    ''' <summary>
    ''' Works like GetEvents but for alarms: the result is always a new empty list and Filter is not
    ''' read.
    ''' </summary>
    Public Overrides Function GetAlerts(ByVal Filter As Dictionary(Of SearchOptions, String)) As System.Collections.Generic.SortedList(Of Integer, VEAlarm)
        Dim retVal As New System.Collections.Generic.SortedList(Of Integer, VEAlarm)

        Return retVal
    End Function

    ' CheckEntityPermissions is used to check if a specific permission was gratend for a given entity.
    Protected Overrides Function CheckEntityPermissions(ByVal PermissionName As String, ByVal Entity As VEStructureItem) As Boolean
        ' Every permission check answers False, for any permission name and any entity.
        Return False
    End Function

    ''' <summary>
    ''' Returns Unable_To_Connect when reconnecting fails, and ObjectNotFound when TaskIdentifier is
    ''' not a GUID or the stop pipeline returns nothing. Otherwise it returns Executed.
    ''' TaskOwnerObject is not used.
    ''' </summary>
    Public Overrides Function CancelTask(ByVal TaskIdentifier As String, ByVal TaskOwnerObject As VEStructureItem) As VEFunctionsResult
        Dim retVal As VEFunctionsResult = VEFunctionsResult.ObjectNotFound
        Dim scvmmJobs As Collection(Of PSObject)
        Dim updatedJobs As New SortedList(Of Integer, TaskItemComplete)

        ' A missing helper, or one that reports PowerShell as unavailable, triggers
        ' ConnectEnvironment. The code below uses m_PowerShellHelper without a further check, so a
        ' True result from ConnectEnvironment must leave the helper set.
        If m_PowerShellHelper Is Nothing OrElse Not m_PowerShellHelper.IsPowerShellAvailable() Then
            If Me.ConnectEnvironment = False Then
                ' Nothing is sent to PowerShell when the reconnect fails.
                Return VEFunctionsResult.Unable_To_Connect
            End If
        End If
        Dim jobId As Guid
        ' Only a parseable GUID reaches PowerShell. For example, "abc" returns ObjectNotFound at
        ' once, so free text never ends up in the command string.
        If Not Guid.TryParse(TaskIdentifier, jobId) Then
            Return retVal
        End If
        ' Formatting the parsed Guid rather than TaskIdentifier gives the standard hyphenated form
        ' of 32 hex digits, whatever form the caller used, such as one with braces. The job found
        ' by id is piped into the stop cmdlet.
        Dim commandText As String = String.Format("Get-SCJob -id {0} |Stop-SCJob ", jobId)
        ' A Nothing or empty collection is read as no job having been stopped.
        scvmmJobs = m_PowerShellHelper.ExecuteCommand(commandText, False)
        If scvmmJobs Is Nothing OrElse scvmmJobs.Count = 0 Then
            Return retVal
        End If

        ' Executed is reported only when the stop command returns the job.
        Return VEFunctionsResult.Executed

    End Function

    Public Overrides Sub StopThreads()
    End Sub

    ''' <summary>
    ''' Has an empty body, so it returns the Boolean default False for every machine.
    ''' </summary>
    Public Overrides Function ConvertVMInTemplateSynchron(ByVal VMObject As VirtualMachine) As Boolean
    End Function

    ''' <summary>
    ''' Copy a template into a new template
    ''' </summary>
    ''' <param name="NewName">the new name of the template</param>
    ''' <param name="NewDescription">the description of the new template</param>
    ''' <param name="SourceIdentifier">an identifier to the source template</param>
    ''' <returns>errorcoder from CloneCreateResults</returns>
    Public Overrides Function CopyVMTemplate(ByVal NewName As String, ByVal NewDescription As String, ByVal SourceIdentifier As String, ByVal Asynchron As Boolean) As CopyResult
        Dim retVal As New CopyResult
        ' An empty or Nothing source is rejected before any lookup, with
        ' Machine_Not_Found_In_Inventory and no TaskIdentifier.
        If String.IsNullOrEmpty(SourceIdentifier) Then
            retVal.Result = CloneCreateResults.Machine_Not_Found_In_Inventory
            Return retVal

        End If
        ' The source is looked up with the second argument True. Its name, identifier, datastore,
        ' resource pool and folder then fill the clone settings below.
        retVal.SourceMachine = Me.GetVirtualMachineOrTemplate(SourceIdentifier, True)
        ' The copy goes to the source's own datastore, resource pool and folder, so it lands next
        ' to the original, and only the name and description differ. The datastore, pool and
        ' folder items get empty names because only their identifiers are carried over.
        Dim clonePtc As New PropertiesToCommit(VirtualEnvironmentType.Microsoft_Hyper_V)
        With clonePtc
            .VMName = NewName
            .VMDescription = NewDescription
            .VirtualMachineItem = New VEStructureItem(retVal.SourceMachine.Name, retVal.SourceMachine.Identifier, VEStructureTypes.VirtualMachine)
            .Datastore = New VEStructureItem(String.Empty, retVal.SourceMachine.DatastoreIdentifier, VEStructureTypes.Datastore)
            .ResourcePool = New VEStructureItem(String.Empty, retVal.SourceMachine.ResourcePoolIdentifier, VEStructureTypes.ResourcePool)
            .VMFolder = New VEStructureItem(String.Empty, retVal.SourceMachine.ParentFolderIdentifier, VEStructureTypes.VMFolder)
            ' PowerOn False leaves the new copy switched off. HardDiskFormat is passed as 0.
            .PowerOn = False
            .HardDiskFormat = 0
        End With

        ' Starts empty. If no job identifier is filled in, TaskIdentifier stays empty and
        ' WaitForCopyJob returns at once, so a failure result set here stays in place for
        ' synchronous callers too.
        Dim cloneJobIdentifier As String = String.Empty
        Try
            retVal.Result = CloneVM(clonePtc, cloneJobIdentifier)
            retVal.TaskIdentifier = cloneJobIdentifier
        Catch ex As Exception
            retVal.ErrorDescription = ex.Message
            retVal.Result = CloneCreateResults.Clone_Unknown_Failure
        End Try
        ' Asynchronous callers get the result as soon as the job is started and must follow
        ' TaskIdentifier themselves. Synchronous callers block in WaitForCopyJob, which overwrites
        ' Result when the job ends.
        If Asynchron Then
            Return retVal
        Else
            Me.WaitForCopyJob(cloneJobIdentifier, retVal)
            Return retVal
        End If
    End Function

    ''' <summary>
    ''' Returns True for every item and never sets message. The type check and the Try block do not
    ''' change the outcome.
    ''' </summary>
    Public Overrides Function IsExistingItem(ByVal item As VEStructureItem, ByRef message As String) As Boolean
        Try
            If item.MyType = VEStructureTypes.VirtualMachine Then
                'might done better then always returning true, but at the moment that's what we need....
                Return True
            End If
        Catch ex As Exception

        End Try
        Return True
    End Function


    ''' <summary>
    ''' Approves every recommendation, whatever machines and datastore cluster are passed.
    ''' </summary>
    Public Overrides Function CanUseStorageDrsRecommendation(ByVal virtualMachines As List(Of VirtualMachine), _
                                                            ByVal datastoreCluster As VEStructureItem) As Boolean
        Return True
    End Function


#End Region
    ''' <summary>
    ''' Blocks the caller until the copy job ends, then writes Result, ErrorDescription or
    ''' TargetMachine into clsResult. CopyVMTemplate calls it for synchronous copies.
    ''' </summary>
    Public Overloads Sub WaitForCopyJob(ByVal strJobID As String, ByVal clsResult As CopyResult)
        ' Without a job identifier there is nothing to wait for, and clsResult keeps what CloneVM set.
        Dim jobFinished As Boolean = String.IsNullOrEmpty(strJobID)
        ' Polls the job once per second. The loop ends when no TaskItemComplete comes back, or
        ' the job has failed, was canceled, has expired or has completed. Any other state keeps
        ' waiting, with no limit on the number of rounds.
        While Not jobFinished
            ' GetTaskStatus is queried by job identifier alone. Any result that is not a
            ' TaskItemComplete casts to Nothing and ends the wait without touching clsResult.
            Dim SCVMMJob As TaskItemComplete = TryCast(GetTaskStatus(strJobID, Nothing, VEStructureTypes.Unknown), TaskItemComplete)
            If SCVMMJob Is Nothing Then
                jobFinished = True
            Else
                Select Case SCVMMJob.State
                    ' TaskNotFound counts as a failure here. A job that can no longer be found
                    ' yields Clone_Unknown_Failure, with the job's ErrorMessage as the
                    ' description.
                    Case TaskStatus.Failed, TaskStatus.Cancelled, TaskStatus.TaskNotFound
                        clsResult.ErrorDescription = SCVMMJob.ErrorMessage
                        jobFinished = True
                        clsResult.Result = CloneCreateResults.Clone_Unknown_Failure


                    Case TaskStatus.Completed
                        clsResult.Result = CloneCreateResults.Cloning_completed
                        ' The new machine is looked up through the job's EntityIdentifier, so
                        ' TargetMachine is the copy, not the source.
                        clsResult.TargetMachine = Me.GetVirtualMachineOrTemplate(SCVMMJob.EntityIdentifier, True)
                        jobFinished = True
                End Select
                ' The sleep runs after every poll, including the one that ends the loop, so a
                ' finished job still adds one more second before the method returns.
                System.Threading.Thread.Sleep(1000)
            End If
        End While

    End Sub

    ''' <summary>
    ''' Turns error text that ends in a parenthesised code into the matching resource message, with
    ''' placeholder tags removed. If no message is found or anything throws, the input text comes
    ''' back.
    ''' </summary>
    Public Overloads Shared Function GetReadableSCVMMError(ByVal p_CodedError As String) As String
        Dim errorCode As String
        Dim startIndex As Integer
        Dim endIndex As Integer
        Dim errorDescription As String

        Try
            errorDescription = p_CodedError

            ' Only the last pair of parentheses counts. In "a (x) b (42)", for example, only "42"
            ' is taken.
            startIndex = p_CodedError.LastIndexOf("("c)
            endIndex = p_CodedError.LastIndexOf(")"c)
            ' The code must have at least one character. For "Operation failed (42)", startIndex
            ' is 17 and endIndex is 20; since 20 > 18, Substring(18, 2) gives "42". Empty "()", or
            ' a ")" that comes before the last "(", skips the lookup and keeps the input as the
            ' description.
            If startIndex > -1 AndAlso endIndex > -1 AndAlso endIndex > startIndex + 1 AndAlso p_CodedError.Length > endIndex Then
                errorCode = p_CodedError.Substring(startIndex + 1, endIndex - startIndex - 1)
                ' The key is "_SCVMMErrorCode_" plus the code, for example "_SCVMMErrorCode_42". A
                ' lookup that gives Nothing makes the method return the original coded text below.
                errorDescription = MSHResources.GetString("_SCVMMErrorCode_" & errorCode)
            End If

            If errorDescription IsNot Nothing Then
                Try
                    ' Removes tokens made of a percent sign, letters, digits or underscores, and a
                    ' semicolon. "Cannot start %VMName; now" becomes "Cannot start  now", keeping
                    ' the double space. This also runs on the raw input when no code was found,
                    ' and a regex failure leaves the text as it was.
                    Dim tagRgx As New Text.RegularExpressions.Regex("%[a-zA-Z0-9_]+;")
                    errorDescription = tagRgx.Replace(errorDescription, String.Empty)
                Catch ex As Exception
                End Try

                Return errorDescription
            Else
                Return p_CodedError
            End If

        Catch ex As Exception
            ' A Nothing input throws in LastIndexOf and lands here, so the method returns Nothing.
            Return p_CodedError
        End Try
    End Function

    ''' <summary>
    ''' Key names for guest information. Each value is the same text as its constant's name.
    ''' </summary>
    Private Class GuestInfoKeys
        Public Const CSDVersion As String = "CSDVersion"
        Public Const FullyQualifiedDomainName As String = "FullyQualifiedDomainName"
        Public Const IntegrationServicesVersion As String = "IntegrationServicesVersion"
        Public Const NetworkAddressIPv4 As String = "NetworkAddressIPv4"
        Public Const NetworkAddressIPv6 As String = "NetworkAddressIPv6"
        Public Const OSBuildNumber As String = "OSBuildNumber"
        Public Const OSEditionId As String = "OSEditionId"
        Public Const OSMajorVersion As String = "OSMajorVersion"
        Public Const OSMinorVersion As String = "OSMinorVersion"
        Public Const OSName As String = "OSName"
        Public Const OSPlatformId As String = "OSPlatformId"
        Public Const OSSignature As String = "OSSignature"
        Public Const OSVendor As String = "OSVendor"
        Public Const OSVersion As String = "OSVersion"
        Public Const ProcessorArchitecture As String = "ProcessorArchitecture"
        Public Const ProductType As String = "ProductType"
        Public Const RDPAddressIPv4 As String = "RDPAddressIPv4"
        Public Const RDPAddressIPv6 As String = "RDPAddressIPv6"
        Public Const ServicePackMajor As String = "ServicePackMajor"
        Public Const ServicePackMinor As String = "ServicePackMinor"
        Public Const SuiteMask As String = "SuiteMask"
    End Class

    ''' <summary>
    ''' Backed by Byte, so any new value must stay between 0 and 255. The values form two separate
    ''' ranges, 0 to 4 and 100 to 111.
    ''' </summary>
    Private Enum SummaryInformations As Byte
        Name = 0
        ElementName = 1
        CreationTime = 2
        Notes = 3
        NumberOfProcessors = 4
        EnabledState = 100
        ProcessorLoad = 101
        ProcessorLoadHistory = 102
        MemoryUsage = 103
        HeartBeat = 104
        UpTime = 105
        GuestOperatingSystem = 106
        Snapshots = 107
        AsynchronousTasks = 108
        HealthState = 109
        OperationalStatus = 110
        StatusDescriptions = 111
    End Enum

    ''' <summary>
    ''' Values run from 0 to 8 without gaps, in Integer.
    ''' </summary>
    Private Enum VMRequestedStateChange As Integer
        ShutdownVM = 0
        PowerOnVM = 1
        PowerOffVM = 2
        PauseVM = 3
        ResumeVM = 4
        ResetVM = 5
        RebootVM = 6
        SaveStateVM = 7
        DiscardSavedStateVM = 8
    End Enum

End Class

''' <summary>
''' Holds the fields of an error record as plain properties with no logic. The Boolean, Integer and
''' UInteger properties are nullable, so Nothing (not set) stays distinct from False or 0. The
''' constructor sets nothing, so every property starts as Nothing.
''' </summary>
Public Class MSHErrorInfo

    Public Sub New()

    End Sub
    Private _CloudProblem As String
    Public Property CloudProblem() As String
        Get
            Return _CloudProblem
        End Get
        Set(ByVal Value As String)
            _CloudProblem = Value
        End Set
    End Property

    Private _Code As String
    Public Property Code() As String
        Get
            Return _Code
        End Get
        Set(ByVal Value As String)
            _Code = Value
        End Set
    End Property

    Private _CSMMessageString As String
    Public Property CSMMessageString() As String
        Get
            Return _CSMMessageString
        End Get
        Set(ByVal Value As String)
            _CSMMessageString = Value
        End Set
    End Property

    ''' <summary>
    ''' Signed, unlike DisplayableErrorCode, which is a UInteger? and cannot hold negative values.
    ''' </summary>
    Private _DetailedCode As Integer?
    Public Property DetailedCode() As Integer?
        Get
            Return _DetailedCode
        End Get
        Set(ByVal Value As Integer?)
            _DetailedCode = Value
        End Set
    End Property

    Private _DetailedErrorCode As String
    Public Property DetailedErrorCode() As String
        Get
            Return _DetailedErrorCode
        End Get
        Set(ByVal Value As String)
            _DetailedErrorCode = Value
        End Set
    End Property

    Private _DetailedSource As String
    Public Property DetailedSource() As String
        Get
            Return _DetailedSource
        End Get
        Set(ByVal Value As String)
            _DetailedSource = Value
        End Set
    End Property

    Private _DisplayableErrorCode As UInteger?
    Public Property DisplayableErrorCode() As UInteger?
        Get
            Return _DisplayableErrorCode
        End Get
        Set(ByVal Value As UInteger?)
            _DisplayableErrorCode = Value
        End Set
    End Property

    Private _ErrorCodeString As String
    Public Property ErrorCodeString() As String
        Get
            Return _ErrorCodeString
        End Get
        Set(ByVal Value As String)
            _ErrorCodeString = Value
        End Set
    End Property

    Private _ErrorType As String
    Public Property ErrorType() As String
        Get
            Return _ErrorType
        End Get
        Set(ByVal Value As String)
            _ErrorType = Value
        End Set
    End Property

    Private _Exception As System.Exception
    Public Property Exception() As System.Exception
        Get
            Return _Exception
        End Get
        Set(ByVal Value As System.Exception)
            _Exception = Value
        End Set
    End Property

    Private _ExceptionDetails As String
    Public Property ExceptionDetails() As String
        Get
            Return _ExceptionDetails
        End Get
        Set(ByVal Value As String)
            _ExceptionDetails = Value
        End Set
    End Property

    Private _IsConditionallyTerminating As Boolean?
    Public Property IsConditionallyTerminating() As Boolean?
        Get
            Return _IsConditionallyTerminating
        End Get
        Set(ByVal Value As Boolean?)
            _IsConditionallyTerminating = Value
        End Set
    End Property

    Private _IsDeploymentBlocker As Boolean?
    Public Property IsDeploymentBlocker() As Boolean?
        Get
            Return _IsDeploymentBlocker
        End Get
        Set(ByVal Value As Boolean?)
            _IsDeploymentBlocker = Value
        End Set
    End Property

    Private _IsMomAlert As Boolean?
    Public Property IsMomAlert() As Boolean?
        Get
            Return _IsMomAlert
        End Get
        Set(ByVal Value As Boolean?)
            _IsMomAlert = Value
        End Set
    End Property

    Private _IsSuccess As Boolean?
    Public Property IsSuccess() As Boolean?
        Get
            Return _IsSuccess
        End Get
        Set(ByVal Value As Boolean?)
            _IsSuccess = Value
        End Set
    End Property

    Private _IsTerminating As Boolean?
    Public Property IsTerminating() As Boolean?
        Get
            Return _IsTerminating
        End Get
        Set(ByVal Value As Boolean?)
            _IsTerminating = Value
        End Set
    End Property

    ''' <summary>
    ''' Not created by the constructor, so callers must assign a dictionary before adding
    ''' parameters.
    ''' </summary>
    Private _MessageParameters As Dictionary(Of String, String)
    Public Property MessageParameters() As Dictionary(Of String, String)
        Get
            Return _MessageParameters
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            _MessageParameters = Value
        End Set
    End Property

    Private _MomAlertSeverity As String
    Public Property MomAlertSeverity() As String
        Get
            Return _MomAlertSeverity
        End Get
        Set(ByVal Value As String)
            _MomAlertSeverity = Value
        End Set
    End Property

    Private _Problem As String
    Public Property Problem() As String
        Get
            Return _Problem
        End Get
        Set(ByVal Value As String)
            _Problem = Value
        End Set
    End Property

    Private _RecommendedAction As String
    Public Property RecommendedAction() As String
        Get
            Return _RecommendedAction
        End Get
        Set(ByVal Value As String)
            _RecommendedAction = Value
        End Set
    End Property

    Private _RecommendedActionCLI As String
    Public Property RecommendedActionCLI() As String
        Get
            Return _RecommendedActionCLI
        End Get
        Set(ByVal Value As String)
            _RecommendedActionCLI = Value
        End Set
    End Property

    Private _ShowDetailedError As Boolean?
    Public Property ShowDetailedError() As Boolean?
        Get
            Return _ShowDetailedError
        End Get
        Set(ByVal Value As Boolean?)
            _ShowDetailedError = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds guest OS profile settings as plain properties. Nullable flags, counts and the time zone
''' keep "not set" apart from False or 0. Accounts, the server connection, features and the sysprep
''' script are held as references to other MSH types.
''' </summary>
Public Class MSHGuestOSProfile

    Private _Admin As String
    Public Property Admin() As String
        Get
            Return _Admin
        End Get
        Set(ByVal Value As String)
            _Admin = Value
        End Set
    End Property

    ''' <summary>
    ''' Records only whether an admin password exists, as True, False or Nothing; the class has no
    ''' property holding the admin password text.
    ''' </summary>
    Private _AdminPasswordHasValue As Boolean?
    Public Property AdminPasswordHasValue() As Boolean?
        Get
            Return _AdminPasswordHasValue
        End Get
        Set(ByVal Value As Boolean?)
            _AdminPasswordHasValue = Value
        End Set
    End Property

    Private _AdminPasswordRunAsAccount As MSHRunAsAccount
    Public Property AdminPasswordRunAsAccount() As MSHRunAsAccount
        Get
            Return _AdminPasswordRunAsAccount
        End Get
        Set(ByVal Value As MSHRunAsAccount)
            _AdminPasswordRunAsAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' Nullable and unsigned, so Nothing stays distinct from a count of 0, and negative counts
    ''' cannot be stored.
    ''' </summary>
    Private _AutoLogonCount As UInteger?
    Public Property AutoLogonCount() As UInteger?
        Get
            Return _AutoLogonCount
        End Get
        Set(ByVal Value As UInteger?)
            _AutoLogonCount = Value
        End Set
    End Property

    Private _AutoLogonCredential As MSHRunAsAccount
    Public Property AutoLogonCredential() As MSHRunAsAccount
        Get
            Return _AutoLogonCredential
        End Get
        Set(ByVal Value As MSHRunAsAccount)
            _AutoLogonCredential = Value
        End Set
    End Property

    Private _ComputerName As String
    Public Property ComputerName() As String
        Get
            Return _ComputerName
        End Get
        Set(ByVal Value As String)
            _ComputerName = Value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Private _DNSDomainName As String
    Public Property DNSDomainName() As String
        Get
            Return _DNSDomainName
        End Get
        Set(ByVal Value As String)
            _DNSDomainName = Value
        End Set
    End Property

    Private _DomainAdmin As String
    Public Property DomainAdmin() As String
        Get
            Return _DomainAdmin
        End Get
        Set(ByVal Value As String)
            _DomainAdmin = Value
        End Set
    End Property

    Private _DomainAdminPasswordHasValue As Boolean?
    Public Property DomainAdminPasswordHasValue() As Boolean?
        Get
            Return _DomainAdminPasswordHasValue
        End Get
        Set(ByVal Value As Boolean?)
            _DomainAdminPasswordHasValue = Value
        End Set
    End Property

    Private _DomainJoinOrganizationalUnit As String
    Public Property DomainJoinOrganizationalUnit() As String
        Get
            Return _DomainJoinOrganizationalUnit
        End Get
        Set(ByVal Value As String)
            _DomainJoinOrganizationalUnit = Value
        End Set
    End Property

    Private _FullName As String
    Public Property FullName() As String
        Get
            Return _FullName
        End Get
        Set(ByVal Value As String)
            _FullName = Value
        End Set
    End Property

    ''' <summary>
    ''' An array, so its length is fixed once assigned. It stays Nothing until a caller sets it.
    ''' </summary>
    Private _GuiRunOnceCommands As String()
    Public Property GuiRunOnceCommands() As String()
        Get
            Return _GuiRunOnceCommands
        End Get
        Set(ByVal Value As String())
            _GuiRunOnceCommands = Value
        End Set
    End Property

    Private _ID As String
    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal Value As String)
            _ID = Value
        End Set
    End Property

    Private _JoinDomain As String
    Public Property JoinDomain() As String
        Get
            Return _JoinDomain
        End Get
        Set(ByVal Value As String)
            _JoinDomain = Value
        End Set
    End Property

    Private _JoinDomainRunAsAccount As MSHRunAsAccount
    Public Property JoinDomainRunAsAccount() As MSHRunAsAccount
        Get
            Return _JoinDomainRunAsAccount
        End Get
        Set(ByVal Value As MSHRunAsAccount)
            _JoinDomainRunAsAccount = Value
        End Set
    End Property

    Private _JoinWorkgroup As String
    Public Property JoinWorkgroup() As String
        Get
            Return _JoinWorkgroup
        End Get
        Set(ByVal Value As String)
            _JoinWorkgroup = Value
        End Set
    End Property

    Private _KeyFile As String
    Public Property KeyFile() As String
        Get
            Return _KeyFile
        End Get
        Set(ByVal Value As String)
            _KeyFile = Value
        End Set
    End Property

    Private _KeyString As String
    Public Property KeyString() As String
        Get
            Return _KeyString
        End Get
        Set(ByVal Value As String)
            _KeyString = Value
        End Set
    End Property

    Private _MergeAnswerFile As Boolean?
    Public Property MergeAnswerFile() As Boolean?
        Get
            Return _MergeAnswerFile
        End Get
        Set(ByVal Value As Boolean?)
            _MergeAnswerFile = Value
        End Set
    End Property

    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Private _OperatingSystem As MSHOperatingSystem
    Public Property OperatingSystem() As MSHOperatingSystem
        Get
            Return _OperatingSystem
        End Get
        Set(ByVal Value As MSHOperatingSystem)
            _OperatingSystem = Value
        End Set
    End Property

    Private _OrgName As String
    Public Property OrgName() As String
        Get
            Return _OrgName
        End Get
        Set(ByVal Value As String)
            _OrgName = Value
        End Set
    End Property

    Private _OSType As String
    Public Property OSType() As String
        Get
            Return _OSType
        End Get
        Set(ByVal Value As String)
            _OSType = Value
        End Set
    End Property

    Private _Owner As String
    Public Property Owner() As String
        Get
            Return _Owner
        End Get
        Set(ByVal Value As String)
            _Owner = Value
        End Set
    End Property

    Private _ProductKey As String
    Public Property ProductKey() As String
        Get
            Return _ProductKey
        End Get
        Set(ByVal Value As String)
            _ProductKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept beside ProductKey; nothing in this class keeps the flag in step with whether ProductKey
    ''' holds text.
    ''' </summary>
    Private _ProductKeyHasValue As Boolean?
    Public Property ProductKeyHasValue() As Boolean?
        Get
            Return _ProductKeyHasValue
        End Get
        Set(ByVal Value As Boolean?)
            _ProductKeyHasValue = Value
        End Set
    End Property

    Private _ServerConnection As MSHVMMServer
    Public Property ServerConnection() As MSHVMMServer
        Get
            Return _ServerConnection
        End Get
        Set(ByVal Value As MSHVMMServer)
            _ServerConnection = Value
        End Set
    End Property

    Private _ServerFeatures As List(Of MSHServerFeature)
    Public Property ServerFeatures() As List(Of MSHServerFeature)
        Get
            Return _ServerFeatures
        End Get
        Set(ByVal Value As List(Of MSHServerFeature))
            _ServerFeatures = Value
        End Set
    End Property

    Private _SysprepScript As MSHScript
    Public Property SysprepScript() As MSHScript
        Get
            Return _SysprepScript
        End Get
        Set(ByVal Value As MSHScript)
            _SysprepScript = Value
        End Set
    End Property

    ''' <summary>
    ''' Nullable Integer, so Nothing (no time zone chosen) stays distinct from 0.
    ''' </summary>
    Private _TimeZone As Integer?
    Public Property TimeZone() As Integer?
        Get
            Return _TimeZone
        End Get
        Set(ByVal Value As Integer?)
            _TimeZone = Value
        End Set
    End Property

    Private _UnattendSettings As Dictionary(Of String, String)
    Public Property UnattendSettings() As Dictionary(Of String, String)
        Get
            Return _UnattendSettings
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            _UnattendSettings = Value
        End Set
    End Property

    Private _UserRole As String
    Public Property UserRole() As String
        Get
            Return _UserRole
        End Get
        Set(ByVal Value As String)
            _UserRole = Value
        End Set
    End Property

    Private _UserRoleID As String
    Public Property UserRoleID() As String
        Get
            Return _UserRoleID
        End Get
        Set(ByVal Value As String)
            _UserRoleID = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes empty strings, not Nothing, for Name and ID.
    ''' </summary>
    Public Sub New()
        Me.New(String.Empty, String.Empty)
    End Sub

    ''' <summary>
    ''' Every property other than Name, ID and ServerFeatures ends up Nothing. ServerFeatures is the
    ''' only collection created here, so features can be added at once, while UnattendSettings and
    ''' GuiRunOnceCommands must be assigned before use.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal id As String)
        Me.Name = name
        Me.ID = id
        Admin = Nothing
        AdminPasswordHasValue = Nothing
        AdminPasswordRunAsAccount = Nothing
        AutoLogonCount = Nothing
        AutoLogonCredential = Nothing
        ComputerName = Nothing
        Description = Nothing
        DNSDomainName = Nothing
        DomainAdmin = Nothing
        DomainAdminPasswordHasValue = Nothing
        DomainJoinOrganizationalUnit = Nothing
        FullName = Nothing
        GuiRunOnceCommands = Nothing
        JoinDomain = Nothing
        JoinDomainRunAsAccount = Nothing
        JoinWorkgroup = Nothing
        KeyFile = Nothing
        KeyString = Nothing
        MergeAnswerFile = Nothing
        OperatingSystem = Nothing
        OrgName = Nothing
        OSType = Nothing
        Owner = Nothing
        ProductKey = Nothing
        ProductKeyHasValue = Nothing
        ServerConnection = Nothing
        ServerFeatures = New List(Of MSHServerFeature)()
        SysprepScript = Nothing
        TimeZone = Nothing
        UnattendSettings = Nothing
        UserRole = Nothing
        UserRoleID = Nothing
    End Sub

End Class
