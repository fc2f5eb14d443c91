''' <summary>
''' Holds the settings of one operating system as plain properties with no behaviour. Both
''' constructors end in the two-argument one, which sets every String property to String.Empty and
''' every Boolean to False. As a result, a new instance holds no Nothing values except a Name or ID
''' passed in as Nothing.
''' </summary>
Public Class MSHOperatingSystem
    Public Property AllowsOrgNameInSysprep As Boolean
    Public Property Architecture As String
    Public Property Description As String
    Public Property Edition As String
    Public Property ID As String
    Public Property IsApplicationDeploymentAllowed As Boolean
    Public Property IsCustomizationAllowed As Boolean
    Public Property IsWindows As Boolean
    Public Property Name As String
    Public Property OSType As String
    Public Property ProductType As String
    Public Property RequiresAdministratorAccountNameInSysprep As Boolean
    Public Property RequiresPIDInSysprep As Boolean
    Public Property RequiresXMLSysprepFormat As Boolean
    Public Property Version As String

    Public Sub New()
        MyClass.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(Name As String, ID As String)
        MyClass.AllowsOrgNameInSysprep = False
        MyClass.Architecture = String.Empty
        MyClass.Description = String.Empty
        MyClass.Edition = String.Empty
        ' The MyClass prefix is what makes these assignments reach the properties: Visual Basic
        ' ignores case, so the parameters Name and ID hide the properties of the same names.
        MyClass.ID = ID
        MyClass.IsApplicationDeploymentAllowed = False
        MyClass.IsCustomizationAllowed = False
        MyClass.IsWindows = False
        MyClass.Name = Name
        MyClass.OSType = String.Empty
        MyClass.ProductType = String.Empty
        MyClass.RequiresAdministratorAccountNameInSysprep = False
        MyClass.RequiresPIDInSysprep = False
        MyClass.RequiresXMLSysprepFormat = False
        MyClass.Version = String.Empty
    End Sub
End Class
