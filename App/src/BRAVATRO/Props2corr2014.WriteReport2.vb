' Builds a report section that lists two proportions with an interval for their difference and an
' interval for their ratio. WriteReport2 emits a title and a three-line heading when either
' stratum option is set. It then writes one data row for each enabled option and commits the
' report. All output goes through the shared _report object and the _rulers array, and each row is
' staged in the _rowValues field before it is passed to WriteCell. The headings come first because
' the column tabs applied there decide where the row cells fall.
Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014
#Region " Local variables for Presentation "
#End Region

    Private Sub WriteReport2()
        Dim widths() As Double

        ' The bitwise Or is zero only when both options are zero, so the title and headings are
        ' written once whenever at least one row will follow, not once per row.
        If (ColumnOptions.SeventhStratum Or ColumnOptions.EighthStratum) <> 0 Then

            ' Style and title ruler are set before PrintReport so the printed title block uses
            ' them; ruler 1 is then applied to the selection for the title text.
            Charting.ReportSettings.LayoutSettings.ReportStyle = 9
            _report.TitleRuler = _rulers(2)
            Charting.ReportPrinter.PrintReport(_report)
            Charting.ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
            Charting.ReportPrinter.SetPosition(_report, 1, 1)

            _report.FirstSectionTitle = 1
            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(670822), 0, _report)
            Charting.ReportPrinter.Commit(_report)

            ' Ten tab widths are loaded into _rulers(13) and applied, so the heading and data
            ' cells below share the same column stops.
            widths = New Double() {0.0, 0.5, 2.2, 0.9, 0.9, 0.9, 0.9, 0.9, 0.5, 0.6}

            'Read in the column ruler
            Charting.ReportPrinter.ApplyPresetTabs(0, widths, _rulers(13))
            Charting.ReportPrinter.ApplyTabsToSelection(_rulers(13), _report)

            'Initialize headings
            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(752663), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(505257), 0, Charting.StringTable2.GetText(83975) & ColumnOptions.Suffix, 0, Charting.StringTable2.GetText(84038) & ColumnOptions.Suffix, 0, Charting.StringTable2.GetText(752663), 0, _report)
            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1086886), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(372225), 0, Charting.StringTable2.GetText(1086907), 0, Charting.StringTable2.GetText(1086907), 0, Charting.StringTable2.GetText(1086922), 0, _report)
            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1086939), 0, Charting.StringTable2.GetText(1085651), 0, Charting.StringTable2.GetText(1085656), 0, Charting.StringTable2.GetText(1088159), 0, Charting.StringTable2.GetText(1088170), 0, Charting.StringTable2.GetText(1088170), 0, Charting.StringTable2.GetText(104917), 0, _report)

            ' Resets the position after the headings so the data rows start from the origin.
            Charting.ReportPrinter.SetPosition(_report, 0, 0)

        End If

        If ColumnOptions.SeventhStratum <> 0 Then
            ' Indexes 1 to 7 hold the row's cells; a fresh array keeps the seventh cell empty
            ' unless both bounds pass the check below.
            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(1088181)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.ProportionFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.ProportionFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.DifferenceInterval.Value, ColumnOptions.IntervalFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.DifferenceInterval.Lower, ColumnOptions.IntervalFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.DifferenceInterval.Upper, ColumnOptions.IntervalFormat)
            ' The width cell is filled only when neither bound equals -1.7E+308; for example,
            ' lower 0.12 and upper 0.35 give 0.23, formatted with IntervalFormat.
            If Not (ColumnOptions.DifferenceInterval.Lower = -1.7E+308) And Not (ColumnOptions.DifferenceInterval.Upper = -1.7E+308) Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.DifferenceInterval.Upper - ColumnOptions.DifferenceInterval.Lower, ColumnOptions.IntervalFormat)
            End If
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' Same layout as the difference row, but columns four to seven come from RatioInterval.
        If ColumnOptions.EighthStratum <> 0 Then
            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(1088214)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.ProportionFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.ProportionFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.RatioInterval.Value, ColumnOptions.IntervalFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.RatioInterval.Lower, ColumnOptions.IntervalFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.RatioInterval.Upper, ColumnOptions.IntervalFormat)
            If Not (ColumnOptions.RatioInterval.Lower = -1.7E+308) And Not (ColumnOptions.RatioInterval.Upper = -1.7E+308) Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.RatioInterval.Upper - ColumnOptions.RatioInterval.Lower, ColumnOptions.IntervalFormat)
            End If
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' Uses the same condition as the heading block, so the commits run only when a section was
        ' started.
        If (ColumnOptions.SeventhStratum Or ColumnOptions.EighthStratum) <> 0 Then
            Charting.ReportPrinter.Commit(_report)
            Charting.ReportPrinter.Commit(_report)
        End If

    End Sub

End Class
End Namespace
