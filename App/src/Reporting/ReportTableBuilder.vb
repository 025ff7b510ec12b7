' For every pair of columns, this code splits the samples into a two-by-two table by whether each
' column's sign entry is -1. It sums and counts the Residuals in each of the four cells and passes
' each cell to RotationEncoder.CellStatistic for a statistic. If ItemHeight is still 0 afterwards,
' it prints a report table of the four values with their row and column differences and means.
' Every loop counter and intermediate result is a class field, so their last values persist after
' BuildTable returns.
Namespace Reporting

    Partial Friend NotInheritable Class ReportTableBuilder

        Dim OriginX As Double
        Dim OriginY As Double
        Dim CellWidth As Double
        Dim CellHeight As Double
        Private LeftMargin As Integer
        Private RightMargin As Integer
        Private TopMargin As Integer
        Private BottomMargin As Integer
        Private ItemHeight As Integer
        Private LastRank As Integer
        Private _sampleCount As Integer
        Private _sectionIndex As Integer
        Private NumberFormat As String
        Private DefaultMaxLength As Integer
        Private Alignment As Integer
        Private Chart As PlotData.HeType
        Private SecondaryGrid(,) As Object
        Private Sections() As PlotData.SectionListType
        Private _rulers() As PlotData.RulerType
        Private Factors() As StatisticalTypes.FactorType
        Private ColumnFactors() As StatisticalTypes.FactorType
        Private Residuals() As Double
        Private _signMatrix(,) As Integer
        Private Formats() As String
        Private _cellCounts(,) As Integer
        Private _cellSums(,) As Double


        ''' <summary>
        ''' Expects 1-based data. ColumnFactors runs to DefaultMaxLength, _signMatrix(sample,
        ''' column) and Residuals run to _sampleCount, and SecondaryGrid(column, 1..2) holds the
        ''' labels for the two categories. If DefaultMaxLength is below 2, nothing runs.
        ''' </summary>
        Private Sub BuildTable()

            ReDim Formats(2)
            ReDim _cellCounts(1, 1)
            ReDim _cellSums(1, 1)

            ' Visits each unordered column pair once, with BottomMargin below TopMargin. For
            ' example, 3 columns give (1,2), (1,3) and (2,3).
            For BottomMargin = 1 To DefaultMaxLength - 1
                AppHelpers.Tick()
                Formats(1) = ColumnFactors(BottomMargin).VarName

                For TopMargin = BottomMargin + 1 To DefaultMaxLength
                    Formats(2) = ColumnFactors(TopMargin).VarName
                    ' ReDim without Preserve zeroes both arrays, so sums and counts from the
                    ' previous pair don't carry over.
                    ReDim _cellSums(1, 1)
                    ReDim _cellCounts(1, 1)

                    For LastRank = 1 To _sampleCount
                        ' -1 maps to index 0, and any other value, including 0, maps to 1.
                        If _signMatrix(LastRank, BottomMargin) = -1 Then
                            RightMargin = 0
                        Else
                            RightMargin = 1
                        End If
                        If _signMatrix(LastRank, TopMargin) = -1 Then
                            LeftMargin = 0
                        Else
                            LeftMargin = 1
                        End If
                        _cellSums(RightMargin, LeftMargin) = _cellSums(RightMargin, LeftMargin) + Residuals(LastRank)
                        _cellCounts(RightMargin, LeftMargin) = _cellCounts(RightMargin, LeftMargin) + 1
                    Next LastRank
                    ' The table is printed only if ItemHeight is still 0 after all four calls.
                    ItemHeight = 0
                    ' Cell (0,0) goes to CellHeight, (1,0) to CellWidth, (0,1) to OriginY and
                    ' (1,1) to OriginX. The first index is the BottomMargin category and the
                    ' second is the TopMargin category.
                    RotationEncoder.CellStatistic(0, 0, _cellSums, _cellCounts, ItemHeight, CellHeight)
                    RotationEncoder.CellStatistic(1, 0, _cellSums, _cellCounts, ItemHeight, CellWidth)
                    RotationEncoder.CellStatistic(0, 1, _cellSums, _cellCounts, ItemHeight, OriginY)
                    RotationEncoder.CellStatistic(1, 1, _cellSums, _cellCounts, ItemHeight, OriginX)
                    If ItemHeight = 0 Then
                        ReportSettings.LayoutSettings.ReportStyle = 11
                        ReportPrinter.PrintReport(Chart)
                        ReportPrinter.SetPosition(Chart, 1, 1)
                        Chart.FirstSectionTitle = 1
                        ReportPrinter.WriteTitle(StringTable2.GetText(732248) & ColumnFactors(TopMargin).VarName & StringTable2.GetText(512488) & ColumnFactors(BottomMargin).VarName & StringTable2.GetText(819999) & Factors(1).VarName, 0, Chart)
                        ReportPrinter.AddSection(1, 10, _sectionIndex, Sections)
                        ReportPrinter.Commit(Chart)
                        ReportPrinter.ApplyTabsToSelection(_rulers(6), Chart)
                        ' The header rows label the BottomMargin column's two categories across
                        ' the top and the TopMargin column's categories down the side.
                        ReportPrinter.WriteCell("", 0, Formats(1), 0, Formats(1), 0, "", 0, "", 0, Chart)
                        ReportPrinter.WriteCell(Formats(2), 0, SecondaryGrid(BottomMargin, 1), 0, SecondaryGrid(BottomMargin, 2), 0, StringTable2.GetText(713192), 0, StringTable2.GetText(620643), 0, Chart)
                        ReportPrinter.SetPosition(Chart, 0, 0)
                        ' Each row gives the two cell values, then second minus first, then their
                        ' mean. With CellHeight=2 and CellWidth=4, the row reads 2, 4, 2, 3.
                        ReportPrinter.WriteCell(SecondaryGrid(TopMargin, 1), 0, FormatHelpers.FormatNumber(CellHeight, NumberFormat), Alignment, FormatHelpers.FormatNumber(CellWidth, NumberFormat), Alignment, FormatHelpers.FormatNumber(CellWidth - CellHeight, NumberFormat), Alignment, FormatHelpers.FormatNumber((CellHeight + CellWidth) / 2, NumberFormat), Alignment, Chart)
                        ReportPrinter.WriteCell(SecondaryGrid(TopMargin, 2), 0, FormatHelpers.FormatNumber(OriginY, NumberFormat), Alignment, FormatHelpers.FormatNumber(OriginX, NumberFormat), Alignment, FormatHelpers.FormatNumber(OriginX - OriginY, NumberFormat), Alignment, FormatHelpers.FormatNumber((OriginY + OriginX) / 2, NumberFormat), Alignment, Chart)
                        ' This row holds the column differences between categories. Its third
                        ' value is half the change in row differences: with 2, 4, 3, 9 it is
                        ' ((9-3)-(4-2))/2 = 2.
                        ReportPrinter.WriteCell(StringTable2.GetText(713192), 0, FormatHelpers.FormatNumber(OriginY - CellHeight, NumberFormat), Alignment, FormatHelpers.FormatNumber(OriginX - CellWidth, NumberFormat), Alignment, FormatHelpers.FormatNumber((OriginX - OriginY - (CellWidth - CellHeight)) / 2, NumberFormat), Alignment, FormatHelpers.FormatNumber((OriginY + OriginX) / 2 - (CellHeight + CellWidth) / 2, NumberFormat), Alignment, Chart)
                        ' This row holds the column means. Its last value is the mean of all four
                        ' cells, so 2, 4, 3, 9 gives 4.5.
                        ReportPrinter.WriteCell(StringTable2.GetText(620643), 0, FormatHelpers.FormatNumber((CellHeight + OriginY) / 2, NumberFormat), Alignment, FormatHelpers.FormatNumber((CellWidth + OriginX) / 2, NumberFormat), Alignment, FormatHelpers.FormatNumber((CellWidth + OriginX) / 2 - (CellHeight + OriginY) / 2, NumberFormat), Alignment, FormatHelpers.FormatNumber((CellHeight + OriginY + CellWidth + OriginX) / 4, NumberFormat), Alignment, Chart)
                        ReportPrinter.Commit(Chart)
                    End If
                Next TopMargin
            Next BottomMargin
        End Sub

    End Class

End Namespace
