' Declares this class as NotInheritable, so no other type can derive from it.
Namespace BRAVATRO
Public NotInheritable Class SplashScreenFrm

End Class
End Namespace
