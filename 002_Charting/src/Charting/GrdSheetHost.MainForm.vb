Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        ''' <summary>The program's main window: the data grid form.</summary>
        Public Function GetMainForm() As BRAVATRO.GridForm
            Return My.Forms.GridForm
        End Function
    End Class
End Module
End Namespace
