' Builds report sections and a scatter plot from results already held on the partial class.
' BuildSummaryTable fills a RowCount-by-4 matrix from Eigenvalues, chooses a footer from the
' largest ratio and hands everything to MatrixPrinter. BuildFormattedRows writes one line per
' entry of Cells(0).VarianceFactors, opening a new page when its line counter is zero and calling
' WriteFooterNotes when a page fills or the last row is written. AddScatterPlot copies the stored
' plot values into a point array, skipping marked rows, and shows the chart only when at least one
' point remains.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2

    ''' <summary>
    ''' Prints a four-column table from Eigenvalues(1..RowCount): the count, its percent of the
    ''' total, the running percent, and the first count divided by this count. For counts 4, 2, 2
    ''' the total is 8, the percents are 50, 25, 25, the running percents are 50, 75, 100 and the
    ''' ratios are 1, 2, 2.
    ''' </summary>
    Private Sub BuildSummaryTable()
        ReportSettings.LayoutSettings.ReportStyle = 4 + ColumnCount
        MatrixPrinter.InitPrinter(MatPrinter)
        MatPrinter.Page = Header.PageTitle
        ' RowCount comes from ColumnCount2, so Eigenvalues must hold that many entries starting at
        ' index 1.
        RowCount = ColumnCount2
        MatPrinter.SectionTitle = Labels(73)
        ReportPrinter.AddSection(86, 73, RowLimit, SectionLists)
        MatPrinter.NumRows = RowCount : MatPrinter.Dbl = IsDouble
        MatPrinter.NumColumns = 4 : MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
        MatPrinter.MaxColumns = 4
        MatPrinter.ColFormat(1) = StringTable2.GetText(802553)
        MatPrinter.ColFormat(2) = StringTable2.GetText(1075415)
        MatPrinter.ColFormat(3) = StringTable2.GetText(1075415)
        MatPrinter.ColFormat(4) = StringTable2.GetText(804256)
        MatPrinter.NumHeaders = 2 : MatPrinter.BoldHeaders = True
        MatPrinter.UnderlineHeaders = True
        MatPrinter.MatFormat = 1
        MatPrinter.LabelRuler = _rulers(3)
        MatPrinter.DataRuler = _rulers(3)
        MatPrinter.CornerText2 = Labels(74)
        ' ReDim without Preserve clears the previous labels; only indexes 2 to 4 of _footerLabels
        ' are filled, so index 0 and 1 stay empty.
        ReDim _footerLabels(4), RowTitles(4)
        _footerLabels(2) = Labels(49) : _footerLabels(3) = Labels(51) : _footerLabels(4) = Labels(75)
        RowTitles(1) = Labels(77) : RowTitles(2) = Labels(78)
        RowTitles(3) = Labels(78) : RowTitles(4) = Labels(76)
        ' Rows and columns are used from index 1, so row 0 and column 0 of ReportMatrix stay
        ' unused.
        ReDim RowKeys(RowCount)
        ReDim ReportMatrix(RowCount, 4)
        _totalSum = 0.0#

        ' The total must be complete before the second loop, because every percent divides by it.
        For LoopIndex = 1 To RowCount
            _totalSum = _totalSum + Eigenvalues(LoopIndex)
        Next LoopIndex

        _cumulativePercent = 0.0#
        ' The first row's ratio is 1 whenever its count is positive, so starting at 1.0 never
        ' lowers the footer band.
        _maxValue = 1.0#

        For LoopIndex = 1 To RowCount
            RowKeys(LoopIndex) = Format(LoopIndex, "")
            ReportMatrix(LoopIndex, 1) = Eigenvalues(LoopIndex)

            ' When the total is zero or negative, columns 2 and 3 keep the zeros left by the
            ' ReDim.
            If _totalSum > 0 Then
                ReportMatrix(LoopIndex, 2) = (ReportMatrix(LoopIndex, 1) / _totalSum) * 100
                _cumulativePercent = _cumulativePercent + ReportMatrix(LoopIndex, 2)
                ReportMatrix(LoopIndex, 3) = _cumulativePercent
            End If

            ' A zero or negative count gets 9999.9999 instead of a division; this alone pushes
            ' _maxValue past 1000.
            If ReportMatrix(LoopIndex, 1) > 0 Then
                ReportMatrix(LoopIndex, 4) = ReportMatrix(1, 1) / ReportMatrix(LoopIndex, 1)
            Else
                ReportMatrix(LoopIndex, 4) = 9999.9999
            End If

            If ReportMatrix(LoopIndex, 4) > _maxValue Then _maxValue = ReportMatrix(LoopIndex, 4)
        Next LoopIndex

        ' The footer depends on the largest ratio: counts 5 and 0.004 give a ratio of 1250 and
        ' Labels(83), while counts 4, 2, 2 give at most 2 and Labels(81).
        If _maxValue >= 1000 Then
            MatPrinter.Footer1 = Labels(83)
        ElseIf _maxValue >= 100 Then
            MatPrinter.Footer1 = Labels(82)
        Else
            MatPrinter.Footer1 = Labels(81)
        End If

        MatrixPrinter.PrintMatrixTable(0, MatPrinter, ReportMatrix, RowKeys, _footerLabels, RowTitles, Header)
        ReportPrinter.Commit(Header)
    End Sub

    ''' <summary>
    ''' Each row prints a value v, then 1 - 1/v, then 1 minus that, which is 1/v; v = 4 prints 0.75
    ''' and 0.25. Any value above 10 sets _hasLargeValue, which chooses the closing line after all
    ''' rows.
    ''' </summary>
    Private Sub BuildFormattedRows()
        ReportPrinter.AddSection(148, 52, RowLimit, SectionLists)
        ReportSettings.LayoutSettings.ReportStyle = 4 + ColumnCount
        _linesOnPage = 0
        _hasLargeValue = 0
        Header.FirstSectionTitle = 1

        For LoopIndex = 1 To ColumnCount2
            ' Redimensioning on every row clears the previous row's values, so a non-positive v
            ' prints zeros in the last two columns.
            ReDim _rowValues(4)
            ' A zero counter means a new page: the report header, the title and the two heading
            ' rows are written before the first data line.
            If _linesOnPage = 0 Then
                Header.TitleRuler = _rulers(6)
                ReportPrinter.PrintReport(Header)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(_rulers(2), Header)
                ReportPrinter.SetPosition(Header, 1, 1)
                ReportPrinter.WriteTitle(Labels(52), 0, Header)
                ReportPrinter.SetPosition(Header, 1, 0)
                ReportPrinter.WriteCell(Labels(11), 0, Labels(55), 0, Labels(30), 0, "", 0, Header)
                ReportPrinter.SetPosition(Header, 1, 1)
                ReportPrinter.WriteCell(Labels(7), 0, Labels(56), 0, Labels(58), 0, Labels(59), 0, Header)
                ReportPrinter.SetPosition(Header, 0, 0)
            End If
            _linesOnPage = _linesOnPage + 1
            _rowValues(1) = Cells(0).VarianceFactors(LoopIndex)
            If _rowValues(1) > 10 Then _hasLargeValue = 1
            If Cells(0).VarianceFactors(LoopIndex) > 0 Then
                _rowValues(2) = 1.0# - 1.0# / Cells(0).VarianceFactors(LoopIndex)
                _rowValues(3) = 1 - _rowValues(2)
            End If
            ReportPrinter.WriteCell(GroupLabels(LoopIndex), 0, FormatHelpers.FormatNumber(_rowValues(1), ColumnFormats(5)), IsDouble, FormatHelpers.FormatNumber(_rowValues(2), ColumnFormats(3)), IsDouble, FormatHelpers.FormatNumber(_rowValues(3), ColumnFormats(3)), IsDouble, Header)
            ' With MaxCount 20 and 45 rows, footer notes are written after rows 20, 40 and 45, and
            ' each resets the counter so the next row starts a page.
            If _linesOnPage = ReportSettings.LayoutSettings.MaxCount Or LoopIndex = ColumnCount2 Then
                _linesOnPage = 0
                WriteFooterNotes()
            End If
        Next LoopIndex

        If _hasLargeValue = 0 Then
            ReportPrinter.WriteCell(Labels(47), 0, Header)
        Else
            ReportPrinter.WriteCell(Labels(48), 0, Header)
        End If

        ReportPrinter.Commit(Header)
    End Sub

    ''' <summary>
    ''' The notes that are set are written in order and committed once together, then the sign note
    ''' gets its own commit. EndTable runs on every call, so each page's table is closed.
    ''' </summary>
    Private Sub WriteFooterNotes()
        If _primaryNote <> "" Then ReportPrinter.WriteCell(_primaryNote, 0, Header)
        If _secondaryNote <> "" Then ReportPrinter.WriteCell(_secondaryNote, 0, Header)
        If _primaryNote > "" Or _secondaryNote > "" Then ReportPrinter.Commit(Header)

        If SignFlipped <> 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(1137227), 0, Header)
            ReportPrinter.Commit(Header)
        End If

        ReportPrinter.EndTable(Header)
    End Sub

    ''' <summary>
    ''' YV chooses the layout: 4 plots the stored Y values against the stored X values, and 5 plots
    ''' them against variable XV, read row by row. Plot1, Plot2 and Plot3 pick the ResultRows whose
    ''' settings feed the chart.
    ''' </summary>
    Private Sub AddScatterPlot(ByVal XV As Integer, ByVal YV As Integer, ByVal Plot3 As Integer, ByVal Plot2 As Integer, ByVal Plot1 As Integer)
        Dim SpInParms As ChartStructures.SpInParmsType
        SpInParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
        SpInParms.VariableLabels = ResultRows(Plot1).Settings(0)
        SpInParms.EditInteractive = ResultRows(Plot2).Settings(0)
        Dim iReg As Integer = Plot3

        SpInParms.PlotSubType = ResultRows(iReg).PlotSubType
        SpInParms.ShowRadiusPct = ResultRows(iReg).ShowRadiusPct
        SpInParms.ShowAlpha = ResultRows(iReg).ShowAlpha
        SpInParms.ShowNoInt = ResultRows(iReg).ShowNoInt
        SpInParms.Overlay = 0

        SpInParms.NumGroups = 1
        ReDim SpInParms.GroupName(1)
        SpInParms.GroupName(1) = StringTable2.GetText(118774)
        SpInParms.Labels.G = StringTable2.GetText(26418)
        SpInParms.Labels.T1 = ""
        SpInParms.Labels.T2 = ""

        Select Case YV
            Case 4
                SpInParms.Labels.YVar = StringTable2.GetText(526401) & GroupLabels(ColumnCount)
                SpInParms.Labels.XVar = StringTable2.GetText(531221)
                SpInParms.Labels.X = SpInParms.Labels.XVar
                SpInParms.Labels.Y = SpInParms.Labels.YVar
                SpInParms.Labels.T = SpInParms.Labels.Y & StringTable2.GetText(531230) & SpInParms.Labels.X
                SpInParms.Labels.G = ""
                SpInParms.OutMsg = StringTable2.GetText(531241)
                SpInParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
                SpInParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2
            Case 5
                SpInParms.Labels.XVar = GroupLabels(XV)
                SpInParms.Labels.YVar = StringTable2.GetText(526401) & GroupLabels(ColumnCount)
                SpInParms.Labels.X = SpInParms.Labels.XVar
                SpInParms.Labels.Y = SpInParms.Labels.YVar
                SpInParms.Labels.T = SpInParms.Labels.Y & StringTable2.GetText(531230) & SpInParms.Labels.X
                SpInParms.Labels.G = ""
                SpInParms.OutMsg = StringTable2.GetText(531294) & XV.ToString
                SpInParms.Labels.XVarDataType = ExportHelpers.GetVarType(_factors(XV).Var.VarNo)
                SpInParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2
        End Select

        ' PlotRowCount counts the points that are kept, while the array is sized for every stored
        ' row as an upper bound, starting at index 1.
        PlotRowCount = 0
        SpInParms.NumRows = _plotRowCount
        Dim PlotArray(SpInParms.NumRows) As ChartStructures.PlotArrayType

        For CellValue = 1 To _plotRowCount
            ' Tick runs every 1000 rows while a long series is copied.
            If CellValue Mod 1000 = 0 Then AppHelpers.Tick()
            ' Rows holding -1.7E+308 in the Y series are skipped, so fewer points than stored rows
            ' can be kept.
            If _plotYValues(CellValue) <> -1.7E+308 Then
                PlotRowCount = PlotRowCount + 1
                With PlotArray(PlotRowCount)
                    .Text = _rowLabelIds(CellValue).ToString
                    .W = 1
                    .F = 1
                    .Group = 1
                End With

                Select Case YV
                    Case 4
                        PlotArray(PlotRowCount).Y = _plotYValues(CellValue)
                        PlotArray(PlotRowCount).X = _plotXValues(CellValue)
                    Case 5
                        ' The buffer's Row is set first so that GetRowValue reads variable XV at
                        ' this row's id.
                        _valueBuffer(XV).Row = _rowLabelIds(CellValue)
                        PlotArray(PlotRowCount).Y = _plotYValues(CellValue)
                        PlotArray(PlotRowCount).X = ExportHelpers.GetRowValue(_valueBuffer(XV))
                End Select
            End If
        Next CellValue

        AppHelpers.Tick()

        ' NumRows is reduced to the kept count before the chart is shown; when every row was
        ' skipped, no chart is shown.
        If PlotRowCount > 0 Then
            SpInParms.NumRows = PlotRowCount
            ChartHelpers.ShowScatterPlot(SpInParms, PlotArray, _groupIndex, _groupLabels, ResultRows(Plot3).Settings(0), _panelForm)
        End If
    End Sub
End Class
End Namespace
