' Writes the analyzer's text report. WriteReport adds a section for each nonzero count and fills
' it with WriteSection, WriteSummaryTable, BuildPage or WriteRepeatedSection, then plots, writes
' comments and stores per-record results. The table writers page the same way: StepCount counts
' rows, and whenever it is zero a title and a two-line column header are printed through
' ReportPrinter on the shared HeKind. MaxIterations and SectionStart are set by WriteReport just
' before a call and choose the variant the callee writes.
Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    ''' <summary>
    ''' Writes a ranked-values table. MaxIterations 3 lists SortedIndices against Centroids for rows
    ''' Limit to MinCases, and any other value lists Ranks against PartialSums for rows 1 to
    ''' BinCount.
    ''' </summary>
    Private Sub WriteSection()

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(2))

        If MaxIterations = 3 Then
            ColumnCount = Limit
            RowIndex = MinCases
        Else
            ColumnCount = 1
            RowIndex = BinCount
        End If

        ' The layout gets seven columns plus one per bin, whichever row range is used.
        Tolerances.PageLayout.ColumnCount = 7 + BinCount
        ' Starting at zero makes the first pass print the header.
        StepCount = 0
        HeKind.FirstSectionTitle = 1

        For SampleIndex = ColumnCount To RowIndex

            ' A zero count starts a page: the title, tab rulers and both header rows are printed
            ' before the next data row, the first header row with Underline 0 and the second with
            ' -1.
            If StepCount = 0 Then
                HeKind.TitleRuler = _rulers(6)
                AppHelpers.Tick()
                ReportPrinter.PrintReport(HeKind)
                ReportPrinter.ApplyTabsToSelection(_rulers(1), HeKind)
                ReportPrinter.SetPosition(HeKind, 1, 1)
                ' Mode 2 reuses the message just logged as its title, and other modes use message
                ' 32.
                If MaxIterations = 2 Then
                    ReportPrinter.WriteTitle(_messages(2), 0, HeKind)
                Else
                    ReportPrinter.WriteTitle(_messages(32), 0, HeKind)
                End If
                ReportPrinter.ApplyTabsToSelection(_rulers(9), HeKind)
                HeKind.Underline = 0
                ReportPrinter.WriteCell(_messages(8), 0, _messages(6), 0, _messages(4), 0, _messages(9), 0, HeKind)
                HeKind.Underline = -1
                ReportPrinter.WriteCell(_messages(3), 0, _messages(7), 0, _messages(5), 0, _messages(58), 0, HeKind)
                ReportPrinter.SetPosition(HeKind, 0, 0)
                ReportPrinter.ApplyTabsToSelection(_rulers(5), HeKind)
            End If

            StepCount += 1

            If MaxIterations = 2 Then
                ' Each row shows the formatted value and a bar that BuildLevelBar makes from the
                ' same value with the arguments 100 and 30.
                ReportTitle = FormatHelpers.BuildLevelBar(PartialSums(SampleIndex), 100, 30)
                ReportPrinter.WriteCell(SampleIndex, 0, CStr(Ranks(SampleIndex)), ObservationCount, FormatHelpers.FormatNumber(PartialSums(SampleIndex), ResourceStrings.GetString(804256)), ObservationCount, ReportTitle, 0, HeKind)
                ' Resetting StepCount after MaxCount rows, or at EndRow, forces a new header on
                ' the next pass. With MaxCount 20 and rows 1 to 45, headers come before rows 1, 21
                ' and 41. This branch also calls EndTable.
                If StepCount = ReportSettings.LayoutSettings.MaxCount Or SampleIndex = EndRow Then
                    StepCount = 0
                    ReportPrinter.EndTable(HeKind)
                End If
            Else
                ReportTitle = FormatHelpers.BuildLevelBar(Centroids(SampleIndex), 100, 30)
                ReportPrinter.WriteCell(CStr(SortedIndices(SampleIndex)), 0, SampleIndex, ObservationCount, FormatHelpers.FormatNumber(Centroids(SampleIndex), ResourceStrings.GetString(804256)), ObservationCount, ReportTitle, 0, HeKind)
                If StepCount = ReportSettings.LayoutSettings.MaxCount Or SampleIndex = EndRow Then
                    StepCount = 0
                End If
            End If

        Next

        ReportPrinter.Commit(HeKind)

    End Sub

    ''' <summary>
    ''' Writes one analysis-of-variance row per variable, with paging like WriteSection.
    ''' ComputeStatistics runs before any row is computed.
    ''' </summary>
    Private Sub WriteSummaryTable()

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(22))

        Tolerances.PageLayout.ColumnCount = 7 + VariableTotal
        StepCount = 0
        ComputeStatistics()
        HeKind.FirstSectionTitle = 1

        For SampleIndex = 1 To VariableTotal

            If StepCount = 0 Then
                HeKind.TitleRuler = _rulers(6)
                AppHelpers.Tick()
                ReportPrinter.PrintReport(HeKind)
                ReportPrinter.ApplyTabsToSelection(_rulers(1), HeKind)
                ReportPrinter.SetPosition(HeKind, 1, 1)
                ReportPrinter.WriteTitle(_messages(22), 0, HeKind)
                ReportPrinter.ApplyTabsToSelection(_rulers(4), HeKind)
                HeKind.Underline = 0
                ReportPrinter.WriteCell("", 0, "", 0, "", 0, _messages(25), 0, _messages(27), 0, "", 0, _messages(57), 0, HeKind)
                HeKind.Underline = -1
                ReportPrinter.WriteCell(_messages(13), 0, _messages(23), 0, _messages(24), 0, _messages(26), 0, _messages(26), 0, _messages(28), 0, _messages(29), 0, HeKind)
                ReportPrinter.SetPosition(HeKind, 0, 0)
                ReportPrinter.ApplyTabsToSelection(_rulers(2), HeKind)
            End If

            StepCount += 1

            ' BetweenDF is the number of groups minus one and WithinDF is this variable's case total
            ' minus the groups. For example, InputPosition 3 and Contingency 30 give 2 and 27.
            BetweenDF = InputPosition - 1
            WithinDF = Contingency(0, SampleIndex) - InputPosition
            ' ReDim clears the cells on each pass, so a variable whose degrees of freedom are not
            ' both positive gets a row with its name and blank columns instead of the previous
            ' variable's numbers.
            ReDim ColumnValues(6)

            ' Example: BetweenDF 2, WithinDF 27, YValues 130 and XValues 54 give a between mean
            ' square of (130-54)/2 = 38, a within mean square of 54/27 = 2, and an FRatio of 19.
            If BetweenDF > 0 And WithinDF > 0 Then
                If BetweenDF > 0 Then
                    BetweenMeanSquare = (YValues(SampleIndex) - XValues(SampleIndex)) / (InputPosition - 1)
                Else
                    BetweenMeanSquare = 0
                End If
                If WithinDF > 0 Then
                    WithinMeanSquare = XValues(SampleIndex) / (Contingency(0, SampleIndex) - InputPosition)
                Else
                    WithinMeanSquare = 0
                End If
                ' A zero within mean square sets FRatio to 0 instead of dividing by zero.
                If WithinMeanSquare > 0 Then
                    FRatio = BetweenMeanSquare / WithinMeanSquare
                Else
                    FRatio = 0
                End If
                ' The probability is the upper tail of the F distribution at FRatio with BetweenDF and
                ' WithinDF degrees of freedom.
                PValue = 1 - MathHelper2.CumulativeF(FRatio, BetweenDF, WithinDF)
                ColumnValues(1) = BetweenDF
                ColumnValues(2) = WithinDF
                ColumnValues(3) = BetweenMeanSquare
                ColumnValues(4) = WithinMeanSquare
                ' Only FRatio and PValue are formatted, each with its own format string, and the
                ' degrees of freedom and mean squares are written as they are.
                ColumnValues(5) = FormatHelpers.FormatNumber(FRatio, ResourceStrings.GetString(804256))
                ColumnValues(6) = FormatHelpers.FormatNumber(PValue, ResourceStrings.GetString(802553))
            End If

            ReportPrinter.WriteCell(CategoryNames(SampleIndex), 0, ColumnValues(1), ObservationCount, ColumnValues(2), ObservationCount, ColumnValues(3), ObservationCount, ColumnValues(4), ObservationCount, ColumnValues(5), ObservationCount, ColumnValues(6), ObservationCount, HeKind)

            ' This uses the same page-break rule as WriteSection and ends at VariableTotal.
            If StepCount = ReportSettings.LayoutSettings.MaxCount Or SampleIndex = VariableTotal Then
                StepCount = 0
            End If

        Next

        ReportPrinter.Commit(HeKind)
        AppHelpers.Tick()

    End Sub

    ''' <summary>
    ''' Unless PairIndex is zero, passes each record's PrimaryCluster and CurrentRow to
    ''' StoreResultValue, with PairCounts as the target and FieldWidths(1) set to 1.
    ''' </summary>
    Private Sub PaginateCells()

        If PairIndex = 0 Then
            Exit Sub
        End If

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(49))

        FieldWidths(1) = 1

        For PositiveCount = 1 To _recordCount
            ' Every thousandth record, such as 1000 or 2000, calls Tick and logs the count
            ' reached.
            If PositiveCount Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, ResourceStrings.GetString(268331) & CStr(PositiveCount))
            End If
            ExportHelpers.StoreResultValue(_records(PositiveCount).PrimaryCluster, 1, 1, _records(PositiveCount).CurrentRow, FieldWidths, PairCounts)
        Next

    End Sub

    Private Sub WriteReport()

        '**********************************************
        'Generate Report
        '**********************************************

        Tolerances.PageLayout.PageIndex = 0

        ' Each block registers its section with AddSection before writing it, and sets
        ' MaxIterations or SectionStart first because the writer reads that value.
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(33))

        ' ValueCount and AnchorColumn both lead to WriteSection, in modes 3 and 2. LineCount,
        ' ScatterCount and SectionCount choose BuildPage variants 1, 2 and 3.
        If ValueCount <> 0 Then
            ReportPrinter.AddSection(50, 32, ResidualCount, Sections)
            MaxIterations = 3
            WriteSection()
        End If
        If AnchorColumn <> 0 Then
            ReportPrinter.AddSection(51, 2, ResidualCount, Sections)
            MaxIterations = 2
            WriteSection()
        End If
        If LineCount <> 0 Then
            ReportPrinter.AddSection(52, 10, ResidualCount, Sections)
            SectionStart = 1
            BuildPage()
        End If
        If ScatterCount <> 0 Then
            ReportPrinter.AddSection(53, 14, ResidualCount, Sections)
            SectionStart = 2
            BuildPage()
        End If
        If AnchorRow <> 0 Then
            ReportPrinter.AddSection(28, 22, ResidualCount, Sections)
            WriteSummaryTable()
        End If
        If SectionCount <> 0 Then
            ReportPrinter.AddSection(54, 15, ResidualCount, Sections)
            SectionStart = 3
            BuildPage()
        End If
        If ColumnPosition <> 0 Then
            ReportPrinter.AddSection(55, 20, ResidualCount, Sections)
            WriteRepeatedSection()
        End If

        ' These closing steps run even when every count is zero, and PaginateCells makes its own
        ' PairIndex check.
        PlotAllPairs()
        AppHelpers.Tick()
        WriteComments()
        AppHelpers.Tick()
        PaginateCells()
        AppHelpers.Tick()

    End Sub

End Class
End Namespace
