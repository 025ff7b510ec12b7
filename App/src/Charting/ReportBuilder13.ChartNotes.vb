' Writes a chart report's notes, its histograms and its per-segment sections, and branches on
' _passMode for most of the work. With _passMode 2 it copies raw observation values from _bars
' into a histogram array, either once for all segments or once per segment. It then writes a chart
' section when _colorIndices(1) is positive. The segment loop that follows either runs
' BuildChartSection, BuildReport and WriteReport (_passMode 1) or writes one keyed section per
' segment (_passMode 2). Section names are built last, from everything the earlier calls added.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder13


    Private Sub BuildChartNotes()
        ' Reset to the first page before any notes or sections are added.
        ReportSettings.LayoutSettings.PageIndex = 0
        Dim ii As Integer
        Dim NumVar As Integer
        Dim dta() As Double
        Dim StdDevReportHeader As String
        Dim a_r1() As String

        '** Report Notes
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(529392))
        If _passMode = 2 Then
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(723028))

            If _chartParams.ShowHistogram Then
                _bufferIndex = 2
                StdDevReportHeader = ""
                ' Spec values join the header only when channel 203's first value is nonzero, and
                ' each value only when its flag is set; otherwise the header stays empty. With the
                ' lower and upper flags set, the header is separator text, the lower spec,
                ' separator text, then the upper spec.
                If _channels(203).Values(0) <> 0 Then
                    If _chartParams.LowerSpecFlag <> 0 Then StdDevReportHeader = StdDevReportHeader + StringTable2.GetText(50052) + _chartParams.LowerSpec.ToString
                    If _chartParams.TargetFlag <> 0 Then StdDevReportHeader = StdDevReportHeader + StringTable2.GetText(50052) + _chartParams.Target.ToString
                    If _chartParams.UpperSpecFlag <> 0 Then StdDevReportHeader = StdDevReportHeader + StringTable2.GetText(50052) + _chartParams.UpperSpec.ToString
                End If
                ' Zero or one segment gives one histogram over every bar whose Segment is above
                ' zero; more segments give one histogram per segment, each titled with that
                ' segment's label.
                Select Case _chartParams.CalcRows.NumSegments
                    Case 0, 1
                        ' dta is filled from index 1 and slot 0 stays unused, so ii ends equal to
                        ' the number of values copied.
                        ReDim dta(_chartParams.NumVars * _chartParams.obscount)
                        ii = 0
                        For _observationIndex = 1 To _chartParams.obscount
                            If _bars(_observationIndex).Segment > 0 Then
                                For _itemIndex = 1 To _bars(_observationIndex).NumRawData
                                    ii = ii + 1
                                    dta(ii) = _bars(_observationIndex).RawData(_itemIndex)
                                Next
                            End If
                        Next
                        ' Trims dta to the values copied. For example, bars holding 4, 0 and 2 raw
                        ' values give ii = 6 and dta(0..6), and ShowHistogram gets a count of 6.
                        ReDim Preserve dta(ii)
                        PlotDialogs.ShowHistogram(StdDevReportHeader, _channels(20).Values(0), _channels(21).Values(0), _channels(20).Index, _colorIndices(2), _keyNames, ii, dta, StringTable2.GetText(39110), StringTable2.GetText(173078), _panel)
                    Case Else
                        For _segmentNumber = 1 To _chartParams.CalcRows.NumSegments
                            ReDim dta(_chartParams.NumVars * _chartParams.obscount)
                            ' Label rule, repeated in the loop below: row-based input shows the
                            ' segment's first and last row and adds _baseLabel when RowKeepMethod
                            ' is nonzero; staged input appends the segment number to _baseLabel;
                            ' any other input uses _baseLabel alone.
                            If _chartParams.InputType = 1 Then
                                If _chartParams.CalcRows.RowKeepMethod = 0 Then
                                    _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber))
                                Else
                                    _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber)) + _baseLabel
                                End If
                            ElseIf _chartParams.StageType = 1 Then
                                _segmentLabel = _baseLabel + StringTable2.GetText(820110) + CStr(_segmentNumber)
                            Else
                                _segmentLabel = _baseLabel
                            End If

                            ' Bars are matched by exact segment number here, so a bar with Segment
                            ' 0 is left out of every per-segment histogram.
                            NumVar = 0
                            For _observationIndex = 1 To _chartParams.obscount
                                If _bars(_observationIndex).Segment = _segmentNumber Then
                                    For _itemIndex = 1 To _bars(_observationIndex).NumRawData
                                        NumVar = NumVar + 1
                                        dta(NumVar) = _bars(_observationIndex).RawData(_itemIndex)
                                    Next
                                End If
                            Next
                            ReDim Preserve dta(NumVar)
                            PlotDialogs.ShowHistogram(StdDevReportHeader, _channels(20).Values(0), _channels(21).Values(0), _channels(20).Index, _colorIndices(2), _keyNames, NumVar, dta, StringTable2.GetText(39110) & _segmentLabel, StringTable2.GetText(173078), _panel)
                        Next
                End Select
            End If
            ' Set back to 1 after the histogram step, which runs with _bufferIndex at 2.
            _bufferIndex = 1

            If _colorIndices(1) > 0 Then
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(820131))
                Report.PictureSizeFlag = 1
                ' Same label rule as for segments, but over the whole chart's row range taken from
                ' ChartRows, and with no staged case.
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _chartLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.ChartRows.First) + StringTable2.GetText(819697) + CStr(_chartParams.ChartRows.Last)
                    Else
                        _chartLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.ChartRows.First) + StringTable2.GetText(819697) + CStr(_chartParams.ChartRows.Last) + _baseLabel
                    End If
                Else
                    _chartLabel = _baseLabel
                End If
                ' PictureSizeFlag and FirstSectionTitle are set to 1 on Report just before each
                ' WriteSections call, so every call starts from those values.
                Report.FirstSectionTitle = 1
                ReportPrinter.WriteSections(_colorIndices(1), StringTable2.GetText(754891) + _chartLabel, 129, 130, 7, _rowLabelTable, _sectionIndex, _columnLabels, _rulers, _sections, Report)
            End If
        End If


        ' _segmentNumber is a field, not a local, so after this loop it holds _segmentCount + 1.
        For _segmentNumber = 1 To _segmentCount
            If _passMode = 1 Then
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber))
                    Else
                        _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber)) + _baseLabel
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    _segmentLabel = _baseLabel + StringTable2.GetText(820110) + CStr(_segmentNumber)
                Else
                    _segmentLabel = _baseLabel
                End If

                ' Pass 1 runs these three steps in this order, each under its own guard: the
                ' section only when _lastSection is nonzero, the report only when showCap is set,
                ' and the write only when _frameCount is nonzero.
                If _lastSection <> 0 Then BuildChartSection()

                If _chartParams.showCap Then BuildReport()

                If _frameCount <> 0 Then WriteReport()

            End If

            ' Set on every iteration, so from the second segment on, the pass 1 steps also run
            ' with _bufferIndex at 2.
            _bufferIndex = 2
            If _passMode = 2 Then
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber))
                    Else
                        _segmentLabel = StringTable2.GetText(819999) + _errorText + StringTable2.GetText(50052) + CStr(_chartParams.CalcRows.rFirst(_segmentNumber)) + StringTable2.GetText(819697) + CStr(_chartParams.CalcRows.RLast(_segmentNumber)) + _baseLabel
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    _segmentLabel = _baseLabel + StringTable2.GetText(820110) + CStr(_segmentNumber)
                Else
                    _segmentLabel = _baseLabel
                End If

                If _colorIndices(2) > 0 Then
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(820131))
                    Report.PictureSizeFlag = 1
                    ReDim a_r1(1)
                    ' Only the first _colorIndices(2) segments get a section. With
                    ' _colorIndices(2) = 2 and four segments, segments 3 and 4 only add the note.
                    ' a_r1 carries that segment's one key name in slot 1, and 1 is passed where
                    ' the chart section passed _colorIndices(1).
                    If _colorIndices(2) >= _segmentNumber Then
                        a_r1(1) = _keyNames(_segmentNumber)
                        Report.FirstSectionTitle = 1
                        ReportPrinter.WriteSections(1, StringTable2.GetText(757146) + _segmentLabel, 131, 132, 7, a_r1, _sectionIndex, _columnLabels, _rulers, _sections, Report)
                    End If
                End If
            End If
        Next
        ' Runs once after the loop, in either pass mode, over the sections that the calls above
        ' added.
        ReportPrinter.BuildSectionNames(_cellCount, _sectionIndex, _sections, _columnLabels)
    End Sub


End Class
End Namespace
