' Writes a results table into _report when at least one of the four stratum flags in ColumnOptions
' is set. It prints a title and three header rows, then one seven-cell row per selected stratum in
' fixed order, first to fourth, and finishes with commits. All rows share Proportion1, Proportion2
' and ColumnOptions.NumberFormat, and differ only in their label text and in which interval they
' read. The order of calls on Charting.ReportPrinter matters: style and title ruler are set before
' PrintReport, and the tabs from _rulers(13) are applied before any table cell is written.
Namespace BRAVATRO
Public Partial NotInheritable Class Props2corr2014

    ''' <summary>
    ''' Returns nothing. Its only effects are calls against _report and the reassigned _rowValues
    ''' field, which ends up holding the last stratum row written.
    ''' </summary>
    Private Sub ApplyRulerFormat()

        Dim Data() As Double
        ' When no stratum flag is set, this block is skipped and so is every later block, so
        ' nothing at all is written to _report.
        If ColumnOptions.FirstStratum Or ColumnOptions.SecondStratum Or ColumnOptions.ThirdStratum Or ColumnOptions.FourthStratum Then

            ' The style goes on the shared Charting settings and the title ruler on _report before
            ' PrintReport, so the print call sees both.
            Charting.ReportSettings.LayoutSettings.ReportStyle = 11
            _report.TitleRuler = _rulers(2)
            Charting.ReportPrinter.PrintReport(_report)

            ' The title is laid out with _rulers(1) tab stops. The table below switches to
            ' _rulers(13).
            Charting.ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
            Charting.ReportPrinter.SetPosition(_report, 1, 1)
            _report.FirstSectionTitle = 1
            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(667939), 0, _report)
            Charting.ReportPrinter.SetPosition(_report, 1, 1)
            Charting.ReportPrinter.Commit(_report)
            ' These ten stops, applied from index 0 into _rulers(13), place the columns of both
            ' the header and data rows. Changing their count or values shifts every cell of the
            ' table.
            Data = New Double() {0, 0.5, 2.2, 0.9, 0.9, 0.9, 0.9, 0.9, 0.5, 0.6}
            Charting.ReportPrinter.ApplyPresetTabs(0, Data, _rulers(13))
            Charting.ReportPrinter.ApplyTabsToSelection(_rulers(13), _report)

            ' First header row. The confidence label is appended to the fifth and sixth cells,
            ' which sit above the lower and upper bound columns of the data rows.
            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(752663), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(815035), 0, Charting.StringTable2.GetText(83975) & ColumnOptions.ConfidenceLabel, 0, Charting.StringTable2.GetText(84038) & ColumnOptions.ConfidenceLabel, 0, Charting.StringTable2.GetText(752663), 0, _report)

            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1086886), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(530911), 0, Charting.StringTable2.GetText(1086907), 0, Charting.StringTable2.GetText(1086907), 0, Charting.StringTable2.GetText(1086922), 0, _report)

            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1086939), 0, Charting.StringTable2.GetText(1085651), 0, Charting.StringTable2.GetText(1085656), 0, Charting.StringTable2.GetText(1086865), 0, Charting.StringTable2.GetText(1088362), 0, Charting.StringTable2.GetText(1088362), 0, Charting.StringTable2.GetText(104917), 0, _report)

            ' Resets the position after the header so the stratum rows start from a known place.
            Charting.ReportPrinter.SetPosition(_report, 0, 0)

        End If

        If ColumnOptions.FirstStratum Then

            ' A fresh eight-slot array is built per row, with slot 0 unused and cells in slots 1
            ' to 7. Because the array is new, slot 7 stays Nothing when the width check fails,
            ' instead of keeping the previous stratum's width.
            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(1088377)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.NumberFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.NumberFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstInterval.Value, ColumnOptions.NumberFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstInterval.Lower, ColumnOptions.NumberFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstInterval.Upper, ColumnOptions.NumberFormat)
            ' The width is computed only when neither bound equals -1.7E+308. For example, Lower
            ' 0.12 and Upper 0.35 give 0.23, formatted with NumberFormat. VB's And evaluates both
            ' comparisons.
            If ColumnOptions.FirstInterval.Lower <> -1.7E+308 And ColumnOptions.FirstInterval.Upper <> -1.7E+308 Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstInterval.Upper - ColumnOptions.FirstInterval.Lower, ColumnOptions.NumberFormat)
            End If
            ' Seven value and zero pairs, the same shape as the header rows, so the cells line up
            ' under the _rulers(13) stops.
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' Same layout as the first stratum, but it reads SecondInterval and a different label. A
        ' row appears only when its own flag is set.
        If ColumnOptions.SecondStratum Then

            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(572474)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.NumberFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.NumberFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondInterval.Value, ColumnOptions.NumberFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondInterval.Lower, ColumnOptions.NumberFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondInterval.Upper, ColumnOptions.NumberFormat)
            If ColumnOptions.SecondInterval.Lower <> -1.7E+308 And ColumnOptions.SecondInterval.Upper <> -1.7E+308 Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondInterval.Upper - ColumnOptions.SecondInterval.Lower, ColumnOptions.NumberFormat)
            End If
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' Third stratum row, built the same way from ThirdInterval.
        If ColumnOptions.ThirdStratum Then

            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(668072)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.NumberFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.NumberFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdInterval.Value, ColumnOptions.NumberFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdInterval.Lower, ColumnOptions.NumberFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdInterval.Upper, ColumnOptions.NumberFormat)
            If ColumnOptions.ThirdInterval.Lower <> -1.7E+308 And ColumnOptions.ThirdInterval.Upper <> -1.7E+308 Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdInterval.Upper - ColumnOptions.ThirdInterval.Lower, ColumnOptions.NumberFormat)
            End If
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' Fourth stratum row, built the same way from FourthInterval. It is always written last
        ' among the selected rows.
        If ColumnOptions.FourthStratum Then

            _rowValues = New Object(7) {}
            _rowValues(1) = Charting.StringTable2.GetText(1088408)
            _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion1, ColumnOptions.NumberFormat)
            _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Proportion2, ColumnOptions.NumberFormat)
            _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FourthInterval.Value, ColumnOptions.NumberFormat)
            _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FourthInterval.Lower, ColumnOptions.NumberFormat)
            _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FourthInterval.Upper, ColumnOptions.NumberFormat)
            If ColumnOptions.FourthInterval.Lower <> -1.7E+308 And ColumnOptions.FourthInterval.Upper <> -1.7E+308 Then
                _rowValues(7) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FourthInterval.Upper - ColumnOptions.FourthInterval.Lower, ColumnOptions.NumberFormat)
            End If
            Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
        End If

        ' An extra committed text line follows the rows, but only when the first stratum is shown.
        If ColumnOptions.FirstStratum Then

            Charting.ReportPrinter.Commit(_report)
            Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1088431), 0, _report)
        End If

        If ColumnOptions.FirstStratum Or ColumnOptions.SecondStratum Or ColumnOptions.ThirdStratum Or ColumnOptions.FourthStratum Then

            ' Two commits close the table. They are skipped when no header was written, so an
            ' empty selection commits nothing.
            Charting.ReportPrinter.Commit(_report)
            Charting.ReportPrinter.Commit(_report)
        End If
    End Sub

End Class
End Namespace
