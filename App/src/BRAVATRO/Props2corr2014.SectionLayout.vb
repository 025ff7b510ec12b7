' Writes one results section into the shared _report, picking one of three near-identical layouts
' by ColumnOptions.SamplingMethodCodeSecond and writing only when that layout's weight flag is
' set. Each layout runs the same fixed order: set the report style and title ruler, call
' PrintReport, build and apply a ten-value tab ruler, then write a title, a level line, three
' header rows, one data row and a closing line, with commits between stages. The proportion and
' difference columns always read the same ColumnOptions fields. The statistic, probability and
' decision come from the chosen branch's own rate object. State passes through the class fields
' _report, _rulers and _rowValues, so _rulers must have entries at indices 2 and 6 before this
' runs.
Namespace BRAVATRO
Partial Public Class Props2corr2014
    ''' <summary>
    ''' When the flag for the selected branch is False, nothing is written and _report, _rulers,
    ''' _rowValues and the report style setting are left as they were.
    ''' </summary>
    Private Sub ComputeSectionLayout()
        ' Only 0 and 1 have their own branches; every other value, negatives included, falls to
        ' Case Else. For example, a code of 2 reaches the third layout and writes only if
        ' ThirdWeight is True.
        Select Case ColumnOptions.SamplingMethodCodeSecond
            Case 0
                If ColumnOptions.FirstWeight Then
                    ' The style and the title ruler are assigned before PrintReport, so that call
                    ' receives _report with both already in place; moving them below it would
                    ' change what PrintReport is given.
                    Charting.ReportSettings.LayoutSettings.ReportStyle = 8
                    _report.TitleRuler = _rulers(2)
                    Charting.ReportPrinter.PrintReport(_report)
                    ' These ten tab values are the same in all three branches, so a change to one
                    ' layout's columns has to be copied to the other two to keep the branches
                    ' matching.
                    Dim firstTabs() As Double = {0.0, 0.5, 2.4, 1.0, 1.0, 0.9, 0.9, 0.3, 0.7, 0.7}
                    ' The preset is first built into _rulers(6) and only then applied to _report;
                    ' reversing these two calls would apply whatever that ruler held before.
                    Charting.ReportPrinter.ApplyPresetTabs(3, firstTabs, _rulers(6))
                    Charting.ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    ' In this branch a title is always written, unlike the other two branches,
                    ' where ProcId decides whether one appears.
                    _report.FirstSectionTitle = 1
                    Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087187), 0, _report)
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ' Level is converted with CStr and inserted twice, each time after a table
                    ' text; with a Level of 95 the line reads first text, 95, second text, 95.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1087280) & CStr(ColumnOptions.FirstRate.Level) & Charting.StringTable2.GetText(1087305) & CStr(ColumnOptions.FirstRate.Level), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    ' Three header rows of seven cells each, lined up with the seven data cells
                    ' written below; each cell text is followed by a 0, and _report is always the
                    ' last argument.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085594), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(271949), 0, Charting.StringTable2.GetText(1085613), 0, Charting.StringTable2.GetText(505257), 0, Charting.StringTable2.GetText(713949), 0, _report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(737164), 0, Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(803040), 0, Charting.StringTable2.GetText(1057602), 0, _report)
                    ' The last cell of this header row puts ColumnOptions.AlphaLabel in front of a
                    ' table text, so this heading follows whichever alpha label is currently set.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085632), 0, Charting.StringTable2.GetText(1085651), 0, Charting.StringTable2.GetText(1085656), 0, Charting.StringTable2.GetText(1086960), 0, Charting.StringTable2.GetText(962841), 0, Charting.StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel + Charting.StringTable2.GetText(269294), 0, _report)
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ' ReDim without Preserve discards the earlier contents and creates indices 0
                    ' to 7; only indices 1 to 7 are filled, and index 0 is never assigned here.
                    ReDim _rowValues(7)
                    _rowValues(1) = Charting.StringTable2.GetText(1085676)
                    ' Proportions and difference come from the same fields in every branch, and
                    ' each is formatted with its own format setting from ColumnOptions.
                    _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.DifferenceFormat)
                    ' Statistic, probability and decision are the only values read from the
                    ' branch's own rate object, which here is FirstRate.
                    _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstRate.TestStatistic, ColumnOptions.StatisticFormat)
                    _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstRate.ProbLevel, ColumnOptions.ProbFormat)
                    _rowValues(7) = ColumnOptions.FirstRate.Decision
                    ' Cells are passed in index order 1 to 7, matching the column order of the
                    ' three header rows above.
                    Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    ' This closing text id differs from the one used by the other two branches,
                    ' which share a single id.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1087340), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    ' Two Commit calls end each branch; when one branch's closing sequence is
                    ' edited, the other two need the same change to stay alike.
                    Charting.ReportPrinter.Commit(_report)
                End If
            Case 1
                ' Mirrors the case 0 layout except for the title choice, the level-line texts, the
                ' rate object it reads and the closing text.
                If ColumnOptions.SecondWeight Then
                    Charting.ReportSettings.LayoutSettings.ReportStyle = 8
                    _report.TitleRuler = _rulers(2)
                    Charting.ReportPrinter.PrintReport(_report)
                    Dim secondTabs() As Double = {0.0, 0.5, 2.4, 1.0, 1.0, 0.9, 0.9, 0.3, 0.7, 0.7}
                    Charting.ReportPrinter.ApplyPresetTabs(3, secondTabs, _rulers(6))
                    Charting.ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    _report.FirstSectionTitle = 1
                    ' Only ProcId values 339, 349, 350 and 351 get a title, and 339 and 350 share
                    ' the same text. For any other value the title is skipped and the section
                    ' starts straight at the level line.
                    Select Case ProcId
                        Case 339
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087465), 0, _report)
                        Case 351
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087570), 0, _report)
                        Case 349
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087665), 0, _report)
                        Case 350
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087465), 0, _report)
                    End Select
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ' Built like the case 0 level line, but from SecondRate.Level and this
                    ' branch's own pair of texts.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1087752) & CStr(ColumnOptions.SecondRate.Level) & Charting.StringTable2.GetText(1087777) & CStr(ColumnOptions.SecondRate.Level), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085594), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(271949), 0, Charting.StringTable2.GetText(1085613), 0, Charting.StringTable2.GetText(505257), 0, Charting.StringTable2.GetText(713949), 0, _report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(737164), 0, Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(803040), 0, Charting.StringTable2.GetText(1057602), 0, _report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085632), 0, Charting.StringTable2.GetText(1085651), 0, Charting.StringTable2.GetText(1085656), 0, Charting.StringTable2.GetText(1086960), 0, Charting.StringTable2.GetText(962841), 0, Charting.StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel + Charting.StringTable2.GetText(269294), 0, _report)
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ReDim _rowValues(7)
                    _rowValues(1) = Charting.StringTable2.GetText(1085676)
                    _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.DifferenceFormat)
                    ' Columns 5 to 7 come from SecondRate, while columns 2 to 4 still read
                    ' FirstProportion, SecondProportion and Difference, as in case 0.
                    _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondRate.TestStatistic, ColumnOptions.StatisticFormat)
                    _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondRate.ProbLevel, ColumnOptions.ProbFormat)
                    _rowValues(7) = ColumnOptions.SecondRate.Decision
                    Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    ' Same closing text id as the third branch, and different from case 0.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085737), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    Charting.ReportPrinter.Commit(_report)
                End If
            Case Else
                ' Reached for any code other than 0 and 1; if ThirdWeight is False, the method
                ' ends without writing anything.
                If ColumnOptions.ThirdWeight Then
                    Charting.ReportSettings.LayoutSettings.ReportStyle = 8
                    _report.TitleRuler = _rulers(2)
                    Charting.ReportPrinter.PrintReport(_report)
                    Dim thirdTabs() As Double = {0.0, 0.5, 2.4, 1.0, 1.0, 0.9, 0.9, 0.3, 0.7, 0.7}
                    Charting.ReportPrinter.ApplyPresetTabs(3, thirdTabs, _rulers(6))
                    Charting.ReportPrinter.ApplyTabsToSelection(_rulers(6), _report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    _report.FirstSectionTitle = 1
                    ' Same rule as in the code-1 branch, using the titles for this design: only
                    ' four ProcId values produce a title, and 339 and 350 share one.
                    Select Case ProcId
                        Case 339
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087812), 0, _report)
                        Case 351
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087917), 0, _report)
                        Case 349
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1088012), 0, _report)
                        Case 350
                            Charting.ReportPrinter.WriteTitle(Charting.StringTable2.GetText(1087812), 0, _report)
                    End Select
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ' Uses ThirdRate.Level with this branch's own texts. When ProcId is not one of
                    ' the four listed above, as with 340, this line follows directly after
                    ' FirstSectionTitle is set, with no title before it.
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1088099) & CStr(ColumnOptions.ThirdRate.Level) & Charting.StringTable2.GetText(1088124) & CStr(ColumnOptions.ThirdRate.Level), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    Charting.ReportPrinter.SetPosition(_report, 1, 1)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085594), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(271949), 0, Charting.StringTable2.GetText(1085613), 0, Charting.StringTable2.GetText(505257), 0, Charting.StringTable2.GetText(713949), 0, _report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(118599), 0, Charting.StringTable2.GetText(737164), 0, Charting.StringTable2.GetText(402948), 0, Charting.StringTable2.GetText(803040), 0, Charting.StringTable2.GetText(1057602), 0, _report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085632), 0, Charting.StringTable2.GetText(1085651), 0, Charting.StringTable2.GetText(1085656), 0, Charting.StringTable2.GetText(1086960), 0, Charting.StringTable2.GetText(962841), 0, Charting.StringTable2.GetText(527484), 0, ColumnOptions.AlphaLabel + Charting.StringTable2.GetText(269294), 0, _report)
                    Charting.ReportPrinter.SetPosition(_report, 0, 0)
                    ReDim _rowValues(7)
                    _rowValues(1) = Charting.StringTable2.GetText(1085676)
                    _rowValues(2) = Charting.FormatHelpers.FormatNumber(ColumnOptions.FirstProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(3) = Charting.FormatHelpers.FormatNumber(ColumnOptions.SecondProportion.Value, ColumnOptions.ProportionFormat)
                    _rowValues(4) = Charting.FormatHelpers.FormatNumber(ColumnOptions.Difference.Value, ColumnOptions.DifferenceFormat)
                    ' In this branch, the statistic, probability and decision come from ThirdRate.
                    _rowValues(5) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdRate.TestStatistic, ColumnOptions.StatisticFormat)
                    _rowValues(6) = Charting.FormatHelpers.FormatNumber(ColumnOptions.ThirdRate.ProbLevel, ColumnOptions.ProbFormat)
                    _rowValues(7) = ColumnOptions.ThirdRate.Decision
                    Charting.ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), 0, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, _rowValues(7), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    Charting.ReportPrinter.WriteCell(Charting.StringTable2.GetText(1085737), 0, _report)
                    Charting.ReportPrinter.Commit(_report)
                    ' Ends this branch in the same way as the other two. After End Select the
                    ' method returns, and _rowValues still holds this row's strings.
                    Charting.ReportPrinter.Commit(_report)
                End If
        End Select
    End Sub
End Class
End Namespace
