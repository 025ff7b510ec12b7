' Writes two paged tables into the report: a comparison table with one row for every pair of
' columns, and a per-row table that ends each row with a text bar. Each main method resets Cutoff
' to zero and calls its header writer whenever Cutoff is zero. A heading is therefore printed at
' the start and again after each EndTable page break. The comparison table also adds up three sums
' of squares, which feed closing summary lines when IsCompact is 0. Both main methods finish with
' Commit and then AddSection.
Namespace Charting
Partial Friend NotInheritable Class ClusterAnalysis3

#Region "Constructor Methods"

#End Region 'Constructor Methods

#Region "Public Methods"

#End Region 'Public Methods

#Region "Private Methods"

    ''' <summary>
    ''' Prints the heading of the comparison table, with four column titles when IsCompact is
    ''' nonzero and six when it is 0, matching the widths of the rows that follow.
    ''' </summary>
    Private Sub WriteHeaderRow()

        Header.TitleRuler = Rulers(6)

        ReportPrinter.PrintReport(Header)

        AppHelpers.Tick()

        'Row Heading
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
        ReportPrinter.SetPosition(Header, 1, 1)
        ReportPrinter.WriteTitle(Labels(40), 0, Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(4), Header)

        'Insert the column names
        If (IsCompact = 0) Then
            ReportPrinter.WriteCell("", 0, "", 0, Labels(35), 0, Labels(38), 0, Labels(35), 0, Labels(7), 0, Header)
            ReportPrinter.WriteCell(Labels(29), 0, Labels(32), 0, Labels(28), 0, Labels(28), 0, Labels(39), 0, Labels(39), 0, Header)
        Else
            ReportPrinter.WriteCell("", 0, "", 0, Labels(35), 0, Labels(38), 0, Header)
            ReportPrinter.WriteCell(Labels(29), 0, Labels(32), 0, Labels(28), 0, Labels(28), 0, Header)
        End If
        ReportPrinter.SetPosition(Header, 0, 0)

    End Sub

#End Region 'Private Methods

#Region "Main Method"

    Private Sub WriteComparisonTable()

        'set title in Notepad
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(40))

        ' Counts the unordered pairs, for example ColumnCount 5 gives 10, and caps the count at
        ' 1000 before it sets the report style.
        Spread = ((ColumnCount * (ColumnCount - 1)) / 2)
        If (Spread > 1000) Then
            Spread = 1000
        End If
        ReportSettings.LayoutSettings.ReportStyle = CInt(8 + Spread)

        Cutoff = 0
        CumulativePercent = 0

        Header.FirstSectionTitle = 1

        ' Visits each pair once with the row below the column, so a ColumnCount of 1 or less
        ' writes no rows.
        For CurrentRow = 1 To ColumnCount - 1
            For CurrentColumn = CurrentRow + 1 To ColumnCount
                'Print the first line - describes the order which is printed.
                If (Cutoff = 0) Then
                    WriteHeaderRow()
                End If
                Cutoff = Cutoff + 1

                ' Margin keeps the raw cluster index for Averages, while BlockSize is remapped
                ' through Offsets and used for every other lookup.
                BlockSize = ClusterIndex(CurrentRow, CurrentColumn)
                Margin = BlockSize
                BlockSize = Offsets(BlockSize)
                Counter = BlockStarts(BlockSize)
                Status = BlockEnds(BlockSize)
                ' A nonzero Row takes Sigma from Averages and later writes a four-cell row; Row 0
                ' takes it from Rank and writes six cells.
                If (Row <> 0) Then
                    Sigma = Averages(Margin)
                Else
                    Sigma = Rank(BlockSize)
                End If

                ' The percentage is taken relative to PairValues, falls back to Sigma when
                ' PairValues is zero, and is 0 when both are zero. For example, PairValues 8 and
                ' Sigma 6 give 2 and 25, while PairValues 0 and Sigma 4 give -4 and -100.
                MeanValue = PairValues(BlockSize) - Sigma
                If (PairValues(BlockSize) <> 0.0#) Then
                    Minimum = 100.0# * MeanValue / PairValues(BlockSize)
                Else
                    If (Sigma = 0.0#) Then
                        Minimum = 0.0#
                    Else
                        Minimum = 100.0# * MeanValue / Sigma
                    End If
                End If

                ' These sums are only added to here, never reset, and they feed the summary after
                ' the loop.
                ActualSumSquares = ActualSumSquares + PairValues(BlockSize) * PairValues(BlockSize)
                ResidualSumSquares = ResidualSumSquares + MeanValue * MeanValue

                TotalSumSquares = TotalSumSquares + (Sum - PairValues(BlockSize)) * (Sum - PairValues(BlockSize))

                Formula = CStr(Counter) + StringTable2.GetText(50052) + Aliases(Counter)
                Description = CStr(Status) + StringTable2.GetText(50052) + Aliases(Status)
                If (Row <> 0) Then
                    ReportPrinter.WriteCell(Formula, 0, Description, 0, FormatHelpers.FormatNumber(PairValues(BlockSize), StringTable2.GetText(802553)), Mode, FormatHelpers.FormatNumber(Sigma, StringTable2.GetText(802553)), Mode, Header)
                Else
                    ReportPrinter.WriteCell(Formula, 0, Description, 0, FormatHelpers.FormatNumber(PairValues(BlockSize), StringTable2.GetText(802553)), Mode, FormatHelpers.FormatNumber(Sigma, StringTable2.GetText(802553)), Mode, FormatHelpers.FormatNumber(MeanValue, StringTable2.GetText(802553)), Mode, FormatHelpers.FormatNumber(Minimum, StringTable2.GetText(804256)), Mode, Header)
                End If

                ' Once the layout count reaches MaxCount, the table is closed and Cutoff reset, so
                ' the next pair reprints the heading.
                If (ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount) Then
                    Cutoff = 0
                    ReportPrinter.EndTable(Header)
                End If

            Next CurrentColumn
        Next CurrentRow

        AppHelpers.Tick()

        Formula = ""
        Description = ""
        ' The summary lines are written only in the six-column layout.
        If (IsCompact = 0) Then
            If (ActualSumSquares > 0.0#) Then
                ' Residual over actual variation; for example, 20 over 80 gives 0.25, which later
                ' prints as its square root, 0.5.
                Minimum = ResidualSumSquares / ActualSumSquares
            Else
                Minimum = 0.0#
            End If

            If (TotalSumSquares > 0.0#) Then
                ' The fit is 1 minus residual over total variation, floored at 0. For example,
                ' ResidualSumSquares 20 and TotalSumSquares 80 give 0.75, which prints as 75.
                Maximum = 1.0# - ResidualSumSquares / TotalSumSquares
                If (Maximum < 0.0#) Then Maximum = 0.0#
            Else
                ' With no total variation, the fit counts as complete and prints as 100.
                Maximum = 1.0#
            End If

            Maximum = 100.0# * Maximum

            ReportPrinter.Commit(Header)

            ReportPrinter.ApplyTabsToSelection(Rulers(7), Header)

            ReportPrinter.WriteCell(Labels(27), 0, HighlightRow, Mode, Header)

            ReportPrinter.WriteCell(Labels(25), 0, FormatHelpers.FormatNumber(Baseline, StringTable2.GetText(802553)), Mode, Header)
            ' The residual sum is shown only in the mode whose rows printed the difference column.
            If (Row = 0) Then
                ReportPrinter.WriteCell(Labels(42), 0, FormatHelpers.FormatNumber(ResidualSumSquares, StringTable2.GetText(802553)), Mode, Header)
            End If
            ' Unless Minimum holds exactly -1.7E+308, the printed value is the square root of its
            ' absolute value.
            If (Minimum <> -1.7E+308) Then
                ReportPrinter.WriteCell(Labels(19), 0, FormatHelpers.FormatNumber(System.Math.Sqrt(System.Math.Abs(Minimum)), StringTable2.GetText(802553)), Mode, Header)
            Else
                ReportPrinter.WriteCell(Labels(19), 0, FormatHelpers.FormatNumber(Minimum, StringTable2.GetText(802553)), Mode, Header)
            End If
            ReportPrinter.WriteCell(Labels(43), 0, FormatHelpers.FormatNumber(Maximum, StringTable2.GetText(802553)), Mode, Header)
        End If

        ReportPrinter.Commit(Header)

        ' Registers the finished table as a report section.
        ReportPrinter.AddSection(40, 40, [Option], SectionLists)
    End Sub

#End Region 'Main Method

#Region "Private Methods"

    ''' <summary>
    ''' Prints the per-row table heading, two lines of five column titles each.
    ''' </summary>
    Private Sub WriteSummaryHeader()

        Header.TitleRuler = Rulers(6)

        AppHelpers.Tick()

        ReportPrinter.PrintReport(Header)

        'Row Heading
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Header)
        ReportPrinter.SetPosition(Header, 1, 1)
        ReportPrinter.WriteTitle(Labels(50), 0, Header)
        ReportPrinter.ApplyTabsToSelection(Rulers(8), Header)

        ReportPrinter.WriteCell(Labels(54), 0, Labels(45), 0, "", 0, Labels(53), 0, Labels(9), 0, Header)

        ReportPrinter.WriteCell(Labels(55), 0, Labels(47), 0, Labels(19), 0, Labels(51), 0, Labels(52), 0, Header)
        ReportPrinter.SetPosition(Header, 0, 0)

    End Sub

#End Region 'Private Methods

#Region "Main Method"

    Private Sub WriteHistogramRows()

        'set title in Notepad
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Labels(50))

        ' The report style grows with BaseLines, just as the comparison table's style grows with
        ' the pair count.
        ReportSettings.LayoutSettings.ReportStyle = 5 + BaseLines

        Cutoff = 0
        Header.FirstSectionTitle = 1

        ' Rows run from Pivot to BaseLines inclusive; if Pivot exceeds BaseLines, only the commit
        ' and section happen.
        For CurrentRow = Pivot To BaseLines
            'Print the first line - describes the order which is printed.
            If (Cutoff = 0) Then
                WriteSummaryHeader()
            End If
            Cutoff = Cutoff + 1

            ' The bar length is the magnitude of Centers times 500, rounded by CInt. For example,
            ' 0.03 gives 15 marks, and 0.2 gives 100, which is cut to 48 marks plus a suffix.
            BarCount = CInt(System.Math.Abs(Centers(CurrentRow)) * 500)
            If (BarCount > 0) Then
                If (BarCount <= 50) Then
                    Formula = StringTable2.GetText(272517) + New String("I"c, BarCount)
                Else
                    Formula = StringTable2.GetText(272517) + New String("I"c, 48) + StringTable2.GetText(1008149)
                End If
            Else
                Formula = StringTable2.GetText(272517)
            End If
            ' The label is picked by offsetting the row's ClusterSizes value by 56 into Labels.
            ReportPrinter.WriteCell(CurrentRow, 0, FormatHelpers.FormatNumber(Loadings(CurrentRow), StringTable2.GetText(804256)), Mode, FormatHelpers.FormatNumber(Centers(CurrentRow), StringTable2.GetText(802553)), Mode, Labels(ClusterSizes(CurrentRow) + 56), 0, Formula, 0, Header)

            ' Here the rows are counted locally against MaxCount, unlike the layout count the
            ' comparison table checks.
            If (Cutoff = ReportSettings.LayoutSettings.MaxCount) Then
                Cutoff = 0
                ReportPrinter.EndTable(Header)
            End If

        Next CurrentRow

        ' Clears the shared text fields after the loop.
        Formula = ""
        Description = ""

        ReportPrinter.Commit(Header)

        ReportPrinter.AddSection(40, 40, [Option], SectionLists)
    End Sub

#End Region 'Main Method

End Class
End Namespace
