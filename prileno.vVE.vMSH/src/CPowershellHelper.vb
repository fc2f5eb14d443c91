#Region "Imports statements"
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Security.Cryptography.X509Certificates
Imports System.IO
Imports System.Reflection
Imports prileno.vVE.Dialogs
#End Region

''' <summary>
''' Opens WinRM PowerShell sessions on one host and runs commands through them. Pools and runspaces
''' are shared by every helper that uses the same server, user and password.
''' </summary>
Public Class CPowershellHelper
    Implements IDisposable

#Region "Constants"

    Public Const USERUNSPACEPOOLS As Boolean = True
Private Const DEBUG_VERBOSE_LOCAL As Boolean = False

#End Region

#Region "Private member variables"

''' <summary>
''' The key is server, user and password joined with no separator. An entry holds Nothing until a
''' pool is opened for it.
''' </summary>
Private Shared m_colRunspacePools As New Dictionary(Of String, RunspacePool)
    Private Shared m_colRunspaces As New Dictionary(Of String, Runspace)

Private Shared m_RSCount As Integer
''' <summary>
''' This is the upper bound passed to CreateRunspacePool. At most two invocations run at once on a
''' host identity; any further Invoke waits for a free runspace.
''' </summary>
Private Const MAXAVAILABLERUNSPACES As Integer = 2
Private Const MINOPENRUNSPACES As Integer = 2

    Private m_Servername As String
    Private m_Username As String
    Private m_Password As String
    Private m_VirtualEnvironment As VirtualEnvironment

#End Region

#Region "Public Properties"

    Public Shared ReadOnly Property PSRunspacePools As Dictionary(Of String, RunspacePool)
        Get
            Return m_colRunspacePools
        End Get

    End Property

    Public Shared ReadOnly Property PSRunspaces(Optional RSIndex As Integer = 0) As Dictionary(Of String, Runspace)
        Get
            Return m_colRunspaces
        End Get
    End Property

    Public Property VirtualEnvironment As VirtualEnvironment
        Get
            Return m_VirtualEnvironment
        End Get
        Private Set(ByVal value As VirtualEnvironment)
            m_VirtualEnvironment = value
        End Set
    End Property

    Public Property ConnectedAddress() As String
        Get
            Return m_Servername
        End Get
        Private Set(ByVal value As String)
            m_Servername = value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return m_Username
        End Get
        Private Set(ByVal value As String)
            m_Username = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Private Set(ByVal value As String)
            m_Password = value
        End Set
    End Property
Public Property PSRunspacePool() As RunspacePool
        Get
            ' This throws KeyNotFoundException if the key was never registered by AddRunspace.
            Return m_colRunspacePools((m_Servername + m_Username) + m_Password)
        End Get
        Private Set(ByVal value As RunspacePool)
            m_colRunspacePools((m_Servername + m_Username) + m_Password) = value
        End Set
    End Property

Public Property PSRunspace(Optional RSIndex As Integer = 0) As Runspace
Get
Return m_colRunspaces((m_Servername + m_Username) + m_Password)
End Get
Private Set(ByVal value As Runspace)
m_colRunspaces((m_Servername + m_Username) + m_Password) = value
End Set
End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal p_VirtualEnvironment As VirtualEnvironment)
        Init(p_VirtualEnvironment)
    End Sub
    Public Sub New(ByVal Servername As String, ByVal Username As String, ByVal Password As String)
        AddRunspace(Servername, Username, Password)
    End Sub

Public Sub Init(ByVal p_VirtualEnvironment As VirtualEnvironment)

        ' This registers the key before storing the environment. The pool properties depend on
        ' that key, so it must exist before any command runs.
        AddRunspace(p_VirtualEnvironment.ServerAddress, p_VirtualEnvironment.Username, p_VirtualEnvironment.Password)

        m_VirtualEnvironment = p_VirtualEnvironment

End Sub

    Private Sub AddRunspace(Servername As String, Username As String, Password As String)

        m_Servername = Servername
    m_Username = Username
        m_Password = Password

        ' Adding Nothing as a placeholder lets the property getters return Nothing instead of
        ' throwing. OpenRunspacePool then sees Nothing and creates the pool.
        If Not m_colRunspacePools.ContainsKey((m_Servername + m_Username) + m_Password) Then m_colRunspacePools.Add((m_Servername + m_Username) + m_Password, Nothing)
        If Not m_colRunspaces.ContainsKey((m_Servername + m_Username) + m_Password) Then m_colRunspaces.Add((m_Servername + m_Username) + m_Password, Nothing)

    End Sub

#End Region

#Region "Preparing Environment"

    Public Function PrepareForSCVMM() As Boolean

        Try

            ' This is a SCVMM specific function
            ' It should never be called outside the SCVMM module

            Dim ExecutionPolicyResults As Collection(Of PSObject)
            ExecutionPolicyResults = ExecuteCommand("Get-ExecutionPolicy")
            ' The policy is only changed when it is not already Unrestricted, and only for the
            ' current process scope.
            If ExecutionPolicyResults.Count > 0 AndAlso Not ExecutionPolicyResults(0).ToString = "Unrestricted" Then
                ExecutionPolicyResults = ExecuteCommand("Set-ExecutionPolicy unrestricted -force -scope Process")
            End If

            ' Single quotes are doubled, so a server name such as o'host stays one PowerShell
            ' literal: 'o''host'. Nothing becomes ''.
            Dim CheckerResults As Collection(Of PSObject) = ExecuteCommand("Get-SCVMMServer '" & If(m_Servername, String.Empty).Replace("'", "''") & "' -ErrorAction Stop")

            ' Any results counts as a success
            If CheckerResults Is Nothing OrElse CheckerResults.Count = 0 Then
                ' No error is raised, but something went wrong
                ' Close the runspace
                ' Abort the job
                Dim Identifier As String = (m_Servername + m_Username) + m_Password
                Dim RSPool As RunspacePool
                ' Setting Nothing keeps the key, so the next command opens a new pool for this
                ' identity.
                If PSRunspacePools.TryGetValue(Identifier, RSPool) Then
                    RSPool.Close()
                    PSRunspacePools(Identifier) = Nothing
                End If

                Return False

            End If

            Return True

        Catch ex As System.Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' This returns False when there is no pool, when the pool is not Opened, or when the test call
    ''' throws.
    ''' </summary>
    Public Function IsPowerShellAvailable() As Boolean

        ' Make sure there is a RunspacePool available (it also makes check on first run)
        If PSRunspacePool Is Nothing OrElse Not PSRunspacePool.RunspacePoolStateInfo.State = RunspacePoolState.Opened Then

            Return False

        Else

            ' Check if we can make use of the RunspacePool
            Try

                Using ps = PowerShell.Create
                    ps.RunspacePool = PSRunspacePool
                    ' This is a cheap round trip that proves a runspace in the pool can run a
                    ' script.
                    ps.Commands.AddScript("Get-Date")
                    ps.Invoke()
                End Using
                Return True

            Catch ex As Exception

                ' We're most likely encountering an exception that the runspace pool is broken
                ' Or that we're out of available runspaces
                ' In the latter scenario, this shouldn't be happening due to the async nature of, but it can
                End Try

        End If

        Return False

    End Function

    Public Sub OpenRunspacePool()

        ' Create the runspace pool with a wsmconnection
        If Not PSRunspacePool Is Nothing Then

            ' We already have a runspace pool
            ' If the runspace pool is in the process of opening, wait <!> WILL NOT WORK IF ASYNCHRONOUS
            If PSRunspacePool.RunspacePoolStateInfo.State = RunspacePoolState.Opening Then
                ' This is a fixed wait with no state recheck. IsPowerShellAvailable then decides
                ' whether the pool is kept.
                System.Threading.Thread.Sleep(5000)
            End If

            If Not IsPowerShellAvailable() Then

                ' The runspace pool can't be used, close it
                Try
                    PSRunspacePool.Close()
                    ' Setting Nothing keeps the dictionary key, so the pool is rebuilt below
                    ' instead of the getter throwing.
                    PSRunspacePool = Nothing
                Catch ex As Exception
                    ' Ignore any exception
                    PSRunspacePool = Nothing
                End Try

            Else

                Exit Sub

            End If
        End If

        ' The password is copied into a SecureString one char at a time. If m_Password is Nothing,
        ' this line throws.
        Dim pwd = New System.Security.SecureString
        For Each c As Char In m_Password.ToCharArray()
            pwd.AppendChar(c)
        Next
        Dim credentials = New System.Management.Automation.PSCredential(m_Username, pwd)


        Dim WSMCI As New System.Management.Automation.Runspaces.WSManConnectionInfo(New Uri(String.Format("http://{0}:5985/wsman", m_Servername)),
                "http://schemas.microsoft.com/powershell/Microsoft.PowerShell", credentials)

        WSMCI.AuthenticationMechanism = System.Management.Automation.Runspaces.AuthenticationMechanism.Kerberos
        WSMCI.ProxyAuthentication = System.Management.Automation.Runspaces.AuthenticationMechanism.Negotiate

        ' The pool is created with a minimum of 1 and a maximum of MAXAVAILABLERUNSPACES
        ' runspaces. Open blocks until the connection is made or fails.
        PSRunspacePool = RunspaceFactory.CreateRunspacePool(1, MAXAVAILABLERUNSPACES, WSMCI)
        PSRunspacePool.Open()

    End Sub
Public Sub OpenRunspace()

If Not Me.PSRunspace(0) Is Nothing Then

' We already have a runspace pool
' If the runspace pool is in the process of opening, wait <!> WILL NOT WORK IF ASYNCHRONOUS
If Me.PSRunspace(0).RunspaceStateInfo.State = RunspaceState.Opening Then
System.Threading.Thread.Sleep(5000)
End If
If Not Me.PSRunspace(0).RunspaceStateInfo.State = RunspaceState.Opened Then

' The runspace pool can't be used, close it
Try
Me.PSRunspace(0).Close()
Me.PSRunspace(0) = Nothing
Catch ex As Exception
' Ignore any exception
Me.PSRunspace(0) = Nothing
End Try

Else

Exit Sub

End If
End If

' This uses the same URI, credentials and authentication settings as the pool.
Me.PSRunspace(0) = RunspaceFactory.CreateRunspace(GetWSManConnectionInfo)
Me.PSRunspace(0).Open()


End Sub

Public Sub CloseRunspace()

End Sub

#End Region

#Region "ExecuteCommands"

    Public Function ExecuteCommand(ByVal p_Command As String, Optional p_ExpandEnvironmentVariables As Boolean = False) As Collection(Of PSObject)

        If p_ExpandEnvironmentVariables Then
            ' Variables such as %TEMP% are expanded from the local process environment before the
            ' text is sent, not on the remote host.
            p_Command = Environment.ExpandEnvironmentVariables(p_Command)
        End If

        Return ExecuteCommands({p_Command})

    End Function

    Public Function ExecuteCommand(ByVal p_Command As String, p_PowerShellCredentials As List(Of KeyValuePair(Of String, PSCredential)), Optional p_ExpandEnvironmentVariables As Boolean = False) As Collection(Of PSObject)

        If p_ExpandEnvironmentVariables Then
            p_Command = Environment.ExpandEnvironmentVariables(p_Command)
        End If

        Return ExecuteCommands({p_Command}, p_PowerShellCredentials)

    End Function

    ''' <summary>
    ''' Execute commands passed as arguments and returns PSObjects
    ''' </summary>
    ''' <param name="p_Commands">Pass as many commands as you like, but keep them related</param>
    ''' <returns>output as PSObject</returns>
    Public Function ExecuteCommands(ByVal p_Commands As String(), ByVal p_PowerShellCredentials As List(Of KeyValuePair(Of String, PSCredential))) As Collection(Of PSObject)

        ' Make sure we're all set for execution
        OpenRunspacePool()

        ' Setup a new powershell instance
        Using ps = PowerShell.Create

            ' Every call borrows a runspace from the shared pool. Nothing survives between calls
            ' except what lives in that runspace.
            ps.RunspacePool = PSRunspacePool

            ' Add credentials into powershell session
            If Not p_PowerShellCredentials Is Nothing Then
                For Each Credential As KeyValuePair(Of String, PSCredential) In p_PowerShellCredentials
                    ' Each pair becomes a remote variable, so scripts can refer to a credential by
                    ' name, for example $Cred.
                    Dim psCmd As New Command("Set-Variable")
                    psCmd.Parameters.Add("Name", Credential.Key)
                    psCmd.Parameters.Add("Value", Credential.Value)
                    ps.Commands.AddCommand(psCmd)
                Next
            End If

            ' Add the command and prepare for execution
            ps.Commands.AddScript(String.Format(My.Resources.PSSC_ImportModule, "virtualmachinemanager"))
            ' The commands are joined into one pipeline. For example, {"Get-VM", "Select Name"}
            ' gives "Get-VM|Select Name".
            ps.Commands.AddScript(String.Join("|", p_Commands))
            Dim Results As Collection(Of PSObject) = ps.Invoke

            ' Non-terminating errors do not make Invoke throw. Any entry here discards the results
            ' and raises one exception instead.
            Dim Errs As PSDataCollection(Of ErrorRecord) = ps.Streams.Error
            If Not Errs Is Nothing AndAlso Errs.Count > 0 Then

                Dim AllErrors As String = String.Empty
                For Each Err As ErrorRecord In Errs
                    If String.IsNullOrEmpty(AllErrors) Then

                        AllErrors = String.Format("{0} : {1}",
                            Err.CategoryInfo.Activity,
                            Err.Exception.Message)
                    Else

                        ' Each further error is appended after a dashed separator line, giving
                        ' "Activity : message" blocks.
                        AllErrors &= String.Format("{0}-------------------{0}{1} : {2}",
                            Environment.NewLine,
                            Err.CategoryInfo.Activity,
                            Err.Exception.Message)

                    End If
                Next

                ' Throw exception with all errors in it
                Throw New MSHPowerShellInvocationException(AllErrors)

            End If

            ' Return the results
            Return Results

        End Using

    End Function

    ''' <summary>
    ''' Execute commands passed as arguments and returns PSObjects
    ''' </summary>
    ''' <param name="p_Commands">Pass as many commands as you like, but keep them related</param>
    ''' <returns>output as PSObject</returns>
    Public Function ExecuteCommands(ByVal p_Commands As String()) As Collection(Of PSObject)

        ' Make sure we're all set for execution
        OpenRunspacePool()

        ' Setup a new powershell instance
        Using ps = PowerShell.Create

            ps.RunspacePool = PSRunspacePool

            ' Add the command and prepare for execution
            ps.Commands.AddScript(String.Format(My.Resources.PSSC_ImportModule, "virtualmachinemanager"))
            ' As in the overload with credentials, the module import runs first and the commands
            ' form one piped script.
            ps.Commands.AddScript(String.Join("|", p_Commands))
            Dim Results As Collection(Of PSObject) = ps.Invoke

            Dim Errs As PSDataCollection(Of ErrorRecord) = ps.Streams.Error
            If Not Errs Is Nothing AndAlso Errs.Count > 0 Then

                Dim AllErrors As String = String.Empty
                For Each Err As ErrorRecord In Errs
                    If String.IsNullOrEmpty(AllErrors) Then

                        AllErrors = String.Format("{0} : {1}",
                            Err.CategoryInfo.Activity,
                            Err.Exception.Message)
                    Else

                        AllErrors &= String.Format("{0}-------------------{0}{1} : {2}",
                            Environment.NewLine,
                            Err.CategoryInfo.Activity,
                            Err.Exception.Message)

                    End If
                Next

                ' Throw exception with all errors in it
                Throw New MSHPowerShellInvocationException(AllErrors)

            End If

            ' Return the results
            Return Results

        End Using

    End Function

#End Region

#Region "ExecuteScript"

    Public Function ExecuteScript() As Collection(Of PSObject)

        ' Make sure we're all set for execution
        OpenRunspacePool()

        ' Setup a new powershell instance
        Dim Results As Collection(Of PSObject) = Nothing
        Dim Script As String = Nothing
        ' The resource name is fixed. If the resource is missing or empty, nothing is run and
        ' Nothing is returned, although the pool has already been opened.
        Dim strStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("prileno.GetNetworksOfHost.ps1")
        If strStream IsNot Nothing Then
            Dim strReader As StreamReader = Nothing

            Try
                ' True lets the reader pick the encoding from a byte order mark. Closing the
                ' reader also closes the stream.
                strReader = New StreamReader(strStream, True)
                Script = strReader.ReadToEnd()

            Finally
                If strReader IsNot Nothing Then
                    strReader.Close()
                End If
            End Try

        End If

        If Not String.IsNullOrEmpty(Script) Then
            Using ps = PowerShell.Create

                ps.RunspacePool = PSRunspacePool

                ' Add the command and prepare for execution
                Dim VersionStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("prileno.Version.xml")

                ps.Commands.AddScript(String.Format(My.Resources.PSSC_ImportModule, "virtualmachinemanager"))
                ' Joining a single element returns the script text unchanged.
                ps.Commands.AddScript(String.Join("|", {Script}))
                Results = ps.Invoke

                Dim Errs As PSDataCollection(Of ErrorRecord) = ps.Streams.Error
                If Not Errs Is Nothing AndAlso Errs.Count > 0 Then

                    Dim AllErrors As String = String.Empty
                    For Each Err As ErrorRecord In Errs
                        If String.IsNullOrEmpty(AllErrors) Then

                            AllErrors = String.Format("{0} : {1}",
                                Err.CategoryInfo.Activity,
                                Err.Exception.Message)
                        Else

                            AllErrors &= String.Format("{0}-------------------{0}{1} : {2}",
                                Environment.NewLine,
                                Err.CategoryInfo.Activity,
                                Err.Exception.Message)

                        End If
                    Next

                    ' Throw exception with all errors in it
                    Throw New MSHPowerShellInvocationException(AllErrors)

                End If

            End Using
        End If

        ' Return the results
        Return Results

    End Function

#End Region

#Region "Converting PSObjects to class specific objects"

    ''' <summary>
    ''' Converts the results from powershell into a string array to save some space
    ''' </summary>
    ''' <param name="p_Results">The collection with the results as PSObjects</param>
    ''' <param name="p_PropertyName">The psProperty to look for</param>
    ''' <returns>A string array if any results are available, Nothing otherwise</returns>
    Public Shared Function ConvertResultsToStringArray(ByVal p_Results As Collection(Of PSObject), Optional p_PropertyName As String = Nothing) As String()

        ' Null or empty input gives Nothing, not an empty array, so callers must check for
        ' Nothing.
        If p_Results Is Nothing OrElse p_Results.Count = 0 Then Return Nothing

        ' There is one slot per result. A result that yields no string leaves its slot as Nothing,
        ' so positions still match the input.
        Dim m_Strings(p_Results.Count - 1) As String

        Dim Counter As Integer
        For Each Result As PSObject In p_Results
            If String.IsNullOrEmpty(p_PropertyName) Then

                Try
                    ' This throws InvalidCastException when the base object is not a String, which
                    ' switches to the property search.
                    m_Strings(Counter) = DirectCast(Result.BaseObject, String)
                Catch ex As Exception
                    ' Getting the base property failed, look for the first string property
                    For Each Property_ As PSPropertyInfo In Result.Properties
                        If Property_.TypeNameOfValue = "System.String" Then
                            m_Strings(Counter) = DirectCast(Property_.Value, String)
                            Exit For
                        End If
                    Next
                End Try

            Else
                ' A missing property or a value that is not a String throws here.
                m_Strings(Counter) = DirectCast(Result.Properties(p_PropertyName).Value, String)
            End If
            Counter += 1
        Next

        Return m_Strings

    End Function

#End Region

#Region "Helper functions"

''' <summary>
''' This builds the same settings as OpenRunspacePool, for the single runspace path.
''' </summary>
Private Function GetWSManConnectionInfo() As WSManConnectionInfo

Dim pwd = New System.Security.SecureString
For Each c As Char In m_Password.ToCharArray()
pwd.AppendChar(c)
Next
Dim credentials = New System.Management.Automation.PSCredential(m_Username, pwd)

Dim WSMCI As New System.Management.Automation.Runspaces.WSManConnectionInfo(New Uri(String.Format("http://{0}:5985/wsman", m_Servername)),
"http://schemas.microsoft.com/powershell/Microsoft.PowerShell", credentials)

WSMCI.AuthenticationMechanism = System.Management.Automation.Runspaces.AuthenticationMechanism.Kerberos
WSMCI.ProxyAuthentication = System.Management.Automation.Runspaces.AuthenticationMechanism.Negotiate

Return WSMCI

End Function

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' To detect redundant calls

Protected Overridable Sub Dispose(disposing As Boolean)
Dim CloseConnections As Boolean = False
' CloseConnections is always False, so this block never runs. Disposing leaves the shared pool and
' runspace open for other helpers with the same key.
If Not Me.disposedValue AndAlso (CloseConnections And disposing) Then
If Not Me.PSRunspace(0) Is Nothing Then
Try
Me.PSRunspace(0).Close()
Catch ex As Exception
End Try
End If

If Not Me.PSRunspacePool Is Nothing Then
Try
Me.PSRunspacePool.Close()
Catch ex As Exception
End Try
End If

End If
Me.disposedValue = True
End Sub

Public Sub Dispose() Implements IDisposable.Dispose
Dispose(True)
GC.SuppressFinalize(Me)
End Sub

#End Region

End Class
