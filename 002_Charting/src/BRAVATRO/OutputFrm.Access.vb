Namespace BRAVATRO
''' <summary>AppLayout keeps its output windows in its shared state, so the output window is public.</summary>
Partial Public Class OutputFrm
End Class
End Namespace
