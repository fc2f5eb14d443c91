''' <summary>
''' Stores the basic properties of a VMM Library Files Host
''' </summary>
Public Class VEHost
  Implements ICloneable, IDisposable

  Public Name As String
  Public HostIdentifier As String
  Public HostType As VEStructureTypes
  Public CPUCount As Integer
  Public CPUMhz As Integer
  Public Memory As Long
  Public ExtendedProperties As Dictionary(Of String, String)
  ''' <summary>
  ''' Shows the CPU count and clock speed. For example, 4 CPUs at 2400 give "4x 2400". Returns an
  ''' empty string when CPUCount is zero or negative.
  ''' </summary>
  Public ReadOnly Property HostCPUsDisplayString As String
    Get
      If CPUCount > 0 Then
        Return CPUCount.ToString & "x " & CPUMhz.ToString
      End If
      Return String.Empty
    End Get
  End Property
#Region "Constructors"

  Public Sub New()
    Me.Clear()
  End Sub

#End Region
#Region "Methods"
  Public Sub Clear()
    Me.Name = String.Empty
    Me.Memory = 0
    Me.CPUCount = 0
    Me.CPUMhz = 0
    Me.HostIdentifier = String.Empty
    Me.HostType = VEStructureTypes.HostSystem
  End Sub
  ''' <summary>
  ''' Copies member by member into a fresh instance. Every copied member is a value type, a
  ''' string or a new dictionary, so the clone shares no mutable state with the source.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim VEH As New VEHost

    With VEH
      .Name = Me.Name
      .HostIdentifier = Me.HostIdentifier
      .CPUCount = Me.CPUCount
      .CPUMhz = Me.CPUMhz
      .Memory = Me.Memory
      .HostType = Me.HostType
      If Me.ExtendedProperties IsNot Nothing Then
        .ExtendedProperties = New Dictionary(Of String, String)(Me.ExtendedProperties, Me.ExtendedProperties.Comparer)
      End If
    End With
    Return VEH
  End Function
  Public Function Copy() As VEHost
    Return CType(Me.Clone, VEHost)
  End Function
#End Region
#Region "IDisposable Support"
  Private disposedValue As Boolean = False        ' So sánh các cuộc gọi dư thừa

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Clear runs at most once, on the first Dispose(True). Later calls only set the flag again.
    If Not Me.disposedValue Then
      If disposing Then
        Me.Clear()
      End If
    End If
    Me.disposedValue = True
  End Sub

  ' Thêm mã này để triển khai mẫu IDisposable chính xác.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Chớ thay đổi mã này. Đặt mã dọn dẹp trong Dispose(ByVal disposing As Boolean) ở trên.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
