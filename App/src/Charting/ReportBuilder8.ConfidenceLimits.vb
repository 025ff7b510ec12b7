' Writes a confidence-limits table into Report and decides equivalence by comparing margins with
' two sets of bounds. It prints the report under _rulers(1), applies the _rulers(5) tabs, and
' writes a label and three heading rows. It then derives the equivalence margins from the averaged
' means and writes one verdict row against EndRange and one against ±Slack, followed by a
' Ratio2/Tolerance line. FirstRow and LastRow hold the two verdicts, and the optional footnote
' block reads them later. The margins and FormatArgs must be filled before the rows that print
' them.
Namespace Charting
    Partial Friend NotInheritable Class ReportBuilder8
        ''' <summary>
        ''' Results pass through class fields rather than parameters, so the assignment order within
        ''' this method matters.
        ''' </summary>
        Private Sub WriteConfidenceLimits()
            Report.FirstSectionTitle = 1
            ' A nonzero _footnoteFlag gives spacing 19 and zero gives 8; the same flag later gates
            ' the footnote sections.
            ReportSettings.LayoutSettings.LineSpacing = If(_footnoteFlag <> 0, 19, 8)
            Report.TitleRuler = _rulers(1)
            ' FirstSectionTitle, LineSpacing and TitleRuler are assigned before this call, and the
            ' tabs from _rulers(5) are applied after it.
            ReportPrinter.PrintReport(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(5), Report)

            ' Position (1, 1) is set for the label and heading rows, and position (0, 0) is
            ' restored before the data rows.
            ReportPrinter.SetPosition(Report, 1, 1)

            ReportPrinter.WriteLabel(StringTable2.GetText(769708), StringTable2.GetText(769708), 0, Report)
            ' PercentLabel scales Ratio by 100 before formatting, so a Ratio of 0.95 is formatted
            ' as 95 and gets a suffix appended; the second heading row shows it.
            PercentLabel = Strings.Format(100 * Ratio, StringTable2.GetText(824254)) & StringTable2.GetText(809012)

            ' Each heading row passes seven text/number pairs and then Report; YLabel is appended
            ' to the third and fourth texts of this first row.
            ReportPrinter.WriteCell("", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(476727) & YLabel, 0, StringTable2.GetText(476798) & YLabel, 0, StringTable2.GetText(84038), 0, StringTable2.GetText(856447), 0, "", 0, Report)

            ReportPrinter.WriteCell("", 0, StringTable2.GetText(856468), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(856468), 0, StringTable2.GetText(856491) & PercentLabel, 0, "", 0, Report)

            ReportPrinter.WriteCell(StringTable2.GetText(779954), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(856506), 0, "", 0, Report)

            ReportPrinter.SetPosition(Report, 0, 0)

            ' Each cell contributes a different item: item 1 of cell 1 and item 2 of cell 2. Means
            ' of 48 and 52 give an AverageLow of 50.
            AverageLow = (Cells(1).Items(1).Mean + Cells(2).Items(2).Mean) / 2

            ' When Index is nonzero, both margins are percentages of the averaged mean. For
            ' example, an average of 50 with UpperLimitInput 20 gives 10, and LowerLimitInput -20
            ' gives -10. Otherwise the percentages are used directly as absolute margins.
            If Index <> 0 Then
                UpperEquivalenceLimit = AverageLow * (UpperLimitInput / 100)
                LowerEquivalenceLimit = AverageLow * (LowerLimitInput / 100)
            Else
                UpperEquivalenceLimit = UpperLimitInput
                LowerEquivalenceLimit = LowerLimitInput
            End If

            ' Indices 0 to 7 exist, but only 1 to 6 are filled; both verdict rows overwrite the
            ' same slots.
            ReDim FormatArgs(7)
            FormatArgs(1) = StringTable2.GetText(856531)
            FormatArgs(2) = FormatHelpers.FormatNumber(LowerEquivalenceLimit, FactorName)
            FormatArgs(3) = FormatHelpers.FormatNumber(EndRange.LowerLimit, FactorName)
            FormatArgs(4) = FormatHelpers.FormatNumber(EndRange.UpperLimit, FactorName)
            FormatArgs(5) = FormatHelpers.FormatNumber(UpperEquivalenceLimit, FactorName)
            ' Equivalence is declared only when LowerEquivalenceLimit is strictly below the lower confidence
            ' limit and UpperEquivalenceLimit strictly above the upper one. A limit that equals a bound
            ' gives the non-equivalent text.
            If LowerEquivalenceLimit < EndRange.LowerLimit And UpperEquivalenceLimit > EndRange.UpperLimit Then
                FormatArgs(6) = StringTable2.GetText(275725)
                ' FirstRow keeps the EndRange verdict, and the first footnote uses it to choose
                ' its texts.
                FirstRow = 1
            Else
                FormatArgs(6) = StringTable2.GetText(275732)
                FirstRow = 0
            End If

            ' The last three numeric arguments use Padding where the heading rows used 0.
            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)

            ' The second row repeats the test with the symmetric bounds -Slack and Slack instead
            ' of EndRange. With Slack 4 and margins -10 and 10, both comparisons hold, so LastRow
            ' becomes 1.
            FormatArgs(1) = StringTable2.GetText(856558)
            FormatArgs(2) = FormatHelpers.FormatNumber(LowerEquivalenceLimit, FactorName)
            FormatArgs(3) = FormatHelpers.FormatNumber(-Slack, FactorName)
            FormatArgs(4) = FormatHelpers.FormatNumber(Slack, FactorName)
            FormatArgs(5) = FormatHelpers.FormatNumber(UpperEquivalenceLimit, FactorName)
            If LowerEquivalenceLimit < -Slack And UpperEquivalenceLimit > Slack Then
                FormatArgs(6) = StringTable2.GetText(275725)
                LastRow = 1
            Else
                FormatArgs(6) = StringTable2.GetText(275732)
                LastRow = 0
            End If

            ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)

            ' This row uses the single-pair form of WriteCell, and Caption serves as the format
            ' string for both Ratio2 and Tolerance.
            ReportPrinter.WriteCell(StringTable2.GetText(857860) & Strings.Format(Ratio2, Caption) & StringTable2.GetText(857905) & Strings.Format(Tolerance, Caption) & StringTable2.GetText(172067), 0, Report)

            ' Not applies to the whole comparison, so this reads "_footnoteFlag is not 0". If
            ' either summary is empty or the flag is 0, nothing further is written.
            If Cells(1).Summary.Count > 0 And Cells(2).Summary.Count > 0 And Not _footnoteFlag = 0 Then
                ' ReDim clears any earlier footnotes; only element 1 is used, and it is built
                ' twice in turn.
                ReDim _footnotes(1)
                _footnotes(1) = StringTable2.GetText(856614)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(857926)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(856897)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(856988)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
                ' The verdict picks the pair of texts placed under the two keys; both branches use
                ' the same keys and separator.
                If FirstRow = 1 Then
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857300), StringTable2.GetText(5584))
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857329), StringTable2.GetText(5584))
                Else
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857352), StringTable2.GetText(5584))
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857401), StringTable2.GetText(5584))
                End If
                ' Both counts come from the summaries checked in the gating condition, so they are
                ' at least 1 here.
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Count), StringTable2.GetText(5584))
                ' Ratio is formatted with GroupName, while every limit and bound uses FactorName.
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857450), FormatHelpers.FormatNumber(EndRange.LowerLimit, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857459), FormatHelpers.FormatNumber(EndRange.UpperLimit, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(795392), FormatHelpers.FormatNumber(LowerEquivalenceLimit, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857468), FormatHelpers.FormatNumber(UpperEquivalenceLimit, FactorName), "")

                ' The first section is written with a title text and committed before
                ' _footnotes(1) is rebuilt for the second section.
                RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ReportPrinter.Commit(Report)

                ' Assignment rather than concatenation starts the second footnote afresh; only its
                ' second piece differs from the first.
                _footnotes(1) = StringTable2.GetText(856614)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(858098)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(856897)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(856988)
                _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
                ' LastRow replaces FirstRow here, so the note follows the ±Slack verdict.
                If LastRow = 1 Then
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857300), StringTable2.GetText(5584))
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857329), StringTable2.GetText(5584))
                Else
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857352), StringTable2.GetText(5584))
                    _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857401), StringTable2.GetText(5584))
                End If
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Summary.Count), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
                ' The bounds here are -Slack and Slack, matching the second verdict row, while the
                ' margins are the same as in the first footnote.
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857450), FormatHelpers.FormatNumber(-Slack, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857459), FormatHelpers.FormatNumber(Slack, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(795392), FormatHelpers.FormatNumber(LowerEquivalenceLimit, FactorName), "")
                _footnotes(1) = FormatHelpers.AddField(_footnotes(1), StringTable2.GetText(857468), FormatHelpers.FormatNumber(UpperEquivalenceLimit, FactorName), "")

                ' An empty title is passed here, unlike the first section, and the rest of the
                ' arguments are unchanged.
                RulerReport2.WriteTitleSection(0, "", 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
                ReportPrinter.Commit(Report)
            End If
        End Sub
    End Class
End Namespace
