Namespace Charting
Partial Friend NotInheritable Class FitReportWriter

    ''' <summary>
    ''' Opens the next line of the iteration log: NumIterLines moves on by one, and a full log
    ''' (MaxIterLines lines) grows by another MaxIterLines lines, keeping the lines written.
    ''' </summary>
    Private Sub PlotIter(ByRef fit As CurveFit.CFitType)
        fit.NumIterLines = fit.NumIterLines + 1
        If fit.NumIterLines > fit.MaxIterLines Then
            fit.MaxIterLines = fit.MaxIterLines + Math.Max(fit.MaxIterLines, 1)
            ReDim Preserve fit.Iter(fit.MaxIterLines)
        End If
    End Sub

End Class
End Namespace
