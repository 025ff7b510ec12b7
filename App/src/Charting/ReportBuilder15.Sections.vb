' Writes three report sections: an analysis-of-variance style table with fit statistics, a
' per-variable summary of counts, means, spreads and ranges, and a matrix of standardized
' coefficients. All three read shared class fields such as _report, _rulers, _labels2, _column,
' _dataCount and _observationCount. The first two drive ReportPrinter in the same order: set the
' report style, print, apply a ruler, position, write the title, add the section, write header
' cells, write rows, then commit. The title section also fills statistic fields such as _variance,
' _sigma and _fRatio, which it then prints.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15
#Region " Declarations "
#End Region

#Region " Subs "
    ''' <summary>
    ''' Builds the title section in three parts: two header rows, then explained, residual and total
    ''' rows, then single label and value lines. The explained part is _values(_column) scaled by
    ''' RSquared of _clusters(_current), and the residual is what remains. For example, a value of
    ''' 200 with RSquared 0.75 gives 150 explained and 50 residual.
    ''' </summary>
    Private Sub WriteTitleSection()
        ReportSettings.LayoutSettings.ReportStyle = 12
        'initialize
        _report.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(_report)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
        ReportPrinter.SetPosition(_report, 1, 1)
        _report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_labels2(2) + _message, 0, _report)
        ReportPrinter.AddSection(152, 2, _end, _sectionLists)
        ReportPrinter.ApplyTabsToSelection(_rulers(4), _report)
        ReportPrinter.SetPosition(_report, 1, 0)
        ReportPrinter.WriteCell("", 0, "", 0, _labels2(163), 0, _labels2(18), 0, "", 0, _labels2(161), 0, _report)
        ReportPrinter.SetPosition(_report, 1, 1)
        ReportPrinter.WriteCell(_labels2(10), 0, _labels2(17), 0, _labels2(164), 0, _labels2(165), 0, _labels2(33), _
        0, _labels2(28), 0, _report)
        ReportPrinter.SetPosition(_report, 0, 0)
        'calculate
        _total = _means(_column) * _means(_column) * _totalWeight
        ReportPrinter.WriteCell(_labels2(32), 0, 1, _alignment, _total, _alignment, _total, _alignment, _report)
        _explainedSum = _values(_column) * _clusters(_current).RSquared
        _residual = _values(_column) - _explainedSum
        ' The explained row takes _dataCount as its degrees of freedom.
        _explainedDf = _dataCount
        ' Residual degrees of freedom is observations minus the value of _column. Zero is
        ' caught here along with negative values, so the Else branch never divides by zero.
        _degreesOfFreedom = _observationCount - _column
        If _degreesOfFreedom <= 0 Then
            ' A zero or negative residual degrees of freedom makes every derived statistic meaningless, so
            ' each gets the -1.7E+308 sentinel instead of a computed value.
            _degreesOfFreedom = -1.7E+308
            _variance = -1.7E+308
            _sigma = -1.7E+308
            _fRatio = -1.7E+308
            _pValue = -1.7E+308
            _slope = -1.7E+308
        Else
            ' Continuing the example with 10 residual degrees of freedom and _dataCount 3:
            ' variance is 50 / 10 = 5, the explained mean square is 150 / 3 = 50, and the F ratio
            ' is 50 / 5 = 10.
            _variance = _residual / _degreesOfFreedom
            _sigma = Math.Sqrt(Abs(_variance))
            _explainedMeanSquare = _explainedSum / _explainedDf
            _fRatio = _explainedMeanSquare / _variance
            _pValue = 1 - MathHelper2.FProbability(_fRatio, _explainedDf, _degreesOfFreedom)
            ' Near-zero means within ReportSettings.Tolerance give 0 instead of a huge ratio. A
            ' variance of 5 and a mean of 4 give sqrt(5) / 4, about 0.559.
            If Abs(_means(_column)) > ReportSettings.Tolerance Then
                _slope = Math.Sqrt(Abs(_variance)) / _means(_column)
            Else
                _slope = 0
            End If
        End If
        'write
        ReportPrinter.WriteCell(_labels2(19), 0, _dataCount, _alignment, _explainedSum, _alignment, _explainedMeanSquare, _alignment, _
        FormatHelpers.FormatNumber(_fRatio, StringTable2.GetText(804723)), _alignment, _
        FormatHelpers.FormatNumber(_pValue, StringTable2.GetText(802534)), _alignment, _report)
        ReportPrinter.WriteCell(_labels2(24), 0, _degreesOfFreedom, _alignment, _residual, _alignment, _variance, _alignment, _report)
        ' The total row uses observations minus one as its degrees of freedom. For example, 11
        ' observations and a value of 200 give 10 and a mean square of 20.
        ReportPrinter.WriteCell(_labels2(37), 0, _observationCount - 1, _alignment, _values(_column), _alignment, _values(_column) / _
        (_observationCount - 1), _alignment, _report)
        ReportPrinter.Commit(_report)
        ' After the table is committed, ruler 5 lays out the single label and value lines that
        ' follow.
        ReportPrinter.ApplyTabsToSelection(_rulers(5), _report)
        ReportPrinter.WriteCell(_labels2(39), 0, _means(_column), _alignment, _report)
        ReportPrinter.WriteCell(_labels2(38), 0, _sigma, _alignment, _report)
        ReportPrinter.WriteCell(_labels2(30), 0, FormatHelpers.FormatNumber(_clusters(_current).RSquared, _formats(3)), _alignment, _report)
        ReportPrinter.WriteCell(_labels2(40), 0, _slope, _alignment, _report)
        ' The note and the description are optional and print only when they are non-empty.
        If _headerNote <> "" Then
            ReportPrinter.WriteCell(_headerNote, 0, _report)
        End If
        If _description <> "" Then
            ReportPrinter.WriteCell(_description, 0, _report)
        End If
        ReportPrinter.Commit(_report)
    End Sub

    ''' <summary>
    ''' Writes one summary row for each variable from 1 to _column: count, mean, standard deviation,
    ''' minimum and maximum. The report style grows with _column.
    ''' </summary>
    Private Sub WriteSummarySection()
        ReportSettings.LayoutSettings.ReportStyle = 4 + _column
        _report.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(_report)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
        ReportPrinter.SetPosition(_report, 1, 1)
        _report.FirstSectionTitle = 1
        ReportPrinter.WriteTitle(_labels2(6), 0, _report)
        ReportPrinter.AddSection(144, 6, _end, _sectionLists)
        ReportPrinter.ApplyTabsToSelection(_rulers(8), _report)
        ReportPrinter.SetPosition(_report, 1, 0)
        ReportPrinter.WriteCell("", 0, "", 0, "", 0, _labels2(23), 0, _report)
        ReportPrinter.SetPosition(_report, 1, 1)
        ReportPrinter.WriteCell(_labels2(7), 0, _labels2(9), 0, _labels2(18), 0, _labels2(20), 0, _labels2(168), 0, _labels2(169), 0, _report)
        ReportPrinter.SetPosition(_report, 0, 0)
        For _loopIndex = 1 To _column
            ' Fills _rowCursor and _columnIndex for the diagonal pair, and these then index
            ' _covarianceMatrix.
            MatrixPrinter.ComputeBlockPosition(_loopIndex, _loopIndex, _rowCursor, _columnIndex)
            ' The sentinel stays when the diagonal entry is not positive or there are fewer than
            ' two observations. An entry of 36 with 10 observations gives sqrt(36 / 9) = 2.
            _mean = -1.7E+308
            If _covarianceMatrix(_rowCursor, _columnIndex) > 0 And _observationCount > 1 Then
                _mean = Math.Sqrt(_covarianceMatrix(_rowCursor, _columnIndex) / (_observationCount - 1))
            End If
            ReportPrinter.WriteCell(_rowLabels(_loopIndex), 0, _observationCount, _alignment, _means(_loopIndex), _alignment, _
            _mean, _alignment, _minValues(_loopIndex), _alignment, _maxValues(_loopIndex), _alignment, _report)
        Next _loopIndex
        ReportPrinter.Commit(_report)
    End Sub

    ''' <summary>
    ''' Prints a _dataCount by _dataCount matrix whose row r, column c holds StandardizedBetas(c) of
    ''' _clusters(r). Columns are labelled with numeric codes, and rows with variable names taken
    ''' from _factors through _ranks.
    ''' </summary>
    Private Sub WriteMatrixTable()
        ReportPrinter.AddSection(115, 115, _end, _sectionLists)
        ReportSettings.LayoutSettings.ReportStyle = 4 + _dataCount
        MatrixPrinter.InitPrinter(_matPrint)
        _matPrint.Page = _report.PageTitle
        _matPrint.SectionTitle = _labels2(115)
        _matPrint.Dbl = _alignment
        ' Six column formats are set, matching MaxColumns of 6 further down.
        For _loopIndex = 1 To 6
            _matPrint.ColFormat(_loopIndex) = _formats(1)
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
        ' The arrays are one-based, so element 0 stays unused.
        ReDim _codes(_dataCount)
        For _loopIndex = 1 To _dataCount
            _codes(_loopIndex) = CStr(_loopIndex)
        Next _loopIndex
        ReDim _variableNames(_dataCount)
        For _loopIndex = 1 To _dataCount
            _variableNames(_loopIndex) = _factors(_ranks(_loopIndex)).VarName
        Next _loopIndex
        ReDim _covariance(_dataCount, _dataCount)
        For _rowIndex = 1 To _dataCount
            For _loopIndex = 1 To _dataCount
                _covariance(_rowIndex, _loopIndex) = _clusters(_rowIndex).StandardizedBetas(_loopIndex)
            Next _loopIndex
        Next _rowIndex
        MatrixPrinter.PrintMatrixTable(0, _matPrint, _covariance, _codes, _variableNames, _rowLabels, _report)
        ' Zeroes the values after printing but keeps the array dimensions.
        Array.Clear(_covariance, 0, _covariance.Length)
    End Sub

#End Region

End Class
End Namespace
