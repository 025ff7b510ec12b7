Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' Writes one row of the analysis-of-variance tables (WriteHeaderBlock, WriteDetailFields,
    ''' WriteItemRows) under the seven headings of WriteTitleSection / WriteSummaryBlock: source,
    ''' degrees of freedom, sum of squares, mean square, F ratio, its tail probability, and the
    ''' row's share of the total sum of squares. The mean square is tested against errorMs with
    ''' errorDf degrees of freedom (residual or pure error); the callers pass negative values for the
    ''' error rows themselves, which get no test. A row with no degrees of freedom (a kind of term
    ''' the model does not hold) is not written, as the callers' row counts assume.
    ''' </summary>
    Private Sub CalculateResults(ByVal label As String, ByVal ss As Double, ByVal df As Double, ByVal errorMs As Double, ByVal errorDf As Double, ByVal totalSs As Double, ByVal he As PlotData.HeType, ByVal decimals As Integer)

        If df <= 0 Then Exit Sub

        ' -1.7E+308 prints as an empty cell.
        Dim ms As Double = ss / df
        Dim f As Double = -1.7E+308
        Dim p As Double = -1.7E+308
        Dim share As Double = -1.7E+308

        If errorMs > 0 AndAlso errorDf > 0 Then
            f = ms / errorMs
            p = 1 - MathHelper2.FProbability(f, df, errorDf)
        End If
        If totalSs > 0 Then share = ss / totalSs

        ReportPrinter.WriteCell(label, 0, df, 0, ss, decimals, ms, decimals, f, decimals, p, decimals, share, decimals, he)

    End Sub

End Class
End Namespace
