' Turns fitted model results into report output: a coefficient table, one column of a value
' matrix, two charts and the report sections that hold those charts. WriteCoefficientRows prints
' the autoregressive rows and then the moving-average rows. It reads standard errors from one
' shared array, where the moving-average block follows the autoregressive block. The
' SeriesPlotCount/SeriesPlotFiles and AcfPlotCount/AcfPlotFiles variables passed to
' KMPlotHelpers.Render are the same ones WriteFirstSection and WriteSecondSection read, and each
' section is written only when its count is positive.
Option Strict Off
Option Explicit On

Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

#Region "Data Dimensions"
#End Region

#Region "Report Definition"
#End Region

    Private Sub WriteCoefficientRows()
        ' The summary is written before any coefficient row, so it heads the table.
        WriteReportSummary()

        ' The first ArOrder2 columns are non-seasonal terms with lag step 1; later columns up to
        ' ArTermCount are seasonal terms with lag step SeasonLength.
        For ColumnIndex = 1 To ArTermCount
            If ColumnIndex <= ArOrder2 Then
                ArTermIndex = ColumnIndex
                ArLagStep = 1
                ArCoefficient = ArCoefficients2(ColumnIndex)
                ArStandardError = CoefficientStandardErrors(ColumnIndex)
                ArTermLabel = StringTable2.GetText(807618) & ArTermIndex & StringTable2.GetText(36886)
            Else
                ' Indices past ArOrder2 are shifted into SeasonalArCoefficients, e.g. ArOrder2 = 2 makes
                ' ColumnIndex 3 read SeasonalArCoefficients(1).
                ArTermIndex = ColumnIndex - ArOrder2
                ArLagStep = SeasonLength
                ArCoefficient = SeasonalArCoefficients(ArTermIndex)
                ' CoefficientStandardErrors holds the first block's standard errors at indices
                ' 1..ArTermCount.
                ArStandardError = CoefficientStandardErrors(ColumnIndex)
                ArTermLabel = StringTable2.GetText(807625) & ArTermIndex & StringTable2.GetText(36886)
            End If
            ' When ArTermIndex is not positive, the statistic and probability from the
            ' previous pass are written again unchanged.
            If (ArTermIndex > 0) Then
                If ArStandardError > 0 Then
                    ' The probability is two-sided under the normal curve: a coefficient of 0.5
                    ' with standard error 0.25 gives z = 2 and probability 2*(1-0.9772), about
                    ' 0.0455.
                    ArZValue = ArCoefficient / ArStandardError
                    ArProbability = 2 * (1 - MathHelper2.NormalCdf(System.Math.Abs(ArZValue)))
                Else
                    ' A zero or negative standard error writes 0 for both values instead of
                    ' dividing by it.
                    ArZValue = 0
                    ArProbability = 0
                End If
            End If
            ' Each row holds the label, coefficient and standard error, then z and probability as
            ' formatted text, each cell CellWidth wide.
            ReportPrinter.WriteCell(ArTermLabel, 0, ArCoefficient, CellWidth, ArStandardError, CellWidth, _
                                    FormatHelpers.FormatNumber(ArZValue, StringTable2.GetText(804723)), CellWidth, _
                                    FormatHelpers.FormatNumber(ArProbability, StringTable2.GetText(802553)), CellWidth, Document)
        Next

        ' Moving-average rows follow the same pattern, but z and probability are recomputed on
        ' every pass.
        For ColumnIndex = 1 To MaTermCount
            If ColumnIndex <= MaOrder2 Then
                MaTermIndex = ColumnIndex
                MaLagStep = 1
                MaCoefficient = MaCoefficients2(ColumnIndex)
                ' The second block's standard errors follow the first block's in the same array,
                ' hence the ArTermCount offset.
                MaStandardError = CoefficientStandardErrors(ColumnIndex + ArTermCount)
                MaTermLabel = StringTable2.GetText(807634) & MaTermIndex & StringTable2.GetText(36886)
            Else
                ' Indices past MaOrder2 map into SeasonalMaCoefficients starting at 1.
                MaTermIndex = ColumnIndex - MaOrder2
                MaLagStep = SeasonLength
                MaCoefficient = SeasonalMaCoefficients(MaTermIndex)
                MaStandardError = CoefficientStandardErrors(ColumnIndex + ArTermCount)
                MaTermLabel = StringTable2.GetText(807641) & MaTermIndex & StringTable2.GetText(36886)
            End If
            If MaStandardError > 0 Then
                MaZValue = MaCoefficient / MaStandardError
                MaProbability = 2 * (1 - MathHelper2.NormalCdf(System.Math.Abs(MaZValue)))
            Else
                MaZValue = 0
                MaProbability = 0
            End If
            ReportPrinter.WriteCell(MaTermLabel, 0, MaCoefficient, CellWidth, MaStandardError, CellWidth, _
                                    FormatHelpers.FormatNumber(MaZValue, StringTable2.GetText(804723)), CellWidth, _
                                    FormatHelpers.FormatNumber(MaProbability, StringTable2.GetText(802553)), CellWidth, Document)
        Next
        ' One commit after both loops flushes every row queued by WriteCell.
        ReportPrinter.Commit(Document)
    End Sub

    ''' <summary>
    ''' Fills column SolveCount + 1 of DataTable with the fit's damping factor, residual sum of
    ''' squares and the leading coefficients.
    ''' </summary>
    Private Sub FillValueMatrix()
        ' Rows 0 and 1 of the column take DampingFactor and ResidualSumOfSquares before any coefficients.
        DataTable(0, SolveCount + 1) = DampingFactor
        DataTable(1, SolveCount + 1) = ResidualSumOfSquares
        ' IterationCount is shared by all four loops, so at most four coefficients land in rows 2
        ' to 5, taken in the order AR, seasonal AR, MA, seasonal MA. For example, ArOrder2 = 3,
        ' SeasonalArOrder2 = 0 and MaOrder2 = 2 fill rows 2 to 4 with AR terms and row 5 with the
        ' first MA term, and drop the second MA term.
        IterationCount = 0
        For ColumnIndex = 1 To ArOrder2
            IterationCount = IterationCount + 1
            ' The counter only grows, so once it passes 4, each later loop also exits on its first
            ' pass and leaves the remaining rows as they were.
            If IterationCount > 4 Then Exit For
            DataTable(IterationCount + 1, SolveCount + 1) = ArCoefficients2(ColumnIndex)
        Next

        For ColumnIndex = 1 To SeasonalArOrder2
            IterationCount = IterationCount + 1
            If IterationCount > 4 Then Exit For
            DataTable(IterationCount + 1, SolveCount + 1) = SeasonalArCoefficients(ColumnIndex)
        Next

        For ColumnIndex = 1 To MaOrder2
            IterationCount = IterationCount + 1
            If IterationCount > 4 Then Exit For
            DataTable(IterationCount + 1, SolveCount + 1) = MaCoefficients2(ColumnIndex)
        Next

        For ColumnIndex = 1 To SeasonalMaOrder2
            IterationCount = IterationCount + 1
            If IterationCount > 4 Then Exit For
            DataTable(IterationCount + 1, SolveCount + 1) = SeasonalMaCoefficients(ColumnIndex)
        Next

    End Sub

#Region "Graphing"

    Private Sub BuildPlotData()
        Dim GraphData As ChartStructures.LabelSubstitutesType
        Dim LinePlotLines() As ChartStructures.LinePlotLineDataType
        Dim Cntr As Integer

        Try
            ReDim LinePlotLines(2)
            For Cntr = 1 To 2
                LinePlotLines(Cntr).NumGroups = 1
                ReDim LinePlotLines(Cntr).Groups(1)
            Next

            PlotSettingsIndex = 24

            PlotEditIndex = 25

            For ColumnIndex2 = 1 To DataLength
                ' With LogScaleFlag 0, LogValues are plotted as they are. Otherwise they are
                ' raised as powers of ten, so 2 plots as 100, while the value -1.7E+308 is passed
                ' through without raising.
                If LogScaleFlag = 0 Then
                    PlotY = LogValues(ColumnIndex2)
                ElseIf LogValues(ColumnIndex2) = -1.7E+308 Then
                    PlotY = -1.7E+308
                Else
                    PlotY = 10 ^ LogValues(ColumnIndex2)
                End If
                PlotX = SeasonPositions(ColumnIndex2)
                ' Points equal to -1.7E+308 are skipped; each kept observed point goes to both
                ' lines.
                If Not PlotY = -1.7E+308 Then
                    KMPlotHelpers.AddDataPoint(PlotX, PlotY, LinePlotLines(1).Groups(1))
                    KMPlotHelpers.AddDataPoint(PlotX, PlotY, LinePlotLines(2).Groups(1))
                End If
            Next

            ' Points after DataLength also carry the LowerLimits and UpperLimits values for each
            ' index.
            For ColIndex = DataLength + 1 To LastPlotIndex
                If Not Predictions(ColIndex) = -1.7E+308 Then
                    KMPlotHelpers.AddDataPoint(SeasonPositions(ColIndex), Predictions(ColIndex), LowerLimits(ColIndex), UpperLimits(ColIndex), -1, LinePlotLines(1).Groups(1))
                End If
            Next

            GraphData.Y = ModelLabel
            GraphData.X = StringTable2.GetText(171937)
            GraphData.T = StringTable2.GetText(808854) & GraphData.Y

            ' The x extent is the larger of DataLength and LastPlotIndex, so prediction points
            ' beyond the data still fit.
            Call KMPlotHelpers.Render(KMPlotHelpers.PlotKind.DualGroupPlain, MathHelper.Larger(DataLength, LastPlotIndex), LinePlotLines, GraphData, PlotSettingsIndex, PlotEditIndex, _
                           SeriesPlotCount, SeriesPlotFiles, ReportSections, OwnerPanel)
        Catch ex As Exception
            ' The exception is not rethrown; the caller sees only ErrorMessage.
            ErrorMessage = StringTable2.GetText(808871)
        End Try
    End Sub

    Private Sub BuildResidualPlot()
        Dim GraphData As ChartStructures.LabelSubstitutesType
        Dim LinePlotLines() As ChartStructures.LinePlotLineDataType

        Try
            ReDim LinePlotLines(1)
            LinePlotLines(1).NumGroups = 1
            ReDim LinePlotLines(1).Groups(1)

            PlotSettingsIndex = 28
            PlotEditIndex = 29

            ' Plots one point per lag from 1 to MaxLag, with the lag as x.
            For ColumnIndex2 = 1 To MaxLag
                Call KMPlotHelpers.AddDataPoint(ColumnIndex2, ResidualAutocorrelations(ColumnIndex2), LinePlotLines(1).Groups(1))
            Next

            GraphData.M = StringTable2.GetText(13672)
            GraphData.T2 = GraphData.M
            GraphData.Y = StringTable2.GetText(355783)
            ' The title joins the Y label, a joining text and the M label, which is also reused as
            ' T2.
            GraphData.T = GraphData.Y & StringTable2.GetText(268544) & GraphData.M
            GraphData.X = StringTable2.GetText(735588)

            Call KMPlotHelpers.Render(KMPlotHelpers.PlotKind.SingleGroupCentered, MaxLag, LinePlotLines, GraphData, PlotSettingsIndex, PlotEditIndex, _
                           AcfPlotCount, AcfPlotFiles, ReportSections, OwnerPanel)
        Catch ex As Exception
            ErrorMessage = StringTable2.GetText(808932)
        End Try
    End Sub

#End Region

#Region " Partial AC and PAC Report"

    Private Sub WriteFirstSection()
        ' Nothing is written when SeriesPlotCount is zero or negative.
        If SeriesPlotCount > 0 Then
            ' Pending cells are committed first, so the coefficient table precedes the chart
            ' sections in Document.
            ReportPrinter.Commit(Document)

            ' PictureSizeFlag is 0 when PeriodLength is zero and 1 for any other value.
            If PeriodLength = 0 Then
                Document.PictureSizeFlag = 0
            Else
                Document.PictureSizeFlag = 1
            End If
            Document.FirstSectionTitle = 1
            ' Writes SeriesPlotCount chart files under label 30, sharing SectionCount, RulerList
            ' and SectionList with the other sections.
            Call ReportPrinter.WriteSections(SeriesPlotCount, LabelTexts(30), 30, 30, 7, SeriesPlotFiles, SectionCount, LabelTexts, RulerList, SectionList, Document)
        End If
    End Sub

    Private Sub WriteSecondSection()
        ' Nothing is written when AcfPlotCount is zero or negative.
        If AcfPlotCount > 0 Then
            ' Commits pending output for the same ordering reason as WriteFirstSection.
            ReportPrinter.Commit(Document)

            If PeriodLength = 0 Then
                Document.PictureSizeFlag = 0
            Else
                Document.PictureSizeFlag = 1
            End If
            Document.FirstSectionTitle = 1
            ' Writes AcfPlotCount chart files under label 68, using the same section state as
            ' WriteFirstSection.
            Call ReportPrinter.WriteSections(AcfPlotCount, LabelTexts(68), 68, 68, 7, AcfPlotFiles, SectionCount, LabelTexts, RulerList, SectionList, Document)
        End If
    End Sub
#End Region
End Class
End Namespace
