' Writes the control limits and exception sections of a control chart report for the chart
' selected by _chartIndex, driving ReportPrinter through the shared _heParms state. Each block
' follows one sequence: set the report style and note, print the title via PrintReport, apply a
' tab ruler, set a position, write a label or cells, then Commit. SetChartLimits picks range or
' standard deviation limits by RangeChart and prints the centre line and sample size rows.
' WriteExceptionSection scans the observations for run exceptions and prints them in tables capped
' at MaxCount rows. Both index arrays filled beforehand by _chartIndex, so those arrays must hold
' an entry at that index.
Namespace Charting

    Partial Friend NotInheritable Class ControlChartBuilder2

        ''' <summary>
        ''' Stores the heading and the lower and upper limits for the current chart in fields, then
        ''' writes the limits, centre line and sample size sections.
        ''' </summary>
        Private Sub SetChartLimits()

            ' RangeChart 0 takes the limits from the range arrays; any other value takes them from
            ' the standard deviation arrays.
            If _barParams.RangeChart = 0 Then
                _chartHeading = StringTable2.GetText(179036)          'Range Chart
                _baseValue = _barParams.rbarLow(_chartIndex)
                _topValue = _barParams.rbarUp(_chartIndex)
            Else
                _chartHeading = StringTable2.GetText(413402)             'Standard Deviation Chart
                _baseValue = _barParams.sbarLow(_chartIndex)
                _topValue = _barParams.sbarUp(_chartIndex)
            End If
            ' A range or standard deviation cannot be negative, so a negative lower limit is
            ' raised to 0; for example -0.4 becomes 0, while 1.2 is kept.
            If _baseValue < 0 Then
                _baseValue = 0
            End If
            ' The style, the note and the title ruler are all set before PrintReport is called.
            ReportSettings.LayoutSettings.ReportStyle = 25
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(20))
            _heParms.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(_heParms)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heParms)
            AppHelpers.Tick()
            ReportPrinter.SetPosition(_heParms, 1, 1)
            _heParms.FirstSectionTitle = 1
            ' The label text is built from a string-table entry followed by _formatString, and the
            ' same text is passed twice.
            ReportPrinter.WriteLabel(StringTable2.GetText(957435) & _formatString, StringTable2.GetText(957435) & _formatString, 0, _heParms)
            ReportPrinter.AddSection(124, 20, _sectionCount, _sections)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), _heParms)
            ReportPrinter.SetPosition(_heParms, 0, 0)
            ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, _columnIndexes(_chartIndex), _alignment, _heParms)
            ReportPrinter.Commit(_heParms)
            ReportPrinter.ApplyTabsToSelection(_rulers(10), _heParms)

            ReportPrinter.SetPosition(_heParms, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(874897), 0, StringTable2.GetText(318728), 0, _heParms)
            ReportPrinter.SetPosition(_heParms, 0, 0)
            ' A nonzero FixedMeanInt prints column 0 of the centre table, as the limits take it.
            ' 0 prints column 1.
            If _barParams.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(StringTable2.GetText(874950), 0, _centerTable(_chartIndex, 0), _alignment, _heParms)
            Else
                ReportPrinter.WriteCell(StringTable2.GetText(875005), 0, _centerTable(_chartIndex, 1), _alignment, _heParms)
            End If
            ReportPrinter.Commit(_heParms)
            ReportPrinter.ApplyTabsToSelection(_rulers(11), _heParms)
            ReportPrinter.SetPosition(_heParms, 1, 1)
            _heParms.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(875074) & _formatString, StringTable2.GetText(875074) & _formatString, 0, _heParms)
            ReportPrinter.AddSection(125, 25, _sectionCount, _sections)
            ReportPrinter.Commit(_heParms)
            ' -1 is True in VB, and it stays set on _heParms for every row written after this
            ' point.
            _heParms.Underline = -1
            ' Block sizes 2 and 3 write a two-cell header and take the sample size from column 0.
            ' Other block sizes pick a column by _columnIndex; for a _columnIndex outside 1 to 3,
            ' only the header cells are written.
            If _blockSize = 2 Or _blockSize = 3 Then
                ReportPrinter.SetPosition(_heParms, 1, 1)
                ReportPrinter.WriteCell(StringTable2.GetText(755524), 0, StringTable2.GetText(823101), 0, _heParms)
                ReportPrinter.WriteCell(StringTable2.GetText(820914), 0, StringTable2.GetText(875129), 0, _heParms)
                ReportPrinter.SetPosition(_heParms, 0, 0)
                ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, _sampleSizes(_chartIndex, 0), _alignment, _heParms)
            Else
                ReportPrinter.WriteCell(StringTable2.GetText(875152), 0, "", 0, StringTable2.GetText(756746), 0, _heParms)
                Select Case _columnIndex
                    Case 2
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875185), 0, StringTable2.GetText(755524), 0, _heParms)
                        ReportPrinter.SetPosition(_heParms, 0, 0)
                        ' Column 2 takes its centre value from _centerFactors, while columns 1 and
                        ' 3 use _altCenterTable. In each case the sample size comes from the same
                        ' column.
                        ReportPrinter.WriteCell(StringTable2.GetText(820417), 0, _centerFactors(_chartIndex, 2), _alignment, _sampleSizes(_chartIndex, 2), _alignment, _heParms)
                    Case 3
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, _heParms)
                        ReportPrinter.SetPosition(_heParms, 0, 0)
                        ReportPrinter.WriteCell(StringTable2.GetText(820446), 0, _altCenterTable(_chartIndex, 3), _alignment, _sampleSizes(_chartIndex, 3), _alignment, _heParms)
                    Case 1
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, _heParms)
                        ReportPrinter.SetPosition(_heParms, 0, 0)
                        ReportPrinter.WriteCell(StringTable2.GetText(820501), 0, _altCenterTable(_chartIndex, 1), _alignment, _sampleSizes(_chartIndex, 1), _alignment, _heParms)
                End Select
            End If
            ' Two Commit calls close this block.
            ReportPrinter.Commit(_heParms)
            ReportPrinter.Commit(_heParms)
        End Sub

        ''' <summary>
        ''' Lists each observation of the current chart that has a run exception. When there are
        ''' none, it writes a single "no exceptions" table instead.
        ''' </summary>
        Private Sub WriteExceptionSection()
            ReportPrinter.AddSection(128, 28, _sectionCount, _sections)
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(28))
            ' The style grows with the exception count, so 2 exceptions give style 5.
            ReportSettings.LayoutSettings.ReportStyle = 3 + _barParams.NumExceptions
            ' _colorIndex counts the rows written into the open table; 0 means the next row must
            ' print headers first.
            _colorIndex = 0
            If _barParams.NumExceptions = 0 Then
                ' This check always passes, because _colorIndex was reset just above.
                If _colorIndex = 0 Then
                    _heParms.TitleRuler = _rulers(6)
                    ReportPrinter.PrintReport(_heParms)
                    AppHelpers.Tick()
                    ReportPrinter.ApplyTabsToSelection(_rulers(1), _heParms)
                    ReportPrinter.SetPosition(_heParms, 1, 1)
                    _heParms.FirstSectionTitle = 1
                    ReportPrinter.WriteLabel(StringTable2.GetText(823436), StringTable2.GetText(823436), 0, _heParms)
                    ReportPrinter.ApplyTabsToSelection(_rulers(4), _heParms)
                    ReportPrinter.Commit(_heParms)
                    ReportPrinter.SetPosition(_heParms, 0, 0)
                    ReportPrinter.WriteCell(StringTable2.GetText(875690), 0, _heParms)
                    ReportPrinter.Commit(_heParms)
                    Exit Sub
                End If
            Else
                ' _currentRow is a field, so it is left at obscount + 1 after the loop. When
                ' obscount is below 1, the loop body never runs and only the final Commit happens.
                For _currentRow = 1 To _barParams.obscount
                    ' Math.Abs makes a negative Segment still count as part of its chart, so
                    ' segments 2 and -2 both belong to chart 2.
                    If _chartIndex = Math.Abs(_points(_currentRow).Segment) Then
                        ' A row counts as an exception if either its mean runs or its range runs
                        ' value is nonzero.
                        If _points(_currentRow).Xruns <> 0 Or
                        _points(_currentRow).Rruns <> 0 Then
                            ' Headers are printed only before the first row of each table,
                            ' including each new table opened after the MaxCount limit.
                            If _colorIndex = 0 Then
                                _heParms.TitleRuler = _rulers(6)
                                ReportPrinter.PrintReport(_heParms)
                                AppHelpers.Tick()
                                ReportPrinter.ApplyTabsToSelection(_rulers(1), _heParms)
                                ReportPrinter.SetPosition(_heParms, 1, 1)
                                ' The chart title joins the group index and the column index for
                                ' this chart, and the exceptions message is placed in front of it.
                                _chartText = StringTable2.GetText(874177) & _groupIndices(_chartIndex) & StringTable2.GetText(819697) & _colIndices(_chartIndex)
                                _heParms.FirstSectionTitle = 1
                                ReportPrinter.WriteLabel(_messages(28) & _chartText, _messages(28) & _chartText, 0, _heParms)
                                ReportPrinter.ApplyTabsToSelection(_rulers(4), _heParms)
                                If _barParams.RangeChart = 0 Then
                                    _rangeHeading = StringTable2.GetText(179036)          'Range Chart
                                Else
                                    _rangeHeading = StringTable2.GetText(413402)             'Standard Deviation Chart
                                End If
                                ' Two header rows: the first puts a caption over the fourth
                                ' column, and the second names all five columns.
                                ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(83544), 0, "", 0, _heParms)
                                ReportPrinter.WriteCell(StringTable2.GetText(83544), 0, StringTable2.GetText(339307), 0, _rangeHeading, 0, StringTable2.GetText(260853), 0, StringTable2.GetText(789419), 0, _heParms)
                                ReportPrinter.SetPosition(_heParms, 0, 0)
                            End If
                            _colorIndex = _colorIndex + 1
                            ' ReDim clears the previous row's values. Slots 1 to 5 map to the five
                            ' columns, and slots 0 and 6 are not used.
                            ReDim _cellValues(6)
                            _cellValues(1) = _points(_currentRow).Row
                            _cellValues(2) = _points(_currentRow).xbar
                            If _barParams.RangeChart = 0 Then
                                _cellValues(3) = _points(_currentRow).Range
                            Else
                                ' Column 3 follows the same RangeChart choice as the heading.
                                _cellValues(3) = _points(_currentRow).StandardDeviation
                            End If
                            _cellValues(4) = _names(_currentRow)
                            _cellValues(5) = ""
                            ' Only mean runs add text here, so a row flagged only by range runs
                            ' gets an empty last column. For example, Xruns = -3 selects
                            ' _messages(13).
                            If _points(_currentRow).Xruns <> 0 Then
                                _cellValues(5) = StringTable2.GetText(875811) & _messages(10 + Math.Abs(_points(_currentRow).Xruns))
                            End If
                            ' Every counted row is written.
                            ReportPrinter.WriteCell(_cellValues(1), 0, _cellValues(2), _alignment, _cellValues(3), _alignment, _cellValues(4), 0, _cellValues(5), 0, _heParms)
                        End If
                    End If
                    ' The table closes at the MaxCount row limit or at the last observation.
                    ' Resetting the counter makes the next qualifying row start a new table
                    ' with headers. This check runs for every row.
                    If _colorIndex = ReportSettings.LayoutSettings.MaxCount Or _currentRow = _barParams.obscount Then
                        ' The reset lets the next exception row start a new table with headers.
                        _colorIndex = 0
                        ReportPrinter.EndTable(_heParms)
                    End If
                Next _currentRow
                ' The final Commit runs once, after all tables are closed.
                ReportPrinter.Commit(_heParms)
            End If
        End Sub

    End Class

End Namespace
