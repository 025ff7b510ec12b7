' Builds four matrix-style report sections from cluster and factor results held in class fields.
' Each method registers a section with ReportPrinter.AddSection, resets the shared _matPrint
' settings object with MatrixPrinter.InitPrinter, sets titles, column formats, header styling and
' size limits, fills class-level arrays, hands them to MatrixPrinter.PrintMatrixTable and then
' calls ReportPrinter.Commit on _report. The arrays and loop counters are fields shared by all
' four methods, so each method re-dimensions the arrays it fills before writing to them.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15

    ''' <summary>
    ''' Prints a square matrix whose row r holds every VarianceFactors value of cluster r, so with 3
    ''' clusters it is 3 by 3.
    ''' </summary>
    Private Sub BuildFullReport()
        Dim WorksheetCode As Integer
        Dim R As Integer

        WorksheetCode = 63
        R = WorksheetCode
        ReportPrinter.AddSection(WorksheetCode, R, _end, _sectionLists)
        ' The style is offset by the row count, so 3 clusters give 4 + 3 = 7.
        ReportSettings.LayoutSettings.ReportStyle = 4 + _dataCount
        MatrixPrinter.InitPrinter(_matPrint)
        _matPrint.Page = _report.PageTitle
        _matPrint.SectionTitle = _labels2(63)
        _matPrint.Dbl = _alignment
        ' Six formats are set because MaxColumns below is 6.
        For _loopIndex = 1 To 6
            _matPrint.ColFormat(_loopIndex) = _formats(5)
        Next _loopIndex
        _matPrint.NumHeaders = 1
        _matPrint.BoldHeaders = -1
        _matPrint.UnderlineHeaders = -1
        _matPrint.MatFormat = 1
        _matPrint.NumRows = _dataCount
        _matPrint.NumColumns = _dataCount
        _matPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        AppHelpers.Tick()
        _matPrint.MaxColumns = 6
        _matPrint.LabelRuler = _rulers(3)
        _matPrint.DataRuler = _rulers(3)
        _matPrint.CornerText1 = _labels2(61)
        ' Row codes are the plain numbers "1" to "n", one per cluster, with index 0 unused.
        ReDim _codes(_dataCount)
        For _loopIndex = 1 To _dataCount
            _codes(_loopIndex) = CStr(_loopIndex)
        Next _loopIndex
        ReDim _variableNames(_dataCount)
        For _loopIndex = 1 To _dataCount
            ' Column names come through _ranks, so column k is labelled with the variable of the
            ' factor ranked k, not factor k itself.
            _variableNames(_loopIndex) = _factors(_ranks(_loopIndex)).VarName
        Next _loopIndex
        ReDim _covariance(_dataCount, _dataCount)
        For _rowIndex = 1 To _dataCount
            For _loopIndex = 1 To _dataCount
                ' Element (row, col) is the col-th variance factor of cluster row; nothing is
                ' transposed.
                _covariance(_rowIndex, _loopIndex) = _clusters(_rowIndex).VarianceFactors(_loopIndex)
            Next _loopIndex
        Next _rowIndex
        Dim NumStyle As Integer
        NumStyle = 0
        MatrixPrinter.PrintMatrixTable(NumStyle, _matPrint, _covariance, _codes, _variableNames, _rowLabels, _report)
        ReportPrinter.Commit(_report)
        ' Array.Clear zeroes the values but keeps the array's dimensions.
        Array.Clear(_covariance, 0, _covariance.Length)
    End Sub

    ''' <summary>
    ''' Prints one row per cluster with five summary columns: RSquared, RootMse, sum of squares of StandardizedBetas,
    ''' mean of VarianceFactors and maximum of VarianceFactors.
    ''' </summary>
    Private Sub BuildShortReport()
        Dim WorksheetCode As Integer
        Dim R As Integer

        WorksheetCode = 29
        R = WorksheetCode
        ReportPrinter.AddSection(WorksheetCode, R, _end, _sectionLists)
        ReportSettings.LayoutSettings.ReportStyle = 4 + _dataCount
        MatrixPrinter.InitPrinter(_matPrint)
        _matPrint.Page = _report.PageTitle
        _matPrint.SectionTitle = _labels2(29)
        _matPrint.Dbl = _alignment
        ' Each of the five summary columns gets its own format, unlike the uniform formats in the
        ' other tables.
        _matPrint.ColFormat(1) = _formats(3)
        _matPrint.ColFormat(2) = _formats(4)
        _matPrint.ColFormat(3) = _formats(1)
        _matPrint.ColFormat(4) = _formats(5)
        _matPrint.ColFormat(5) = _formats(5)
        _matPrint.NumHeaders = 1
        _matPrint.BoldHeaders = -1
        _matPrint.UnderlineHeaders = -1
        _matPrint.MatFormat = 1
        _matPrint.NumRows = _dataCount
        _matPrint.NumColumns = 5
        _matPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        AppHelpers.Tick()
        _matPrint.MaxColumns = 6
        _matPrint.LabelRuler = _rulers(3)
        _matPrint.DataRuler = _rulers(3)
        _matPrint.CornerText1 = _labels2(61)
        ReDim _codes(_dataCount)
        For _loopIndex = 1 To _dataCount
            _codes(_loopIndex) = CStr(_loopIndex)
        Next _loopIndex
        _formatColumnCount = 5
        ' _variableNames is now sized to the five column headings instead of one name per cluster.
        ReDim _variableNames(_formatColumnCount)
        _variableNames(1) = StringTable2.GetText(748708)
        _variableNames(2) = StringTable2.GetText(536504)
        _variableNames(3) = StringTable2.GetText(1075362)
        _variableNames(4) = StringTable2.GetText(1075369)
        _variableNames(5) = StringTable2.GetText(1075384)

        ReDim _covariance(_dataCount, _formatColumnCount)
        For _rowIndex = 1 To _dataCount
            With _clusters(_rowIndex)
                _covariance(_rowIndex, 1) = .RSquared
                _covariance(_rowIndex, 2) = .RootMse
                ' Both accumulators are reset for every cluster, so totals never carry over
                ' between rows.
                _rowSumSquares = 0.0
                ' Seeding the maximum with the first factor rather than zero keeps it right
                ' when every factor is negative.
                _rowMax = .VarianceFactors(1)
                _offset = 0.0
                For _loopIndex = 1 To _dataCount
                    Scale = .VarianceFactors(_loopIndex)
                    _offset += Scale
                    If _rowMax < Scale Then
                        _rowMax = Scale
                    End If
                    ' This squares StandardizedBetas, not VarianceFactors, so column 3 comes from a different series
                    ' than the mean and maximum. For example, betas 1, 2, 2 give 9.
                    _rowSumSquares += System.Math.Pow(.StandardizedBetas(_loopIndex), 2.0#)
                Next _loopIndex
                _covariance(_rowIndex, 3) = _rowSumSquares
                ' For example, factors 2, 5, 3 give a mean of 10 / 3 = 3.33 and a maximum of 5.
                _covariance(_rowIndex, 4) = _offset / _dataCount
                _covariance(_rowIndex, 5) = _rowMax
            End With
        Next _rowIndex
        Dim NumStyle As Integer
        NumStyle = 0
        MatrixPrinter.PrintMatrixTable(NumStyle, _matPrint, _covariance, _codes, _variableNames, _rowLabels, _report)
        ReportPrinter.Commit(_report)
        Array.Clear(_covariance, 0, _covariance.Length)
    End Sub


    ''' <summary>
    ''' Prints _dataMatrix as a square table sized by _column rather than _dataCount, using
    ''' _rowLabels for the codes, the column names and the row labels alike.
    ''' </summary>
    Private Sub BuildRatingTable()
        Dim MaxCols As Integer
        Dim Title As Integer

        MaxCols = 156
        Title = 12
        ReportPrinter.AddSection(MaxCols, Title, _end, _sectionLists)
        ' Unlike the cluster tables, the style offset here uses _column.
        ReportSettings.LayoutSettings.ReportStyle = 4 + _column
        MatrixPrinter.InitPrinter(_matPrint)
        _matPrint.Page = _report.PageTitle
        _matPrint.SectionTitle = _labels2(12)
        _matPrint.Dbl = _alignment
        For _loopIndex = 1 To 6
            ' All six columns share one format read from StringTable2.
            _matPrint.ColFormat(_loopIndex) = StringTable2.GetText(802534)
        Next _loopIndex
        _matPrint.NumHeaders = 1
        _matPrint.BoldHeaders = -1
        _matPrint.UnderlineHeaders = -1
        _matPrint.MatFormat = 1
        _matPrint.NumRows = _column
        _matPrint.NumColumns = _column
        _matPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        _matPrint.MaxColumns = 6
        _matPrint.LabelRuler = _rulers(2)
        _matPrint.DataRuler = _rulers(2)
        Dim NumStyle As Integer
        NumStyle = 0
        ' _dataMatrix is printed as it stands and, unlike the other tables, is not cleared
        ' afterwards.
        MatrixPrinter.PrintMatrixTable(NumStyle, _matPrint, _dataMatrix, _rowLabels, _rowLabels, _rowLabels, _report)
        ReportPrinter.Commit(_report)
    End Sub

    ''' <summary>
    ''' Prints a table with a fixed first column of norms followed by the transposed loadings
    ''' matrix.
    ''' </summary>
    Private Sub BuildFixedColumnTable()
        Dim i As Integer
        Dim Title As Integer

        ReportSettings.LayoutSettings.ReportStyle = 4 + _column
        MatrixPrinter.InitPrinter(_matPrint)
        ' _columns must be set here, before NumRows, NumColumns and the array sizes read it.
        _columns = _dataCount
        ' The section title is set before AddSection runs, but InitPrinter has already reset
        ' _matPrint, so the title survives.
        _matPrint.SectionTitle = _labels2(79)
        i = 158
        Title = 79
        ReportPrinter.AddSection(i, Title, _end, _sectionLists)
        _matPrint.Page = _report.PageTitle
        _matPrint.Dbl = _alignment
        ' With FixedColumn set to 1, the data columns start one place to the right, after the
        ' norms column.
        _matPrint.FixedColumn = 1
        _matPrint.FixedColumnLabel1 = _labels2(77)
        _matPrint.FixedColumnFormat = StringTable2.GetText(802553)
        _matPrint.NumRows = _columns
        _matPrint.NumColumns = _columns
        _matPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        _matPrint.MaxColumns = 5
        _matPrint.ColFormat(1) = _formats(6)
        _matPrint.ColFormat(2) = _formats(6)
        _matPrint.ColFormat(3) = _formats(6)
        _matPrint.ColFormat(4) = _formats(6)
        _matPrint.ColFormat(5) = _formats(6)
        _matPrint.NumHeaders = 1
        _matPrint.BoldHeaders = -1
        _matPrint.UnderlineHeaders = -1
        _matPrint.MatFormat = 1
        _matPrint.LabelRuler = _rulers(3)
        _matPrint.DataRuler = _rulers(3)
        _matPrint.CornerText1 = _labels2(74)
        ReDim _rowHeaders(_columns)
        ReDim _columnFooters(_columns)
        ' The extra column makes room for the fixed norms column at index 1.
        ReDim _correlation(_columns, _columns + 1)
        For _rowCounter = 1 To _columns
            If _rowCounter = _dataCount + 1 Then
                _columnFooters(_rowCounter) = _labels2(32)
            Else
                ' Each column footer takes the matching entry of _rowLabels.
                _columnFooters(_rowCounter) = _rowLabels(_rowCounter)
            End If
            _rowHeaders(_rowCounter) = Format(_rowCounter, "")
            ' Column 1 of row r holds the norm of item r.
            _correlation(_rowCounter, 1) = _norms(_rowCounter)
            For _colCounter = 1 To _columns
                ' When a norm is zero or less, that whole row of the table is skipped and keeps
                ' the zeros left by ReDim.
                If _norms(_colCounter) > 0 Then
                    ' Rows and columns swap here: loading (r, c) lands at row c, column r + 1, so
                    ' loading (2, 3) is stored at (3, 3).
                    _correlation(_colCounter, _rowCounter + _matPrint.FixedColumn) = _loadings(_rowCounter, _colCounter)
                End If
            Next _colCounter
        Next _rowCounter
        Dim NumStyle As Integer
        NumStyle = 0
        ' _columnFooters is passed twice, serving both as the column names and as the row labels.
        MatrixPrinter.PrintMatrixTable(NumStyle, _matPrint, _correlation, _rowHeaders, _columnFooters, _columnFooters, _report)
        ' Only the two label arrays are cleared here; _correlation keeps its values after
        ' printing.
        Array.Clear(_columnFooters, 0, _columnFooters.Length)
        Array.Clear(_rowHeaders, 0, _rowHeaders.Length)
        ReportPrinter.Commit(_report)
    End Sub
End Class
End Namespace
