' Converts PowerShell result objects into typed MSH objects for scripts, server features, VMM
' servers, error information and job steps. Each function takes the PSObject's property collection
' once, looks properties up by name and hands each one to a type-specific helper that writes the
' converted value into the matching member. Script and server feature records are rejected with
' Nothing unless ObjectType matches case-insensitively and Name and ID are non-empty; a VMM server
' needs only a non-empty Name. Error information and job steps are always built, and job steps
' recurse through their Children to form a tree. All functions are Shared and keep no state
' between calls.
Imports System.Collections.Generic
Imports System.Management.Automation

Partial Public Class MSHEnvironment
    Inherits VEConnector

    ' Reference - http://msdn.microsoft.com/en-us/library/bb228630.aspx

#Region " Script Support "

    ''' <summary>
    ''' Set MSHScript PS Object Properties
    ''' </summary>
    ''' <param name="scriptPSObject">MSHScript PS Object</param>
    ''' <returns>Instance of <see cref="MSHScript">MSHScript</see></returns>
    Private Shared Function SetScriptProperties(ByVal scriptPSObject As PSObject) As MSHScript

        ' Every lookup below is by property name against this one collection.
        Dim props As PSMemberInfoCollection(Of PSPropertyInfo) = scriptPSObject.Properties

        ' These locals start as Nothing, so a property that the helper does not fill counts as
        ' missing in the validity test below.
        Dim objectType As String = Nothing
        Dim name As String = Nothing
        Dim id As String = Nothing

        ' ObjectType, Name and ID are read before any MSHScript exists because the constructor
        ' needs name and id, and the record is rejected without them.
        SetStringFromPSPropertyInfo(props.Item("ObjectType"), objectType)
        SetStringFromPSPropertyInfo(props.Item("Name"), name)
        ' ID goes through the Guid-string helper, so id holds text; only the IsNullOrEmpty test
        ' decides whether it counts as present.
        SetGuidStringFromPSPropertyInfo(props.Item("ID"), id)

        ' ObjectType and ID must be set, else object being returned is invalid
        ' Also, Name must be set.
        If Not String.Equals(objectType, "Script", StringComparison.InvariantCultureIgnoreCase) OrElse _
           String.IsNullOrEmpty(id) OrElse _
           String.IsNullOrEmpty(name) _
           Then
            ' Returning Nothing lets callers skip records of another kind: an object whose
            ' ObjectType is "ServerFeature" fails the "Script" comparison here, while "SCRIPT"
            ' passes because case is ignored.
            Return Nothing
        End If

        ' Trace: ObjectType "SCRIPT", Name "setup" and a non-empty ID pass every test and reach
        ' this constructor.
        Dim mshScript As New MSHScript(name, id)

        ' Each optional property is converted by the helper matching its member's type; every call
        ' writes a different member, so their order does not matter.
        SetStringFromPSPropertyInfo(props.Item("Classification"), mshScript.Classification)
        SetStringFromPSPropertyInfo(props.Item("Cloud"), mshScript.Cloud)
        SetGuidStringFromPSPropertyInfo(props.Item("CloudId"), mshScript.CloudId)
        SetStringFromPSPropertyInfo(props.Item("Description"), mshScript.Description)
        SetStringFromPSPropertyInfo(props.Item("Directory"), mshScript.Directory)
        SetStringFromPSPropertyInfo(props.Item("FamilyName"), mshScript.FamilyName)
        SetStringFromPSPropertyInfo(props.Item("FileShare"), mshScript.FileShare)
        SetGuidStringFromPSPropertyInfo(props.Item("HostId"), mshScript.HostId)
        SetStringFromPSPropertyInfo(props.Item("HostName"), mshScript.HostName)
        SetStringFromPSPropertyInfo(props.Item("HostType"), mshScript.HostType)
        SetStringFromPSPropertyInfo(props.Item("HostVolume"), mshScript.HostVolume)
        SetGuidStringFromPSPropertyInfo(props.Item("HostVolumeId"), mshScript.HostVolumeId)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsConfigScript"), mshScript.IsConfigScript)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsINFAnswerFile"), mshScript.IsINFAnswerFile)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsOrphaned"), mshScript.IsOrphaned)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsPowershellScript"), mshScript.IsPowershellScript)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsSQLScript"), mshScript.IsSQLScript)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsXMLAnswerFile"), mshScript.IsXMLAnswerFile)
        SetStringFromPSPropertyInfo(props.Item("LibraryGroup"), mshScript.LibraryGroup)
        SetStringFromPSPropertyInfo(props.Item("LibraryServer"), mshScript.LibraryServer)
        SetGuidStringFromPSPropertyInfo(props.Item("LibraryShareId"), mshScript.LibraryShareId)
        SetStringFromPSPropertyInfo(props.Item("Namespace"), mshScript.Namespace)
        SetStringFromPSPropertyInfo(props.Item("Owner"), mshScript.Owner)
        SetStringFromPSPropertyInfo(props.Item("Release"), mshScript.Release)
        ' ReleaseTime and Size use the DateTime and Long helpers instead of the string helper.
        SetNullableDateTimeFromPSPropertyInfo(props.Item("ReleaseTime"), mshScript.ReleaseTime)
        SetStringFromPSPropertyInfo(props.Item("SharePath"), mshScript.SharePath)
        SetNullableLongFromPSPropertyInfo(props.Item("Size"), mshScript.Size)
        SetStringFromPSPropertyInfo(props.Item("State"), mshScript.State)
        SetStringFromPSPropertyInfo(props.Item("UserRole"), mshScript.UserRole)
        SetGuidStringFromPSPropertyInfo(props.Item("UserRoleID"), mshScript.UserRoleID)
        SetStringFromPSPropertyInfo(props.Item("VMHost"), mshScript.VMHost)

        ' Only a record that passed the identity checks gets here.
        Return mshScript
    End Function

#End Region

#Region " Server Feature Support "

    ''' <summary>
    ''' Set MSHServerFeature PS Object Properties
    ''' </summary>
    ''' <param name="serverFeaturePSObject">MSHServerFeature PS Object</param>
    ''' <returns>Instance of <see cref="MSHServerFeature">MSHServerFeature</see></returns>
    Private Shared Function SetServerFeatureProperties(ByVal serverFeaturePSObject As PSObject) As MSHServerFeature

        Dim props As PSMemberInfoCollection(Of PSPropertyInfo) = serverFeaturePSObject.Properties

        Dim objectType As String = Nothing
        Dim name As String = Nothing
        Dim id As String = Nothing

        ' Same identity pattern as scripts, but ObjectType must equal "ServerFeature".
        SetStringFromPSPropertyInfo(props.Item("ObjectType"), objectType)
        SetStringFromPSPropertyInfo(props.Item("Name"), name)
        SetGuidStringFromPSPropertyInfo(props.Item("ID"), id)

        ' ObjectType, ID and Name must be set, else object is invalid
        If Not String.Equals(objectType, "ServerFeature", StringComparison.InvariantCultureIgnoreCase) OrElse _
           String.IsNullOrEmpty(id) OrElse _
           String.IsNullOrEmpty(name) _
            Then
            ' A record whose ObjectType is "Script" is turned away here, just as a server feature
            ' is turned away by the script check.
            Return Nothing
        End If

        Dim serverFeature As New MSHServerFeature(name, id)

        ' Properties beyond the identity fields are optional.
        SetStringFromPSPropertyInfo(props.Item("CompatibleOS"), serverFeature.CompatibleOS)
        SetStringFromPSPropertyInfo(props.Item("Description"), serverFeature.Description)
        SetStringFromPSPropertyInfo(props.Item("DisplayName"), serverFeature.DisplayName)
        ' NumericId is the only non-string member filled for a server feature.
        SetNullableIntegerFromPSPropertyInfo(props.Item("NumericId"), serverFeature.NumericId)
        SetStringFromPSPropertyInfo(props.Item("ParentServerFeature"), serverFeature.ParentServerFeature)
        SetStringFromPSPropertyInfo(props.Item("Type"), serverFeature.Type)

        Return serverFeature
    End Function

#End Region

#Region " VMM Server Support "

    ''' <summary>
    ''' Builds an MSHVMMServer from a PSObject; there is no ObjectType or ID test, so any object
    ''' with a non-empty Name produces an instance.
    ''' </summary>
    Private Shared Function SetVMMServerProperties(ByVal vmmServerPSPbject As PSObject) As MSHVMMServer

        Dim props As PSMemberInfoCollection(Of PSPropertyInfo) = vmmServerPSPbject.Properties

        Dim name As String = Nothing

        ' Name is the only required property and is passed to the constructor.
        SetStringFromPSPropertyInfo(props.Item("Name"), name)
        If String.IsNullOrEmpty(name) Then
            ' An absent or empty Name yields Nothing, and no other property is read.
            Return Nothing
        End If

        Dim vmmServer As New MSHVMMServer(name)
        ' Remaining properties are optional and each writes a different member.
        SetStringFromPSPropertyInfo(props.Item("ActiveVMMNode"), vmmServer.ActiveVMMNode)
        SetNullableBooleanFromPSPropertyInfo(props.Item("AutomaticLogicalNetworkCreationEnabled"), vmmServer.AutomaticLogicalNetworkCreationEnabled)
        SetNullableBooleanFromPSPropertyInfo(props.Item("AutomaticVirtualNetworkCreationEnabled"), vmmServer.AutomaticVirtualNetworkCreationEnabled)
        SetStringFromPSPropertyInfo(props.Item("BackupLogicalNetworkMatchOption"), vmmServer.BackupLogicalNetworkMatchOption)
        SetNullableBooleanFromPSPropertyInfo(props.Item("CEIPOptIn"), vmmServer.CEIPOptIn)
        SetStringFromPSPropertyInfo(props.Item("Channel"), vmmServer.Channel)
        SetStringFromPSPropertyInfo(props.Item("CompanyName"), vmmServer.CompanyName)
        ' ConnectedUserGroups, FailoverVMMNodes and ManagedComputer are multi-valued and go
        ' through the string-array helper.
        SetStringArrayFromPSPropertyInfo(props.Item("ConnectedUserGroups"), vmmServer.ConnectedUserGroups)
        SetStringFromPSPropertyInfo(props.Item("ConnectedUserName"), vmmServer.ConnectedUserName)
        SetStringFromPSPropertyInfo(props.Item("DatabaseInstanceName"), vmmServer.DatabaseInstanceName)
        SetStringFromPSPropertyInfo(props.Item("DatabaseName"), vmmServer.DatabaseName)
        SetStringFromPSPropertyInfo(props.Item("DatabaseServerName"), vmmServer.DatabaseServerName)
        SetStringFromPSPropertyInfo(props.Item("DatabaseVersion"), vmmServer.DatabaseVersion)
        SetNullableIntegerFromPSPropertyInfo(props.Item("EvaluationDaysLeft"), vmmServer.EvaluationDaysLeft)
        SetStringArrayFromPSPropertyInfo(props.Item("FailoverVMMNodes"), vmmServer.FailoverVMMNodes)
        SetNullableBooleanFromPSPropertyInfo(props.Item("ForOnBehalfOf"), vmmServer.ForOnBehalfOf)
        ' FQDN and FullyQualifiedDomainName come from two separately named properties into two
        ' members; neither is derived from the other.
        SetStringFromPSPropertyInfo(props.Item("FQDN"), vmmServer.FQDN)
        SetStringFromPSPropertyInfo(props.Item("FullyQualifiedDomainName"), vmmServer.FullyQualifiedDomainName)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsConnected"), vmmServer.IsConnected)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsEvaluationVersion"), vmmServer.IsEvaluationVersion)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsHighlyAvailable"), vmmServer.IsHighlyAvailable)
        SetNullableBooleanFromPSPropertyInfo(props.Item("LibraryRefresherEnabled"), vmmServer.LibraryRefresherEnabled)
        ' LibraryRefresherFrequency, VMConnectDefaultPort and VMRCDefaultPort use the
        ' unsigned-integer helper, whereas Port uses the signed one.
        SetNullableUIntegerFromPSPropertyInfo(props.Item("LibraryRefresherFrequency"), vmmServer.LibraryRefresherFrequency)
        SetStringFromPSPropertyInfo(props.Item("LicenseType"), vmmServer.LicenseType)
        SetStringFromPSPropertyInfo(props.Item("LogicalNetworkMatchOption"), vmmServer.LogicalNetworkMatchOption)
        SetStringArrayFromPSPropertyInfo(props.Item("ManagedComputer"), vmmServer.ManagedComputer)
        SetStringFromPSPropertyInfo(props.Item("MinimumSupportedAgentVersion"), vmmServer.MinimumSupportedAgentVersion)
        SetStringFromPSPropertyInfo(props.Item("MinimumSupportedGuestAgentVersion"), vmmServer.MinimumSupportedGuestAgentVersion)
        SetStringFromPSPropertyInfo(props.Item("OpsMgrServer"), vmmServer.OpsMgrServer)
        SetNullableIntegerFromPSPropertyInfo(props.Item("Port"), vmmServer.Port)
        SetStringFromPSPropertyInfo(props.Item("ProductID"), vmmServer.ProductID)
        SetStringFromPSPropertyInfo(props.Item("ProductVersion"), vmmServer.ProductVersion)
        SetStringFromPSPropertyInfo(props.Item("Profile"), vmmServer.Profile)
        SetStringFromPSPropertyInfo(props.Item("QFEDatabaseVersion"), vmmServer.QFEDatabaseVersion)
        SetStringFromPSPropertyInfo(props.Item("ServerInterfaceVersion"), vmmServer.ServerInterfaceVersion)
        SetStringFromPSPropertyInfo(props.Item("UserName"), vmmServer.UserName)
        SetStringFromPSPropertyInfo(props.Item("UserRole"), vmmServer.UserRole)
        SetGuidStringFromPSPropertyInfo(props.Item("UserRoleId"), vmmServer.UserRoleId)
        SetNullableUIntegerFromPSPropertyInfo(props.Item("VMConnectDefaultPort"), vmmServer.VMConnectDefaultPort)
        SetStringFromPSPropertyInfo(props.Item("VMMServiceAccount"), vmmServer.VMMServiceAccount)
        SetStringFromPSPropertyInfo(props.Item("VMRCAccessAccount"), vmmServer.VMRCAccessAccount)
        SetNullableUIntegerFromPSPropertyInfo(props.Item("VMRCDefaultPort"), vmmServer.VMRCDefaultPort)

        ' Returned even when every optional property is absent.
        Return vmmServer
    End Function

#End Region

#Region " Error Information Support "

    ''' <summary>
    ''' Set MSHErrorInfo PS Object Properties
    ''' </summary>
    ''' <param name="errorInfoPSPbject">MSHErrorInfo PS Object</param>
    ''' <returns>Instance of <see cref="MSHErrorInfo">MSHErrorInfo</see></returns>
    Private Shared Function SetErrorInfoProperties(ByVal errorInfoPSPbject As PSObject) As MSHErrorInfo

        Dim props As PSMemberInfoCollection(Of PSPropertyInfo) = errorInfoPSPbject.Properties

        ' There is no validation, so an instance is returned even when every property is absent;
        ' callers cannot use Nothing to detect a missing error record.
        Dim errorInfo As New MSHErrorInfo

        SetStringFromPSPropertyInfo(props.Item("CloudProblem"), errorInfo.CloudProblem)
        SetStringFromPSPropertyInfo(props.Item("Code"), errorInfo.Code)
        SetStringFromPSPropertyInfo(props.Item("CSMMessageString"), errorInfo.CSMMessageString)
        ' DetailedCode is read as a nullable Integer, while DetailedErrorCode is a separate string
        ' property and DisplayableErrorCode an unsigned integer.
        SetNullableIntegerFromPSPropertyInfo(props.Item("DetailedCode"), errorInfo.DetailedCode)
        SetStringFromPSPropertyInfo(props.Item("DetailedErrorCode"), errorInfo.DetailedErrorCode)
        SetStringFromPSPropertyInfo(props.Item("DetailedSource"), errorInfo.DetailedSource)
        SetNullableUIntegerFromPSPropertyInfo(props.Item("DisplayableErrorCode"), errorInfo.DisplayableErrorCode)
        SetStringFromPSPropertyInfo(props.Item("ErrorCodeString"), errorInfo.ErrorCodeString)
        SetStringFromPSPropertyInfo(props.Item("ErrorType"), errorInfo.ErrorType)
        SetStringFromPSPropertyInfo(props.Item("ExceptionDetails"), errorInfo.ExceptionDetails)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsConditionallyTerminating"), errorInfo.IsConditionallyTerminating)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsDeploymentBlocker"), errorInfo.IsDeploymentBlocker)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsMomAlert"), errorInfo.IsMomAlert)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsSuccess"), errorInfo.IsSuccess)
        SetNullableBooleanFromPSPropertyInfo(props.Item("IsTerminating"), errorInfo.IsTerminating)
        ' MessageParameters is the one property converted through the Hashtable helper.
        SetHashtableFromPSPropertyInfo(props.Item("MessageParameters"), errorInfo.MessageParameters)
        SetStringFromPSPropertyInfo(props.Item("MomAlertSeverity"), errorInfo.MomAlertSeverity)
        SetStringFromPSPropertyInfo(props.Item("Problem"), errorInfo.Problem)
        SetStringFromPSPropertyInfo(props.Item("RecommendedAction"), errorInfo.RecommendedAction)
        SetStringFromPSPropertyInfo(props.Item("RecommendedActionCLI"), errorInfo.RecommendedActionCLI)
        SetNullableBooleanFromPSPropertyInfo(props.Item("ShowDetailedError"), errorInfo.ShowDetailedError)

        ' Always an instance, never Nothing.
        Return errorInfo

    End Function

#End Region

#Region " Job Step Support "

    ''' <summary>
    ''' Set MSHJobStep PS Object Properties
    ''' </summary>
    ''' <param name="jobStepPSPbject">MSHJobStep PS Object</param>
    ''' <returns>Instance of <see cref="MSHJobStep">MSHJobStep</see></returns>
    Private Shared Function SetJobStepProperties(ByVal jobStepPSPbject As PSObject) As MSHJobStep

        Dim props As PSMemberInfoCollection(Of PSPropertyInfo) = jobStepPSPbject.Properties

        ' The step is created unconditionally, so this function returns an instance for any
        ' PSObject.
        Dim jobStep As New MSHJobStep

        ' These are reused on each loop pass; child is reassigned for every element.
        Dim childrenPSObj As PSObject
        Dim childInnerPSObj As Object
        Dim child As MSHJobStep

        ' Children are only walked when the property exists and its Value is a PSObject; any other
        ' shape of the property leaves Children untouched.
        If props.Item("Children") IsNot Nothing AndAlso TypeOf DirectCast(props.Item("Children"), PSPropertyInfo).Value Is PSObject Then
            childrenPSObj = DirectCast(DirectCast(props.Item("Children"), PSPropertyInfo).Value, PSObject)
            ' Only an ArrayList base object is enumerated; a PSObject wrapping another collection
            ' type is skipped.
            If TypeOf childrenPSObj.BaseObject Is ArrayList Then
                ' Elements that are not PSObjects are passed over without error.
                For Each childInnerPSObj In DirectCast(childrenPSObj.BaseObject, ArrayList)
                    If TypeOf childInnerPSObj Is PSObject Then
                        ' Recursion depth follows the nesting of steps; a parent whose Children
                        ' list holds two leaf PSObjects makes two recursive calls and ends with
                        ' two entries.
                        child = SetJobStepProperties(DirectCast(childInnerPSObj, PSObject))
                        If child IsNot Nothing Then
                            ' The list is created on the first child only, so a step with no
                            ' usable children keeps whatever Children the constructor gave it.
                            If jobStep.Children Is Nothing Then
                                jobStep.Children = New List(Of MSHJobStep)
                            End If
                            ' Children are added in ArrayList order.
                            jobStep.Children.Add(child)
                        End If
                    End If
                Next
            End If
        End If

        ' The parent's own fields are filled after its children; each child is a separate
        ' instance, so this order does not affect the result.
        SetStringFromPSPropertyInfo(props.Item("Description"), jobStep.Description)
        SetNullableDateTimeFromPSPropertyInfo(props.Item("EndTime"), jobStep.EndTime)
        ' The Job property fills JobID through the Guid-string helper; the property and member
        ' names differ.
        SetGuidStringFromPSPropertyInfo(props.Item("Job"), jobStep.JobID)
        SetStringFromPSPropertyInfo(props.Item("Name"), jobStep.Name)
        SetStringFromPSPropertyInfo(props.Item("Progress"), jobStep.Progress)
        ' ProgressValue is read as a nullable Integer, while Progress is kept as a string.
        SetNullableIntegerFromPSPropertyInfo(props.Item("ProgressValue"), jobStep.ProgressValue)
        SetNullableDateTimeFromPSPropertyInfo(props.Item("StartTime"), jobStep.StartTime)
        SetStringFromPSPropertyInfo(props.Item("Status"), jobStep.Status)
        SetStringFromPSPropertyInfo(props.Item("StatusString"), jobStep.StatusString)

        ' Returned with or without children, and with any subset of fields filled.
        Return jobStep

    End Function

#End Region

End Class
