''' <summary>
''' Holds one setting change: the raw old and new values plus optional display text for the log,
''' which falls back to the raw values when unset.
''' </summary>
Public Class ChangedSetting
    Implements System.ICloneable
    Private m_strDisplayOld As String
    Private m_strDisplayNew As String
    Public WriteLog As Boolean
    Public SettingName As String
    Public OldValue As String
    Public NewValue As String
    Public SettingID As VESettings
    Public Property NewLogValue() As String
        Get
            ' The fallback is cached on first read. If NewValue is "5" when this getter first
            ' runs, it keeps returning "5" even after NewValue becomes "6", unless the property is
            ' set again.
            If String.IsNullOrEmpty(m_strDisplayNew) = True Then m_strDisplayNew = NewValue
            Return m_strDisplayNew
        End Get
        Set(ByVal value As String)
            m_strDisplayNew = value
        End Set
    End Property
    Public Property OldLogValue() As String
        Get
            If String.IsNullOrEmpty(m_strDisplayOld) = True Then m_strDisplayOld = OldValue
            Return m_strDisplayOld
        End Get
        Set(ByVal value As String)
            m_strDisplayOld = value
        End Set
    End Property
    Friend Sub New()
        SetProperties(VESettings.None, String.Empty, String.Empty, String.Empty, False)
    End Sub
    Friend Sub New(ByVal ID As VESettings, ByVal Name As String, ByVal Old As String, ByVal CurrentValue As String, ByVal LogIt As Boolean)
        SetProperties(ID, Name, Old, CurrentValue, LogIt)
    End Sub
    ''' <summary>
    ''' Both values go through the getters, so cloning also fills the source object's cached display
    ''' text when it was still empty.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim obj As New ChangedSetting(Me.SettingID, Me.SettingName, Me.OldValue, Me.NewValue, Me.WriteLog)
        obj.OldLogValue = Me.OldLogValue
        obj.NewLogValue = Me.NewLogValue
        Return obj
    End Function
    Friend Sub SetProperties(ByVal ID As VESettings, ByVal Name As String, ByVal Old As String, ByVal CurrentValue As String, ByVal LogIt As Boolean)
        SettingID = ID
        SettingName = Name
        WriteLog = LogIt
        OldValue = Old
        NewValue = CurrentValue
    End Sub
End Class
''' <summary>
''' Serializes as four µ-separated fields: cluster flag, SCSI flag, format, then capacity. ToString
''' and FromString must keep this same order.
''' </summary>
Public Class CreateDiskOptions
    Private Const PROPERTIES_SEPARATOR As Char = "µ"c
    Public ClusterFaultTolerance As Boolean
    Public IsSCSIDisk As Boolean
    Public VirtualDiskCapacityInKB As Long
    Public HardDiskFormat As Integer
    Private m_Type As VirtualEnvironmentType
    Public Sub New(ByVal VEType As VirtualEnvironmentType)
        Clear(VEType)
    End Sub
    Public Sub New(ByVal SerializedClass As String, ByVal VEType As VirtualEnvironmentType)
        FromString(SerializedClass, VEType)
    End Sub
    Public Sub FromString(ByVal SerializedClass As String, ByVal VEType As VirtualEnvironmentType)
        Dim lst As String()
        ' Resetting first means that null, empty or malformed input leaves the object at its
        ' defaults for VEType rather than keeping earlier values.
        Clear(VEType)
        If String.IsNullOrEmpty(SerializedClass) = True Then Exit Sub
        lst = SerializedClass.Split(PROPERTIES_SEPARATOR)
        ' Any other field count is ignored silently. A µ inside a field would change the count, so
        ' that input is dropped too.
        If lst.Length <> 4 Then Exit Sub
        ClusterFaultTolerance = prileno.WinCommonLib.Helper.DataHelper.StringToBoolean(lst(0))
        IsSCSIDisk = prileno.WinCommonLib.Helper.DataHelper.StringToBoolean(lst(1))
        ' A non-numeric field makes Convert throw here, after the two flags have already been
        ' assigned.
        HardDiskFormat = Convert.ToInt32(lst(2))
        VirtualDiskCapacityInKB = Convert.ToInt64(lst(3))
    End Sub
    Public Sub Clear(ByVal VEType As VirtualEnvironmentType)
        m_Type = VEType
        ClusterFaultTolerance = False
        IsSCSIDisk = False
        ' VMware disks default to 8192 KB, and every other type defaults to 0. Copy and the
        ' constructors depend on this branch.
        If VEType = VirtualEnvironmentType.VMware Then
            VirtualDiskCapacityInKB = 8192
        Else
            VirtualDiskCapacityInKB = 0
        End If
        HardDiskFormat = 1
    End Sub
    Public Function Copy() As CreateDiskOptions
        ' The constructor runs Clear for the same type, and all four public fields are then
        ' overwritten. The copy therefore matches except for state held outside these fields.
        Dim res As New CreateDiskOptions(m_Type)
        With res
            .ClusterFaultTolerance = Me.ClusterFaultTolerance
            .IsSCSIDisk = Me.IsSCSIDisk
            .VirtualDiskCapacityInKB = Me.VirtualDiskCapacityInKB
            .HardDiskFormat = Me.HardDiskFormat
        End With
        Return res
    End Function
    Public Overrides Function ToString() As String
        Dim FullExpression As New Text.StringBuilder
        With FullExpression
            .Append(prileno.WinCommonLib.Helper.DataHelper.BooleanToString(ClusterFaultTolerance) & PROPERTIES_SEPARATOR)
            .Append(prileno.WinCommonLib.Helper.DataHelper.BooleanToString(IsSCSIDisk) & PROPERTIES_SEPARATOR)
            .Append(HardDiskFormat.ToString & PROPERTIES_SEPARATOR)
            .Append(VirtualDiskCapacityInKB.ToString)
        End With
        Return FullExpression.ToString
    End Function
End Class
''' <summary>
''' Result holder for a console request. It starts as Unknown with empty strings, and VMObject stays
''' Nothing until a caller assigns it.
''' </summary>
Public Class GetConsoleResult
    Public Result As FunctionResults
    Public ErrorDescription As String
    Public MissingFile As String
    Public VMObject As VirtualMachine
    Public Sub New()
        Result = FunctionResults.Unknown
        ErrorDescription = String.Empty
        MissingFile = String.Empty
    End Sub
End Class
''' <summary>
''' Result holder for a clone or create task. It starts as UnKnown with empty strings and no
''' machines, so callers should check Result before using either machine reference.
''' </summary>
Public Class CopyResult
    Public TaskIdentifier As String
    Public ErrorDescription As String
    Public Result As CloneCreateResults
    Public TargetMachine As VirtualMachine
    Public SourceMachine As VirtualMachine
    Public Sub New()
        Result = CloneCreateResults.UnKnown
        TargetMachine = Nothing
        ErrorDescription = String.Empty
        TaskIdentifier = String.Empty
        SourceMachine = Nothing
    End Sub
End Class
