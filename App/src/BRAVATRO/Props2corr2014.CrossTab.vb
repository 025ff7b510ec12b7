' Builds a 2x2 cross-tabulation and prints it as tables. ComputeCrossTab copies the entered counts
' into Totals and may apply a zero-cell adjustment. It then checks the counts and the two settings
' read from CellGrid, and on failure records a message on _crossTab. BuildCrossTabTable and
' BuildPercentHeader each lay out a MatrixPrinter table from Totals and _crossTab and send it to
' _report. Both add a footer describing the adjustment whenever InputType is above zero.
Imports Charting
Imports Charting.StringTable2

Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

    ''' <summary>
    ''' Returns at the first failed check, setting FormError and ErrorFlag to 1, so Alpha, H0P and
    ''' the text fields keep earlier values; callers should test ErrorFlag before using them.
    ''' </summary>
    Private Sub ComputeCrossTab()

        'Copy the entered cell counts
        Totals.Cell11 = Totals.InputValues.Cell11
        Totals.Cell12 = Totals.InputValues.Cell12
        Totals.Cell21 = Totals.InputValues.Cell21
        Totals.Cell22 = Totals.InputValues.Cell22

        Select Case Totals.InputType
            ' Only exact zeros become ZeroCellAdjustment, so with an adjustment of 0.5 the cells
            ' 0, 5, 3, 7 become 0.5, 5, 3, 7; an InputType other than 1 or 2 leaves the counts as
            ' entered.
            Case 1 'Adjust zero cells only
                If Totals.Cell11 = 0.0# Then
                    Totals.Cell11 = Totals.ZeroCellAdjustment
                End If
                If Totals.Cell21 = 0.0# Then
                    Totals.Cell21 = Totals.ZeroCellAdjustment
                End If
                If Totals.Cell12 = 0.0# Then
                    Totals.Cell12 = Totals.ZeroCellAdjustment
                End If
                If Totals.Cell22 = 0.0# Then
                    Totals.Cell22 = Totals.ZeroCellAdjustment
                End If

            ' Every cell gains the adjustment, so 0, 5, 3, 7 become 0.5, 5.5, 3.5, 7.5.
            Case 2 'Adjust all cells
                Totals.Cell11 = Totals.Cell11 + Totals.ZeroCellAdjustment
                Totals.Cell21 = Totals.Cell21 + Totals.ZeroCellAdjustment
                Totals.Cell12 = Totals.Cell12 + Totals.ZeroCellAdjustment
                Totals.Cell22 = Totals.Cell22 + Totals.ZeroCellAdjustment
        End Select

        ' Counts receives the adjusted values before validation, so it holds them even when a
        ' check below fails.
        Totals.Counts.Cell11 = Totals.Cell11
        Totals.Counts.Cell21 = Totals.Cell21
        Totals.Counts.Cell12 = Totals.Cell12
        Totals.Counts.Cell22 = Totals.Cell22

        'No cell may be negative.
        If Totals.Cell11 < 0.0# Or Totals.Cell12 < 0.0# Or Totals.Cell21 < 0.0# Or Totals.Cell22 < 0.0# Then
            _crossTab.FormError = GetText(756889)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        'Each column needs at least one count.
        If Totals.Cell11 + Totals.Cell21 < 1.0# Or Totals.Cell12 + Totals.Cell22 < 1.0# Then
            _crossTab.FormError = GetText(1079936)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        'Calculate Alpha
        Totals.Counts.Alpha = 1.0# - MathHelper.ReadDouble(CellGrid(5).Values(0)) / 100.0#
        'Calculate P0
        Totals.H0P = MathHelper.ReadDouble(CellGrid(6).Values(0))

        'Test for appropriate values.
        If Totals.Counts.Alpha <= 0.0# Or Totals.Counts.Alpha >= 1.0# Or Totals.H0P <= 0.0# Or Totals.H0P >= 1.0# Then
            _crossTab.FormError = GetText(894799)
            _crossTab.ErrorFlag = 1
            Exit Sub
        End If

        'Calculate P0 in percent form
        Totals.P0Message = Format(100.0# * Totals.H0P, "") & GetText(29083)

        Totals.H0PText = FormatHelpers.FormatNumber(Totals.H0P, GetText(166492))

    End Sub

    ''' <summary>
    ''' Fills a three-by-three summary block via WriteStatistics; the third row and third header
    ''' carry fixed text rather than group labels.
    ''' </summary>
    Private Sub BuildCrossTabTable()

        Dim table As MatrixPrinter.MatrixTable
        table.Initialize()

        table.SectionTitle2 = GetText(667759)
        table.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        table.HeaderStyle = _crossTab.Bp(1).ValueLabels
        table.ColumnJustify = _crossTab.ColumnJustifyType
        table.WidthMode = _crossTab.ColumnWidthType
        table.CustomWidthsText = _crossTab.CustomColumnWidthString
        table.NumHeaders2 = 1
        table.DoubleSpace2 = False
        table.ShowTotal = False
        table.ColumnHeading2 = Totals.ColumnVariable
        table.CornerLabel = Totals.RowVariable

        ' The sizes match the three row labels and three header values assigned below, which use
        ' indexes 1 to 3.
        table.Resize(1, 3, 3)
        table.RowLabelValues(1) = Totals.RowLabel1
        table.RowLabelValues(2) = Totals.RowLabel2
        table.RowLabelValues(3) = GetText(505461)
        table.HeaderValues(1) = Totals.ColumnLabel1 & GetText(814451)
        table.HeaderValues(2) = Totals.ColumnLabel2 & GetText(814451)
        table.HeaderValues(3) = GetText(827068)

        WriteStatistics(table.Blocks(1).Cells)

        ' Footers is sized to index 2 and used from index 1; each footer gives a group count,
        ' Total and that group's proportion.
        table.FooterCount = 2
        ReDim table.Footers(2)
        table.Footers(1) = GetText(1084872) & Totals.Count1.ToString & GetText(175667) & Totals.Total.ToString & GetText(849637) & FormatHelpers.FormatNumber(Totals.P1, Totals.ProportionFormat)
        table.Footers(2) = GetText(1084885) & Totals.Count2.ToString & GetText(175667) & Totals.Total.ToString & GetText(849637) & FormatHelpers.FormatNumber(Totals.P2, Totals.ProportionFormat)

        ' ReDim Preserve keeps the two group footers while adding a slot for the adjustment note;
        ' an InputType above 2 adds the slot but leaves it unset.
        If Totals.InputType > 0 Then
            table.FooterCount = table.FooterCount + 1
            ReDim Preserve table.Footers(table.FooterCount)
            Select Case Totals.InputType
                Case 1
                    table.Footers(table.FooterCount) = GetText(1080203) & FormatHelpers.FormatAmount(CStr(Totals.ZeroCellAdjustment), False) & GetText(1080272)
                Case 2
                    table.Footers(table.FooterCount) = GetText(1080203) & FormatHelpers.FormatAmount(CStr(Totals.ZeroCellAdjustment), False) & GetText(1080321)
            End Select
        End If

        ' Printing depends on the CellGrid(207) option, whereas BuildPercentHeader always prints.
        If CBool(CellGrid(207).Values(0)) Then
            MatrixPrinter.ConfigurePrint(table, _report)
        End If

    End Sub

    ''' <summary>
    ''' Rtype 0 to 3 picks both the section title and the routine filling the 2x2 cells and totals;
    ''' any other value leaves the title and cells unfilled but still prints.
    ''' </summary>
    Private Sub BuildPercentHeader(Rtype As Integer)

        Dim table As MatrixPrinter.MatrixTable
        table.Initialize()

        Select Case Rtype
            Case 0
                table.SectionTitle2 = GetText(618535)
            Case 1
                table.SectionTitle2 = GetText(618560)
            Case 2
                table.SectionTitle2 = GetText(618603)
            Case 3
                table.SectionTitle2 = GetText(612491)
        End Select

        table.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        table.HeaderStyle = _crossTab.Bp(1).ValueLabels
        table.ColumnJustify = _crossTab.ColumnJustifyType
        table.WidthMode = _crossTab.ColumnWidthType
        table.CustomWidthsText = _crossTab.CustomColumnWidthString
        ' The number of header rows comes from _crossTab here, while BuildCrossTabTable fixes it
        ' at 1.
        table.NumHeaders2 = _crossTab.SplitColumnHeadings
        table.DoubleSpace2 = False
        table.ColumnHeading2 = Totals.ColumnVariable
        table.CornerLabel = Totals.RowVariable

        table.Resize(1, 2, 2)
        table.RowLabelValues(1) = Totals.RowLabel1
        table.RowLabelValues(2) = Totals.RowLabel2
        table.HeaderValues(1) = Totals.ColumnLabel1
        table.HeaderValues(2) = Totals.ColumnLabel2

        Select Case Rtype
            Case 0
                CopyResultsToGrid(table.Blocks(1).Cells, table.Blocks(1).GrandTotal, table.Blocks(1).RowTotals, table.Blocks(1).ColumnTotals, True)
            Case 1
                FillSummedPercentages(table.Blocks(1).Cells, table.Blocks(1).GrandTotal, table.Blocks(1).RowTotals, table.Blocks(1).ColumnTotals, True)
            Case 2
                FillCrossPercentages(table.Blocks(1).Cells, table.Blocks(1).GrandTotal, table.Blocks(1).RowTotals, table.Blocks(1).ColumnTotals, True)
            Case 3
                FillPercentages(table.Blocks(1).Cells, table.Blocks(1).GrandTotal, table.Blocks(1).RowTotals, table.Blocks(1).ColumnTotals, True)
        End Select

        ' This table carries only the adjustment note, so its footer array starts fresh at one
        ' entry.
        If Totals.InputType > 0 Then
            table.FooterCount = 1
            ReDim table.Footers(table.FooterCount)
            Select Case Totals.InputType
                Case 1
                    table.Footers(1) = GetText(1080203) & FormatHelpers.FormatAmount(CStr(Totals.ZeroCellAdjustment), False) & GetText(1080272)
                Case 2
                    table.Footers(1) = GetText(1080203) & FormatHelpers.FormatAmount(CStr(Totals.ZeroCellAdjustment), False) & GetText(1080321)
            End Select
        End If

        MatrixPrinter.ConfigurePrint(table, _report)

    End Sub

End Class
End Namespace
