' Groups the chart's selected rows into subgroups, fills a subgroup-by-slot matrix of response
' values, converts row-based segment bounds into subgroup numbers, and plots an EWMA-layout chart.
' ComputeSubgroupSizes must run first, because it sets SubgroupSize and _maxSubgroupCount, and
' BuildSubgroupMatrix uses these to size _cellValues. Subgroups are either runs of equal values in
' the grouping column (SubgroupType 0) or consecutive blocks of SubgroupSize used rows. Both
' routines walk rows First..Last through ConditionChecker.TryAdvance and
' ControlChartHelpers.RowInUse, and they share the _rowCursor, _firstRow and _isCalculated fields.
' BuildSubgroupMatrix calls SwapSegmentHolds once and then RecordRowSegment as it visits rows,
' which leaves the CalcRows and ChartRows bounds as subgroup indices.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Charting
    Friend NotInheritable Partial Class ChartData

        ''' <summary>
        ''' Counts subgroups among rows that pass TryAdvance and RowInUse and stores the count in
        ''' _maxSubgroupCount; in grouping-column mode it also replaces SubgroupSize with the
        ''' longest run.
        ''' </summary>
        Private Sub ComputeSubgroupSizes()

            ' s1 is the current row's grouping value and s2 the previous non-blank one, compared
            ' as text.
            Dim s1, s2 As Object
            Dim count, maxcount As Integer
            Dim varvalue As ValueModule.ValueType

            varvalue.VarNo = _parameters.SubgroupVar
            varvalue.InternalType = BRAVATRO.Enums._InternalType.Text
            ' _firstRow stays True until a non-blank grouping value appears, so leading blank rows
            ' never open a subgroup.
            _firstRow = True
            ' SubgroupType 0 builds subgroups from runs of consecutive equal grouping values; e.g.
            ' A,A,B,B,B,A gives three subgroups, because the returning A starts a new run, and
            ' SubgroupSize becomes 3.
            If _parameters.SubgroupType = 0 Then
                _parameters.SubgroupSize = 0
                For _rowCursor = _parameters.First To _parameters.Last
                    If ConditionChecker.TryAdvance(_rowCursor) Then
                        _isCalculated = ControlChartHelpers.RowInUse(_rowCursor, _parameters)
                        If _isCalculated Then
                            If _firstRow Then
                                count = 1
                                maxcount = 1
                                varvalue.Row = _rowCursor
                                s1 = ExportHelpers.GetRowValue(varvalue)
                                s2 = ExportHelpers.GetRowValue(varvalue)
                                ' The value is read into both s1 and s2 so the next row has a
                                ' baseline; if it is blank, the next used row takes this first-row
                                ' path again.
                                If s1 <> "" Then _firstRow = False
                                _maxSubgroupCount = 1
                            Else
                                varvalue.Row = _rowCursor
                                s1 = ExportHelpers.GetRowValue(varvalue)
                                ' Blank grouping values are skipped entirely and neither extend
                                ' nor break the current run.
                                If s1 <> "" Then
                                    If s1 = s2 Then
                                        count = count + 1
                                        If count > maxcount Then maxcount = count
                                    Else
                                        count = 1
                                        _maxSubgroupCount = _maxSubgroupCount + 1
                                    End If
                                    s2 = s1
                                End If
                            End If
                        End If
                    End If
                Next
                ' If no used row is reached, maxcount keeps its default 0 and SubgroupSize becomes
                ' 0.
                _parameters.SubgroupSize = maxcount
            Else
                ' Fixed-size mode splits used rows into consecutive blocks; with size 5 and 12
                ' used rows, count resets at rows 6 and 11, so _maxSubgroupCount ends at 3 (blocks
                ' of 5, 5 and 2).
                count = 0
                _maxSubgroupCount = 1
                For _rowCursor = _parameters.First To _parameters.Last
                    If ConditionChecker.TryAdvance(_rowCursor) Then
                        _isCalculated = ControlChartHelpers.RowInUse(_rowCursor, _parameters)
                        If _isCalculated Then
                            count = count + 1
                            If count > _parameters.SubgroupSize Then
                                count = 1
                                _maxSubgroupCount = _maxSubgroupCount + 1
                            End If
                        End If
                    End If
                Next
            End If


        End Sub

        ''' <summary>
        ''' Fills _cellValues(subgroup, slot) with response values in slots 1..SubgroupSize, the
        ''' label in column SubgroupSize+1 and the point label in SubgroupSize+2; its dimensions
        ''' rely on ComputeSubgroupSizes having just run with the same parameters.
        ''' </summary>
        Private Sub BuildSubgroupMatrix()

            Dim count, slot, j As Integer
            Dim varvalue, varlabel, varpointlabel As ValueModule.ValueType
            Dim labelval, r1 As Object
            Dim respvalue As ValueModule.ValueType

            If _parameters.LabelVar > 0 Then
                ReDim _cellValues(_maxSubgroupCount, _parameters.SubgroupSize + 1)
                varlabel.VarNo = _parameters.LabelVar
                varlabel.InternalType = BRAVATRO.Enums._InternalType.Text
            End If

            ' With a point-label column the matrix is redimensioned to SubgroupSize+2 columns,
            ' which still leaves column SubgroupSize+1 for the label.
            If _parameters.PointLabelVar > 0 Then
                ReDim _cellValues(_maxSubgroupCount, _parameters.SubgroupSize + 2)
                varpointlabel.VarNo = _parameters.PointLabelVar
                varpointlabel.InternalType = BRAVATRO.Enums._InternalType.Text
            End If

            If _parameters.LabelVar <= 0 And _parameters.PointLabelVar <= 0 Then
                ReDim _cellValues(_maxSubgroupCount, _parameters.SubgroupSize)
            End If

            respvalue.VarNo = _parameters.RespVar
            respvalue.InternalType = BRAVATRO.Enums._InternalType.Numeric

            varvalue.VarNo = _parameters.SubgroupVar
            varvalue.InternalType = BRAVATRO.Enums._InternalType.Text

            _firstRow = True

            ' Must come before any RecordRowSegment call, which tests rows against the hold arrays
            ' and writes into the zeroed rFirst/RLast arrays.
            SwapSegmentHolds()
            _footerLineCount = 0
            If _parameters.SubgroupType = 0 Then
                For _rowCursor = _parameters.First To _parameters.Last
                    If ConditionChecker.TryAdvance(_rowCursor) Then
                        _isCalculated = ControlChartHelpers.RowInUse(_rowCursor, _parameters)
                        If _isCalculated Then
                            If _firstRow Then
                                varvalue.Row = _rowCursor
                                respvalue.Row = _rowCursor
                                r1 = ExportHelpers.GetRowValue(varvalue)
                                ' labelval is the previous grouping value used for run comparison,
                                ' not a value from the label column.
                                labelval = ExportHelpers.GetRowValue(varvalue)
                                If r1 <> "" Then
                                    _firstRow = False
                                    count = 1
                                    slot = 1
                                    ' The first non-blank row opens subgroup 1 at slot 1, and its
                                    ' label and point label become that subgroup's labels.
                                    _cellValues(count, slot) = ExportHelpers.GetRowValue(respvalue)
                                    RecordRowSegment(count)
                                    If _parameters.LabelVar > 0 Then
                                        varlabel.Row = _rowCursor
                                        _cellValues(count, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(varlabel)
                                    End If
                                    If _parameters.PointLabelVar > 0 Then
                                        varpointlabel.Row = _rowCursor
                                        _cellValues(count, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(varpointlabel)
                                    End If
                                End If
                            Else
                                varvalue.Row = _rowCursor
                                respvalue.Row = _rowCursor
                                r1 = ExportHelpers.GetRowValue(varvalue)
                                If r1 <> "" Then
                                    ' A matching value fills the next slot; this stays within
                                    ' SubgroupSize only because ComputeSubgroupSizes measured the
                                    ' longest run over the same filtered rows.
                                    If r1 = labelval Then
                                        slot = slot + 1
                                        _cellValues(count, slot) = ExportHelpers.GetRowValue(respvalue)
                                        RecordRowSegment(count)
                                    Else

                                        ' A new grouping value closes the current subgroup by
                                        ' filling its unused slots with -1.7E+308, the same filler
                                        ' used for switched-off target and spec lines, then opens
                                        ' the next subgroup at slot 1; e.g. size 3 and runs A,A
                                        ' then B: slot 3 of subgroup 1 gets the filler and B goes
                                        ' to subgroup 2 slot 1.
                                        If slot < _parameters.SubgroupSize Then
                                            For j = slot + 1 To _parameters.SubgroupSize
                                                _cellValues(count, j) = -1.7E+308
                                            Next
                                            slot = 1
                                            count = count + 1
                                            _cellValues(count, slot) = ExportHelpers.GetRowValue(respvalue)
                                            RecordRowSegment(count)
                                        Else
                                            slot = 1
                                            count = count + 1
                                            _cellValues(count, slot) = ExportHelpers.GetRowValue(respvalue)
                                            RecordRowSegment(count)
                                        End If

                                        ' Labels are taken from the first row of each subgroup
                                        ' only.
                                        If _parameters.LabelVar > 0 Then
                                            varlabel.Row = _rowCursor
                                            _cellValues(count, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(varlabel)
                                        End If
                                        If _parameters.PointLabelVar > 0 Then
                                            varpointlabel.Row = _rowCursor
                                            _cellValues(count, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(varpointlabel)
                                        End If
                                    End If
                                    labelval = r1
                                Else
                                    ' A blank grouping value adds no data but still attributes the
                                    ' row's segments to the current subgroup.
                                    RecordRowSegment(count)
                                End If
                            End If
                        End If
                    Else
                        ' Rows rejected by TryAdvance also count toward the current subgroup's
                        ' segments; before the first subgroup opens, count is 0, which
                        ' RecordRowSegment ignores.
                        RecordRowSegment(count)
                    End If
                Next
                ' The last grouping-column subgroup is padded when it holds fewer rows than SubgroupSize.
                If slot < _parameters.SubgroupSize Then
                    For j = slot + 1 To _parameters.SubgroupSize
                        _cellValues(count, j) = -1.7E+308
                    Next
                End If
            Else
                ' In fixed mode slot counts rows in the current subgroup; e.g. size 3 and seven
                ' used rows fill subgroups 1 and 2, put one value in subgroup 3, and pad its slots
                ' 2–3 after the loop.
                count = 1
                slot = 0
                For _rowCursor = _parameters.First To _parameters.Last
                    If ConditionChecker.TryAdvance(_rowCursor) Then
                        _isCalculated = ControlChartHelpers.RowInUse(_rowCursor, _parameters)
                        If _isCalculated Then
                            slot = slot + 1
                            ' Only the very first used row supplies subgroup 1's labels; later
                            ' subgroups take theirs in the overflow branch below.
                            If count = 1 And slot = 1 Then
                                If _parameters.LabelVar > 0 Then
                                    varlabel.Row = _rowCursor
                                    _cellValues(count, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(varlabel)
                                End If
                                If _parameters.PointLabelVar > 0 Then
                                    varpointlabel.Row = _rowCursor
                                    _cellValues(count, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(varpointlabel)
                                End If
                            End If
                            If slot > _parameters.SubgroupSize Then
                                count = count + 1
                                slot = 1
                                If _parameters.LabelVar > 0 Then
                                    varlabel.Row = _rowCursor
                                    _cellValues(count, _parameters.SubgroupSize + 1) = ExportHelpers.GetRowValue(varlabel)
                                End If
                                If _parameters.PointLabelVar > 0 Then
                                    varpointlabel.Row = _rowCursor
                                    _cellValues(count, _parameters.SubgroupSize + 2) = ExportHelpers.GetRowValue(varpointlabel)
                                End If

                            End If
                            respvalue.Row = _rowCursor
                            _cellValues(count, slot) = ExportHelpers.GetRowValue(respvalue)
                            RecordRowSegment(count)
                        End If
                    Else
                        RecordRowSegment(count)
                    End If
                Next
                ' Each filler slot also calls RecordRowSegment, using whatever _rowCursor holds
                ' once the loop has finished.
                If slot < _parameters.SubgroupSize Then
                    For j = slot + 1 To _parameters.SubgroupSize
                        _cellValues(count, j) = -1.7E+308
                        RecordRowSegment(count)
                    Next
                End If
            End If

        End Sub


        ''' <summary>
        ''' Copies each segment's first and last row numbers into the hold arrays, then reallocates
        ''' rFirst and RLast so every entry is 0, the unset marker RecordRowSegment tests for. Index
        ''' 0 is unused because all loops start at 1. A second call before a rebuild would copy
        ''' subgroup numbers instead of row numbers into the holds.
        ''' </summary>
        Private Sub SwapSegmentHolds()

            Dim i As Integer

            ReDim _parameters.CalcRows.rFirstHold(_parameters.CalcRows.NumSegments)
            ReDim _parameters.CalcRows.RLastHold(_parameters.CalcRows.NumSegments)

            For i = 1 To _parameters.CalcRows.NumSegments
                _parameters.CalcRows.rFirstHold(i) = _parameters.CalcRows.rFirst(i)
                _parameters.CalcRows.RLastHold(i) = _parameters.CalcRows.RLast(i)
            Next

            ReDim _parameters.ChartRows.rFirstHold(_parameters.ChartRows.NumSegments)
            ReDim _parameters.ChartRows.RLastHold(_parameters.ChartRows.NumSegments)

            For i = 1 To _parameters.ChartRows.NumSegments
                _parameters.ChartRows.rFirstHold(i) = _parameters.ChartRows.rFirst(i)
                _parameters.ChartRows.RLastHold(i) = _parameters.ChartRows.RLast(i)
            Next

            ReDim _parameters.CalcRows.rFirst(_parameters.CalcRows.NumSegments)
            ReDim _parameters.CalcRows.RLast(_parameters.CalcRows.NumSegments)

            ReDim _parameters.ChartRows.rFirst(_parameters.ChartRows.NumSegments)
            ReDim _parameters.ChartRows.RLast(_parameters.ChartRows.NumSegments)

        End Sub


        ''' <summary>
        ''' For every CalcRows and ChartRows segment whose held row range contains _rowCursor,
        ''' records dataset as the lowest and highest subgroup covering it; e.g. held rows 10–20
        ''' split between subgroups 2 and 3 give rFirst 2 and RLast 3. A dataset of 0 changes
        ''' nothing, because 0 is the unset value and never exceeds RLast.
        ''' </summary>
        Private Sub RecordRowSegment(ByVal dataset As Integer)

            Dim i As Integer

            For i = 1 To _parameters.CalcRows.NumSegments
                If _rowCursor >= _parameters.CalcRows.rFirstHold(i) And _rowCursor <= _parameters.CalcRows.RLastHold(i) Then
                    ' rFirst is set once; subgroup numbers arrive in increasing order, so the
                    ' first one seen is the smallest.
                    If _parameters.CalcRows.rFirst(i) = 0 Then
                        _parameters.CalcRows.rFirst(i) = dataset
                    End If
                    If dataset > _parameters.CalcRows.RLast(i) Then
                        _parameters.CalcRows.RLast(i) = dataset
                    End If
                End If
            Next

            For i = 1 To _parameters.ChartRows.NumSegments
                If _rowCursor >= _parameters.ChartRows.rFirstHold(i) And _rowCursor <= _parameters.ChartRows.RLastHold(i) Then
                    If _parameters.ChartRows.rFirst(i) = 0 Then
                        _parameters.ChartRows.rFirst(i) = dataset
                    End If
                    If dataset > _parameters.ChartRows.RLast(i) Then
                        _parameters.ChartRows.RLast(i) = dataset
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Builds ten plot series, fills indices 0, 1, 2, 4 and 9 from _subgroups and the
        ''' parameters, and passes them to EditQCPlot with the EWMA layout; with no points it
        ''' returns without plotting.
        ''' </summary>
        Private Sub PlotXbarChart()

            If _parameters.obscount < 1 Then Exit Sub

            Dim usecolor, useplanned As Integer
            Dim subs As ChartStructures.LabelSubstitutesType
            Dim qcchartdata() As AxisLayoutModule.QCPlotLineDataType
            Dim j, t As Integer

            Try

                ReDim qcchartdata(9)
                For j = 0 To 9
                    ' Each series is reset to hold one group, and every add below targets
                    ' Groups(1).
                    qcchartdata(j).Reset(1)
                Next

                usecolor = 68
                useplanned = 69

                For _pointIndex = 1 To _parameters.obscount
                    For t = 1 To _subgroups(_pointIndex).NumRawData
                        ' Series 0 places each raw observation at x equal to its subgroup number,
                        ' so a subgroup's values stack vertically.
                        AxisLayoutModule.AddDataPoint(CDbl(_pointIndex), _subgroups(_pointIndex).RawData(t), qcchartdata(0).Groups(1))
                    Next



                    ' Series 1 carries each point's Ewmaxbar with its run data, point code and
                    ' axis name; the boolean argument is True for every point when PrimaryFlag is
                    ' 0, otherwise True only where Ewmaxbar lies above ExLimits.Upper or below
                    ' ExLimits.Lower.
                    If _parameters.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine(CDbl(_pointIndex), _subgroups(_pointIndex).Ewmaxbar, -1.7E+308, -1.7E+308, True, qcchartdata(1).Groups(1), _subgroups(_pointIndex).Xruns, _pointCodes(_pointIndex), _axisNames(_pointIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(CDbl(_pointIndex), _subgroups(_pointIndex).Ewmaxbar, -1.7E+308, -1.7E+308, _subgroups(_pointIndex).Ewmaxbar > _subgroups(_pointIndex).ExLimits.Upper Or _subgroups(_pointIndex).Ewmaxbar < _subgroups(_pointIndex).ExLimits.Lower, qcchartdata(1).Groups(1), _subgroups(_pointIndex).Xruns, _pointCodes(_pointIndex), _axisNames(_pointIndex))
                    End If


                    ' PrimaryFlag is tested as a boolean here, so any nonzero value adds the
                    ' lower/upper limit pair to series 4.
                    If _parameters.PrimaryFlag Then
                        AxisLayoutModule.AddDataPoint(CDbl(_pointIndex), _subgroups(_pointIndex).ExLimits.Lower, _subgroups(_pointIndex).ExLimits.Upper, qcchartdata(4).Groups(1))
                    End If


                    ' Series 2 takes the center from XCenter indexed by the absolute segment
                    ' number, so a negative Segment reads the same center as its positive value.
                    AxisLayoutModule.AddDataPoint(CDbl(_pointIndex), _parameters.XCenter(Math.Abs(_subgroups(_pointIndex).Segment)), qcchartdata(2).Groups(1))

                Next



                Dim ztarget(3) As Double


                ' A target or spec whose flag is off still gets an entry, holding the -1.7E+308
                ' filler.
                ztarget(1) = If(_parameters.TargetFlag, _parameters.Target, -1.7E+308)
                ztarget(2) = If(_parameters.LowerSpecFlag, _parameters.LowerSpec, -1.7E+308)
                ztarget(3) = If(_parameters.UpperSpecFlag, _parameters.UpperSpec, -1.7E+308)

                ' Series 9 receives only two points, at x = 1 and x = obscount, so each target and
                ' spec line spans the whole chart.
                AxisLayoutModule.AddDataPoint(1, ztarget(1), ztarget(2), ztarget(3), False, qcchartdata(9).Groups(1), 0, "")
                AxisLayoutModule.AddDataPoint(CDbl(_parameters.obscount), ztarget(1), ztarget(2), ztarget(3), False, qcchartdata(9).Groups(1), 0, "")

                ' The title is the Y-axis text plus a suffix; the X-axis text comes from
                ' _labelNames2 only when a label column is set.
                subs.Y = StringTable2.GetText(790167)
                If _parameters.LabelVar > 0 Then
                    subs.X = _labelNames2(_labelIndex)
                Else
                    subs.X = StringTable2.GetText(83544)
                End If
                subs.T = subs.Y & StringTable2.GetText(358464)
                subs.G = StringTable2.GetText(24170)
                subs.XVarDataType = _parameters.LabelVarDataType
                AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.EwmaLayout, _parameters.obscount, qcchartdata, subs, usecolor, useplanned, _chartIndexes(_chartIndex), _labelTexts, _errorCount, _noteText, _axisSets, _panel, 0)


            Catch ex As Exception
                ' Any exception while filling or editing the plot only sets _errorMessage, and
                ' nothing is rethrown.
                _errorMessage = StringTable2.GetText(957380)

            End Try


        End Sub

    End Class
End Namespace
