Namespace Charting
Partial Module ExportHelpers

    ''' <summary>
    ''' Before the data sheet is read (a formula evaluated over it), an edit still open in its cell
    ''' editor is committed; the pending mark is cleared.
    ''' </summary>
    Public Sub FlushPending()
        Dim form As BRAVATRO.GridForm = AppContext.ChartFormFactory.ActiveForm()
        form.PrepareSheet(form.DataSheet)
        ReportSettings.ExportPending = False
    End Sub

End Module
End Namespace
