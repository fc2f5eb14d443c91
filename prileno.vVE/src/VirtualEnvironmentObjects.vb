' Defines plain data holders for tracking tasks and alarms. TaskEntry links a task identifier to a
' VM identifier, with an optional name, database index and VirtualEnvironment, plus the
' TaskSuccessEvent that goes with the task. TaskItem holds a task's progress, state and error
' text. TaskItemComplete extends TaskItem with descriptions and start, queued and end times, and
' can copy itself field by field. VEAlarm records a single alarm and can also be cloned, while the
' task classes override ToString to build a comma-separated label:value string.
Imports prileno.vCCAPI

#Region " Structures "


#Region " Task Items "
Public Class TaskEntry
    Public SuccessEvent As TaskSuccessEvent

    Public TaskIdentifier As String
    Public VMIdentifier As String
    Public VMName As String
    ''' <summary>
    ''' Only the six-argument constructor assigns VMDBIndex, so instances built any other way keep
    ''' -1 here.
    ''' </summary>
    Public VMDBIndex As Integer = -1
    ''' <summary>
    ''' No constructor sets TimeStamp, so it stays 0 unless a caller assigns it afterwards.
    ''' </summary>
    Public TimeStamp As Integer
    Public VirtualEnvironment As VirtualEnvironment

    ''' <summary>
    ''' Leaves every field at its default: strings Nothing, VMDBIndex -1, VirtualEnvironment
    ''' Nothing.
    ''' </summary>
    Sub New()

    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM

    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal Name As String, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM
        VMName = Name
    End Sub

    Sub New(ByVal IdentifierTask As String, ByVal IdentifierVM As String, ByVal Name As String, ByVal DBIndex As Integer, ByVal p_VirtualEnvironment As VirtualEnvironment, ByVal EventBySuccess As TaskSuccessEvent)
        Me.SuccessEvent = EventBySuccess
        TaskIdentifier = IdentifierTask
        VMIdentifier = IdentifierVM
        VMName = Name
        VMDBIndex = DBIndex
        Me.VirtualEnvironment = p_VirtualEnvironment
    End Sub


    ''' <summary>
    ''' Fields appear in a fixed order. When VirtualEnvironment is Nothing, only its label is
    ''' written, for example "...,VirtualEnvironment:,VMDBIndex:-1,TimeStamp:0".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append("VMName:")
        buffer.Append(VMName)
        buffer.Append(",TaskIdentifier:")
        buffer.Append(TaskIdentifier)
        buffer.Append(",VMIdentifier:")
        buffer.Append(VMIdentifier)
        buffer.Append(",SuccessEvent:")
        buffer.Append(Me.SuccessEvent.ToString)
        buffer.Append(",VirtualEnvironment:")
        ' This guard avoids calling ToString on a missing environment, which would fail with a
        ' null reference.
        If Me.VirtualEnvironment IsNot Nothing Then
            buffer.Append(Me.VirtualEnvironment.ToString)
        End If
        buffer.Append(",VMDBIndex:")
        buffer.Append(Me.VMDBIndex.ToString)
        buffer.Append(",TimeStamp:")
        buffer.Append(TimeStamp)

        Return buffer.ToString

    End Function
End Class

Public Class TaskItem
    Public Progress As Integer
    Public TaskIdentifier As String
    Public ErrorMessage As String
    Public EntityIdentifier As String
    Public EntityObjectToString As String
    Public State As vVE.TaskStatus

    Public Sub New()
        Me.Clear()
    End Sub

    ''' <summary>
    ''' Protected so that TaskItemComplete can call it. Strings are reset to String.Empty rather
    ''' than Nothing, so ToString and callers see empty text instead of a null.
    ''' </summary>
    Protected Sub Clear()
        Me.Progress = 0
        Me.ErrorMessage = String.Empty
        Me.TaskIdentifier = String.Empty
        Me.EntityObjectToString = String.Empty
        Me.EntityIdentifier = String.Empty
        Me.State = vVE.TaskStatus.Unknown
    End Sub

    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append("EntityIdentifier:")
        buffer.Append(Me.EntityIdentifier)
        buffer.Append(",State:")
        buffer.Append(Me.State.ToString)
        buffer.Append(",Progress:")
        buffer.Append(Me.Progress.ToString)
        buffer.Append(",EntityObjectToString:")
        buffer.Append(Me.EntityObjectToString)
        buffer.Append(",TaskIdentifier:")
        buffer.Append(Me.TaskIdentifier)
        buffer.Append(",ErrorMessage:")
        buffer.Append(Me.ErrorMessage)

        Return buffer.ToString
    End Function
End Class

Public Class TaskItemComplete
    Inherits vVE.TaskItem
    Implements ICloneable

    Public TaskDescription As String
    Public EntityName As String
    Public ReasonUsername As String
    Public StateDescription As String

    Public StartTime As Date
    Public EndTime As Date
    Public QueuedTime As Date

    ''' <summary>
    ''' By the time this runs, the base constructor has already called Clear. Clear only touches
    ''' base fields, so the added strings stay Nothing and the dates stay Date.MinValue until
    ''' assigned.
    ''' </summary>
    Public Sub New()
        Me.Clear()
    End Sub

#Region "ICloneable Members"
    ''' <summary>
    ''' Copies each base and derived field into a fresh instance. Strings and Dates are immutable,
    ''' so the copy shares no state with the original that could change underneath it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New TaskItemComplete
        With ret
            .EndTime = Me.EndTime
            .EntityIdentifier = Me.EntityIdentifier
            .EntityName = Me.EntityName
            .EntityObjectToString = Me.EntityObjectToString
            .ErrorMessage = Me.ErrorMessage
            .Progress = Me.Progress
            .QueuedTime = Me.QueuedTime
            .ReasonUsername = Me.ReasonUsername
            .StartTime = Me.StartTime
            .State = Me.State
            .StateDescription = Me.StateDescription
            .TaskIdentifier = Me.TaskIdentifier
            .TaskDescription = Me.TaskDescription
        End With

        Return ret
    End Function
    ''' <summary>
    ''' Wraps Clone and returns the result already typed, so callers avoid casting from Object.
    ''' </summary>
    Public Function Copy() As TaskItemComplete
        Return CType(Me.Clone, vVE.TaskItemComplete)
    End Function

#End Region

    ''' <summary>
    ''' Starts with the base class text and then appends the fields added by this class.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim buffer As New System.Text.StringBuilder

        buffer.Append(MyBase.ToString)
        buffer.Append("EntityName:")
        buffer.Append(Me.EntityName)
        buffer.Append(",StateDescription:")
        buffer.Append(Me.StateDescription)
        buffer.Append(",TaskDescription:")
        buffer.Append(Me.TaskDescription)
        buffer.Append(",StartTime:")
        buffer.Append(Me.StartTime.ToString)
        buffer.Append(",QueuedTime:")
        buffer.Append(Me.QueuedTime.ToString)
        buffer.Append(",EndTime:")
        buffer.Append(Me.EndTime.ToString)
        buffer.Append("ReasonUsername:")
        buffer.Append(Me.ReasonUsername)

        Return buffer.ToString
    End Function
End Class
#End Region

#Region " LastEvents / LastAlarms / PropertiesToCommit "
''' <summary>
''' Holds one alarm: its name, description, user, target and time.
''' </summary>
Public Class VEAlarm
    Implements System.ICloneable

    Public AlarmName As String
    Public AlarmDescription As String
    Public Username As String
    Public Target As String
    Public AlarmTime As Date
#Region "ICloneable"
    ''' <summary>
    ''' Builds a new VEAlarm with the same five fields. Because they are strings and a Date,
    ''' changing the clone's fields does not affect the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ret As New VEAlarm
        With ret
            .AlarmName = Me.AlarmName
            .AlarmDescription = Me.AlarmDescription
            .AlarmTime = Me.AlarmTime
            .Target = Me.Target
            .Username = Me.Username
        End With
        Return ret
    End Function
#End Region

End Class

#End Region

#End Region
