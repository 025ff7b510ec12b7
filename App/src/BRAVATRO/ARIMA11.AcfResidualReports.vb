' Writes two tables into the shared Document through ReportPrinter: residual autocorrelations for
' lags 1 to MaxLag, and a Q statistic per lag with its probability and a two-way label. Both
' methods read class state filled elsewhere (MaxLag, DataLength, ResidualAutocorrelations,
' QStatistics, CoefficientCount). They also share the ValueCells buffer and the ColumnIndex
' counter. Each opens with the same sequence of PrintReport, tab rulers, WriteTitle and AddSection
' before writing rows.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

    Private Sub WriteAcfReport()

        ReportSettings.LayoutSettings.ReportStyle = CInt(MaxLag / 4)
        ' Approximate two-standard-error bound for a sample autocorrelation of DataLength points,
        ' so DataLength 100 gives 0.2; it is only printed under the table and marks no row.
        AcfCriticalValue = 2 / Math.Sqrt(DataLength)
        ' Rows needed to spread MaxLag lags over four column pairs, the ceiling of MaxLag/4. CInt
        ' rounds half to even, so MaxLag 10 gives 2 and the loop lifts it to 3; the loop only
        ' raises the count, never lowers it.
        AcfRowCount = CInt(MaxLag / 4)
        While AcfRowCount * 4 < MaxLag
            AcfRowCount = AcfRowCount + 1
        End While

        Document.TitleRuler = RulerList(6)
        ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(RulerList(1), Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        Document.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(StringTable2.GetText(807366) & ModelLabel, 0, Document)
        ReportPrinter.AddSection(124, 57, SectionCount, SectionList)
        ReportPrinter.SetPosition(Document, 0, 0)
        ReportPrinter.ApplyTabsToSelection(RulerList(2), Document)
        ReportPrinter.ApplyTabsToSelection(RulerList(13), Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        ' The same two labels repeat four times, one pair per lag/value column pair.
        ReportPrinter.WriteCell(StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, StringTable2.GetText(735588), 0, StringTable2.GetText(423529), 0, Document)
        ReportPrinter.SetPosition(Document, 0, 0)
        ReportPrinter.ApplyTabsToSelection(RulerList(14), Document)

        ' Lags fill the grid column by column: with MaxLag 10 and 3 rows, row 1 holds lags 1, 4,
        ' 7, 10, row 2 holds 2, 5, 8 and row 3 holds 3, 6, 9.
        For ColumnIndex = 1 To AcfRowCount
            ' Reallocating for each row clears every cell, so slots whose lag exceeds MaxLag print
            ' empty rather than the previous row's values; index 0 is never used.
            ReDim ValueCells(8)
            For ColIndex = 1 To 4
                AcfLag = ColumnIndex + (ColIndex - 1) * AcfRowCount
                If AcfLag <= MaxLag Then
                    CellOffset = 2 * (ColIndex - 1)
                    ValueCells(1 + CellOffset) = AcfLag
                    ValueCells(2 + CellOffset) = FormatHelpers.FormatNumber(ResidualAutocorrelations(AcfLag), StringTable2.GetText(802553))
                End If
            Next ColIndex

            ReportPrinter.WriteCell(ValueCells(1), 0, ValueCells(2), CellWidth, ValueCells(3), 0, ValueCells(4), CellWidth, ValueCells(5), 0, ValueCells(6), CellWidth, ValueCells(7), 0, ValueCells(8), CellWidth, Document)
        Next ColumnIndex

        ' Footer line with the critical value, then a blank line to close the block.
        ReportPrinter.WriteCell(LabelTexts(58) & StringTable2.GetText(50052) & FormatHelpers.FormatNumber(AcfCriticalValue, StringTable2.GetText(802553)), 0, Document)
        ReportPrinter.WriteCell("", 0, Document)
    End Sub

    Private Sub WriteResidualReport()

        ReportSettings.LayoutSettings.ReportStyle = MaxLag + 4
        ' Starting at 0 makes the first written row print the title and headings.
        HeaderWritten = 0
        Document.FirstSectionTitle = 1

        For ColumnIndex = 1 To MaxLag
            ' HeaderWritten is the "header written" flag. At 0, the title and column headings are
            ' printed before the next row.
            If HeaderWritten = 0 Then
                Document.TitleRuler = RulerList(6)
                ReportPrinter.PrintReport(Document)
                ReportPrinter.ApplyTabsToSelection(RulerList(1), Document)
                ReportPrinter.SetPosition(Document, 1, 1)
                ReportPrinter.WriteTitle(StringTable2.GetText(807433) & ModelLabel, 0, Document)
                ReportPrinter.AddSection(124, 59, SectionCount, SectionList)
                ReportPrinter.SetPosition(Document, 0, 0)
                ReportPrinter.ApplyTabsToSelection(RulerList(2), Document)
                HeaderWritten = 1
                ReportPrinter.ApplyTabsToSelection(RulerList(3), Document)
                ReportPrinter.SetPosition(Document, 1, 1)
                ReportPrinter.WriteCell("", 0, "", 0, StringTable2.GetText(735789), 0, StringTable2.GetText(529533), 0, "", 0, Document)
                ReportPrinter.WriteCell(StringTable2.GetText(735588), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(735768), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(735812), 0, Document)
                ReportPrinter.SetPosition(Document, 0, 0)
                ReportPrinter.ApplyTabsToSelection(RulerList(3), Document)
            End If

            ReDim ValueCells(5)
            ' The second column is the lag minus CoefficientCount. Lags where this is zero or less
            ' produce no row at all.
            QDegreesOfFreedom = ColumnIndex - CoefficientCount
            If QDegreesOfFreedom > 0 Then
                ValueCells(1) = ColumnIndex
                ValueCells(2) = QDegreesOfFreedom
                ValueCells(3) = FormatHelpers.FormatNumber(QStatistics(ColumnIndex), StringTable2.GetText(804256))
                ' The probability is one minus what MathHelper2.Evaluate returns for the statistic
                ' and its degrees of freedom; under 0.05 picks LabelTexts(64), otherwise
                ' LabelTexts(65).
                QProbability = 1 - MathHelper2.Evaluate(QStatistics(ColumnIndex), QDegreesOfFreedom)
                ValueCells(4) = FormatHelpers.FormatNumber(QProbability, StringTable2.GetText(802553))
                If QProbability < 0.05 Then
                    ValueCells(5) = LabelTexts(64)
                Else
                    ValueCells(5) = LabelTexts(65)
                End If

                ReportPrinter.WriteCell(ValueCells(1), 0, ValueCells(2), CellWidth, ValueCells(3), CellWidth, ValueCells(4), CellWidth, ValueCells(5), 0, Document)

                ' When CurrentCount reaches MaxCount and lags remain, the table is ended and the
                ' flag reset, so the next written row starts under a fresh title and headings. The
                ' check runs only after a row is written and never after the last lag, so the
                ' report does not end with an empty header.
                If ReportSettings.LayoutSettings.CurrentCount = ReportSettings.LayoutSettings.MaxCount And ColumnIndex < MaxLag Then
                    ReportSettings.LayoutSettings.LineNumber = -1
                    HeaderWritten = 0
                    ReportPrinter.EndTable(Document)
                End If
            End If
        Next ColumnIndex

        ' Commit runs once after the loop, even when every lag was skipped and no row was written.
        ReportPrinter.Commit(Document)
    End Sub

End Class
End Namespace
