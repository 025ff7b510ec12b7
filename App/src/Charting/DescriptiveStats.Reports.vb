' Builds two printable matrix reports from `_currentItem`: a primary one and a secondary one, and
' hands each to `MatrixPrinter.ConfigurePrint`. Both methods run the same sequence. They copy the
' shared layout fields into a fresh `MatrixTable` and treat each nonzero entry of
' `_columnWidths(1..4)` as one enabled statistic block. They then size the table, fill each
' enabled block through the matching fill routine, label the blocks, and append three summary
' corner lines. The first argument to the fill routines selects the data set: 0 for primary, 1 for
' secondary.
Namespace Charting

    Partial Friend NotInheritable Class DescriptiveStats




        ''' <summary>
        ''' Builds the primary report. Row and column counts come from `_currentItem`, and the fill
        ''' routines receive selector 0.
        ''' </summary>
        Private Sub BuildPrimaryReport()
            Dim table As MatrixPrinter.MatrixTable
            table.Initialize()
            ' Only these three modes set a section title. Any other mode leaves `SectionTitle2` as
            ' `Initialize` left it.
            Select Case _currentItem.Mode

                Case ProbabilityCalculator.ComputeMode.Labelled
                    table.SectionTitle2 = StringTable2.GetText(1177489) + _currentItem.ItemLabel + _codeSuffix
                Case ProbabilityCalculator.ComputeMode.Detailed, ProbabilityCalculator.ComputeMode.Ratios
                    table.SectionTitle2 = StringTable2.GetText(1177576) + _codeSuffix
            End Select
            table.HeaderStyle = _headerStyle
            table.ColumnJustify = CInt(_columnJustify)
            table.WidthMode = _widthMode
            table.CustomWidthsText = _customWidthsText
            table.NumHeaders2 = _columnCount
            table.DoubleSpace2 = True
            table.ColumnHeading2 = StringTable2.GetText(1177615)
            table.CornerLabel = StringTable2.GetText(406829)
            ' Counts the enabled statistic blocks. When none is enabled, the method returns before
            ' `ConfigurePrint`, so no report is produced.
            Dim activeCount As Integer = 0
            For i As Integer = 1 To 4
                If _columnWidths(i) <> 0 Then activeCount += 1
            Next
            If activeCount = 0 Then Exit Sub
            table.Resize(activeCount, _currentItem.RowCount, _currentItem.ColumnCount)
            For i As Integer = 1 To _currentItem.RowCount
                table.RowLabelValues(i) = _currentItem.RowNames(i)
            Next
            ' Labelled mode writes exactly two header values whatever `ColumnCount` is. Detailed
            ' and Ratios copy one header per column name.
            Select Case _currentItem.Mode
                Case ProbabilityCalculator.ComputeMode.Labelled
                    table.HeaderValues(1) = StringTable2.GetText(1177636) + _currentItem.ItemLabel

                    table.HeaderValues(2) = StringTable2.GetText(1177667) + _currentItem.ItemLabel
                Case ProbabilityCalculator.ComputeMode.Detailed
                    For i As Integer = 1 To _currentItem.ColumnCount
                        table.HeaderValues(i) = _currentItem.ColumnNames(i)
                    Next
                Case ProbabilityCalculator.ComputeMode.Ratios
                    For i As Integer = 1 To _currentItem.ColumnCount
                        table.HeaderValues(i) = _currentItem.ColumnNames(i)
                    Next
            End Select
            ' `blockIndex` packs the enabled statistics into consecutive block slots. For example,
            ' widths (5,0,7,0) put sums in block 1 and column percentages in block 2. Statistics 2
            ' and 4 get no block.
            Dim blockIndex As Integer = 0
            For j As Integer = 1 To 4
                If _columnWidths(j) <> 0 Then
                    blockIndex += 1
                    Select Case j
                        Case 1
                            AccumulateSums(0, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals)
                        Case 2
                            FillRowPercentages(0, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                        Case 3
                            FillColumnPercentages(0, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                        Case 4
                            FillTotalPercentages(0, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                    End Select
                End If
            Next
            ' `rowTitles` is indexed by statistic number, matching `j` in the fill loop. Entries 2
            ' and 3 append the table's own column heading or corner label to a shared prefix.
            Dim rowTitles(4) As String
            rowTitles(1) = StringTable2.GetText(663925)
            rowTitles(2) = StringTable2.GetText(1081160) + table.ColumnHeading2
            rowTitles(3) = StringTable2.GetText(1081160) + table.CornerLabel
            rowTitles(4) = StringTable2.GetText(841408)
            ' With several blocks, each block gets its title through `RowLabels2`, sized by
            ' `BlockCount`, and double spacing stays on. With a single block, the loop makes
            ' exactly one assignment: that block's title becomes corner text 1, and double spacing
            ' is turned off.
            If activeCount > 1 Then
                blockIndex = 0
                ReDim table.RowLabels2(table.BlockCount)
                For i As Integer = 1 To 4
                    If _columnWidths(i) <> 0 Then
                        blockIndex += 1
                        table.RowLabels2(blockIndex) = rowTitles(i)
                    End If
                Next
                table.DoubleSpace2 = True
            Else
                table.CornerTextCount = 1
                ReDim table.CornerTexts(1)
                For i As Integer = 1 To 4
                    If _columnWidths(i) <> 0 Then
                        table.CornerTexts(1) = StringTable2.GetText(1177698) + rowTitles(i)
                    End If
                Next
                table.DoubleSpace2 = False
            End If
            ' Three summary lines are appended after whatever corner texts are already counted.
            ' `ReDim Preserve` keeps a single-block title at index 1. For example, a count of 1
            ' becomes 4, and the lines land at indexes 2, 3 and 4.
            table.CornerTextCount += 3
            ReDim Preserve table.CornerTexts(table.CornerTextCount)
            ' The total and the count are formatted with zero decimals. The probability is
            ' formatted with `_defaultText` as the second argument instead.
            table.CornerTexts(table.CornerTextCount - 2) = StringTable2.GetText(1177719) + FormatHelpers.FormatNumber(_currentItem.PrimaryTotal, 0)
            table.CornerTexts(table.CornerTextCount - 1) = StringTable2.GetText(1177780) + FormatHelpers.FormatNumber(_currentItem.PrimaryCount, 0)
            table.CornerTexts(table.CornerTextCount) = StringTable2.GetText(1177841) + FormatHelpers.FormatNumber(_currentItem.PrimaryProb, _defaultText)
            Call MatrixPrinter.ConfigurePrint(table, _heType)
        End Sub
        ''' <summary>
        ''' Builds the secondary report with the same flow. Rows come from the secondary row names,
        ''' there are always two columns with fixed headers, and the fill routines receive selector
        ''' 1. The title does not depend on `Mode`.
        ''' </summary>
        Private Sub BuildSecondaryReport()
            Dim table As MatrixPrinter.MatrixTable
            table.Initialize()
            table.SectionTitle2 = StringTable2.GetText(1177906) + _codeSuffix
            table.HeaderStyle = _headerStyle
            table.ColumnJustify = CInt(_columnJustify)
            table.WidthMode = _widthMode
            table.CustomWidthsText = _customWidthsText
            table.NumHeaders2 = _columnCount
            table.DoubleSpace2 = True
            table.ColumnHeading2 = StringTable2.GetText(1177615)
            table.CornerLabel = StringTable2.GetText(406829)
            Dim activeCount As Integer = 0
            For i As Integer = 1 To 4
                If _columnWidths(i) <> 0 Then activeCount += 1
            Next
            ' The early exit when no block is enabled skips printing, as it does in the primary
            ' report.
            If activeCount = 0 Then Exit Sub
            ' The column count is fixed at 2, so it matches the two header values set just below.
            ' The row count comes from `SecondaryRowCount`.
            table.Resize(activeCount, _currentItem.SecondaryRowCount, 2)
            For i As Integer = 1 To _currentItem.SecondaryRowCount
                table.RowLabelValues(i) = _currentItem.SecondaryRowNames(i)
            Next
            table.HeaderValues(1) = StringTable2.GetText(1177975)
            table.HeaderValues(2) = StringTable2.GetText(1177990)
            Dim blockIndex As Integer = 0
            For j As Integer = 1 To 4
                If _columnWidths(j) <> 0 Then
                    blockIndex += 1
                    ' Case numbers follow the same statistic order as the primary report, so the
                    ' slot packing and `rowTitles` indexes line up identically.
                    Select Case j
                        Case 1
                            AccumulateSums(1, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals)
                        Case 2
                            FillRowPercentages(1, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                        Case 3
                            FillColumnPercentages(1, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                        Case 4
                            FillTotalPercentages(1, table.Blocks(blockIndex).Cells, table.Blocks(blockIndex).GrandTotal, table.Blocks(blockIndex).RowTotals, table.Blocks(blockIndex).ColumnTotals, True)
                    End Select
                End If
            Next
            Dim rowTitles(4) As String
            rowTitles(1) = StringTable2.GetText(663925)
            rowTitles(2) = StringTable2.GetText(1081160) + table.ColumnHeading2
            rowTitles(3) = StringTable2.GetText(1081160) + table.CornerLabel
            rowTitles(4) = StringTable2.GetText(841408)
            ' Block titles go to `RowLabels2` when more than one block is enabled, or to the first
            ' corner text when only one is, exactly as in the primary report.
            If activeCount > 1 Then
                blockIndex = 0
                ReDim table.RowLabels2(table.BlockCount)
                For i As Integer = 1 To 4
                    If _columnWidths(i) <> 0 Then
                        blockIndex += 1
                        table.RowLabels2(blockIndex) = rowTitles(i)
                    End If
                Next
                table.DoubleSpace2 = True
            Else
                table.CornerTextCount = 1
                ReDim table.CornerTexts(1)
                For i As Integer = 1 To 4
                    If _columnWidths(i) <> 0 Then
                        table.CornerTexts(1) = StringTable2.GetText(1177698) + rowTitles(i)
                    End If
                Next
                table.DoubleSpace2 = False
            End If
            ' The summary lines here read the secondary total, count and probability. Their
            ' positions are relative to the final `CornerTextCount`, so they always occupy the
            ' last three slots.
            table.CornerTextCount += 3
            ReDim Preserve table.CornerTexts(table.CornerTextCount)
            table.CornerTexts(table.CornerTextCount - 2) = StringTable2.GetText(1177719) + FormatHelpers.FormatNumber(_currentItem.SecondaryTotal, 0)
            table.CornerTexts(table.CornerTextCount - 1) = StringTable2.GetText(1177780) + FormatHelpers.FormatNumber(_currentItem.SecondaryCount, 0)
            table.CornerTexts(table.CornerTextCount) = StringTable2.GetText(1177841) + FormatHelpers.FormatNumber(_currentItem.SecondaryProb, _defaultText)
            Call MatrixPrinter.ConfigurePrint(table, _heType)
        End Sub

    End Class

End Namespace
