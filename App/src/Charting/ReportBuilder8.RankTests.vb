' Writes a three-row header and one result row comparing two rank tests, then optionally a
' footnote, and finally commits the report. Each test supplies a rank sum and a probability: the
' exact value when it has no tie sets, otherwise the zProbcc value. FirstRow, LowerLimit,
' UpperLimit, FormatArgs and _footnotes are class fields overwritten on every call.
Namespace Charting
NotInheritable Partial Friend Class ReportBuilder8


    'Print the Right-Hand Column Main Results
    Private Sub WriteRankTests()
        Report.FirstSectionTitle = 1
        With ReportSettings.LayoutSettings
            ' With footnotes enabled the width is 6 + 10 = 16, otherwise 6.
            .ColumnWidth = If(_footnoteFlag <> 0, 6 + 10 * 1, 6)
        End With

        ' The title ruler must be set before PrintReport, and ruler 8's tabs are applied only
        ' after it.
        Report.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(Report)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), Report)

        ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.WriteLabel(StringTable2.GetText(770088), StringTable2.GetText(770088), 0, Report)

        ' The percentage is 100 * Ratio, so a Ratio of 0.05 formats the number 5 before the suffix
        ' text is appended; it is shown in the second header row.
        PercentLabel = Strings.Format(100 * Ratio, StringTable2.GetText(824254)) & StringTable2.GetText(809012)

        ' Each header row has seven text cells, each followed by a padding argument of 0.
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, StringTable2.GetText(84038), 0, StringTable2.GetText(856447), 0, "", 0, Report)

        ReportPrinter.WriteCell("", 0, StringTable2.GetText(616501), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(616501), 0, StringTable2.GetText(529533), 0, StringTable2.GetText(856491) & PercentLabel, 0, "", 0, Report)

        ReportPrinter.WriteCell(StringTable2.GetText(779954), 0, StringTable2.GetText(714406), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(714406), 0, StringTable2.GetText(527484), 0, StringTable2.GetText(856506), 0, "", 0, Report)

        ReportPrinter.SetPosition(Report, 0, 0)

        ' The second test feeds the lower-side column and the first test feeds the upper-side
        ' column.
        SecondRankSum = SecondTest.SumRanks(1)
        FirstRankSum = FirstTest.SumRanks(1)

        ' No tie sets means the upper exact probability is used; any tie set switches to the
        ' corrected z probability.
        If SecondTest.NumTieSets = 0 Then
            LowerLimit = SecondTest.ExactProb.Upper
        Else
            LowerLimit = SecondTest.zProbcc.Upper
        End If

        If FirstTest.NumTieSets = 0 Then
            UpperLimit = FirstTest.ExactProb.Lower
        Else
            UpperLimit = FirstTest.zProbcc.Lower
        End If

        ' Indices 0 to 7 exist, but only 1 to 6 are filled.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(860106)
        FormatArgs(2) = FormatHelpers.FormatNumber(SecondRankSum, Caption)
        FormatArgs(3) = FormatHelpers.FormatNumber(LowerLimit, GroupName)
        FormatArgs(4) = FormatHelpers.FormatNumber(FirstRankSum, Caption)
        FormatArgs(5) = FormatHelpers.FormatNumber(UpperLimit, GroupName)


        ' Both values must be below Ratio / 2; with Ratio 0.05 the threshold is 0.025, so 0.01 and
        ' 0.02 give FirstRow 1, while 0.01 and 0.03 give FirstRow 0.
        If LowerLimit < Ratio / 2 And UpperLimit < Ratio / 2 Then
            FormatArgs(6) = StringTable2.GetText(275725)
            FirstRow = 1
        Else
            FormatArgs(6) = StringTable2.GetText(275732)
            FirstRow = 0
        End If

        ' Unlike the header rows, the last three cells use Padding.
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)

        ' VB's And is not short-circuit, so both Summary counts are read even when the footnote
        ' flag is 0.
        If Cells(1).Summary.Count > 0 And Cells(2).Summary.Count > 0 And _footnoteFlag <> 0 Then

            ' Any earlier footnote is discarded and a single entry is rebuilt at index 1.
            ReDim _footnotes(1)
            _footnotes(1) = StringTable2.GetText(858345)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(860143)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(860621)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(859494)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(858695)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
            If FirstRow = 1 Then
                ' FirstRow selects the replacement texts, so the footnote follows the same branch
                ' as the row's last cell.
                _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858772), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(859503), StringTable2.GetText(5584))
            Else
                _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(858791), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(859851), StringTable2.GetText(5584))
            End If

            _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Count), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Count), StringTable2.GetText(5584))
            ' The numeric values are inserted with an empty final argument, unlike the counts
            ' above.
            _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
            _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(795410), FormatHelpers.FormatNumber(LowerLimit, GroupName), "")
            _footnotes(1) = FormatHelpers.ReplaceText(_footnotes(1), StringTable2.GetText(860097), FormatHelpers.FormatNumber(UpperLimit, GroupName), "")

            RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)

        End If


        ' The commit runs whether or not a footnote was written.
        ReportPrinter.Commit(Report)

    End Sub

End Class
End Namespace
