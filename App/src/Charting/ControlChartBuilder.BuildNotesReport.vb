' Writes the notes report for one variable and phase into the report held by Header: first a
' results table of limits, specification values, z values, percentages and capability indices
' closed by a summary line, then a table that splits the data into seven bins around the mean and
' compares observed with expected counts. Values come from _parameters at index Phase, and labels
' come from _messages and ResourceStrings. Each table follows the same order: PrintReport, set the
' style, SetPosition and WriteLabel for the title, AddSection and ApplyTabsToSelection for the
' columns, then the rows, then Commit. Three test lines close the report, each comparing a
' probability with Alpha to pick one of two messages.
Namespace Charting
Partial Friend NotInheritable Class ControlChartBuilder
    ''' <summary>
    ''' Takes no arguments and reads shared fields instead, so _parameters, Phase, SampleSize,
    ''' Alpha, PageCount, ShapiroW, ShapiroProb, ScratchA and Height must be set before it is
    ''' called; the accumulators it leaves behind, such as TopMargin and TickCount, stay set
    ''' afterwards.
    ''' </summary>
    Private Sub BuildNotesReport()
        'Print the table for results for one variable.

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(139))

        Header.TitleRuler = _rulers(6)

        ReportPrinter.PrintReport(Header)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)

        ' Style 12 is in effect for the whole results table and is switched to 15 only after that
        ' table is committed.
        ReportSettings.LayoutSettings.ReportStyle = 12
        AppHelpers.Tick()

        'Print SampleVariableName
        ReportPrinter.SetPosition(Header, 1, 1)
        Header.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(_messages(139) & TitleFontName, _messages(139) & TitleFontName, 0, Header)

        'Set mask 1 and load Results
        ReportPrinter.AddSection(126, 139, SectionCount, SectionList)
        ReportPrinter.ApplyTabsToSelection(_rulers(3), Header)

        'Print the vertical Variable axis titles
        ReportPrinter.WriteCell(_messages(100), 0, _messages(7), 0, _messages(101), 0, _messages(8), 0, Header)
        'Set Mask 0
        ReportPrinter.SetPosition(Header, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(3), Header)

        'Print the Horizontal Data axis titles
        ReportPrinter.WriteCell(_messages(50), 0, _parameters.cl3Lower(Phase), SampleSize, _parameters.Mean(Phase), SampleSize, _parameters.cl3upper(Phase), SampleSize, Header)
        ReportPrinter.WriteCell(_messages(75), 0, _parameters.cl4lower(Phase), SampleSize, _parameters.Mean(Phase), SampleSize, _parameters.cl4upper(Phase), SampleSize, Header)

        ' ReDim without Preserve empties Cells, so a specification value whose flag is not -1
        ' leaves a blank cell in the row written below.
        ReDim Cells(6)
        ' A flag of -1 is the Visual Basic value of True, so each value is printed only when its
        ' flag is set.
        If _parameters.LowerSpecFlag = -1 Then Cells(1) = _parameters.LowerSpec
        If _parameters.TargetFlag = -1 Then Cells(2) = _parameters.Target
        If _parameters.UpperSpecFlag = -1 Then Cells(3) = _parameters.UpperSpec

        ReportPrinter.WriteCell(_messages(40), 0, Cells(1), SampleSize, Cells(2), SampleSize, Cells(3), SampleSize, Header)


        'Print the Data rows

        ReportPrinter.WriteCell(_messages(41), 0, FormatHelpers.FormatNumber(_parameters.zlower(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.ztarget(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.zupper(Phase), ResourceStrings.GetString(802553)), SampleSize, Header)

        ' The middle column gets an empty string of width 0, so the percentage and Cpk rows carry
        ' only lower and upper values.
        ReportPrinter.WriteCell(_messages(42), 0, FormatHelpers.FormatNumber(_parameters.PrcntLs(Phase), ResourceStrings.GetString(802553)), SampleSize, "", 0, FormatHelpers.FormatNumber(_parameters.PrcntUs(Phase), ResourceStrings.GetString(802553)), SampleSize, Header)
        ReportPrinter.WriteCell(_messages(43), 0, FormatHelpers.FormatNumber(_parameters.Cpk1(Phase), ResourceStrings.GetString(802553)), SampleSize, "", 0, FormatHelpers.FormatNumber(_parameters.Cpk2(Phase), ResourceStrings.GetString(802553)), SampleSize, Header)
        ReportPrinter.WriteCell(_messages(44), 0, FormatHelpers.FormatNumber(_parameters.cpLower(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.CpValues(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.cpUpper(Phase), ResourceStrings.GetString(802553)), SampleSize, Header)

        ReportPrinter.WriteCell(_messages(45), 0, FormatHelpers.FormatNumber(_parameters.cpkLower(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.Cpk(Phase), ResourceStrings.GetString(802553)), SampleSize, FormatHelpers.FormatNumber(_parameters.cpkUpper(Phase), ResourceStrings.GetString(802553)), SampleSize, Header)

        ' The summary line joins capcount, then Sigma, then Alpha, each after its own resource
        ' text.
        TitleText = _messages(38) & ResourceStrings.GetString(519221) & Format(_parameters.capcount(Phase), "")

        ' When SampleSize is nonzero, Sigma goes through CSng before Format and is shown at Single
        ' precision; otherwise the full Double is formatted.
        If SampleSize <> 0 Then
            TitleText = TitleText & ResourceStrings.GetString(875207) & Format(CSng(_parameters.Sigma(Phase)), "")
        Else
            TitleText = TitleText & ResourceStrings.GetString(875207) & Format(_parameters.Sigma(Phase), "")

        End If


        TitleText = TitleText & ResourceStrings.GetString(271949) & _messages(102) & ResourceStrings.GetString(519221) & FormatHelpers.FormatNumber(Alpha, ResourceStrings.GetString(802553))
        ReportPrinter.WriteCell(TitleText, 0, Header)

        'SkipMask @ Table
        ReportPrinter.Commit(Header)
        ReportPrinter.PrintReport(Header)
        ReportSettings.LayoutSettings.ReportStyle = 15

        'Print SampleVariableName, PrecSubHead
        ReportPrinter.SetPosition(Header, 1, 1)
        Header.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(ResourceStrings.GetString(875230), ResourceStrings.GetString(875230), 0, Header)

        ''Set mask 1 and load Intervals
        ReportPrinter.AddSection(127, 103, SectionCount, SectionList)
        ReportPrinter.ApplyTabsToSelection(_rulers(5), Header)
        ' Underline is off for the first label row and set back to -1 before the second, so only
        ' the second row is underlined.
        Header.Underline = 0


        'Print the column labels
        ReportPrinter.WriteRecord(_messages(7), 0, _messages(8), 0, _messages(105), 0, _messages(107), 0, _messages(106), 0, _messages(105), 0, _messages(107), 0, _messages(106), 0, _messages(109), 0, Header)
        Header.Underline = -1

        ReportPrinter.WriteRecord(_messages(104), 0, _messages(104), 0, _messages(38), 0, _messages(38), 0, _messages(38), 0, _messages(108), 0, _messages(108), 0, _messages(108), 0, _messages(115), 0, Header)

        'Print the data categories in column 1 and the corresponding intervals and frequencies.
        'Set mask 0
        ReportPrinter.SetPosition(Header, 0, 0)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), Header)
        ' Reset the accumulators: TopMargin is the chi-square total, TickCount the number of
        ' groups, PooledExpected and PooledObserved the pooled expected and observed counts, Tolerance and
        ' Ratio the running expected and observed totals, and PointCount the 0, 1, 2 state of the
        ' tail fold.
        TopMargin = 0
        TickCount = 0
        PooledExpected = 0
        PooledObserved = 0
        Tolerance = 0
        Ratio = 0
        PointCount = 0

        If _parameters.capcount(Phase) > 0 Then

            ' Buckets 2 to 8 give seven bins. Bucket 2 is the open tail below -2.5 sigma, bucket 8
            ' is the open tail above +2.5 sigma, and buckets 3 to 7 lie between Harmonics(Bucket -
            ' 1) and Harmonics(Bucket).
            For Bucket = 2 To 8

                ReDim Cells(9)
                If Bucket = 2 Then  'First row.
                    ' With Mean 10 and Sigma 2 the boundary is 5. It goes in Cells(2) as an upper
                    ' bound only, with Cells(1) left empty, while the last bin puts 15 in Cells(1)
                    ' only.
                    BinBoundary = -2.5 * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                    Kurtosis = MathHelper2.NormalLowerTail(-2.5)
                    Cells(2) = BinBoundary

                ElseIf Bucket = 8 Then 'Last row.
                    BinBoundary = 2.5 * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                    Kurtosis = 1 - MathHelper2.NormalLowerTail(2.5)
                    Cells(1) = BinBoundary

                Else 'Middle rows
                    ' The bin's share, Kurtosis, is the lower-tail value at Kappa minus the value
                    ' at Omega, the mass between the two bounds.
                    Omega = Harmonics(Bucket - 1)
                    Kappa = Harmonics(Bucket)
                    Eccentricity = MathHelper2.NormalLowerTail(Omega)
                    Centroid = MathHelper2.NormalLowerTail(Kappa)
                    Kurtosis = Centroid - Eccentricity
                    BinBoundary = Omega * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                    BinUpperBoundary = Kappa * _parameters.Sigma(Phase) + _parameters.Mean(Phase)
                    Cells(1) = BinBoundary
                    Cells(2) = BinUpperBoundary
                End If

                ' MinValue is the bin's expected count. With capcount 100 and Kurtosis 0.03 it is
                ' 3, which is not over 5, so it stays in the pool for the next bin unless another
                ' rule closes the group.
                MinValue = Kurtosis * _parameters.capcount(Phase)
                Tolerance = Tolerance + MinValue
                Ratio = Ratio + _parameters.Freq(Phase, Bucket)
                ' Spacing is the fraction of capcount already expected over all bins so far,
                ' unpooled.
                Spacing = Tolerance / _parameters.capcount(Phase)

                PooledExpected = PooledExpected + MinValue
                PooledObserved = PooledObserved + _parameters.Freq(Phase, Bucket)

                ' Once over 0.95, for example a Tolerance of 96 out of 100, the rest of capcount
                ' (4 expected, and capcount minus Ratio observed) goes into the current pool at
                ' once. PointCount 1 makes that pool close as a group on this row.
                If Spacing > 0.95 And PointCount = 0 Then
                    PooledExpected = PooledExpected + _parameters.capcount(Phase) - Tolerance
                    PooledObserved = PooledObserved + _parameters.capcount(Phase) - Ratio
                    PointCount = 1
                End If

                ' Bins are pooled until the pooled expected count is over 5, and the last bin
                ' always closes a group, as does the group that took the remainder, which
                ' already holds the later bins. With PointCount at 2, no later group closes, and
                ' those rows get a zero contribution.
                If (PooledExpected > 5 Or Bucket = 8 Or PointCount = 1) And PointCount < 2 Then
                    TickCount = TickCount + 1
                    ' The group's contribution is the squared difference over the expected count.
                    ' Observed 9 and expected 6 give 9 / 6 = 1.5. Both pools are then reset so the
                    ' next group starts from zero.
                    RightMargin = ((PooledObserved - PooledExpected) * (PooledObserved - PooledExpected)) / PooledExpected
                    PooledExpected = 0
                    PooledObserved = 0
                    If PointCount = 1 Then PointCount = 2
                Else
                    RightMargin = 0
                End If

                ' Only rows that close a group add to TopMargin; the other rows add 0.
                TopMargin = TopMargin + RightMargin

                ' Cells 3 to 5 hold the bin's own observed, expected and difference counts, and
                ' Cells 6 to 8 hold the same as percentages of capcount. Only Cells(9) reflects
                ' pooling.
                Cells(3) = FormatHelpers.FormatNumber(CDbl(_parameters.Freq(Phase, Bucket)), ResourceStrings.GetString(806837))
                Cells(4) = FormatHelpers.FormatNumber(Kurtosis * _parameters.capcount(Phase), ResourceStrings.GetString(806837))
                Bias = _parameters.Freq(Phase, Bucket) - Kurtosis * _parameters.capcount(Phase)
                Cells(5) = FormatHelpers.FormatNumber(Bias, ResourceStrings.GetString(806837))
                Cells(6) = FormatHelpers.FormatNumber(100 * _parameters.Freq(Phase, Bucket) / _parameters.capcount(Phase), ResourceStrings.GetString(806837))
                Cells(7) = FormatHelpers.FormatNumber(100 * Kurtosis, ResourceStrings.GetString(806837))
                ' With capcount 100, 12 observed and Kurtosis 0.10, the percent difference is 12 -
                ' 10 = 2.
                Bias = 100 * _parameters.Freq(Phase, Bucket) / _parameters.capcount(Phase) - 100 * Kurtosis
                Cells(8) = FormatHelpers.FormatNumber(Bias, ResourceStrings.GetString(806837))
                Cells(9) = FormatHelpers.FormatNumber(RightMargin, ResourceStrings.GetString(804256))
                ReportPrinter.WriteRecord(Cells(1), SampleSize, Cells(2), SampleSize, Cells(3), SampleSize, Cells(4), SampleSize, Cells(5), SampleSize, Cells(6), SampleSize, Cells(7), SampleSize, Cells(8), SampleSize, Cells(9), SampleSize, Header)

            Next Bucket
        Else
            ' With no capacity count no bin rows are written, and the totals row below still
            ' prints with a total of 0.
            TopMargin = 0
            RightMargin = 0
        End If

        AppHelpers.Tick()


        'REM Print Titles
        ReDim Cells(9)
        ' The totals row shows capcount as both observed and expected, differences of 0,
        ' percentages of 100, and the summed contributions in TopMargin.
        Cells(3) = FormatHelpers.FormatNumber(_parameters.capcount(Phase), ResourceStrings.GetString(806837))
        Cells(4) = FormatHelpers.FormatNumber(_parameters.capcount(Phase), ResourceStrings.GetString(806837))
        Cells(5) = FormatHelpers.FormatNumber(0, ResourceStrings.GetString(806837))
        Cells(6) = FormatHelpers.FormatNumber(100, ResourceStrings.GetString(806837))
        Cells(7) = FormatHelpers.FormatNumber(100, ResourceStrings.GetString(806837))
        Cells(8) = FormatHelpers.FormatNumber(0, ResourceStrings.GetString(806837))
        Cells(9) = FormatHelpers.FormatNumber(TopMargin, ResourceStrings.GetString(804256))
        ReportPrinter.WriteRecord(_messages(48), 0, ResourceStrings.GetString(50052), 0, Cells(3), SampleSize, Cells(4), SampleSize, Cells(5), SampleSize, Cells(6), SampleSize, Cells(7), SampleSize, Cells(8), SampleSize, Cells(9), SampleSize, Header)
        ReportPrinter.Commit(Header)

        ' The degrees of freedom start at one less than the number of groups and lose one more for
        ' each of FixedMeanInt = 0 and PageCount = 0. Five groups with both zero give 2.
        GroupCount = TickCount - 1

        If _parameters.FixedMeanInt = 0 Then
            GroupCount = GroupCount - 1
        End If

        If PageCount = 0 Then
            GroupCount = GroupCount - 1
        End If


        ' Below 1 degree of freedom, Threshold is set to 0 and no probability is evaluated, so it
        ' falls below any positive Alpha.
        If GroupCount >= 1 Then
            Threshold = 1 - MathHelper2.Evaluate(TopMargin, GroupCount)
        Else
            Threshold = 0
        End If

        ' A value below Alpha picks the first message and any other value picks the second; the
        ' next two tests use the same rule.
        If Threshold < Alpha Then
            TitleText = ResourceStrings.GetString(871826)
        Else
            TitleText = ResourceStrings.GetString(875315)
        End If
        ' The line joins the TopMargin total, the Threshold probability and the chosen message
        ' between fixed resource fragments.
        TitleText = ResourceStrings.GetString(875340) & Format(TopMargin, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(Threshold, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & TitleText & ResourceStrings.GetString(172067)
        ReportPrinter.WriteCell(TitleText, 0, Header)

        ' ShapiroProb and ShapiroW are set outside this method, and the same Alpha rule applies to
        ' them.
        If ShapiroProb < Alpha Then
            TitleText = ResourceStrings.GetString(871826)
        Else
            TitleText = ResourceStrings.GetString(875315)
        End If
        TitleText = ResourceStrings.GetString(875489) & Format(ShapiroW, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(ShapiroProb, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & TitleText & ResourceStrings.GetString(172067)
        ReportPrinter.WriteCell(TitleText, 0, Header)

        ' Height is the probability compared with Alpha, and ScratchA is the statistic printed
        ' beside it, in the same layout as the two lines above.
        If Height < Alpha Then
            TitleText = ResourceStrings.GetString(871826)
        Else
            TitleText = ResourceStrings.GetString(875315)
        End If
        TitleText = ResourceStrings.GetString(875552) & Format(ScratchA, ResourceStrings.GetString(804256)) & ResourceStrings.GetString(875399) & Format(Height, ResourceStrings.GetString(802553)) & ResourceStrings.GetString(875432) & TitleText & ResourceStrings.GetString(172067)
        ReportPrinter.WriteCell(TitleText, 0, Header)
        ' TitleText is cleared before the final Commit, so no summary text carries into later use.
        TitleText = ""
        ReportPrinter.Commit(Header)


    End Sub


End Class
End Namespace
