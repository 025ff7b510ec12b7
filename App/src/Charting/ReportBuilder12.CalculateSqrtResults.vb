Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' Writes one row of the coefficient table (WriteReportBody) under the headings of
    ''' WriteTitleBlock: term, degrees of freedom (1), coefficient (in numberFormat), standard
    ''' error, t ratio, its two-sided probability, and the term's share of the total sum of
    ''' squares. termSs is the drop in the residual sum of squares when the term leaves the model
    ''' (_termSS, from ClampSmallDifferences), so t is the signed square root of termSs / errorMs
    ''' and the standard error is coefficient / t. The constant's row (errorMs and errorDf -1)
    ''' shows only the coefficient.
    ''' </summary>
    Private Sub CalculateSqrtResults(ByVal label As String, ByVal coefficient As Double, ByVal termSs As Double, ByVal errorMs As Double, ByVal errorDf As Double, ByVal totalSs As Double, ByVal numberFormat As String, ByVal he As PlotData.HeType, ByVal decimals As Integer)

        ' -1.7E+308 prints as an empty cell.
        Dim se As Double = -1.7E+308
        Dim t As Double = -1.7E+308
        Dim p As Double = -1.7E+308
        Dim share As Double = -1.7E+308

        If errorMs > 0 AndAlso errorDf > 0 AndAlso termSs > 0 Then
            t = Math.Sqrt(termSs / errorMs)
            If coefficient < 0 Then t = -t
            se = coefficient / t
            ' The two-sided t probability equals the F(1, df) tail of t squared.
            p = 1 - MathHelper2.FProbability(t * t, 1, errorDf)
            If totalSs > 0 Then share = termSs / totalSs
        End If

        ReportPrinter.WriteCell(label, 0, 1, 0, FormatHelpers.FormatNumber(coefficient, numberFormat), 0, se, decimals, t, decimals, p, decimals, share, decimals, he)

    End Sub

End Class
End Namespace
