' Prints a titled table of estimates for up to two strata, gated by the ColumnOptions fifth and
' sixth stratum flags. Each row shows two formatted counts, an estimate, its lower and upper
' bounds, and the width between the bounds. When either flag is set, the title, tab stops and a
' three-line column heading are written once, then one row per enabled stratum, then the closing
' commits. All output goes to the shared _report through ReportPrinter, and row cells are staged
' in the shared _rowValues array.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014
#Region "Section Fields"
#End Region

#Region "Section Programming"
    Private Sub BuildSectionReport()

        ' The flags are combined with a bitwise Or, so the heading block runs when either stratum
        ' is enabled and is written only once even when both are.
        If (ColumnOptions.FifthStratum Or ColumnOptions.SixthStratum) <> 0 Then
            ReportSettings.LayoutSettings.ReportStyle = 10
            _report.TitleRuler = _rulers(2)
            ReportPrinter.PrintReport(_report)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
            ReportPrinter.SetPosition(_report, 1, 1)
            _report.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(StringTable2.GetText(669963), 0, _report)
            ReportPrinter.SetPosition(_report, 1, 1)
            ReportPrinter.Commit(_report)
            ' These ten widths become the preset tabs of _rulers(13), which is applied before the
            ' heading records so that the headings and the stratum rows share the same column
            ' layout.
            Dim vals(9) As Double
            vals(0) = 0
            vals(1) = 0.5
            vals(2) = 2.2
            vals(3) = 0.9
            vals(4) = 0.9
            vals(5) = 0.9
            vals(6) = 0.9
            vals(7) = 0.9
            vals(8) = 0.5
            vals(9) = 0.6
            ReportPrinter.ApplyPresetTabs(0, vals, _rulers(13))
            ReportPrinter.ApplyTabsToSelection(_rulers(13), _report)
            ' Each heading record has seven cells, and each takes its text from StringTable2. The
            ' fifth and sixth cells end with ColumnOptions.StatisticLabel, so those headings
            ' follow the chosen statistic.
            ReportPrinter.WriteRecord(StringTable2.GetText(752663), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(505257), 0, StringTable2.GetText(83975) & ColumnOptions.StatisticLabel, 0, StringTable2.GetText(84038) & ColumnOptions.StatisticLabel, 0, StringTable2.GetText(752663), 0, _report)
            ReportPrinter.WriteRecord(StringTable2.GetText(1086886), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(118599), 0, StringTable2.GetText(737164), 0, StringTable2.GetText(1086907), 0, StringTable2.GetText(1086907), 0, StringTable2.GetText(1086922), 0, _report)
            ReportPrinter.WriteRecord(StringTable2.GetText(1086939), 0, StringTable2.GetText(1085651), 0, StringTable2.GetText(1085656), 0, StringTable2.GetText(1086960), 0, StringTable2.GetText(1086971), 0, StringTable2.GetText(1086971), 0, StringTable2.GetText(104917), 0, _report)
            ReportPrinter.SetPosition(_report, 0, 0)
        End If

        If ColumnOptions.FifthStratum <> 0 Then
            ' A fresh eight-slot array (indices 0 to 7) is made for each row, and slot 0 is
            ' unused. If the width cell is skipped below, slot 7 stays Nothing rather than keeping
            ' the previous row's width.
            _rowValues = New Object(7) {}
            _rowValues(1) = StringTable2.GetText(1086982)
            _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.FirstNumber.Value, ColumnOptions.NumberFormat)
            _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.SecondNumber.Value, ColumnOptions.NumberFormat)
            _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.FifthEstimate.Value, ColumnOptions.ValueFormat)
            _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.FifthEstimate.Lower, ColumnOptions.ValueFormat)
            _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.FifthEstimate.Upper, ColumnOptions.ValueFormat)
            ' -1.7E+308 marks a missing bound. The width is computed only when both bounds are
            ' present, so Lower 2.5 and Upper 4.0 give 1.5, while a missing bound leaves the width
            ' cell empty.
            If Not (ColumnOptions.FifthEstimate.Lower = -1.7E+308) And Not (ColumnOptions.FifthEstimate.Upper = -1.7E+308) Then
                _rowValues(7) = FormatHelpers.FormatNumber(ColumnOptions.FifthEstimate.Upper - ColumnOptions.FifthEstimate.Lower, ColumnOptions.ValueFormat)
            End If
            ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' This mirrors the fifth-stratum row, with SixthEstimate and its own label, and is written
        ' after it.
        If ColumnOptions.SixthStratum <> 0 Then
            _rowValues = New Object(7) {}
            _rowValues(1) = StringTable2.GetText(668072)
            _rowValues(2) = FormatHelpers.FormatNumber(ColumnOptions.FirstNumber.Value, ColumnOptions.NumberFormat)
            _rowValues(3) = FormatHelpers.FormatNumber(ColumnOptions.SecondNumber.Value, ColumnOptions.NumberFormat)
            _rowValues(4) = FormatHelpers.FormatNumber(ColumnOptions.SixthEstimate.Value, ColumnOptions.ValueFormat)
            _rowValues(5) = FormatHelpers.FormatNumber(ColumnOptions.SixthEstimate.Lower, ColumnOptions.ValueFormat)
            _rowValues(6) = FormatHelpers.FormatNumber(ColumnOptions.SixthEstimate.Upper, ColumnOptions.ValueFormat)
            If Not (ColumnOptions.SixthEstimate.Lower = -1.7E+308) And Not (ColumnOptions.SixthEstimate.Upper = -1.7E+308) Then
                _rowValues(7) = FormatHelpers.FormatNumber(ColumnOptions.SixthEstimate.Upper - ColumnOptions.SixthEstimate.Lower, ColumnOptions.ValueFormat)
            End If
            ReportPrinter.WriteRecord(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' This extra line is written only for the fifth stratum and comes after both rows.
        If ColumnOptions.FifthStratum <> 0 Then
            ReportPrinter.Commit(_report)
            ReportPrinter.WriteCell(StringTable2.GetText(1087015), 0, _report)
        End If

        ' This closes the section with two commits, under the same condition that opened the
        ' heading block.
        If (ColumnOptions.FifthStratum Or ColumnOptions.SixthStratum) <> 0 Then
            ReportPrinter.Commit(_report)
            ReportPrinter.Commit(_report)
        End If
    End Sub


#End Region

End Class
End Namespace
