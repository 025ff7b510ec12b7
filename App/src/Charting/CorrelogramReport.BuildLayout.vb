' Writes a forecast table into Document through ReportPrinter, and passes the same forecasts,
' residuals and limits to ExportHelpers. BuildLayout builds a title that includes a percentage
' derived from Beta. It then picks the first row and pre-advances a period counter so that row
' gets the right label. After that it writes one row per index up to Position2, rewriting the
' heading whenever a page fills. ApplyRulerSettings commits the document and writes section
' settings only when ColumnCount is positive. All three methods share class-level fields such as
' LastIndex, Forecast, Slice and Cursor, so each call overwrites the working values left by the
' others.
Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

    ''' <summary>
    ''' Does nothing when ColumnCount is zero or negative; otherwise it commits pending output
    ''' before changing document flags, then passes the column count and label 68 to WriteSections.
    ''' </summary>
    Private Sub ApplyRulerSettings()
        If ColumnCount > 0 Then
            With Document
                ReportPrinter.Commit(Document)
                ' PictureSizeFlag is 0 only when Quota is exactly 0; any other value, negative
                ' included, gives 1.
                If Quota = 0 Then
                    .PictureSizeFlag = 0
                Else
                    .PictureSizeFlag = 1
                End If
                .FirstSectionTitle = 1
                ReportPrinter.WriteSections(ColumnCount, _labels(68), 68, 68, 7, Titles, RunLength, _labels, Rulers, Sections, Document)
            End With
        End If
    End Sub

    Private Sub BuildLayout()
        With Document
            ' The middle part is a percentage: with Beta = 0.05, 100 * (1 - 0.05) gives 95,
            ' formatted with pattern text 809007.
            Title = StringTable2.GetText(50052) & Format$(100 * (1 - Beta), StringTable2.GetText(809007)) & StringTable2.GetText(809012)
            ' ReportStyle is the last row index plus 4 when every row is shown, otherwise
            ' ExtraCount plus 4.
            If Pivot = 1 Then
                ReportSettings.LayoutSettings.ReportStyle = Position2 + 4
            Else
                ReportSettings.LayoutSettings.ReportStyle = ExtraCount + 4
            End If
            .TitleRuler = Rulers(6)
            ReportPrinter.AddSection(124, 16, RunLength, Sections)
            ' Pivot = 1 prints every row from 1 with observed values and residuals; any other
            ' value starts at SeriesLength + 1 and prints forecast columns only.
            If Pivot = 1 Then
                LayerCount = 1
                If SeasonalPeriod > 1 Then
                    ' Cursor and Slice start one step behind the first row, because each row
                    ' advances them before printing.
                    Slice = Stride - 1
                    Cursor = Extent
                Else
                    Cursor = Extent - 1
                End If
            Else
                ' The seasonal counter is stepped once per observed row, wrapping Slice past
                ' TieGroupSize. Example: Stride = 1, TieGroupSize = 4, Extent = 1, SeriesLength =
                ' 6 leaves Slice = 2 and Cursor = 2, so the first forecast row prints period 2,
                ' season 3.
                If SeasonalPeriod > 1 Then
                    Slice = Stride - 1
                    Cursor = Extent
                    For LastIndex = 1 To SeriesLength
                        Slice = Slice + 1
                        If Slice > TieGroupSize Then
                            Slice = 1
                            Cursor = Cursor + 1
                        End If
                    Next LastIndex
                Else
                    ' Example: Extent = 1 and SeriesLength = 10 give 10, so the first forecast row
                    ' is labelled 11.
                    Cursor = SeriesLength + Extent - 1
                End If
                LayerCount = SeriesLength + 1
            End If
            ' Bin = 0 means the heading is not yet written on the current page; a page break sets
            ' it back to 0.
            Bin = 0
            .FirstSectionTitle = 1
            For LastIndex = LayerCount To Position2
                If Bin = 0 Then
                    Bin = 1
                    ReportPrinter.ApplyTabsToSelection(Rulers(2), Document)
                    ReportPrinter.PrintReport(Document)
                    ReportPrinter.SetPosition(Document, 1, 1)
                    ReportPrinter.WriteTitle(_labels(16) & StringTable2.GetText(268544) & Unit, 0, Document)
                    'temp table with headings for output
                    ReDim Cells(8)
                    Cells(1) = _labels(17)
                    Cells(2) = _labels(18)
                    ' Bucket counts heading cells: 5 normally, or 7 when Pivot = 1 adds the
                    ' observed and residual headings.
                    Bucket = 2
                    If Pivot = 1 Then
                        Bucket = Bucket + 1
                        Cells(Bucket) = _labels(50)
                        Bucket = Bucket + 1
                        Cells(Bucket) = _labels(51)
                    End If
                    Bucket = Bucket + 1
                    Cells(Bucket) = _labels(3)
                    Bucket = Bucket + 1
                    Cells(Bucket) = _labels(52) & Title & _labels(54)
                    Bucket = Bucket + 1
                    Cells(Bucket) = _labels(53) & Title & _labels(54)
                    Select Case Bucket
                        Case 5
                            ReportPrinter.ApplyTabsToSelection(Rulers(5), Document)
                            ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), 0, Cells(5), 0, Document)
                        Case 7
                            ReportPrinter.ApplyTabsToSelection(Rulers(5), Document)
                            ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), 0, Cells(4), 0, Cells(5), 0, Cells(6), 0, Cells(7), 0, Document)
                    End Select
                    ReportPrinter.SetPosition(Document, 0, 0)
                End If
                'data for output
                ReDim Cells(8)
                Cells(1) = Indices(LastIndex)
                Bucket = 1
                If SeasonalPeriod > 1 Then
                    Slice = Slice + 1
                    If Slice > TieGroupSize Then
                        Slice = 1
                        Cursor = Cursor + 1
                    End If
                    Bucket = Bucket + 1
                    ' The seasonal label joins period and season; for example, Cursor = 2 and
                    ' Slice = 3 give 2, then text 50052, then 3.
                    Cells(Bucket) = Cursor & StringTable2.GetText(50052) & Slice
                Else
                    Cursor = Cursor + 1
                    Bucket = Bucket + 1
                    Cells(Bucket) = Cursor
                End If
                'unpacking values
                Forecast = Forecasts(LastIndex)
                LowerLimit = LowerLimits(LastIndex)
                UpperLimit = UpperLimits(LastIndex)
                If Pivot = 1 Then
                    If LastIndex <= SeriesLength Then
                        ' When UseLog is not 0 the samples are base-10 logs, so a stored 2 prints
                        ' as 100, and the residual subtracts Forecast from that restored value.
                        If UseLog = 0 Then
                            ObservedValue = Samples(LastIndex)
                        Else
                            ObservedValue = 10 ^ Samples(LastIndex)
                        End If
                        'antilog
                        Bucket = Bucket + 1
                        Cells(Bucket) = FormatHelpers.FormatNumber(ObservedValue, StatusText)
                        Bucket = Bucket + 1
                        Cells(Bucket) = FormatHelpers.FormatNumber(ObservedValue - Forecast, StatusText)
                    Else
                        ' Rows past SeriesLength have no observation, so the observed and residual
                        ' cells are skipped and stay blank.
                        Bucket = Bucket + 2
                    End If
                End If
                Bucket = Bucket + 1
                Cells(Bucket) = FormatHelpers.FormatNumber(Forecast, StatusText)
                Bucket = Bucket + 1
                Cells(Bucket) = FormatHelpers.FormatNumber(LowerLimit, StatusText)
                Bucket = Bucket + 1
                Cells(Bucket) = FormatHelpers.FormatNumber(UpperLimit, StatusText)
                ' In both reachable layouts, the index and period cells get width 0 and the
                ' numeric cells get CellWidth.
                Select Case Bucket
                    Case 4
                        ReportPrinter.WriteCell(Cells(1), 0, Cells(2), CellWidth, Cells(3), CellWidth, Cells(4), CellWidth, Document)
                    Case 5
                        ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), CellWidth, Cells(4), CellWidth, Cells(5), CellWidth, Document)
                    Case 6
                        ReportPrinter.WriteCell(Cells(1), 0, Cells(2), CellWidth, Cells(3), CellWidth, Cells(4), CellWidth, Cells(5), CellWidth, Cells(6), CellWidth, Document)
                    Case 7
                        ReportPrinter.WriteCell(Cells(1), 0, Cells(2), 0, Cells(3), CellWidth, Cells(4), CellWidth, Cells(5), CellWidth, Cells(6), CellWidth, Cells(7), CellWidth, Document)
                End Select
                ' When the page's row count exceeds MaxCount and rows remain, the table is closed
                ' and Bin is reset, so the next row starts a new page with its heading. The last
                ' row never triggers this.
                If ReportSettings.LayoutSettings.CurrentCount > ReportSettings.LayoutSettings.MaxCount And LastIndex < Position2 Then
                    ReportSettings.LayoutSettings.PageIndex = -1
                    Bin = 0
                    ReportPrinter.EndTable(Document)
                End If
            Next LastIndex
            ' Flushes the table once every row has been written.
            ReportPrinter.Commit(Document)
        End With
    End Sub

    ''' <summary>
    ''' Exits when Capacity is 0. Bandwidth, Buffer, Degree and Lag each enable their column only
    ''' when positive, and each is passed as the third argument to SetCellValue along with the row's
    ''' index.
    ''' </summary>
    Private Sub RoundSeries()
        If Capacity = 0 Then Exit Sub

        For LastIndex = 1 To Position2
            'unpacking values
            Forecast = Forecasts(LastIndex)
            LowerLimit = LowerLimits(LastIndex)
            UpperLimit = UpperLimits(LastIndex)
            If Bandwidth > 0 Then ExportHelpers.SetCellValue(Forecast, Indices(LastIndex), Bandwidth)
            ' Residuals is adjusted only for rows up to SeriesLength.
            If Buffer > 0 AndAlso LastIndex <= SeriesLength Then ExportHelpers.SetCellValue(Residuals(LastIndex), Indices(LastIndex), Buffer)
            If Degree > 0 Then ExportHelpers.SetCellValue(LowerLimit, Indices(LastIndex), Degree)
            If Lag > 0 Then ExportHelpers.SetCellValue(UpperLimit, Indices(LastIndex), Lag)
        Next LastIndex
    End Sub
End Class
End Namespace
