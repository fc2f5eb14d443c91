''' <summary>
''' Exception type that adds nothing to VEException; each of its four constructors passes its
''' arguments straight to the matching base constructor.
''' </summary>
<Serializable()> _
Public Class MSHPowerShellInvocationException
    Inherits VEException

    Public Sub New()
    End Sub 'New

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub 'New

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub 'New

    ''' <summary>
    ''' Serialization constructor used to rebuild a serialized instance.
    ''' </summary>
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub 'New
End Class
