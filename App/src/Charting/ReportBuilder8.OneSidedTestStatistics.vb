' Writes a report section for a pair of one-sided tests on the difference between two crossed
' averages. It prints the header rows, averages cell-level means, turns the input limits into
' bounds, derives a statistic and tail probability for each bound, compares both statistics with
' one critical value and writes a result row. When both cells have positive totals and the
' footnote flag is set, it builds a footnote from string-table fragments and fills in the counts,
' ratio and probabilities. The report is committed last.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder8
    ''' <summary>
    ''' Rebuilt on every call; entries 1 to 6 feed the six fields of the result row.
    ''' </summary>
    Private FormatArgs As Object()

    Private Sub WriteOneSidedTestStatistics()
        Report.FirstSectionTitle = 1
        With ReportSettings.LayoutSettings
            ' The same footnote flag also decides at the end whether the footnote section is
            ' written.
            .TitleFormat = If(_footnoteFlag <> 0, 17, 7)
        End With
        Report.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(Report)
        ReportPrinter.ApplyTabsToSelection(_rulers(6), Report)
        ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.WriteLabel(StringTable2.GetText(769463), StringTable2.GetText(769463), 0, Report)

        ' A Ratio of 0.05 gives 5 before formatting; the label is reused in both header rows.
        PercentLabel = Strings.Format(100 * Ratio, StringTable2.GetText(824254)) & StringTable2.GetText(809012)
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, PercentLabel, 0, "", 0, StringTable2.GetText(856447), 0, "", 0, Report)
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(256984), 0, StringTable2.GetText(256984), 0, StringTable2.GetText(858830), 0, "", 0, StringTable2.GetText(856491) & PercentLabel, 0, "", 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(779954), 0, StringTable2.GetText(530542), 0, StringTable2.GetText(530542), 0, StringTable2.GetText(530542), 0, StringTable2.GetText(527415), 0, StringTable2.GetText(856506), 0, "", 0, Report)
        ReportPrinter.SetPosition(Report, 0, 0)

        ' Each average pairs level 1 of one cell with level 2 of the other, so means of 9 and 11
        ' give 10.
        AverageLow = (Cells(1).Levels(1).Mean + Cells(2).Levels(2).Mean) / 2
        AverageHigh = (Cells(1).Levels(2).Mean + Cells(2).Levels(1).Mean) / 2

        ' A nonzero Index treats the inputs as percentages of AverageLow; zero uses them as
        ' absolute bounds.
        If Index <> 0 Then
            UpperEquivalenceLimit = AverageLow * (UpperLimitInput / 100)
            LowerEquivalenceLimit = AverageLow * (LowerLimitInput / 100)
        Else
            UpperEquivalenceLimit = UpperLimitInput
            LowerEquivalenceLimit = LowerLimitInput
        End If

        ' Example: AverageLow 10, inputs -20 and 20 as percentages give bounds -2 and 2; with
        ' AverageHigh 10.5 and Ceiling 0.5, LowerTestT is 5 and UpperTestT is -3.
        LowerTestT = (AverageHigh - AverageLow - LowerEquivalenceLimit) / EndRange.Ceiling
        UpperTestT = (AverageHigh - AverageLow - UpperEquivalenceLimit) / EndRange.Ceiling

        ' The lower statistic is negated so both probabilities come from the same tail function in
        ' their own test's direction.
        LowerTestP = MathHelper2.TailProbability(-LowerTestT, EndRange.Increment)
        UpperTestP = MathHelper2.TailProbability(UpperTestT, EndRange.Increment)
        RangeDelta = Math.Abs(LowerTestP - UpperTestP)
        ' Taking the absolute value makes the sign of CriticalValue irrelevant, since it is
        ' compared against both +CriticalT and -CriticalT.
        CriticalT = Math.Abs(MathHelper2.CriticalValue(Ratio, EndRange.Increment))

        FormatArgs = New Object(7) {}
        FormatArgs(1) = StringTable2.GetText(858843)
        FormatArgs(2) = FormatHelpers.FormatNumber(LowerTestT, Caption)
        FormatArgs(3) = FormatHelpers.FormatNumber(UpperTestT, Caption)
        FormatArgs(4) = FormatHelpers.FormatNumber(CriticalT, Caption)
        FormatArgs(5) = FormatHelpers.FormatNumber(EndRange.Increment, StringTable2.GetText(5584))

        ' Both statistics must lie beyond the critical value on their own side; with the example
        ' above and CriticalT 2, 5 > 2 and -3 < -2 give FirstRow 1.
        If LowerTestT > CriticalT And UpperTestT < -CriticalT Then
            FormatArgs(6) = StringTable2.GetText(275725)
            FirstRow = 1
        Else
            FormatArgs(6) = StringTable2.GetText(275732)
            FirstRow = 0
        End If

        ' The first three fields get no padding and the last three get Padding.
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)

        ' A zero total in either cell skips the footnote entirely, but the report is still
        ' committed.
        If Cells(1).Summary.Total > 0 And Cells(2).Summary.Total > 0 And Not (_footnoteFlag = 0) Then
            _footnotes = New String(1) {}
            _footnotes(1) = StringTable2.GetText(858345)
            _footnotes(1) &= StringTable2.GetText(858900)
            _footnotes(1) &= StringTable2.GetText(859230)
            _footnotes(1) &= StringTable2.GetText(859494)
            _footnotes(1) &= StringTable2.GetText(858695)
            _footnotes(1) &= StringTable2.GetText(857154)

            ' FirstRow, set by the test outcome, picks which wording fills the two outcome fields.
            If FirstRow = 1 Then
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858772), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(859503), StringTable2.GetText(5584))
            Else
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858791), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(859851), StringTable2.GetText(5584))
            End If

            ' Counts are written as plain text, while the ratio and probabilities use the
            ' GroupName format.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Total), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Total), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(795410), FormatHelpers.FormatNumber(LowerTestP, GroupName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(860097), FormatHelpers.FormatNumber(UpperTestP, GroupName), "")

            RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
        End If

        ReportPrinter.Commit(Report)
    End Sub

End Class
End Namespace
