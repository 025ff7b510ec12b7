' Builds the summary tables of this two-group proportion report and hands each finished table to
' MatrixPrinter.ConfigurePrint along with the shared _heReport. Each builder follows the same
' order: create a MatrixTable, call Initialize, copy layout settings from _crossTab and labels
' from _options, call Resize, fill the block cells through helper methods, then set the footnotes.
' The footnote text depends on _options.AlternativeType, where the values 1 and 2 choose different
' closing text around the formatted hypothesized value.
Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

    ''' <summary>
    ''' Builds a single-block table with the two row labels and four columns: frequency for each
    ''' group, total frequency and total probability. Unlike the other builders, it always writes at
    ''' least one footnote.
    ''' </summary>
    Private Sub BuildBannerTable()
        Dim Ht As New MatrixPrinter.MatrixTable

        Ht.Initialize()
        Ht.SectionTitle2 = StringTable2.GetText(667759)
        Ht.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        Ht.HeaderStyle = _crossTab.Bp(1).ValueLabels
        Ht.ColumnJustify = _crossTab.ColumnJustifyType
        Ht.WidthMode = _crossTab.ColumnWidthType
        Ht.CustomWidthsText = _crossTab.CustomColumnWidthString
        Ht.NumHeaders2 = 1
        Ht.DoubleSpace2 = False
        Ht.ShowTotal = False
        Ht.ColumnHeading2 = _options.ColumnHeading
        Ht.CornerLabel = _options.CornerLabel

        ' The first argument is the block count, as BuildCountTable shows when it passes its row
        ' count and then indexes Blocks up to it. The last two arguments match the two row labels
        ' and the four headers set below.
        Ht.Resize(1, 2, 4)

        'Label headers
        Ht.RowLabelValues(1) = _options.RowLabel1
        Ht.RowLabelValues(2) = _options.RowLabel2

        'Data headers
        Ht.HeaderValues(1) = _options.Group1Label & " Freq"
        Ht.HeaderValues(2) = _options.Group2Label & " Freq"
        ' Header 3, written as 2 + 1.
        Ht.HeaderValues(2 + 1) = "Total Freq"
        Ht.HeaderValues(4) = "Total Prob"

        ' The statistics fill the cells of the only block.
        FillStatisticCells(Ht.Blocks(1).Cells)

        'Table Footnotes
        Ht.FooterCount = 1
        ' Footers is indexed from 1, so slot 0 stays unused.
        ReDim Ht.Footers(1)
        ' InStr returns 0 when the text is absent, so a Group1Label such as "Not Smoker" picks the
        ' first wording and any other label picks the second. The match is case-sensitive under
        ' the default text comparison.
        If InStr(_options.Group1Label, "Not") <> 0 Then
            Ht.Footers(Ht.FooterCount) = StringTable2.GetText(1080107) & _options.Group1Label _
                    & StringTable2.GetText(1080138)
        Else
            Ht.Footers(Ht.FooterCount) = StringTable2.GetText(1080157) & _options.Group1Label _
                    & StringTable2.GetText(1080186)
        End If

        ' The hypothesis footnote becomes the second footer here. ReDim Preserve keeps the group
        ' footnote that was already written in slot 1.
        If _options.AlternativeType > 0 Then
            Ht.FooterCount = Ht.FooterCount + 1
            ReDim Preserve Ht.Footers(Ht.FooterCount)
            Select Case _options.AlternativeType
                Case 1
                    Ht.Footers(Ht.FooterCount) = StringTable2.GetText(1080203) _
                        & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) _
                        & StringTable2.GetText(1080272)
                Case 2
                    Ht.Footers(Ht.FooterCount) = StringTable2.GetText(1080203) _
                        & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) & StringTable2.GetText(1080321)
            End Select
        End If

        MatrixPrinter.ConfigurePrint(Ht, _heReport)

    End Sub

    ''' <summary>
    ''' d runs from 0 to 3 and chooses both the section title and the helper that fills the cells.
    ''' Any other value leaves the title unset and the block unfilled, but the table is still
    ''' printed.
    ''' </summary>
    Private Sub BuildGroupTable(ByVal d As Integer)
        Dim Ht As New MatrixPrinter.MatrixTable

        Ht.Initialize()

        Select Case d
            Case 0
                Ht.SectionTitle2 = "Descriptive Statistics"
            Case 1
                Ht.SectionTitle2 = "Estimation Output"
            Case 2
                Ht.SectionTitle2 = "Confidence Interval Output"
            Case 3
                Ht.SectionTitle2 = "SS Power"
        End Select

        Ht.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        Ht.HeaderStyle = _crossTab.Bp(1).ValueLabels
        Ht.ColumnJustify = _crossTab.ColumnJustifyType
        Ht.WidthMode = _crossTab.ColumnWidthType
        Ht.CustomWidthsText = _crossTab.CustomColumnWidthString
        ' Unlike the banner table, the number of header lines comes from the cross-tab settings
        ' instead of being fixed at 1.
        Ht.NumHeaders2 = _crossTab.SplitColumnHeadings
        Ht.DoubleSpace2 = False
        Ht.ColumnHeading2 = _options.ColumnHeading
        Ht.CornerLabel = _options.CornerLabel

        ' One block of 2 by 2 cells, matching the two row labels and the two group headers.
        Ht.Resize(1, 2, 2)

        'Label headers
        Ht.RowLabelValues(1) = _options.RowLabel1
        Ht.RowLabelValues(2) = _options.RowLabel2

        'Data headers
        Ht.HeaderValues(1) = _options.Group1Label
        Ht.HeaderValues(2) = _options.Group2Label

        '#############################################################################################################
        With Ht.Blocks(1)
            Select Case d
                Case 0
                    TransferCells(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
                Case 1
                    WriteRowPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
                Case 2
                    WriteColumnPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
                Case 3
                    WriteOverallPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
            End Select
        End With

        'Table Footnotes
        If _options.AlternativeType > 0 Then
            Ht.FooterCount = 1
            ReDim Ht.Footers(Ht.FooterCount)
            Select Case _options.AlternativeType
                Case 1
                    Ht.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) & StringTable2.GetText(1080272)
                Case 2
                    Ht.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) & StringTable2.GetText(1080321)
            End Select
        End If

        MatrixPrinter.ConfigurePrint(Ht, _heReport)

    End Sub

    ''' <summary>
    ''' Builds one 2 by 2 block for each enabled display option, always in the order risk ratio,
    ''' odds, odds ratio, log odds. Each block's row label is taken from the same order.
    ''' </summary>
    Private Sub BuildCountTable()
        Dim Ht As New MatrixPrinter.MatrixTable
        Dim Rows As Integer

        Ht.Initialize()

        Ht.SectionTitle2 = "Power for Relative Risk or Odds Ratio"
        Ht.SectionTreeTitleAdd2 = _crossTab.SectionAddLong
        Ht.HeaderStyle = _crossTab.Bp(1).ValueLabels
        Ht.ColumnJustify = _crossTab.ColumnJustifyType
        Ht.WidthMode = _crossTab.ColumnWidthType
        Ht.CustomWidthsText = _crossTab.CustomColumnWidthString
        Ht.NumHeaders2 = _crossTab.SplitColumnHeadings
        Ht.DoubleSpace2 = True
        Ht.ColumnHeading2 = _options.ColumnHeading
        Ht.CornerLabel = _options.CornerLabel

        'Number of rows
        If _options.ShowRiskRatio = 0 Then
            Rows = 0
        Else
            Rows = 1
        End If
        If _options.ShowOdds = 0 Then
        Else
            Rows = Rows + 1
        End If
        If _options.ShowOddsRatio = 0 Then
        Else
            Rows = Rows + 1
        End If
        If _options.ShowLogOdds = 0 Then
        Else
            Rows = Rows + 1
        End If
        'Don't display the output if nothing is specified
        If Rows = 0 Then
            Exit Sub
        End If

        Ht.Resize(Rows, 2, 2)

        'Label headers
        Ht.RowLabelValues(1) = _options.RowLabel1
        Ht.RowLabelValues(2) = _options.RowLabel2

        'Data headers
        Ht.HeaderValues(1) = _options.Group1Label
        Ht.HeaderValues(2) = _options.Group2Label

        'Load data into array
        Dim r As Integer = 0
        '##############################################################################################################
        If _options.ShowRiskRatio Then
            r = r + 1
            With Ht.Blocks(r)
                TransferCells(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
            End With
        End If

        If _options.ShowOdds Then
            r = r + 1
            With Ht.Blocks(r)
                WriteRowPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
            End With
        End If

        If _options.ShowOddsRatio Then
            r = r + 1
            With Ht.Blocks(r)
                WriteColumnPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
            End With
        End If

        If _options.ShowLogOdds Then
            r = r + 1
            With Ht.Blocks(r)
                WriteOverallPercentages(.Cells, .GrandTotal, .RowTotals, .ColumnTotals, True)
            End With
        End If

        'Row nums that are request
        r = 0
        ' The array is sized to the block count, and its index 0 is unused like Footers.
        ReDim Ht.RowLabels2(Ht.BlockCount)
        If _options.ShowRiskRatio Then
            r = r + 1
            Ht.RowLabels2(r) = "Risk Ratio"
        End If
        If _options.ShowOdds Then
            r = r + 1
            Ht.RowLabels2(r) = "Odds (p[2]/p[0])"
        End If
        If _options.ShowOddsRatio Then
            r = r + 1
            Ht.RowLabels2(r) = "Odds Ratio"
        End If
        If _options.ShowLogOdds Then
            r = r + 1
            Ht.RowLabels2(r) = "Log Odds"
        End If

        'Table Footnotes
        If _options.AlternativeType > 0 Then
            Ht.FooterCount = 1
            ReDim Ht.Footers(Ht.FooterCount)
            Select Case _options.AlternativeType
                Case 1
                    Ht.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) & StringTable2.GetText(1080272)
                Case 2
                    Ht.Footers(1) = StringTable2.GetText(1080203) & FormatHelpers.FormatValueText(CStr(_options.HypothesizedValue), False) & StringTable2.GetText(1080321)
            End Select
        End If

        ' The table is only passed on here once its blocks, labels and footers are all set.
        MatrixPrinter.ConfigurePrint(Ht, _heReport)

    End Sub

End Class
End Namespace
