''' <summary>
''' Holds the details of one script as plain properties with no behaviour. Both constructors end in
''' the two-argument one, which stores the given name and ID and sets the remaining properties to
''' Nothing. For strings, Nothing means no value rather than an empty text, and the nullable flags,
''' time and size can each stay unset.
''' </summary>
Public Class MSHScript
    Public Property Classification As String
    Public Property Cloud As String
    Public Property CloudId As String
    Public Property Description As String
    Public Property Directory As String
    Public Property FamilyName As String
    Public Property FileShare As String
    Public Property HostId As String
    Public Property HostName As String
    Public Property HostType As String
    Public Property HostVolume As String
    Public Property HostVolumeId As String
    Public Property ID As String
    Public Property IsConfigScript As Nullable(Of Boolean)
    Public Property IsINFAnswerFile As Nullable(Of Boolean)
    Public Property IsOrphaned As Nullable(Of Boolean)
    Public Property IsPowershellScript As Nullable(Of Boolean)
    Public Property IsSQLScript As Nullable(Of Boolean)
    Public Property IsXMLAnswerFile As Nullable(Of Boolean)
    Public Property LibraryGroup As String
    Public Property LibraryServer As String
    Public Property LibraryShareId As String
    Public Property Name As String
    ''' <summary>
    ''' Namespace is a keyword, so the brackets are needed to use it as a property name here and
    ''' wherever it is accessed.
    ''' </summary>
    Public Property [Namespace] As String
    Public Property Owner As String
    Public Property Release As String
    Public Property ReleaseTime As Nullable(Of DateTime)
    Public Property ServerConnection As String
    Public Property SharePath As String
    Public Property Size As Nullable(Of Long)
    Public Property State As String
    Public Property UserRole As String
    Public Property UserRoleID As String
    Public Property VMHost As String

    ''' <summary>
    ''' A default instance gets String.Empty for Name and ID rather than Nothing, so those two can
    ''' be compared without a null check.
    ''' </summary>
    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(name As String, id As String)
        MyClass.Name = name
        ' ServerConnection is not assigned below, but as a String auto-property it already starts
        ' as Nothing, like the others.
        MyClass.ID = id
        MyClass.Classification = Nothing
        MyClass.Cloud = Nothing
        MyClass.CloudId = Nothing
        MyClass.Description = Nothing
        MyClass.Directory = Nothing
        MyClass.FamilyName = Nothing
        MyClass.FileShare = Nothing
        MyClass.HostId = Nothing
        MyClass.HostName = Nothing
        MyClass.HostType = Nothing
        MyClass.HostVolume = Nothing
        MyClass.HostVolumeId = Nothing
        ' Each Is... flag is Nullable(Of Boolean) and starts as Nothing, giving three states:
        ' True, False, or not set.
        MyClass.IsConfigScript = Nothing
        MyClass.IsINFAnswerFile = Nothing
        MyClass.IsOrphaned = Nothing
        MyClass.IsPowershellScript = Nothing
        MyClass.IsSQLScript = Nothing
        MyClass.IsXMLAnswerFile = Nothing
        MyClass.LibraryGroup = Nothing
        MyClass.LibraryServer = Nothing
        MyClass.LibraryShareId = Nothing
        MyClass.[Namespace] = Nothing
        MyClass.Owner = Nothing
        MyClass.Release = Nothing
        ' ReleaseTime is cleared to Nothing rather than DateTime.MinValue, so "no release time" is
        ' checked with HasValue, not by comparing dates.
        MyClass.ReleaseTime = Nothing
        MyClass.SharePath = Nothing
        MyClass.Size = Nothing
        MyClass.State = Nothing
        MyClass.UserRole = Nothing
        MyClass.UserRoleID = Nothing
        MyClass.VMHost = Nothing
    End Sub
End Class
