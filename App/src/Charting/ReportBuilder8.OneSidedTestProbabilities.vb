' Runs a two one-sided tests equivalence check on two cells and writes it to the shared Report. A
' three-row header comes first, then one result row: the two one-sided tail probabilities, their
' absolute difference and a verdict. A footnote section follows when the cells have summary data.
' Inputs come from shared fields (Cells, EndRange, Ratio, the limit inputs and Index), and
' intermediate results are kept in fields such as FirstRow, which records the verdict for the
' footnote. Layout is set before PrintReport, and Commit runs last.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder8

        Private Sub WriteOneSidedTestProbabilities()
            Report.FirstSectionTitle = 1
            ' A nonzero _footnoteFlag widens the layout from 7 to 13 columns.
            ReportSettings.LayoutSettings.ColumnCount = If(_footnoteFlag <> 0, 13, 7)
            Report.TitleRuler = _rulers(1)
            ReportPrinter.PrintReport(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(7), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteLabel(StringTable2.GetText(769973), StringTable2.GetText(769973), 0, Report)
            ' Ratio is scaled to a percentage before formatting, so 0.05 becomes 5, and the label
            ' is then appended to a header cell.
            PercentLabel = Strings.Format(100 * Ratio, StringTable2.GetText(824254)) & StringTable2.GetText(809012)
            ReportPrinter.WriteCell("", 0, "", 0, "", 0, "", 0, StringTable2.GetText(856447), 0, Report)
            ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(529533), 0, StringTable2.GetText(856491) & PercentLabel, 0, Report)
            ReportPrinter.WriteCell(StringTable2.GetText(779954), 0, StringTable2.GetText(858266), 0, StringTable2.GetText(858281), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(856506), 0, Report)
            ' Position is reset so the data row starts fresh after the header rows.
            ReportPrinter.SetPosition(Report, 0, 0)

            ' AverageLow pairs Stats(1) of cell 1 with Stats(2) of cell 2, and AverageHigh takes
            ' the crossed pair. With means 10 and 20 in cell 1 and 30 and 40 in cell 2, AverageLow
            ' is (10+40)/2 = 25 and AverageHigh is (20+30)/2 = 25.
            AverageLow = (Cells(1).Stats(1).Mean + Cells(2).Stats(2).Mean) / 2
            AverageHigh = (Cells(1).Stats(2).Mean + Cells(2).Stats(1).Mean) / 2
            ' When Index is nonzero the margins are percentages of AverageLow, otherwise absolute
            ' values. Example: AverageLow 50 with UpperLimitInput 10 gives a margin of 5.
            If Index <> 0 Then
                UpperEquivalenceLimit = AverageLow * (UpperLimitInput / 100)
                LowerEquivalenceLimit = AverageLow * (LowerLimitInput / 100)
            Else
                UpperEquivalenceLimit = UpperLimitInput
                LowerEquivalenceLimit = LowerLimitInput
            End If
            LowerTestT = (AverageHigh - AverageLow - LowerEquivalenceLimit) / EndRange.StandardError
            UpperTestT = (AverageHigh - AverageLow - UpperEquivalenceLimit) / EndRange.StandardError
            ' The lower statistic is negated before lookup, because its test passes on large
            ' positive values while the upper test passes on large negative ones.
            LowerTestP = MathHelper2.TailProbability(-LowerTestT, EndRange.DegreesOfFreedom)
            UpperTestP = MathHelper2.TailProbability(UpperTestT, EndRange.DegreesOfFreedom)
            ' RangeDelta, the absolute gap between the two probabilities, fills the fourth column
            ' and is reused in the footnote.
            RangeDelta = Math.Abs(LowerTestP - UpperTestP)
            ' Abs makes CriticalT positive whatever sign CriticalValue returns, so one value
            ' serves both one-sided tests.
            CriticalT = Math.Abs(MathHelper2.CriticalValue(Ratio, EndRange.DegreesOfFreedom))

            ' Only indices 1 to 5 are filled; index 0 stays unused.
            ReDim FormatArgs(7)
            FormatArgs(1) = StringTable2.GetText(858294)
            FormatArgs(2) = FormatHelpers.FormatNumber(LowerTestP, GroupName)
            FormatArgs(3) = FormatHelpers.FormatNumber(UpperTestP, GroupName)
            FormatArgs(4) = FormatHelpers.FormatNumber(RangeDelta, GroupName)
            ' Equivalence is concluded only when both one-sided statistics pass: the difference is
            ' significantly above LowerEquivalenceLimit and significantly below UpperEquivalenceLimit. Example:
            ' difference 2, LowerEquivalenceLimit -5, margin 5, StandardError 2 gives 3.5 and -1.5, so with
            ' CriticalT 2 it fails.
            If LowerTestT > CriticalT And UpperTestT < -CriticalT Then
                FormatArgs(5) = StringTable2.GetText(275725)
                ' FirstRow keeps the verdict so the footnote can pick matching wording.
                FirstRow = 1
            Else
                FormatArgs(5) = StringTable2.GetText(275732)
                FirstRow = 0
            End If
            ' Only the fourth cell gets Padding.
            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), 0, Report)

            ' Because And does not short-circuit, every condition is evaluated, so both Summary
            ' objects are read even when the flag is zero.
            If Cells(1).Summary.Count > 0 And Cells(2).Summary.Count > 0 And _footnoteFlag <> 0 Then
                ' ReDim replaces any earlier footnotes, and the text lives at index 1.
                ReDim _footnotes(1)
                _footnotes(1) = StringTable2.GetText(858345)
                _footnotes(1) &= StringTable2.GetText(858505)
                _footnotes(1) &= StringTable2.GetText(858695)
                _footnotes(1) &= StringTable2.GetText(857154)
                If FirstRow = 1 Then
                    _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858772), StringTable2.GetText(5584))
                Else
                    _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858791), StringTable2.GetText(5584))
                End If
                ' The cell counts, Ratio and RangeDelta are substituted in turn into the same
                ' footnote string.
                _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
                _footnotes(1) = FormatHelpers.InsertValue(_footnotes(1), StringTable2.GetText(795410), FormatHelpers.FormatNumber(RangeDelta, GroupName), "")
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
            End If
            ' Commit runs on both paths, after the optional footnote section.
            ReportPrinter.Commit(Report)
        End Sub
    End Class
End Namespace
