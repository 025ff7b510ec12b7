' Builds the summary section of a report that compares two values, _options.dpi1 and
' _options.dpi2, and then adds whichever optional tables the options switch on. BuildReport first
' sets the confidence title and the layout settings, then optionally writes a banner table. If the
' summary is enabled, it writes a two-column block of derived figures. It then hands off to
' BuildGroupTable and BuildCountTable, which write into the same _heReport using the shared
' _rulers and _rowValues fields.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

    'Objects for the new headers

    ' **********************************************************************
    ' *                         BuildReport                                *
    ' *              Builds the summary section of the report              *
    ' **********************************************************************
    Private Sub BuildReport()

        _rowIndex = 0

        ' The percentage is 100 * (1 - dConfidence), so a dConfidence of 0.05 gives 95 before the
        ' table-supplied format is applied.
        _options.ConfidenceTitle = StringTable2.GetText(50052) & Format(100 * (1 - _options.ScalarOutput.dConfidence), StringTable2.GetText(809007)) & StringTable2.GetText(29083)
        ReportSettings.LayoutSettings.ReportStyle = 14

        'Set Header rows
        Call ReportPrinter.SetTabStops(_rulers(2), 7L, 0.5, 1.5, 2.75, 4.0, 5.25, 6.5, 7.0, 0, 0, 0, 0, 0, 0, 0)
        ' These layout settings are assigned before BuildBannerTable runs, so the banner is built
        ' with them already in place.
        _heReport.TitleRuler = _rulers(2)
        ReportSettings.LayoutSettings.SectionSpacing = 0
        _heReport.FirstSectionTitle = 1
        ' The flag is the first value of cell row 207, and any nonzero value converts to True
        ' under CBool.
        If CBool(_cellRows(207).Values(0)) Then
            Call BuildBannerTable()
        End If
        If _options.ShowSummary <> 0 Then
            Call ReportPrinter.PrintReport(_heReport)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(1), _heReport)
            Call ReportPrinter.SetPosition(_heReport, 1, 1)
            Call ReportPrinter.WriteTitle(StringTable2.GetText(667804), 0, _heReport)
            Call ReportPrinter.Commit(_heReport)

            ' Ruler 3 replaces ruler 1 for the label/value rows, placing the second column at 3.0.
            Call ReportPrinter.SetTabStops(_rulers(3), 7L, 0.5, 3.0, 3.5, 4.5, 5.5, 6.5, 7.5, 0, 0, 0, 0, 0, 0, 0)
            Call ReportPrinter.ApplyTabsToSelection(_rulers(3), _heReport)
            Call ReportPrinter.WriteCell(StringTable2.GetText(402948), 0, StringTable2.GetText(318728), 0, _heReport)
            Call ReportPrinter.SetPosition(_heReport, 0, 0)

            ' ReDim without Preserve discards the old array, so each row starts with eight empty
            ' slots and only indices 1 and 2 are filled.
            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080380)
            _rowValues(2) = FormatHelpers.FormatNumber(_options.dpi1, _options.ProbabilityFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080427)
            _rowValues(2) = FormatHelpers.FormatNumber(_options.dpi2, _options.ProbabilityFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080474)
            ' With dpi1 = 0.30 and dpi2 = 0.20, the absolute difference is 0.10, the next row
            ' shows 1 / 0.10 = 10, and the two rows after show 0.10 / 0.20 = 0.5 and 0.30 / 0.20 =
            ' 1.5.
            _rowValues(2) = FormatHelpers.FormatNumber(Math.Abs(_options.dpi1 - _options.dpi2), _options.ProbabilityFormat)
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080543)
            ' A zero difference would divide by zero, so the fallback text from the string table
            ' is shown instead of a number.
            If Math.Abs(_options.dpi1 - _options.dpi2) > 0 Then
                _rowValues(2) = FormatHelpers.FormatNumber(1 / Math.Abs(_options.dpi1 - _options.dpi2), _options.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080612)
            ' Zero or negative dpi2 values skip the division and show the same fallback text.
            If _options.dpi2 > 0 Then
                _rowValues(2) = FormatHelpers.FormatNumber(Math.Abs(_options.dpi1 - _options.dpi2) / _options.dpi2, _options.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080685)
            If _options.dpi2 > 0 Then
                _rowValues(2) = FormatHelpers.FormatNumber(_options.dpi1 / _options.dpi2, _options.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            ReDim _rowValues(7)
            _rowValues(1) = StringTable2.GetText(1080724)
            ' Both upper probabilities must be nonzero because their product is the denominator;
            ' ProbabilityG2Lower is not checked.
            If _options.ProbabilityG1Upper <> 0 And _options.ProbabilityG2Upper <> 0 Then
                _rowValues(2) = FormatHelpers.FormatNumber(_options.Alpha_one_sided * _options.ProbabilityG2Lower / (_options.ProbabilityG1Upper * _options.ProbabilityG2Upper), _options.RatioFormat)
            Else
                _rowValues(2) = StringTable2.GetText(402438)
            End If
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _heReport)

            Call ReportPrinter.Commit(_heReport)
            Call ReportPrinter.Commit(_heReport)
        End If
        ' The group tables are written in a fixed order, 0 to 3, and each needs its own flag as
        ' well as ShowGroupReports.
        If _options.ShowGroupReports <> 0 Then
            If _options.ShowGroup1 <> 0 Then
                Call BuildGroupTable(0)
            End If
            If _options.ShowGroup2 <> 0 Then
                Call BuildGroupTable(1)
            End If
            If _options.ShowGroup3 <> 0 Then
                Call BuildGroupTable(2)
            End If
            If _options.ShowGroup4 <> 0 Then
                Call BuildGroupTable(3)
            End If
        End If
        ' The count table is independent of ShowSummary and ShowGroupReports, so it can appear
        ' even when neither of those sections does.
        If _options.ShowCountReport <> 0 Then
            Call BuildCountTable()
        End If

    End Sub
End Class
End Namespace
