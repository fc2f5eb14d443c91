''' -----------------------------------------------------------------------------
''' Project	 : vMSHLogic
''' Class	 : DirectoryChildItemPropertyNames
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Property names for DirectoryChildItemProxy
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class DirectoryChildItemPropertyNames
    ''' <summary>
    ''' Each value spells its own identifier; the three Time names all end in Utc, and because the
    ''' class is Friend, only code in this assembly can reference these constants.
    ''' </summary>
    Public Const Attributes As String = "Attributes"
    Public Const CreationTimeUtc As String = "CreationTimeUtc"
    Public Const Filename As String = "Filename"
    Public Const LastAccessTimeUtc As String = "LastAccessTimeUtc"
    Public Const LastWriteTimeUtc As String = "LastWriteTimeUtc"
    Public Const Length As String = "Length"
    Public Const LibraryServer As String = "LibraryServer"
    Public Const ParentDirectory As String = "ParentDirectory"
    Public Const VMHost As String = "VMHost"

    Public Sub New()

    End Sub
End Class
