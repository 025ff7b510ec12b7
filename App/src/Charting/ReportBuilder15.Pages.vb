' Writes three paged report sections for a set of `_dataCount` numbered items, plus a trailer
' routine. `BuildDetailPage` and `BuildPercentPage` write one row per item through
' `ReportPrinter`. `BuildSummaryTable` fills a five-column matrix and hands it to `MatrixPrinter`
' in a single call. The row-based pages share `_itemCount`, `_loopIndex` and `_report`. A page
' header is written whenever `_itemCount` is 0, and the count resets after `MaxCount` rows or the
' last item. `WriteNotes` then closes the table, so each page of rows ends with its own notes and
' `EndTable`.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15

    Private Sub BuildDetailPage()
        ReportSettings.LayoutSettings.ReportStyle = 7 + _column
        _itemCount = 0
        ReportPrinter.AddSection(50, 50, _end, _sectionLists)
        _report.FirstSectionTitle = 1
        For _loopIndex = 1 To _dataCount
            ' `_itemCount` is reset to 0 at every page break, so the title and both heading rows
            ' repeat at the top of each page.
            If _itemCount = 0 Then
                _report.TitleRuler = _rulers(2)
                ReportPrinter.PrintReport(_report)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(_rulers(1), _report)
                ReportPrinter.SetPosition(_report, 1, 1)
                ReportPrinter.WriteTitle(_labels2(50), 0, _report)
                ReportPrinter.ApplyTabsToSelection(_rulers(2), _report)
                ReportPrinter.SetPosition(_report, 1, 0)
                ReportPrinter.WriteCell(_labels2(60), 0, StringTable2.GetText(532665), 0, _labels2(62), 0, _report)
                ReportPrinter.SetPosition(_report, 1, 1)
                ReportPrinter.WriteCell(_labels2(41), 0, _labels2(43), 0, _labels2(30), 0, _labels2(77), 0, _report)
                ReportPrinter.SetPosition(_report, 0, 0)
            End If
            _itemCount = _itemCount + 1
            _rowValues = New Object(3) {}

            ' The coefficient for this item is always taken from the last cluster,
            ' `_clusters(_dataCount)`, and is scaled by `Sqrt(|_values(_column)| /
            ' (_observationCount - 1))`. For example, coefficient 0.5, value 8 and 3 observations
            ' give `0.5 * Sqrt(8 / 2) = 1.0`. `Abs` keeps the square root's argument from being
            ' negative.
            _rowValues(1) = FormatHelpers.FormatNumber(_clusters(_dataCount).Coefficients(_loopIndex) * Math.Sqrt(Math.Abs(_values(_column)) / (_observationCount - 1)), _formats(1))
            ' The first row has no predecessor, so its step is its own R-squared. Values 0.2, 0.5, 0.9 give
            ' steps 0.2, 0.3, 0.4.
            If _loopIndex = 1 Then
                _currentDelta = _clusters(_loopIndex).RSquared
            Else
                _currentDelta = _clusters(_loopIndex).RSquared - _clusters(_loopIndex - 1).RSquared
            End If

            _rowValues(2) = FormatHelpers.FormatNumber(_currentDelta, _formats(3))

            _rowValues(3) = FormatHelpers.FormatNumber(_norms(_loopIndex), _formats(6))

            ' The row label is the same lookup text used in the header with the item number
            ' appended, such as that text followed by 3 for the third item.
            ReportPrinter.WriteCell(StringTable2.GetText(532665) & _loopIndex, 0, _rowValues(1), _alignment, _rowValues(2), _alignment, _rowValues(3), _alignment, _report)
            ' A page closes when it holds `MaxCount` rows or the last item has been written. This
            ' page commits before the notes; the percent page only commits once, after its loop.
            If _itemCount = ReportSettings.LayoutSettings.MaxCount Or _loopIndex = _dataCount Then
                _itemCount = 0
                ReportPrinter.Commit(_report)
                WriteNotes()
            End If
        Next _loopIndex

    End Sub

    Private Sub BuildSummaryTable()
        ReportSettings.LayoutSettings.ReportStyle = 4 + _column
        MatrixPrinter.InitPrinter(_matPrint)
        _matPrint.Page = _report.PageTitle
        ' The matrix gets one row per item; column 1 holds norms, 2 percent of total, 3 running
        ' percent and 4 the ratio to the first norm.
        _columns = _dataCount
        _matPrint.SectionTitle = _labels2(73)
        ReportPrinter.AddSection(86, 73, _end, _sectionLists)
        _matPrint.NumRows = _columns
        _matPrint.Dbl = _alignment
        _matPrint.NumColumns = 4
        _matPrint.MaxRows = ReportSettings.LayoutSettings.MaxCount
        _matPrint.MaxColumns = 4
        _matPrint.ColFormat(1) = StringTable2.GetText(802553)
        _matPrint.ColFormat(2) = StringTable2.GetText(1075415)
        _matPrint.ColFormat(3) = StringTable2.GetText(1075415)
        _matPrint.ColFormat(4) = StringTable2.GetText(804256)
        _matPrint.NumHeaders = 2
        _matPrint.BoldHeaders = -1
        _matPrint.UnderlineHeaders = -1
        _matPrint.MatFormat = 1
        _matPrint.LabelRuler = _rulers(3)
        _matPrint.DataRuler = _rulers(3)
        _matPrint.CornerText2 = _labels2(74)
        ' `ReDim` makes indexes 0 to 4, so index 0 is unused and header 1 stays empty.
        ReDim _columnHeaders(4)
        ReDim _columnFooters(4)
        _columnHeaders(2) = _labels2(49)
        _columnHeaders(3) = _labels2(51)
        _columnHeaders(4) = _labels2(75)
        _columnFooters(1) = _labels2(77)
        _columnFooters(2) = _labels2(78)
        _columnFooters(3) = _labels2(78)
        _columnFooters(4) = _labels2(76)
        ReDim _rowHeaders(_columns)
        ReDim _correlation(_columns, 4)

        ' Sum of all norms, the denominator for the percentage columns.
        _lowerBound = 0.0
        For _loopIndex = 1 To _columns
            _lowerBound = _lowerBound + _norms(_loopIndex)
        Next _loopIndex

        _cumulativePercent = 0.0
        ' Starting at 1 means the footer test below never sees a largest ratio under 1.
        _maxRatio = 1.0

        For _loopIndex = 1 To _columns
            _rowHeaders(_loopIndex) = Format(_loopIndex, "")
            _correlation(_loopIndex, 1) = _norms(_loopIndex)
            ' With a sum of zero or less, columns 2 and 3 are left at their `ReDim` default of 0.
            ' For norms 6, 3 and 1 the sum is 10, giving percents 60, 30, 10 and running totals
            ' 60, 90, 100.
            If _lowerBound > 0 Then
                _correlation(_loopIndex, 2) = (_correlation(_loopIndex, 1) / _lowerBound) * 100

                _cumulativePercent = _cumulativePercent + _correlation(_loopIndex, 2)

                _correlation(_loopIndex, 3) = _cumulativePercent
            End If
            ' A norm of zero or less would make the division invalid, so the fixed value 9999.9999
            ' is stored instead. For norms 6, 3 and 1 the ratios are 1, 2 and 6.
            If _correlation(_loopIndex, 1) > 0 Then
                _correlation(_loopIndex, 4) = _correlation(1, 1) / _correlation(_loopIndex, 1)
            Else
                _correlation(_loopIndex, 4) = 9999.9999
            End If

            If _correlation(_loopIndex, 4) > _maxRatio Then
                _maxRatio = _correlation(_loopIndex, 4)
            End If
        Next _loopIndex

        ' The footer depends on the largest ratio: 1000 or more, at least 100, or below 100. A
        ' largest ratio of 6 picks `_labels2(81)`.
        If _maxRatio >= 1000 Then
            _matPrint.Footer1 = _labels2(83)
        ElseIf _maxRatio >= 100 Then
            _matPrint.Footer1 = _labels2(82)
        Else
            _matPrint.Footer1 = _labels2(81)
        End If
        MatrixPrinter.PrintMatrixTable(0, _matPrint, _correlation, _rowHeaders, _columnHeaders, _columnFooters, _report)
        ReportPrinter.Commit(_report)
    End Sub

    Private Sub BuildPercentPage()
        ReportPrinter.AddSection(148, 52, _end, _sectionLists)
        ReportSettings.LayoutSettings.ReportStyle = 4 + _column
        _itemCount = 0
        _dimension = 0
        _report.FirstSectionTitle = 1

        For _loopIndex = 1 To _dataCount
            ' `_extras` is recreated for each row, so a factor of zero or less leaves columns 2
            ' and 3 empty instead of carrying over the previous row's values.
            ReDim _extras(4)
            If _itemCount = 0 Then
                _report.TitleRuler = _rulers(6)
                ReportPrinter.PrintReport(_report)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(_rulers(2), _report)
                ReportPrinter.SetPosition(_report, 1, 1)
                ReportPrinter.WriteTitle(_labels2(52), 0, _report)
                ReportPrinter.SetPosition(_report, 1, 0)
                ReportPrinter.WriteCell(_labels2(11), 0, _labels2(55), 0, _labels2(30), 0, "", 0, _report)
                ReportPrinter.SetPosition(_report, 1, 1)
                ReportPrinter.WriteCell(_labels2(7), 0, _labels2(56), 0, _labels2(58), 0, _labels2(59), 0, _report)
                ReportPrinter.SetPosition(_report, 0, 0)
            End If
            _itemCount = _itemCount + 1

            _extras(1) = _clusters(_dataCount).VarianceFactors(_loopIndex)
            ' `_dimension` becomes 1 once any factor exceeds 10, and it decides which closing line
            ' is written after the loop.
            If _clusters(_dataCount).VarianceFactors(_loopIndex) > 10 Then
                _dimension = 1
            End If

            If _clusters(_dataCount).VarianceFactors(_loopIndex) > 0 Then
                ' For factor 4, column 2 is `1 - 1/4 = 0.75` and column 3 is 0.25, which is the
                ' reciprocal of the factor.
                _extras(2) = 1.0 - 1.0 / _clusters(_dataCount).VarianceFactors(_loopIndex)
                _extras(3) = 1 - _extras(2)
            End If

            ReportPrinter.WriteCell(_rowLabels(_loopIndex), 0, FormatHelpers.FormatNumber(_extras(1), _formats(5)), _alignment, FormatHelpers.FormatNumber(_extras(2), _formats(3)), _alignment, FormatHelpers.FormatNumber(_extras(3), _formats(3)), _alignment, _report)

            If _itemCount = ReportSettings.LayoutSettings.MaxCount Or _loopIndex = _dataCount Then
                _itemCount = 0
                WriteNotes()
            End If
        Next _loopIndex
        If _dimension = 0 Then
            ReportPrinter.WriteCell(_labels2(47), 0, _report)
        Else
            ReportPrinter.WriteCell(_labels2(48), 0, _report)
        End If

        ReportPrinter.Commit(_report)
    End Sub

    ''' <summary>
    ''' Writes each non-empty note line. It commits only if at least one line was written, then
    ''' always ends the current table.
    ''' </summary>
    Private Sub WriteNotes()
        If _headerNote <> "" Then
            ReportPrinter.WriteCell(_headerNote, 0, _report)
        End If
        If _description <> "" Then
            ReportPrinter.WriteCell(_description, 0, _report)
        End If

        ' `> ""` holds for any non-empty string, so this matches the two `<> ""` tests above.
        If _headerNote > "" Or _description > "" Then
            ReportPrinter.Commit(_report)
        End If
        ReportPrinter.EndTable(_report)
    End Sub

End Class
End Namespace
