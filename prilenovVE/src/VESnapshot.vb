''' <summary>
''' A node in a tree of snapshots, where each snapshot holds its children in ChildSnapShots and may
''' refer to a VirtualMachine. Clone builds a deep copy by calling Copy on every child in turn,
''' which recurses down the whole subtree, and by copying the VM through VM.Copy. Clear empties the
''' child list and drops the VM but leaves CreationTime alone. The constructor can call Clear
''' because the field initializer has already created the list. Dispose runs Clear only once, and it
''' detaches the children without disposing them.
''' </summary>
Public Class VESnapshot
  Implements IDisposable
  Implements ICloneable

  Public Identifier As String
  Public Name As String
  Public Description As String
  Public CreationTime As DateTime
  Public ChildSnapShots As New List(Of VESnapshot)
  Public VM As VirtualMachine
  Private isDisposed As Boolean = False
#Region "Constructors"
  Public Sub New()
    Me.Clear()
  End Sub

#End Region
#Region "Methods"
  Public Sub Clear()
    Me.Name = String.Empty
    Me.Description = String.Empty
    Me.Identifier = String.Empty
    Me.ChildSnapShots.Clear()
    Me.VM = Nothing
  End Sub
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim vSS As New VESnapshot

    vSS.Name = Me.Name
    vSS.Description = Me.Description
    vSS.Identifier = Me.Identifier
    vSS.CreationTime = Me.CreationTime

    For Each sp As VESnapshot In Me.ChildSnapShots
      vSS.ChildSnapShots.Add(sp.Copy)
    Next

    If Me.VM IsNot Nothing Then
      vSS.VM = Me.VM.Copy()
    End If

    Return vSS
  End Function
  Public Function Copy() As VESnapshot
    Return CType(Me.Clone, VESnapshot)
  End Function
#End Region
#Region "IDisposable Support"
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.isDisposed Then
      If disposing Then
        Me.Clear()
      End If
    End If
    Me.isDisposed = True
  End Sub

  ' Thêm mã này để triển khai mẫu IDisposable chính xác.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Chớ thay đổi mã này. Đặt mã dọn dẹp trong Dispose(ByVal disposing As Boolean) ở trên.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
