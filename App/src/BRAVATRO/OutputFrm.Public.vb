Namespace BRAVATRO
''' <summary>
''' The output window is public: AppLayout keeps its output windows in its shared state and asks
''' each to save (PromptForSave) before the program closes.
''' </summary>
Partial Public Class OutputFrm
End Class
End Namespace
