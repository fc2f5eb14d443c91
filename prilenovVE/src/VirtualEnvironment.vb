Public Class VirtualEnvironment

  Implements IDisposable
  Implements ICloneable

  Public DisplayName As String
  Public DisplayName4Clone As String
  Public ServerAddress As String
  Public Username As String
  Public Password As String
  Public Index As Integer
  Public Port As Integer
  Public DBIndex As Integer
  Public DBIndex4Clone As Integer
  Public AccountType As VEAccountUseCase
  Public ImportStructure As Boolean


#Region "Constructors"

  ''' <summary>
  ''' Create a new instance of VirtualEnvironment class
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    ' Clear sets every member, so a new instance never holds Nothing strings.
    Me.Clear()
  End Sub

#End Region
#Region "Methods"
  ''' <summary>
  ''' Clear all content of the VirtualEnvironment class
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Clear()
    Me.Index = 0
    Me.DBIndex = 0
    Me.DBIndex4Clone = 0
    Me.Port = 0
    Me.DisplayName = String.Empty
    Me.DisplayName4Clone = String.Empty
    Me.ServerAddress = String.Empty
    Me.Username = String.Empty
    Me.Password = String.Empty
    Me.ImportStructure = False
    ' New and cleared instances default to a temporary session user account.
    Me.AccountType = VEAccountUseCase.TemporarySessionUser
  End Sub
  ''' <summary>
  ''' Make a clone instance of VirtualEnvironment class
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' Copies every member, Password included.
    Dim VE As New VirtualEnvironment
    With VE
      .DBIndex = Me.DBIndex
      .DBIndex4Clone = Me.DBIndex4Clone
      .Index = Me.Index
      .Port = Me.Port
      .Password = Me.Password
      .ServerAddress = Me.ServerAddress
      .DisplayName = Me.DisplayName
      .DisplayName4Clone = Me.DisplayName4Clone
      .Username = Me.Username
      .ImportStructure = Me.ImportStructure
      .AccountType = Me.AccountType
    End With
    Return VE
  End Function
  ''' <summary>
  ''' Make a copy of the VirtualEnvironment class
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Copy() As VirtualEnvironment
    Return CType(Me.Clone, VirtualEnvironment)
  End Function
  ''' <summary>
  ''' Returns DisplayName, which is empty until one is set.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.DisplayName
  End Function

#End Region
#Region "IDisposable Support"
  Private disposedValue As Boolean = False        ' So sánh các cuộc gọi dư thừa

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Clear, which blanks Password and Username, runs at most once, on the first Dispose(True).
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
