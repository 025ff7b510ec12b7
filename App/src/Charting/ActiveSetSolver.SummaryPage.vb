Namespace Charting
Partial Friend NotInheritable Class ActiveSetSolver

    Private Sub WriteSummaryPage()
        If ShowIterations = 1 Then
            ReportPrinter.Commit(HeData)
        End If
        ReportSettings.LayoutSettings.ReportStyle = 12 + ParameterCount
        HeData.TitleRuler = Rulers(1)
        ReportPrinter.PrintReport(HeData)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), HeData)
        ReportPrinter.SetPosition(HeData, 1, 1)
        HeData.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(Labels(4), 0, HeData)
        ReportPrinter.Commit(HeData)
        ReportPrinter.SetPosition(HeData, 0, 0)
        ReportPrinter.AddSection(144, 4, RowCount, SectionList)

        ' Items(0) holds the trimmed column label. Items(1) to Items(ParameterCount) hold the group
        ' labels used below.
        Items(0) = ReportSettings.ColumnLabels(YColumn)
        Items(0) = Trim(Items(0))
        ReportPrinter.ApplyTabsToSelection(Rulers(7), HeData)
        ReportPrinter.SetPosition(HeData, 1, 1)
        ReportPrinter.WriteCell(Labels(8), 0, Labels(8), 0, Labels(10), 0, Labels(29), 0, Labels(35), 0, HeData)

        ' Both limit headers show 100 * (1 - Alpha), so Alpha 0.05 shows 95.
        ReportPrinter.WriteCell(Labels(12), 0, Labels(9), 0, Labels(11), 0, Strings.Format(100 * (1 - Alpha), "") & StringTable2.GetText(812047), 0, Strings.Format(100 * (1 - Alpha), "") & StringTable2.GetText(812047), 0, HeData)

        ReportPrinter.SetPosition(HeData, 0, 0)
        For CharCode = 1 To ParameterCount
            ' Re-dimensioning on every pass clears both limits, so when ResidualDF is not
            ' positive the limit cells are empty rather than carrying over the previous group's
            ' values.
            ReDim ConfidenceLimits(2)
            If ResidualDF > 0 Then
                ' Limits are the mean plus or minus CriticalT times the group multiplier. For
                ' example, mean 10, margin 2 and multiplier 1.5 give 7 to 13.
                ConfidenceLimits(1) = ParameterValues(CharCode) - CriticalT * Multipliers(CharCode)
                ConfidenceLimits(2) = ParameterValues(CharCode) + CriticalT * Multipliers(CharCode)
            End If
            ReportPrinter.WriteCell(Items(CharCode), 0, ParameterValues(CharCode), Alignment2, Multipliers(CharCode), Alignment2, ConfidenceLimits(1), Alignment2, ConfidenceLimits(2), Alignment2, HeData)
        Next
        ReportPrinter.Commit(HeData)

        ReportPrinter.WriteCell(Labels(6), 0, Items(0) & StringTable2.GetText(519221) & Suffix2, 0, HeData)

        ' Derived from the totals. For example, SumOfSquares 100, CorrectedTotalSS 60 and ResidualSS 30
        ' give MeanSS 40, CorrectedModelSS 30 and RSquared 0.5. A negative result is shown as 0.
        MeanSS = SumOfSquares - CorrectedTotalSS
        CorrectedModelSS = SumOfSquares - ResidualSS - MeanSS
        RSquared = CorrectedModelSS / CorrectedTotalSS
        If RSquared < 0 Then RSquared = 0
        ReportPrinter.WriteCell(Labels(37), 0, FormatHelpers.FormatNumber(RSquared, StringTable2.GetText(802553)), Alignment2, HeData)

        ReportPrinter.WriteCell(Labels(7), 0, IterationCount, 0, HeData)
        ReportPrinter.WriteCell(StringTable2.GetText(824292), 0, HeData)
        ReportPrinter.WriteCell(FittedModelText, 0, HeData)
        ReportPrinter.Commit(HeData)

        ' The variance table is written only when UsedRowCount exceeds ParameterCount, which keeps its
        ' residual degrees of freedom positive.
        If UsedRowCount - ParameterCount > 0 Then
            ReportPrinter.ApplyTabsToSelection(Rulers(3), HeData)
            ReportPrinter.Commit(HeData)
            ReportPrinter.SetPosition(HeData, 1, 1)
            HeData.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(Labels(36), 0, HeData)

            ReportPrinter.WriteCell("", 0, "", 0, Labels(38), 0, Labels(39), 0, HeData)
            ReportPrinter.WriteCell(Labels(41), 0, StringTable2.GetText(527415), 0, Labels(40), 0, Labels(42), 0, HeData)
            ReportPrinter.SetPosition(HeData, 0, 0)
            ReportPrinter.WriteCell(Labels(39), 0, 1, Alignment2, MeanSS, Alignment2, MeanSS, Alignment2, HeData)
            ' Each mean square is the sum of squares divided by the degrees of freedom in the same
            ' row.
            ReportPrinter.WriteCell(Labels(43), 0, ParameterCount, Alignment2, SumOfSquares - ResidualSS, Alignment2, (SumOfSquares - ResidualSS) / ParameterCount, Alignment2, HeData)
            ' This row is skipped for a single group so that its mean square never divides by
            ' zero.
            If ParameterCount - 1 > 0 Then ReportPrinter.WriteCell(Labels(46), 0, ParameterCount - 1, Alignment2, CorrectedModelSS, Alignment2, CorrectedModelSS / (ParameterCount - 1), Alignment2, HeData)
            If UsedRowCount - ParameterCount > 0 Then ReportPrinter.WriteCell(Labels(45), 0, UsedRowCount - ParameterCount, Alignment2, ResidualSS, Alignment2, ResidualSS / (UsedRowCount - ParameterCount), Alignment2, HeData)
            ReportPrinter.WriteCell(Labels(47), 0, UsedRowCount - 1, Alignment2, CorrectedTotalSS, Alignment2, HeData)
            ReportPrinter.WriteCell(Labels(44), 0, UsedRowCount, Alignment2, SumOfSquares, Alignment2, HeData)
            ReportPrinter.Commit(HeData)
        End If

    End Sub


    Private Sub WriteMatrixTable()
        If ShowCorrelationMatrix = 0 Then Exit Sub
        Call ReportPrinter.AddSection(156, 14, RowCount, SectionList)
        ReportSettings.LayoutSettings.ReportStyle = 4 + ParameterCount
        Call MatrixPrinter.InitPrinter(MatPrint)
        MatPrint.Page = HeData.PageTitle
        MatPrint.SectionTitle = Labels(14)
        MatPrint.Dbl = Alignment2
        ' Six column formats match MaxColumns.
        For ColumnIndex = 1 To 6
            MatPrint.ColFormat(ColumnIndex) = StringTable2.GetText(802534)
        Next ColumnIndex
        MatPrint.NumHeaders = 1
        MatPrint.BoldHeaders = True
        MatPrint.UnderlineHeaders = True
        MatPrint.MatFormat = 1
        ' The matrix is square, ParameterCount by ParameterCount, and Items labels both its rows and its
        ' columns.
        MatPrint.NumRows = ParameterCount
        MatPrint.NumColumns = ParameterCount
        MatPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        MatPrint.MaxColumns = 6
        MatPrint.LabelRuler = Rulers(5)
        MatPrint.DataRuler = Rulers(6)
        Call MatrixPrinter.PrintMatrixTable(0, MatPrint, CorrelationMatrix, Items, Items, Items, HeData)
        Call ReportPrinter.Commit(HeData)

    End Sub

End Class
End Namespace
