Namespace Charting
Partial Friend NotInheritable Class FitReportWriter2

    ''' <summary>
    ''' The residual sums of the current fit over rows 1 to NumObs (as FitReportWriter's
    ''' ComputeSumsOfSquares): the count of rows with a residual (NumNmObs), the error sum of
    ''' squares, the raw and the corrected total sum of squares of the transformed Y. Predictions
    ''' are stored while the loop runs.
    ''' </summary>
    Private Sub ComputeResidualSums(ByRef d As CurveFit.CFitType)
        Dim sumY As Double = 0.0R
        d.FPT.SSError = 0.0R
        d.FPT.CantCompute = 0
        d.FPT.NumNmObs = 0
        d.TotalSS = 0.0R
        d.StorePred = 1
        For d.Row = 1 To d.FPT.NumObs
            If d.Row Mod 50 = 0 Then AppHelpers.Tick()
            ComputeResidual(d)
            If d.ResidVal <> -1.7E+308 Then
                d.FPT.NumNmObs = d.FPT.NumNmObs + 1
                d.FPT.SSError = d.FPT.SSError + d.ResidVal * d.ResidVal
                sumY = sumY + d.YTran(d.Row)
                d.TotalSS = d.TotalSS + d.YTran(d.Row) * d.YTran(d.Row)
            End If
        Next
        d.StorePred = 0
        If d.FPT.NumNmObs > 0 Then d.FPT.CtotalSS = d.TotalSS - sumY * sumY / d.FPT.NumNmObs
    End Sub

End Class
End Namespace
