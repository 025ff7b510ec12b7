' Lays out a report: fixed style and title tab stops, then a cross-tab table, then an optional
' block of label and value rows built from Totals, then up to four percent tables, and last the
' equality section. BuildSectionTable counts the enabled options, sizes a matrix table to that
' count, fills one block per option, labels the rows, adds a footer and hands the table to
' MatrixPrinter.ConfigurePrint for _report. Both routines read the shared Totals, and LayoutReport
' also uses _crossTab, _report, _rulers and _rowValues.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

    Private Sub BuildSectionTable()
        'This routine prints the Correlation Equality Test section.
        Dim Q As MatrixPrinter.MatrixTable
        Dim i As Integer

        ' Shared layout settings come from _crossTab, so this table matches the cross-tab's
        ' headers, justification and column widths.
        Call Q.Initialize()
        Q.SectionTitle2 = StringTable2.GetText(618699)
        Q.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        Q.HeaderStyle = _crossTab.Bp(1).ValueLabels
        Q.ColumnJustify = _crossTab.ColumnJustifyType
        Q.WidthMode = _crossTab.ColumnWidthType
        Q.CustomWidthsText = _crossTab.CustomColumnWidthString
        Q.NumHeaders2 = _crossTab.SplitColumnHeadings
        Q.DoubleSpace2 = True
        Q.ColumnHeading2 = Totals.YVar
        Q.CornerLabel = Totals.XVar
        ' i counts the enabled options; with PearsonLine and NonParametricCI set, i is 2 and the
        ' table gets two blocks.
        If Totals.PearsonLine <> 0 Then i = i + 1
        If Totals.ParametricCI <> 0 Then i = i + 1
        If Totals.NonParametricLine <> 0 Then i = i + 1
        If Totals.NonParametricCI <> 0 Then i = i + 1

        ' With no option enabled the routine returns before anything is sized or handed to the
        ' printer, so no section is output.
        If i = 0 Then Exit Sub

        Call Q.Resize(i, 2, 2)
        Q.RowLabelValues(1) = Totals.EffectTitle
        Q.RowLabelValues(2) = Totals.CauseTitle
        Q.HeaderValues(1) = Totals.EffectName
        Q.HeaderValues(2) = Totals.CauseName

        ' The four checks are repeated in the same order in each pass, so block k and row label k
        ' always belong to the same option. Reordering one pass would pair a block with the wrong
        ' label.
        i = 0
        ' With only PearsonLine and NonParametricCI set, block 1 is filled by CopyResultsToGrid
        ' and block 2 by FillPercentages.
        If Totals.PearsonLine <> 0 Then
            i = i + 1
            Call CopyResultsToGrid(Q.Blocks(i).Cells, Q.Blocks(i).GrandTotal, _
                 Q.Blocks(i).RowTotals, Q.Blocks(i).ColumnTotals, True)
        End If
        If Totals.ParametricCI <> 0 Then
            i = i + 1
            Call FillSummedPercentages(Q.Blocks(i).Cells, Q.Blocks(i).GrandTotal, _
                 Q.Blocks(i).RowTotals, Q.Blocks(i).ColumnTotals, True)
        End If
        If Totals.NonParametricLine <> 0 Then
            i = i + 1
            Call FillCrossPercentages(Q.Blocks(i).Cells, Q.Blocks(i).GrandTotal, _
                 Q.Blocks(i).RowTotals, Q.Blocks(i).ColumnTotals, True)
        End If
        If Totals.NonParametricCI <> 0 Then
            i = i + 1
            Call FillPercentages(Q.Blocks(i).Cells, Q.Blocks(i).GrandTotal, _
                 Q.Blocks(i).RowTotals, Q.Blocks(i).ColumnTotals, True)
        End If

        i = 0
        ' Labels start at index 1 to line up with the blocks filled above.
        ReDim Q.RowLabels2(Q.BlockCount)
        If Totals.PearsonLine <> 0 Then
            i = i + 1
            Q.RowLabels2(i) = StringTable2.GetText(527147)
        End If
        If Totals.ParametricCI <> 0 Then
            i = i + 1
            Q.RowLabels2(i) = StringTable2.GetText(957622)
        End If
        If Totals.NonParametricLine <> 0 Then
            i = i + 1
            Q.RowLabels2(i) = StringTable2.GetText(957647)
        End If
        If Totals.NonParametricCI <> 0 Then
            i = i + 1
            Q.RowLabels2(i) = StringTable2.GetText(841408)
        End If

        ' The footer is one line that joins two string-table texts around the name of
        ' ReportFormat. The closing text differs between TTests values 1 and 2.
        If Totals.TTests > 0 Then
            Q.FooterCount = 1
            ReDim Q.Footers(Q.FooterCount)
            Select Case Totals.TTests
                Case 1
                    Q.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.NameFromNumber(CStr(Totals.ReportFormat), False) & StringTable2.GetText(1080272)
                Case 2
                    Q.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.NameFromNumber(CStr(Totals.ReportFormat), False) & StringTable2.GetText(1080321)
            End Select
        End If

        ' This runs only after every block, label and footer is set.
        Call MatrixPrinter.ConfigurePrint(Q, _report)
    End Sub

    Private Sub LayoutReport()
        FormatMode = 0
        ' With Settings.Level at 0.05 the number formatted is 100 * (1 - 0.05) = 95, using a
        ' format pattern from the string table.
        Totals.Pvalue = StringTable2.GetText(50052) & Format(100 * (1 - Totals.Settings.Level), StringTable2.GetText(809007)) & StringTable2.GetText(29083)

        ReportSettings.LayoutSettings.ReportStyle = 14
        Call ReportPrinter.SetTabStops(_rulers(2), 7, 0.5, 1.5, 2.75, 4.0#, 5.25, 6.5, 7.0#, 0, 0, 0, 0, 0, 0, 0)
        ' The stops on _rulers(2) are set first because this ruler then becomes the report's title
        ' ruler.
        _report.TitleRuler = _rulers(2)
        ReportSettings.LayoutSettings.FontType = 0
        _report.FirstSectionTitle = 1
        ' The cross-tab table is built before the optional block below, so it comes first in the
        ' report.
        BuildCrossTabTable()
        If Totals.InputCorrelations <> 0 Then
            Call ReportPrinter.PrintReport(_report)
            ' This writes the title for the input block that follows.
            Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)      'Table Titles
            Call ReportPrinter.SetPosition(_report, 1, 1)
            Call ReportPrinter.WriteTitle(StringTable2.GetText(667804), 0, _report)
            Call ReportPrinter.Commit(_report)

            Call ReportPrinter.SetTabStops(_rulers(3), 7, 0.5, 3.0#, 3.5, 4.5, 5.5, 6.5, 7.5, 0, 0, 0, 0, 0, 0, 0)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(3), _report)      'equality statistics title row

            Call ReportPrinter.WriteCell(StringTable2.GetText(402948), 0, StringTable2.GetText(318728), 0, _report)
            Call ReportPrinter.SetPosition(_report, 0, 0)

            ' _rowValues is cleared before each row, so only slots 1 and 2 hold values for that
            ' row.
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1084898)
            _rowValues(2) = FormatHelpers.FormatNumber(Totals.Zu, Totals.ValueFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1084951)
            _rowValues(2) = FormatHelpers.FormatNumber(Totals.Zv, Totals.ValueFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            Call ReportPrinter.Commit(_report)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1085004)
            ' If N is not positive, both values keep this large negative starting value and are
            ' formatted as they are.
            Dim FZ1 As Double = -1.7E+308
            Dim FZ2 As Double = -1.7E+308
            If Totals.N > 0.0# Then
                ' With Zr + ArCL = 30 and N = 40, FZ1 is 0.75 and FZ2 is 0.25.
                FZ1 = (Totals.Zr + Totals.ArCL) / Totals.N
                FZ2 = 1.0# - FZ1
            End If
            _rowValues(2) = FormatHelpers.FormatNumber(FZ1, Totals.ValueFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1085043)
            _rowValues(2) = FormatHelpers.FormatNumber(FZ2, Totals.ValueFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            Call ReportPrinter.Commit(_report)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080474)
            ' The absolute difference is used here and again in the next two ratios. With Zu = 3
            ' and Zv = 2 it is 1.
            _rowValues(2) = FormatHelpers.FormatNumber(Math.Abs(Totals.Zu - Totals.Zv), Totals.ValueFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080543)
            ' A zero difference would divide by zero, so a fixed string-table text is printed in
            ' place of the number.
            If Math.Abs(Totals.Zu - Totals.Zv) > 0.0# Then
                _rowValues(2) = FormatHelpers.FormatNumber(1 / Math.Abs(Totals.Zu - Totals.Zv), Totals.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080612)
            ' Any Zv that is zero or negative gets the placeholder text, not only zero. With Zu =
            ' 3 and Zv = 2, this row gives 0.5 and the next row gives 1.5.
            If Totals.Zv > 0.0# Then
                _rowValues(2) = FormatHelpers.FormatNumber(Math.Abs(Totals.Zu - Totals.Zv) / Totals.Zv, Totals.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080685)
            If Totals.Zv > 0.0# Then
                _rowValues(2) = FormatHelpers.FormatNumber(Totals.Zu / Totals.Zv, Totals.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080724)
            ' Both values must be nonzero; with SampleOneSame 4 and SampleTwoSame 6 the ratio is 6
            ' / 4 = 1.5.
            If Totals.SampleOneSame <> 0.0# And Totals.SampleTwoSame <> 0.0# Then
                _rowValues(2) = FormatHelpers.FormatNumber((Totals.SampleTwoSame) / (Totals.SampleOneSame), Totals.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _report)

            Call ReportPrinter.Commit(_report)
            Call ReportPrinter.Commit(_report)
        End If

        ' The percent tables are built in a fixed order of row, column, total and table, passing 0
        ' to 3.
        If Totals.ShowPercents <> 0 Then
            If Totals.PercentOfRow <> 0 Then
                BuildPercentHeader(0)
            End If
            If Totals.PercentOfColumn <> 0 Then
                BuildPercentHeader(1)
            End If
            If Totals.PercentOfTotal <> 0 Then
                BuildPercentHeader(2)
            End If
            If Totals.PercentOfTable <> 0 Then
                BuildPercentHeader(3)
            End If
        End If

        ' The equality section is last, after all other tables have been built.
        If Totals.DoEquality <> 0 Then
            BuildSectionTable()                 'tests of equality section
        End If
    End Sub

End Class

End Namespace
