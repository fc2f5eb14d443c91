' Declares an assembly-internal class, using Global so it sits in the root prileno namespace.
Imports prileno.vVE
Namespace Global.prileno
Friend Class ServerClientUI

End Class
End Namespace
