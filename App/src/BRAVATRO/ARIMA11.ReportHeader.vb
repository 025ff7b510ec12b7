Option Strict Off
Option Explicit On
Imports Charting
Namespace BRAVATRO
    Partial Public NotInheritable Class ARIMA11

        Private Sub WriteReportHeader()
            ReportSettings.LayoutSettings.ReportStyle = 12
            Document.TitleRuler = RulerList(6)
            ReportPrinter.PrintReport(Document)
            ReportPrinter.ApplyTabsToSelection(RulerList(1), Document)
            ReportPrinter.SetPosition(Document, 1, 1)
            Document.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(LabelTexts(5), 0, Document)
            ReportPrinter.AddSection(124, 5, SectionCount, SectionList)
            ReportPrinter.SetPosition(Document, 0, 0)
            ReportPrinter.ApplyTabsToSelection(RulerList(9), Document)

            ' Sum of squared residuals and pseudo R-squared
            ErrorSumOfSquares = ResidualVariance * (ObservationCount - ArOrder2 - MaOrder2 - SeasonalArOrder2 - SeasonalMaOrder2)
            ' ErrorSumOfSquares is ResidualVariance times the observations left after subtracting the five
            ' order counts. For example, 2.5 with 100 observations and orders summing to 4 gives
            ' 2.5 × 96 = 240.
            PseudoRSquared = 0
            ' PseudoRSquared stays 0 when TotalSumOfSquares is zero or negative, which avoids dividing by
            ' zero. Otherwise it is a percentage: 240 against 960 gives 100 × (1 − 0.25) = 75.
            If TotalSumOfSquares > 0 Then
                PseudoRSquared = 100 * (1 - ErrorSumOfSquares / TotalSumOfSquares)
            End If

            ' Model order text
            FilePathText = StringTable2.GetText(37187) & ArOrder2 & StringTable2.GetText(37146) & Differences & StringTable2.GetText(37146) & MaOrder2 & StringTable2.GetText(36886)
            FormatHelpers.StripText(FilePathText, StringTable2.GetText(50052))
            ' A SeasonLength of 0 uses fixed text. Any other value builds the second order triple and
            ' appends SeasonLength itself.
            If SeasonLength = 0 Then
                SeasonalOrderText = StringTable2.GetText(808293)
            Else
                SeasonalOrderText = StringTable2.GetText(37187) & SeasonalArOrder2 & StringTable2.GetText(37146) & SeasonalDiffOrder & StringTable2.GetText(37146) & SeasonalMaOrder2 & StringTable2.GetText(808342) & SeasonLength
            End If
            ReportPrinter.WriteCell(LabelTexts(48), 0, ModelLabel, 0, Document)
            ReportPrinter.WriteCell(LabelTexts(44), 0, LabelTexts(45) & FilePathText & StringTable2.GetText(529827) & LabelTexts(46) & SeasonalOrderText, 0, Document)

            ' RemoveTrendFlag = 1 takes precedence, so RemoveMeanFlag is only checked when
            ' RemoveTrendFlag is not 1.
            If RemoveTrendFlag = 1 Then
                FilePathText = StringTable2.GetText(37187) & CSng(Intercept) & StringTable2.GetText(524510) & CSng(Drift) & LabelTexts(43)
                FormatHelpers.StripText(FilePathText, StringTable2.GetText(50052))
                ReportPrinter.WriteCell(LabelTexts(42), 0, FilePathText, 0, Document)
            ElseIf RemoveMeanFlag = 1 Then
                ReportPrinter.WriteCell(LabelTexts(6), 0, SeriesMean, CellWidth, Document)
            End If
            ReportPrinter.Commit(Document)

            ReportPrinter.WriteCell(StringTable2.GetText(735349), 0, ForecastEnd, CellWidth, Document)
            ReportPrinter.WriteCell(StringTable2.GetText(723139), 0, SolveCount, CellWidth, Document)
            ReportPrinter.WriteCell(StringTable2.GetText(734830), 0, FormatHelpers.FormatNumber(PseudoRSquared, StringTable2.GetText(802553)), CellWidth, Document)
            ReportPrinter.WriteCell(StringTable2.GetText(735374), 0, ErrorSumOfSquares, CellWidth, Document)
            ReportPrinter.WriteCell(StringTable2.GetText(735421), 0, ResidualVariance, CellWidth, Document)
            ' A negative ResidualVariance gives NaN here, because Math.Sqrt is undefined below zero.
            ReportPrinter.WriteCell(StringTable2.GetText(735456), 0, Math.Sqrt(ResidualVariance), CellWidth, Document)
            ' The extra row is written only once SolveCount has reached MaxSolves.
            If SolveCount >= MaxSolves Then
                ReportPrinter.WriteCell(StringTable2.GetText(735035), 0, Document)
            End If
            ReportPrinter.Commit(Document)
        End Sub

        Private Sub WriteMatrixTable()
            ReportPrinter.AddSection(156, 49, SectionCount, SectionList)
            ' The report style grows with CoefficientCount, which is also the row and column count
            ' of the square matrix below.
            ReportSettings.LayoutSettings.ReportStyle = 4 + CoefficientCount
            MatrixPrinter.InitPrinter(MatrixPrint)
            MatrixPrint.Page = Document.PageTitle
            MatrixPrint.SectionTitle = StringTable2.GetText(725270)
            MatrixPrint.Dbl = CellWidth
            ' The loop counter is the ColumnIndex field, so it is left at 7 after this method.
            For ColumnIndex = 1 To 6
                MatrixPrint.ColFormat(ColumnIndex) = StringTable2.GetText(802534)
            Next
            MatrixPrint.NumHeaders = 1
            MatrixPrint.BoldHeaders = -1
            MatrixPrint.UnderlineHeaders = -1
            MatrixPrint.MatFormat = 1
            MatrixPrint.NumRows = CoefficientCount
            MatrixPrint.NumColumns = CoefficientCount
            MatrixPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
            MatrixPrint.MaxColumns = 6
            MatrixPrint.LabelRuler = RulerList(10)
            MatrixPrint.DataRuler = RulerList(11)
            ' The same HeaderLabels array supplies every label set passed to the matrix printer.
            MatrixPrinter.PrintMatrixTable(0, MatrixPrint, CovarianceMatrix, HeaderLabels, HeaderLabels, HeaderLabels, Document)
        End Sub

        Private Sub WriteReportSummary()
            ' MaTermCount and ArTermCount are shared fields and are overwritten on every call. For
            ' example, MaOrder2 1, SeasonalMaOrder2 1, ArOrder2 2 and SeasonalArOrder2 0 give a
            ' report style of 3 + 2 + 2 = 7.
            MaTermCount = MaOrder2 + SeasonalMaOrder2
            ArTermCount = ArOrder2 + SeasonalArOrder2
            ReportSettings.LayoutSettings.ReportStyle = 3 + MaTermCount + ArTermCount
            Document.TitleRuler = RulerList(6)
            ReportPrinter.PrintReport(Document)
            ReportPrinter.ApplyTabsToSelection(RulerList(1), Document)
            ReportPrinter.SetPosition(Document, 1, 1)
            Document.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(StringTable2.GetText(725130), 0, Document)
            ReportPrinter.AddSection(124, 8, SectionCount, SectionList)
            ReportPrinter.SetPosition(Document, 0, 0)
            ReportPrinter.ApplyTabsToSelection(RulerList(8), Document)
            ' The position is set to 1,1 before the heading rows and put back to 0,0 after them,
            ' the same pairing used around the title.
            ReportPrinter.SetPosition(Document, 1, 1)
            ' Column headings
            ReportPrinter.WriteCell(StringTable2.GetText(710065), 0, StringTable2.GetText(710065), 0, StringTable2.GetText(127550), 0, "", 0, StringTable2.GetText(529533), 0, Document)
            ReportPrinter.WriteCell(StringTable2.GetText(185100), 0, StringTable2.GetText(725179), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(527469), 0, StringTable2.GetText(527484), 0, Document)
            ReportPrinter.SetPosition(Document, 0, 0)
        End Sub
    End Class
End Namespace
