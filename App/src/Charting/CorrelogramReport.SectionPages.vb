' Writes three parts of a correlogram report into the shared Document through ReportPrinter: a
' paged table of one row per lag, a summary page of model fit figures, and a correlation matrix
' table printed through MatrixPrinter. All three read fields that are set elsewhere in the partial
' class, such as Covariance, Categories, Rulers, Tally and the model orders. Each one sets
' Tolerances.PageLayout.ColumnCount before it writes, so the layout fits the columns that follow.
' Tally picks the closing status text in both WriteSectionPages and WriteSummaryPage.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

    ''' <summary>
    ''' Scratch buffer that holds either the header labels or one row's values; only indexes 1 to 4
    ''' are filled, and each ReDim clears it, so unfilled slots stay Nothing and print as empty
    ''' cells.
    ''' </summary>
    Private RowCells As Object()

    ''' <summary>
    ''' Writes one row for each lag from 0 to IterationIndex. Bin is used as a flag for whether the
    ''' header has been written: 0 makes the loop print a new title and header block before the row,
    ''' and it is reset to 0 when the page fills.
    ''' </summary>
    Private Sub WriteSectionPages()

        Tolerances.PageLayout.ColumnCount = Iteration + 4
        Bin = 0
        Document.FirstSectionTitle = 1
        ' Lag LastIndex reads column LastIndex + 1 of Covariance, so Covariance needs columns 1
        ' through IterationIndex + 1.
        For LastIndex = 0 To IterationIndex
            If Bin = 0 Then
                Bin = 1
                Document.TitleRuler = Rulers(1)
                ReportPrinter.PrintReport(Document)
                ReportPrinter.ApplyTabsToSelection(Rulers(1), Document)
                ReportPrinter.SetPosition(Document, 1, 1)
                ReportPrinter.WriteTitle((_labels(2)), 0, Document)
                ' Header labels come from Categories only up to MatrixSize; for example,
                ' MatrixSize 2 fills RowCells(1) and RowCells(2) and leaves the last two header
                ' cells empty.
                ReDim RowCells(4)
                For Bucket = 1 To 4
                    If Bucket <= MatrixSize Then
                        RowCells(Bucket) = Categories(Bucket)
                    End If
                Next Bucket
                ReportPrinter.ApplyTabsToSelection(Rulers(7), Document)
                ReportPrinter.WriteCell(ResourceStrings.GetString(807781), 0, ResourceStrings.GetString(725614), 0, "", 0, Document)
                ReportPrinter.WriteCell(ResourceStrings.GetString(528569), 0, ResourceStrings.GetString(725633), 0, ResourceStrings.GetString(725654), 0, RowCells(1), 0, RowCells(2), 0, RowCells(3), 0, RowCells(4), 0, Document)
                ReportPrinter.SetPosition(Document, 0, 0)
                ReportPrinter.AddSection(144, 2, RunLength, Sections)
            End If
            ' Clearing the buffer for each row keeps a short row from showing the previous row's
            ' values in its trailing cells.
            ReDim RowCells(4)
            For InnerIndex = 1 To ReducedSize
                ' Covariance rows 1 and 0 go in the first two value columns, and rows 2 through
                ' ReducedSize + 1 fill RowCells; with ReducedSize 2 at lag 3 this takes
                ' Covariance(2,4) and Covariance(3,4).
                RowCells(InnerIndex) = Covariance(InnerIndex + 1, LastIndex + 1)
            Next InnerIndex
            ReportPrinter.WriteCell(LastIndex, 0, Covariance(1, LastIndex + 1), CellWidth, Covariance(0, LastIndex + 1), CellWidth, RowCells(1), CellWidth, RowCells(2), CellWidth, RowCells(3), CellWidth, RowCells(4), CellWidth, Document)
            ' The check runs after the row is written, so a page can reach MaxCount lines before
            ' PageIndex -1 and Bin 0 send the next row to a fresh page with its header.
            If Tolerances.PageLayout.LineCount >= ReportSettings.LayoutSettings.MaxCount Then
                Tolerances.PageLayout.PageIndex = -1
                Bin = 0
            End If
        Next LastIndex


        ' The convergence note is written only when it has text.
        If Len(ConvergenceNote) > 0 Then
            ReportPrinter.WriteCell(ConvergenceNote, 0, Document)
        End If


        ' Tally values 1 to 3 each commit and then add their own message; any other value adds
        ' nothing here.
        Select Case Tally
            Case 1
                ReportPrinter.Commit(Document)
                ReportPrinter.WriteCell(ResourceStrings.GetString(807788), 0, Document)
            Case 2
                ReportPrinter.Commit(Document)
                ReportPrinter.WriteCell(ResourceStrings.GetString(807988), 0, Document)
            Case 3
                ReportPrinter.Commit(Document)
                ReportPrinter.WriteCell(ResourceStrings.GetString(808192), 0, Document)
        End Select

        ' These two commits run for every Tally value.
        ReportPrinter.Commit(Document)
        ReportPrinter.Commit(Document)


    End Sub

    ''' <summary>
    ''' Works out ResidualSumOfSquares and RSquaredPercent, then writes labelled rows for the model
    ''' orders, trend or mean removal, Tally status, iteration count and fit statistics.
    ''' </summary>
    Private Sub WriteSummaryPage()


        Tolerances.PageLayout.ColumnCount = 12

        Document.TitleRuler = Rulers(6)
        ReportPrinter.PrintReport(Document)
        ReportPrinter.ApplyTabsToSelection(Rulers(1), Document)
        ReportPrinter.SetPosition(Document, 1, 1)
        Document.FirstSectionTitle = 1
        ReportPrinter.WriteTitle((_labels(5)), 0, Document)
        ReportPrinter.AddSection(124, 5, RunLength, Sections)
        ReportPrinter.SetPosition(Document, 0, 0)
        ReportPrinter.ApplyTabsToSelection(Rulers(9), Document)
        ' For example, ResidualVariance 2, ObservationCount 100 and the five subtracted counts summing to 10 give a
        ' ResidualSumOfSquares of 180.
        ResidualSumOfSquares = ResidualVariance * (ObservationCount - ArOrder - MaOrder - SeasonalArOrder - SeasonalMaOrder)
        RSquaredPercent = 0.0#
        ' The SeriesSumOfSquares guard avoids division by zero and leaves the result at 0. With ResidualSumOfSquares 180 and
        ' SeriesSumOfSquares 200, the result is 100 * (1 - 0.9) = 10.
        If SeriesSumOfSquares > 0.0# Then RSquaredPercent = 100.0# * (1.0# - ResidualSumOfSquares / SeriesSumOfSquares)
        ' Tag joins ArOrder, DiffOrder and MaOrder with resource separators before ReplaceString
        ' is applied to it.
        Tag = (ResourceStrings.GetString(37187) & ArOrder & ResourceStrings.GetString(37146) & DiffOrder & ResourceStrings.GetString(37146) & MaOrder & ResourceStrings.GetString(36886))
        FormatHelpers.ReplaceString(Tag, ResourceStrings.GetString(50052))
        ' A SeasonalPeriod of 0 takes a fixed resource text; otherwise Name lists the seasonal
        ' orders and the period.
        If SeasonalPeriod = 0 Then
            Name = ResourceStrings.GetString(808293)
        Else
            Name = (ResourceStrings.GetString(37187) & SeasonalArOrder & ResourceStrings.GetString(37146) & SeasonalDiffOrder & ResourceStrings.GetString(37146) & SeasonalMaOrder & ResourceStrings.GetString(808342) & SeasonalPeriod)
        End If

        ReportPrinter.WriteCell((_labels(48)), 0, Header, 0, Document)
        ReportPrinter.WriteCell(_labels(44), 0, (_labels(45) & Tag & ResourceStrings.GetString(529827) & _labels(46) & Name), 0, Document)
        ' RemoveTrend is checked first, so when both RemoveTrend and RemoveMean are 1 only the RemoveTrend line is printed.
        If RemoveTrend = 1 Then
            ' CSng rounds the intercept and slope to single precision before they become text.
            Tag = (ResourceStrings.GetString(37187) & CStr(CSng(TrendIntercept)) & ResourceStrings.GetString(524510) & CStr(CSng(TrendSlope)) & _labels(43))
            FormatHelpers.ReplaceString(Tag, ResourceStrings.GetString(50052))
            ReportPrinter.WriteCell(_labels(42), 0, Tag, 0, Document)
        ElseIf RemoveMean = 1 Then
            ReportPrinter.WriteCell(_labels(6), 0, SeriesMean, CellWidth, Document)
        End If
        ReportPrinter.Commit(Document)
        ReportPrinter.WriteCell(ResourceStrings.GetString(735349), 0, Marker, CellWidth, Document)

        Select Case Tally
            Case 1
                ReportPrinter.WriteCell(ResourceStrings.GetString(575306), 0, ResourceStrings.GetString(808365), 0, Document)
            Case 2
                ReportPrinter.WriteCell(ResourceStrings.GetString(575306), 0, ResourceStrings.GetString(808507), 0, Document)
            Case 3
                ReportPrinter.WriteCell(ResourceStrings.GetString(575306), 0, ResourceStrings.GetString(808653), 0, Document)
            ' Unlike WriteSectionPages, the summary always writes a status row, using a default
            ' text for unmatched Tally values.
            Case Else
                ReportPrinter.WriteCell(ResourceStrings.GetString(575306), 0, ResourceStrings.GetString(152145), 0, Document)
        End Select
        ReportPrinter.WriteCell(ResourceStrings.GetString(723139), 0, IterationIndex, CellWidth, Document)
        ReportPrinter.WriteCell(ResourceStrings.GetString(734830), 0, FormatHelpers.FormatNumber(RSquaredPercent, ResourceStrings.GetString(802553)), CellWidth, Document)
        ReportPrinter.WriteCell(ResourceStrings.GetString(735374), 0, ResidualSumOfSquares, CellWidth, Document)
        ReportPrinter.WriteCell(ResourceStrings.GetString(735421), 0, ResidualVariance, CellWidth, Document)
        ' A negative ResidualVariance gives NaN.
        ReportPrinter.WriteCell(ResourceStrings.GetString(735456), 0, Math.Sqrt(ResidualVariance), CellWidth, Document)
        ' An extra message line is added once IterationIndex has reached Axis.
        If IterationIndex >= Axis Then ReportPrinter.WriteCell(ResourceStrings.GetString(808696), 0, Document)
        ReportPrinter.Commit(Document)


    End Sub

    ''' <summary>
    ''' Registers a section, sets up MaterialPrint, then prints CorrelationMatrix as a MatrixSize by
    ''' MatrixSize table with Categories as both row and column labels.
    ''' </summary>
    Private Sub ConfigureMatrix()

        ReportPrinter.AddSection(156, 49, RunLength, Sections)

        Tolerances.PageLayout.ColumnCount = (4 + MatrixSize)
        ' InitPrinter runs before the property assignments below, so those assignments are the
        ' final values passed to PrintMatrixTable.
        MatrixPrinter.InitPrinter(MaterialPrint)
        MaterialPrint.Page = Document.PageTitle
        MaterialPrint.SectionTitle = ResourceStrings.GetString(725270)
        MaterialPrint.Dbl = CellWidth
        ' The format is set for columns 1 to 6, the same number as MaxColumns.
        For Bucket = 1 To 6
            MaterialPrint.ColFormat(Bucket) = ResourceStrings.GetString(802534)
        Next Bucket
        MaterialPrint.NumHeaders = 1
        MaterialPrint.BoldHeaders = -1
        MaterialPrint.UnderlineHeaders = -1
        MaterialPrint.MatFormat = 1
        MaterialPrint.NumRows = MatrixSize
        MaterialPrint.NumColumns = MatrixSize
        ' Rows per page use the same MaxCount limit as the lag table pages.
        MaterialPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        MaterialPrint.MaxColumns = 6
        MaterialPrint.LabelRuler = Rulers(10)
        MaterialPrint.DataRuler = Rulers(11)

        MatrixPrinter.PrintMatrixTable(0, MaterialPrint, CorrelationMatrix, Categories, Categories, Categories, Document)

    End Sub

End Class
End Namespace
