Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        ''' <summary>Stores the data window back as the main form (the pair of GetMainForm, as SetSpreadStackForm is of GetSpreadStackForm).</summary>
        Public Sub SetFrmState(ByVal Form As BRAVATRO.GridForm)
            My.Forms.GridForm = Form
        End Sub
    End Class
End Module
End Namespace
