' Writes the capability report output. It first resets the page index and adds two notes, then
' takes one of two routes. With two levels, it draws every enabled control chart, draws histograms
' (one pooled histogram, or one per segment) and writes a section table. It then loops over the
' segments: with one level it writes segment summaries and capability sections, and with two
' levels it writes per-segment section tables and segment reports. Loop counters, _currentLabel
' and _chartState are class fields that the called builders share, and section names are built
' only once all of this has run.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer


    Private Sub RenderReport()
        '  This is the main output procedure for this module.
        ' Other graphs may also appear on this output.

        ReportSettings.LayoutSettings.PageIndex = 0

        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(33))
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(46))

        ' Case 2 = control chart
        If (_levelCount = 2) Then
            If (_chartParams.ShowXBARplot <> 0) Then
                ' Each enabled chart flag is tested on its own, so several charts can appear,
                ' always in this fixed order; _chartState is set to 1 before each builder runs.
                _chartState = 1
                BuildXbarPlot()
            End If

            If (_chartParams.ShowEwmaXbar <> 0) Then
                _chartState = 1
                BuildEwmaPlot()
            End If

            If (_chartParams.ShowMA <> 0) Then
                _chartState = 1
                BuildMovingAveragePlot()
            End If

            If (_chartParams.showCusum <> 0) Then
                _chartState = 1
                DrawXbarChart()
            End If

            If (_chartParams.ShowRplot <> 0) Then
                _chartState = 1
                DrawRangeChart()
            End If

            If (_chartParams.ShowEwmaR <> 0) Then
                _chartState = 1
                DrawEwmaChart()
            End If

            If (_chartParams.ShowHistogram <> 0) Then
                _chartState = 2
                Dim QCSpec As String = ""
                ' The spec text is built only when the first value of record 203 is nonzero. Each
                ' flagged limit adds its separator text and value in the order lower, target,
                ' upper. For example, with only the lower and upper flags set, the text holds two
                ' parts and no target; when record 203 is zero, QCSpec stays empty.
                If (_chartRecords(203).Value(0) <> 0) Then
                    If (_chartParams.LowerSpecFlag <> 0) Then QCSpec = QCSpec & StringTable2.GetText(50052) & _chartParams.LowerSpec.ToString
                    If (_chartParams.TargetFlag <> 0) Then QCSpec = QCSpec & StringTable2.GetText(50052) & _chartParams.Target.ToString
                    If (_chartParams.UpperSpecFlag <> 0) Then QCSpec = QCSpec & StringTable2.GetText(50052) & _chartParams.UpperSpec.ToString
                End If
                ' With zero or one segment, all observations whose Segment is above zero are
                ' pooled into a single histogram. With more segments, each segment gets its own
                ' histogram.
                Select Case _chartParams.CalcRows.NumSegments
                    Case 0, 1
                        ' No separate XBAR for each segment group.
                        Dim DataArray(_chartParams.NumVars * _chartParams.obscount) As Double
                        Dim oi As Integer = 0
                        ' _obsIndex and _colorIndex are class fields, so these loops overwrite
                        ' shared state; after this loop, _obsIndex holds obscount + 1.
                        For _obsIndex = 1 To _chartParams.obscount
                            ' Observations with Segment zero or below are left out of the pooled
                            ' histogram.
                            If (_observations(_obsIndex).Segment > 0) Then
                                For _colorIndex = 1 To _observations(_obsIndex).NumRawData
                                    oi = oi + 1
                                    DataArray(oi) = _observations(_obsIndex).RawData(_colorIndex)
                                Next
                            End If
                        Next
                        ' Trims the array to the count actually filled. For example, three kept
                        ' observations with two raw values each give oi = 6 and elements 0..6, of
                        ' which 1..6 are used.
                        ReDim Preserve DataArray(oi)
                        PlotDialogs.ShowHistogram(QCSpec, _chartRecords(20).Value(0), CInt(_chartRecords(21).Value(0)), _chartRecords(20).ValueCount, _codeArray(2), _segmentNames, oi, DataArray, StringTable2.GetText(39110), StringTable2.GetText(173078), _panelForm)
                    Case Else
                        ' This loop drives the shared _segmentIndex field, which the segment loop
                        ' further down sets again from 1.
                        For _segmentIndex = 1 To _chartParams.CalcRows.NumSegments
                            Dim DataArray(_chartParams.NumVars * _chartParams.obscount) As Double
                            ' The label rule is the same as in the segment loop below. InputType 1
                            ' gives a row-range text, with _captionText appended when
                            ' RowKeepMethod is nonzero. StageType 1 appends the segment number to
                            ' the caption. Otherwise the caption is used alone.
                            If _chartParams.InputType = 1 Then
                                If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                                    _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex)
                                Else
                                    _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex) & _captionText
                                End If
                            ElseIf _chartParams.StageType = 1 Then
                                _currentLabel = _captionText & StringTable2.GetText(820110) & _segmentIndex
                            Else
                                _currentLabel = _captionText
                            End If
                            Dim oi As Integer = 0
                            For _obsIndex = 1 To _chartParams.obscount
                                ' Only observations tagged with exactly this segment number go
                                ' into this segment's histogram.
                                If (_observations(_obsIndex).Segment = _segmentIndex) Then
                                    For _colorIndex = 1 To _observations(_obsIndex).NumRawData
                                        oi = oi + 1
                                        DataArray(oi) = _observations(_obsIndex).RawData(_colorIndex)
                                    Next
                                End If
                            Next
                            ReDim Preserve DataArray(oi)
                            ' Each histogram title is the shared base text followed by this
                            ' segment's label, which keeps the per-segment plots apart.
                            PlotDialogs.ShowHistogram(QCSpec, _chartRecords(20).Value(0), CInt(_chartRecords(21).Value(0)), _chartRecords(20).ValueCount, _codeArray(2), _segmentNames, oi, DataArray, StringTable2.GetText(39110) & _currentLabel, StringTable2.GetText(173078), _panelForm)
                        Next _segmentIndex
                End Select
            End If

            ' _chartState goes back to 1 whether or not histograms were drawn.
            _chartState = 1
            ' A section table is written only when _codeArray(1) is positive, and that same count
            ' goes to WriteSections. Its range label uses ChartRows for the whole chart, not
            ' per-segment rows.
            If (_codeArray(1) > 0) Then
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(138))
                _heType.PictureSizeFlag = 1
                If (_chartParams.InputType = 1) Then
                    If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                        _chartRangeLabel = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last
                    Else
                        _chartRangeLabel = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last & _captionText
                    End If
                Else
                    _chartRangeLabel = _captionText
                End If
                _heType.FirstSectionTitle = 1
                ' _axisLabels supplies the section titles here, where the per-segment tables below
                ' use a single segment name.
                ReportPrinter.WriteSections(_codeArray(1), _captions(129) & _chartRangeLabel, 129, 130, 7, _axisLabels, _rulerCount, _captions, _rulers, _sectionList, _heType)
            End If
        End If

        ' When _segmentCount2 is zero or less, this loop does nothing, but section names are still
        ' built afterwards.
        For _segmentIndex = 1 To _segmentCount2
            If _levelCount = 1 Then
                If (_chartParams.InputType = 1) Then
                    If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                        _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex)
                    Else
                        _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex) & _captionText
                    End If
                ElseIf (_chartParams.StageType = 1) Then
                    _currentLabel = _captionText & StringTable2.GetText(820110) & _segmentIndex
                Else
                    _currentLabel = _captionText
                End If
                ' The segment summary is written only when _sectionOffset is nonzero; the
                ' capability section depends separately on showCap.
                If (_sectionOffset <> 0) Then
                    WriteSegmentSummary()
                End If
                If (_chartParams.showCap <> 0) Then
                    WriteCapabilitySection()
                End If
            End If
            ' _chartState is set to 2 on every pass, including the one-level passes, after their
            ' sections are written.
            _chartState = 2
            If _levelCount = 2 Then
                If (_chartParams.InputType = 1) Then
                    If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                        _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex)
                    Else
                        _currentLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_segmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(_segmentIndex) & _captionText
                    End If
                ElseIf (_chartParams.StageType = 1) Then
                    _currentLabel = _captionText & StringTable2.GetText(820110) & _segmentIndex
                Else
                    _currentLabel = _captionText
                End If
                If (_codeArray(2) > 0) Then
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captions(138))
                    _heType.PictureSizeFlag = 1
                    Dim titles(1) As String
                    ' Only segments numbered up to _codeArray(2) get a table. For example, with
                    ' _codeArray(2) = 2 and four segments, only segments 1 and 2 are written;
                    ' titles(1) holds the segment name and titles(0) stays empty.
                    If (_codeArray(2) >= _segmentIndex) Then
                        titles(1) = _segmentNames(_segmentIndex)
                        _heType.FirstSectionTitle = 1
                        ReportPrinter.WriteSections(1, _captions(131) & _currentLabel, 131, 132, 7, titles, _rulerCount, _captions, _rulers, _sectionList, _heType)
                    End If
                End If
                ' The segment report is built only when _sectionTotal is nonzero, after any
                ' section table for this segment.
                If (_sectionTotal <> 0) Then
                    BuildSegmentReport()
                End If
            End If
        Next _segmentIndex
        ' Runs once, after every section-writing call in both level branches has finished.
        ReportPrinter.BuildSectionNames(_cellIndexCount, _rulerCount, _sectionList, _captions)

    End Sub

End Class
End Namespace
