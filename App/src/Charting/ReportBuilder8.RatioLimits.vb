' Writes a three-row comparison table that judges the two cells against equivalence limits, then
' optionally writes one footnote per row. Each row turns an interval into percentages of
' AverageLow. It then marks the row by whether that interval lies strictly inside the equivalence
' limits. Row one uses EndRange, row two uses plus or minus Slack, and row three solves a
' quadratic built from pooled cell statistics. The table section stores its verdicts in FirstRow,
' LastRow and Precision, and the footnote section reads them afterwards, so the table must be
' written first.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder8

    Private Sub WriteRatioLimits()
        Report.FirstSectionTitle = 1
        ' The wider indent of 25 is used only when footnotes are enabled, which is the same flag
        ' that gates the footnote block near the end.
        ReportSettings.LayoutSettings.Indent = If(_footnoteFlag <> 0, 25, 8)
        Report.TitleRuler = _rulers(1)
        ReportPrinter.PrintReport(Report)
        ' The tab stops come from _rulers(5), while the title uses _rulers(1), so changing either
        ' ruler affects only its own part of the layout.
        ReportPrinter.ApplyTabsToSelection(_rulers(5), Report)
        ReportPrinter.SetPosition(Report, 1, 1)
        ReportPrinter.WriteLabel(StringTable2.GetText(769593), StringTable2.GetText(769593), 0, Report)
        ' Ratio is shown as a percentage. For example, Ratio 0.05 formats 5 with the table pattern
        ' and appends the suffix text. The same Ratio is later passed to TInverse as 1 - Ratio.
        PercentLabel = Strings.Format(100 * Ratio, StringTable2.GetText(824254)) & StringTable2.GetText(809012)
        ' The three header rows each pass seven cells with zero padding. The data rows below also
        ' use seven cells but pass Padding on cells four to six.
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(83975), 0, StringTable2.GetText(476727) & YLabel, 0, StringTable2.GetText(476798) & YLabel, 0, StringTable2.GetText(84038), 0, StringTable2.GetText(856447), 0, "", 0, Report)
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(856468), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(752663), 0, StringTable2.GetText(856468), 0, StringTable2.GetText(856491) & PercentLabel, 0, "", 0, Report)
        ReportPrinter.WriteCell(StringTable2.GetText(779954), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(735577), 0, StringTable2.GetText(856506), 0, "", 0, Report)
        ReportPrinter.SetPosition(Report, 0, 0)
        ' AverageLow is the reference that every percentage divides by. It averages the same two
        ' means as MeanLow, and a zero value makes every percentage below divide by zero.
        AverageLow = (Cells(1).Stats(1).Mean + Cells(2).Stats(2).Mean) / 2
        ' A nonzero Index makes the inputs percentages of AverageLow. For example, AverageLow 50
        ' and UpperLimitInput 20 give an upper limit of 10. Otherwise the inputs are used as
        ' absolute limits.
        If Index <> 0 Then
            UpperEquivalenceLimit = AverageLow * (UpperLimitInput / 100)
            LowerEquivalenceLimit = AverageLow * (LowerLimitInput / 100)
        Else : UpperEquivalenceLimit = UpperLimitInput : LowerEquivalenceLimit = LowerLimitInput
        End If
        ' ReDim clears every slot to Nothing, and only slots 1 to 6 are filled for a row.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(856531)
        ' Each printed value is (x / AverageLow + 1) * 100, meaning the reference plus x as a
        ' percentage of it. For example, LowerEquivalenceLimit -10 with AverageLow 50 prints 80.
        FormatArgs(2) = FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        FormatArgs(3) = FormatHelpers.FormatNumber((EndRange.Lower / AverageLow + 1) * 100, FactorName)
        FormatArgs(4) = FormatHelpers.FormatNumber((EndRange.Upper / AverageLow + 1) * 100, FactorName)
        FormatArgs(5) = FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        ' The row counts as significant only when the whole interval lies strictly inside
        ' (LowerEquivalenceLimit, UpperEquivalenceLimit). FirstRow records this to choose the footnote wording.
        If LowerEquivalenceLimit < EndRange.Lower And UpperEquivalenceLimit > EndRange.Upper Then
            FormatArgs(6) = StringTable2.GetText(275725)
            FirstRow = 1
        Else : FormatArgs(6) = StringTable2.GetText(275732)
            FirstRow = 0
        End If
        ' The first row's verdict text is in slot 6, and the same two text entries serve every
        ' row.
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)
        FormatArgs(1) = StringTable2.GetText(856558)
        FormatArgs(2) = FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        ' The second row's interval is symmetric about zero. For example, Slack 5 with AverageLow
        ' 50 prints 90 and 110.
        FormatArgs(3) = FormatHelpers.FormatNumber((-Slack / AverageLow + 1) * 100, FactorName)
        FormatArgs(4) = FormatHelpers.FormatNumber((Slack / AverageLow + 1) * 100, FactorName)
        FormatArgs(5) = FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        ' Both comparisons are strict, so a limit exactly equal to plus or minus Slack gives
        ' LastRow = 0.
        If LowerEquivalenceLimit < -Slack And UpperEquivalenceLimit > Slack Then
            FormatArgs(6) = StringTable2.GetText(275725)
            LastRow = 1
        Else : FormatArgs(6) = StringTable2.GetText(275732)
            LastRow = 0
        End If
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)
        ' The result is a quarter of 1/n1 + 1/n2, and both counts come from Stats(1). For example,
        ' 10 and 15 rows give (0.1 + 0.0667) / 4, about 0.0417. A zero count divides by zero.
        MeanVarianceFactor = (1 / Cells(1).Stats(1).validRowsCount + 1 / Cells(2).Stats(1).validRowsCount) / 4
        MeanLow = (Cells(1).Stats(1).Mean + Cells(2).Stats(2).Mean) / 2
        ' MeanHigh pairs Stats(2) of the first cell with Stats(1) of the second, which is the
        ' crossing opposite to MeanLow.
        MeanHigh = (Cells(1).Stats(2).Mean + Cells(2).Stats(1).Mean) / 2
        ' With 10 and 15 rows this gives 23 degrees of freedom. If the two counts sum to 2, PooledVarLow,
        ' PooledVarHigh and PooledCov divide by zero.
        PooledDf = Cells(1).Stats(1).validRowsCount + Cells(2).Stats(1).validRowsCount - 2
        ' Each pooled value adds one sum from each cell and divides by PooledDf.
        PooledVarLow = (Cells(1).Stats(1).SumSqX + Cells(2).Stats(1).SumSqY) / PooledDf
        PooledVarHigh = (Cells(2).Stats(1).SumSqY + Cells(1).Stats(1).SumSqX) / PooledDf
        PooledCov = (Cells(2).Stats(1).SumXY + Cells(1).Stats(1).SumXY) / PooledDf
        ' The critical value depends on both Ratio and PooledDf. For example, Ratio 0.05 with 23
        ' degrees of freedom calls TInverse(0.95, 23).
        CriticalTRatio = MathHelper2.TInverse(1 - Ratio, PooledDf)
        ' Each mean is divided by its standard error, the square root of MeanVarianceFactor times
        ' its pooled variance. The guard below compares these ratios with CriticalTRatio.
        TLow = MeanLow / Math.Sqrt(MeanVarianceFactor * PooledVarLow)
        THigh = MeanHigh / Math.Sqrt(MeanVarianceFactor * PooledVarHigh)
        ' Reallocating here keeps the second row's values in slots 3, 4 and 6 from carrying into
        ' the third row.
        ReDim FormatArgs(7)
        FormatArgs(1) = StringTable2.GetText(856585)
        FormatArgs(2) = FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        FormatArgs(5) = FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName)
        ' This row is filled only when both MeanLow and MeanHigh exceed their critical t values.
        ' Otherwise slots 3, 4 and 6 stay Nothing from the ReDim, so those cells print blank.
        ' Precision, RatioLower and RatioUpper then keep whatever they held before.
        If CriticalTRatio < TLow And CriticalTRatio < THigh Then
            ' This term scales all three pooled values in the quadratic coefficients.
            TSquaredFactor = MeanVarianceFactor * CriticalTRatio * CriticalTRatio
            ' When CriticalTRatio is non-negative, the guard above makes MeanLow positive with MeanLow^2 >
            ' TSquaredFactor*PooledVarLow. QuadA is then positive, so RatioLower is the smaller root.
            QuadA = MeanLow * MeanLow - TSquaredFactor * PooledVarLow
            ' QuadHalfB is half the linear coefficient, which is why the root formula below uses
            ' QuadHalfB squared minus QuadA*QuadC with no factor of 4.
            QuadHalfB = TSquaredFactor * PooledCov - MeanLow * MeanHigh
            QuadC = MeanHigh * MeanHigh - TSquaredFactor * PooledVarHigh
            ' QuadA is the divisor for both roots, so a zero value leaves the row blank instead of
            ' dividing by zero.
            If QuadA <> 0 Then
                ' The limits are the roots of QuadA*r^2 + 2*QuadHalfB*r + QuadC = 0. Abs keeps the square
                ' root real, so a negative discriminant is used by its magnitude. RatioLower and RatioUpper
                ' are ratios (1.0 = equal), which is why they are printed as value*100 without the
                ' AverageLow scaling.
                RatioLower = (-QuadHalfB - Math.Sqrt(Math.Abs(QuadHalfB * QuadHalfB - QuadA * QuadC))) / QuadA
                ' Because QuadA is the divisor, a negative QuadA would swap which root is smaller.
                ' The guard above rules that out only when CriticalTRatio is non-negative.
                RatioUpper = (-QuadHalfB + Math.Sqrt(Math.Abs(QuadHalfB * QuadHalfB - QuadA * QuadC))) / QuadA
                FormatArgs(3) = FormatHelpers.FormatNumber(RatioLower * 100, FactorName)
                FormatArgs(4) = FormatHelpers.FormatNumber(RatioUpper * 100, FactorName)
                ' LowerEquivalenceLimit and UpperEquivalenceLimit are turned into ratios here to match RatioLower and
                ' RatioUpper. For example, LowerEquivalenceLimit -20 with AverageLow 100 gives 0.8.
                If LowerEquivalenceLimit / AverageLow + 1 < RatioLower And UpperEquivalenceLimit / AverageLow + 1 > RatioUpper Then
                    FormatArgs(6) = StringTable2.GetText(275725)
                    Precision = 1
                Else : FormatArgs(6) = StringTable2.GetText(275732)
                    Precision = 0
                End If
            End If
        End If
        ' This row is written even when the guard failed. In that case only the label and the two
        ' limit columns appear.
        ReportPrinter.WriteCell(FormatArgs(1), 0, FormatArgs(2), 0, FormatArgs(3), 0, FormatArgs(4), Padding, FormatArgs(5), Padding, FormatArgs(6), Padding, Report)
        ' The footnotes need valid rows in both cells' totals as well as the footnote flag.
        ' Otherwise only the final Commit runs.
        If Cells(1).Total.validRowsCount > 0 And Cells(2).Total.validRowsCount > 0 And _footnoteFlag <> 0 Then
            ' Only index 1 is used, and the same slot is rebuilt for each of the three footnotes.
            ReDim _footnotes(1)
            ' Each footnote template joins five text entries. Only the second entry differs
            ' between the three footnotes, and it selects the wording for the row being described.
            _footnotes(1) = StringTable2.GetText(856614)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856735)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856897)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856988)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
            ' FirstRow picks which pair of texts fills the two verdict placeholders, so this
            ' footnote agrees with the first row's verdict column.
            If FirstRow = 1 Then
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857300), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857329), StringTable2.GetText(5584))
            Else : _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857352), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857401), StringTable2.GetText(5584))
            End If
            ' The row counts here come from each cell's Total, not from the Stats(1) counts used
            ' in the variance factor.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Total.validRowsCount), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Total.validRowsCount), StringTable2.GetText(5584))
            ' Ratio is formatted with GroupName, while the interval ends and limits use
            ' FactorName, the same format as the table cells.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
            ' The interval ends use the same percentage conversion as the first row, so the
            ' footnote repeats the numbers printed in the table.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857450), FormatHelpers.FormatNumber((EndRange.Lower / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857459), FormatHelpers.FormatNumber((EndRange.Upper / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(795392), FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857468), FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            ' Only the first footnote section passes a title text. The later two pass an empty
            ' title, so they appear under the same heading.
            RulerReport2.WriteTitleSection(0, StringTable2.GetText(857477), 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
            ' Each footnote is committed before _footnotes(1) is overwritten with the next
            ' template.
            ReportPrinter.Commit(Report)
            _footnotes(1) = StringTable2.GetText(856614)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857546)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856897)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856988)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
            ' LastRow carries the second row's verdict from the table into this footnote.
            If LastRow = 1 Then
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857300), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857329), StringTable2.GetText(5584))
            Else : _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857352), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857401), StringTable2.GetText(5584))
            End If
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Total.validRowsCount), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Total.validRowsCount), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
            ' The interval ends here are plus and minus Slack, matching the second table row.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857450), FormatHelpers.FormatNumber((-Slack / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857459), FormatHelpers.FormatNumber((Slack / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(795392), FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857468), FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            RulerReport2.WriteTitleSection(0, "", 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
            ReportPrinter.Commit(Report)
            _footnotes(1) = StringTable2.GetText(856614)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857704)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856897)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(856988)
            _footnotes(1) = _footnotes(1) & StringTable2.GetText(857154)
            ' Precision is read as it stands. If the third-row guard failed, it holds whatever
            ' value it had before this call.
            If Precision = 1 Then
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857300), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857329), StringTable2.GetText(5584))
            Else : _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533943), StringTable2.GetText(857352), StringTable2.GetText(5584))
                _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(534082), StringTable2.GetText(857401), StringTable2.GetText(5584))
            End If
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857432), CStr(Cells(1).Total.validRowsCount), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857441), CStr(Cells(2).Total.validRowsCount), StringTable2.GetText(5584))
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(533850), FormatHelpers.FormatNumber(Ratio, GroupName), "")
            ' RatioLower and RatioUpper are already ratios, so they are only multiplied by 100,
            ' with no AverageLow scaling.
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857450), FormatHelpers.FormatNumber(RatioLower * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857459), FormatHelpers.FormatNumber(RatioUpper * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(795392), FormatHelpers.FormatNumber((LowerEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            _footnotes(1) = FormatHelpers.ReplaceField(_footnotes(1), StringTable2.GetText(857468), FormatHelpers.FormatNumber((UpperEquivalenceLimit / AverageLow + 1) * 100, FactorName), "")
            RulerReport2.WriteTitleSection(0, "", 0, 7, _footnotes, 1, 1, _rulers(1), "", Report)
        End If
        ' This final Commit runs on both paths, so the table is committed even when no footnotes
        ' were written.
        ReportPrinter.Commit(Report)
    End Sub

End Class
End Namespace
