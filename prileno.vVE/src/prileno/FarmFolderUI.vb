' Constructs the FarmFolderUI partial class by running its designer initialization.
Imports prileno.vVE
Namespace Global.prileno
Partial Class FarmFolderUI
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
