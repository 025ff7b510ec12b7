Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' Called by WriteNotes, when the residual probability plot is asked for, just before it sorts
    ''' the residuals (SeriesArray09, which RunAnalysis fills) for the plot with the settings
    ''' IntOption116 / IntOption117. No file holds this step and WriteNotes reads nothing it could
    ''' have set, so its work cannot be inferred: it is left empty on purpose.
    ''' </summary>
    Private Sub RunRecursion()
    End Sub

End Class
End Namespace
