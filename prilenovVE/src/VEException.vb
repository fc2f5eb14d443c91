''' <summary>
''' Error type for this library, whose constructors hand the message, the inner exception or the
''' serialization data unchanged to System.Exception, and whose Serializable attribute and protected
''' serialization constructor let instances be serialized.
''' </summary>
<System.Serializable()> _
Public Class VEException
  Inherits System.Exception
  Protected Sub New()
  End Sub

  Public Sub New(message As String)
    MyBase.New(message)
  End Sub

  Public Sub New(message As String, innerException As Exception)
    MyBase.New(message, innerException)
  End Sub

  Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
  End Sub
End Class
