''' <summary>
''' Holds the settings of one virtual COM port. Both constructors end in the three-argument one,
''' which keeps the name, ID and port number and clears the rest to Nothing.
''' </summary>
Public Class MSHVirtualCOMPort
    Public Property Connection As String
    Public Property HostPort As Nullable(Of Byte)
    Public Property ID As String
    Public Property Name As String
    Public Property NamedPipe As String
    ''' <summary>
    ''' PortNumber is a plain Byte, so it always has a value between 0 and 255; the parameterless
    ''' constructor passes Byte.MinValue, which is 0.
    ''' </summary>
    Public Property PortNumber As Byte
    Public Property TextFile As String
    Public Property VMHostCOMPort As Nullable(Of Byte)
    Public Property WaitForModem As Nullable(Of Boolean)

    Public Sub New()
        MyClass.New(String.Empty, String.Empty, Byte.MinValue)
    End Sub

    Public Sub New(name As String, id As String, portNumber As Byte)
        MyClass.Name = name
        MyClass.ID = id
        MyClass.PortNumber = portNumber
        MyClass.Connection = Nothing
        ' HostPort and VMHostCOMPort are nullable bytes, so unlike PortNumber they can be left
        ' unset.
        MyClass.HostPort = Nothing
        MyClass.NamedPipe = Nothing
        MyClass.TextFile = Nothing
        MyClass.VMHostCOMPort = Nothing
        MyClass.WaitForModem = Nothing
    End Sub
End Class
