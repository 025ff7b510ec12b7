Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' One evaluation of the search's objective at the current point SeriesArray12: RealOption17
    ''' counts the evaluations (the search stops past RealOption75, and the report prints both),
    ''' and ComputeWeightedSum leaves the value in RealOption13.
    ''' </summary>
    Private Sub EvaluateObjective()
        RealOption17 = RealOption17 + 1.0
        ComputeWeightedSum()
    End Sub

End Class
End Namespace
