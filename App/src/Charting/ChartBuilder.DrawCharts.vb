' Builds the two control charts of one chart set from the per-point results in RuleFlags and the
' settings in _chartParams: the averages chart and the range or standard-deviation chart. Both
' methods fill the same ten-slot TwoPVs series array point by point through
' AxisLayoutModule.AddPoint and AddLimitLine. Each point gets a statistic, optional primary and
' secondary limits, three symmetric zone bands and a centre line. Each chart then gets a two-point
' fitted trend line, and the averages chart also gets spec lines. Only then is EditQCPlot called
' once with the filled series. Both methods write the shared fields _pointIndex, _rowStart and
' _digitCount as side effects.
Namespace Charting
Partial NotInheritable Friend Class ChartBuilder

    ''' <summary>
    ''' Draws the averages chart; any exception leaves the chart undrawn and sets _captionText
    ''' instead, because EditQCPlot is the last step inside the Try.
    ''' </summary>
    Private Sub BuildXbarChart()
        ' RuleFlags is read from index 1 up to obscount and also at index obscount directly, so an
        ' empty set returns before any of that indexing.
        If _chartParams.obscount < 1 Then Return
        Try
            Dim lsubs As ChartStructures.LabelSubstitutesType
            Dim TwoPVs() As AxisLayoutModule.QCPlotLineDataType
            ' Slots 0 to 9 are all created and reset to one group each, so every Groups(1) used
            ' below exists even when a flag leaves that slot empty.
            ReDim TwoPVs(9)
            For i = 0 To 9
                TwoPVs(i).Reset(1)
            Next i
            Dim r As Double
            Dim ZBarLegendSerieNum As Integer
            Dim XBarLegendSerieNum As Integer
            ' These legend series numbers are passed through unchanged to EditQCPlot.
            ZBarLegendSerieNum = 64
            XBarLegendSerieNum = 65
            ' _pointIndex is a class field, not a local, so after the loop it holds obscount + 1
            ' for any later code in the class that reads it.
            For _pointIndex = 1 To _chartParams.obscount
                ' Every raw value of the subgroup is plotted at the same x position in slot 0, so
                ' the spread of individual readings shows behind the average.
                For j = 1 To RuleFlags(_pointIndex).NumRawData
                    AxisLayoutModule.AddPoint((_pointIndex), RuleFlags(_pointIndex).RawData(j), TwoPVs(0).Groups(1))
                Next
                If _chartParams.PrimaryFlag = 0 Then
                    ' Wrapping _pointIndex in parentheses passes a copy, so AddLimitLine cannot
                    ' change the loop counter even through a ByRef parameter. With no primary
                    ' limits the flag argument is a constant True, and -1.7E+308 fills both limit
                    ' arguments.
                    AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).xbar, -1.7E+308, -1.7E+308, True, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Xruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                Else
                    ' Or evaluates both comparisons, and the point is flagged when the average
                    ' lies strictly outside the primary limits. A value equal to a limit is not
                    ' flagged.
                    AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).xbar, -1.7E+308, -1.7E+308, RuleFlags(_pointIndex).xbar > RuleFlags(_pointIndex).XPriLimits.Upper Or RuleFlags(_pointIndex).xbar < RuleFlags(_pointIndex).XPriLimits.Lower, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Xruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                End If
                ' Any nonzero PrimaryFlag counts as true here, matching the "= 0" test above.
                If _chartParams.PrimaryFlag Then
                    AxisLayoutModule.AddPoint(_pointIndex, RuleFlags(_pointIndex).XPriLimits.Lower, RuleFlags(_pointIndex).XPriLimits.Upper, TwoPVs(4).Groups(1))
                End If
                If _chartParams.SecondaryFlag Then
                    AxisLayoutModule.AddPoint(_pointIndex, RuleFlags(_pointIndex).XSecLimits.Lower, RuleFlags(_pointIndex).XSecLimits.Upper, TwoPVs(5).Groups(1))
                End If
                'Plot segment boundaries (all the same).
                Dim lineKind As AxisLayoutModule.LineLabelKind = AxisLayoutModule.LineLabelKind.First
                ' Bands go from widest to narrowest, each into the next series slot. Example:
                ' centre 10, upper limit 16, PrimaryMult 3 gives r = 2. For j = 3, 2, 1 the bands
                ' are 4..16, 6..14 and 8..12, so the outermost band matches the primary limits.
                For j = 3 To 1 Step -1
                    If _chartParams.PrimaryMult > 0 Then
                        ' Segment is read through Abs, so a negative segment number uses the same
                        ' centre as its positive value.
                        r = (RuleFlags(_pointIndex).XPriLimits.Upper - _chartParams.XCenter(System.Math.Abs(RuleFlags(_pointIndex).Segment))) / _chartParams.PrimaryMult
                    Else
                        ' A zero or negative multiplier collapses all three bands onto the centre
                        ' line instead of dividing by it.
                        r = 0
                    End If
                    Dim vhi As Double = _chartParams.XCenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)) + r * j
                    Dim vLo As Double = _chartParams.XCenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)) + r * -j
                    AxisLayoutModule.AddPoint(_pointIndex, vLo, vhi, TwoPVs(lineKind).Groups(1))
                    lineKind += 1
                Next
                AxisLayoutModule.AddPoint(_pointIndex, _chartParams.XCenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)), TwoPVs(2).Groups(1))
            Next
            'Plot fitted line boundaries (first and last observation only).
            Select Case _chartParams.CalcRows.Method
                ' Only Chart Rows, Last, Specified and Segments use row numbers other than
                ' 1..obscount. Any other Method value leaves _rowStart and _digitCount at their
                ' previous values.
                Case 0 'Auto.
                    _rowStart = 1
                    _digitCount = _chartParams.obscount
                Case 1 'Chart Rows.
                    _rowStart = _chartParams.ChartRows.FirstRow
                    _digitCount = _chartParams.ChartRows.LastRow
                Case 2 'All.
                    _rowStart = 1
                    _digitCount = _chartParams.obscount
                Case 3 'Last
                    _rowStart = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                    _digitCount = _chartParams.ChartRows.Last
                Case 4 'Specified
                    ' Specified and Segments take the row numbers of the first and last plotted
                    ' points from RuleFlags.
                    _rowStart = RuleFlags(1).Row
                    _digitCount = RuleFlags(_chartParams.obscount).Row
                Case 5 'Segments
                    _rowStart = RuleFlags(1).Row
                    _digitCount = RuleFlags(_chartParams.obscount).Row
            End Select
            Dim TmpYY(2) As Double
            ' The line is intercept plus slope times row, using each end's own segment
            ' coefficients. Example: axbar 5, bxbar 0.1, rows 1 and 20 give 5.1 and 7.0.
            TmpYY(1) = _chartParams.axbar(System.Math.Abs(RuleFlags(1).Segment)) + _chartParams.bxbar(System.Math.Abs(RuleFlags(1).Segment)) * _rowStart
            TmpYY(2) = _chartParams.axbar(System.Math.Abs(RuleFlags(_chartParams.obscount).Segment)) + _chartParams.bxbar(System.Math.Abs(RuleFlags(_chartParams.obscount).Segment)) * _digitCount
            ' The computed row-based values are drawn at x positions 1 and obscount, so the
            ' straight line spans the whole plot.
            AxisLayoutModule.AddPoint(1, TmpYY(1), TwoPVs(3).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, TmpYY(2), TwoPVs(3).Groups(1))
            Dim spec(3) As Double
            ' A spec value whose flag is zero is sent as -1.7E+308. Target, lower and upper spec
            ' all go into slot 9.
            spec(1) = If(_chartParams.TargetFlag <> 0, _chartParams.Target, -1.7E+308)
            spec(2) = If(_chartParams.LowerSpecFlag <> 0, _chartParams.LowerSpec, -1.7E+308)
            spec(3) = If(_chartParams.UpperSpecFlag <> 0, _chartParams.UpperSpec, -1.7E+308)
            ' Spec lines are given only at the first and last x positions, like the fitted line.
            AxisLayoutModule.AddPoint(1, spec(1), spec(2), spec(3), False, TwoPVs(9).Groups(1), 0, "")
            AxisLayoutModule.AddPoint(_chartParams.obscount, spec(1), spec(2), spec(3), False, TwoPVs(9).Groups(1), 0, "")
            lsubs.Y = StringTable2.GetText(874252)
            If _chartParams.LabelVar > 0 Then
                ' With a label variable set, its value becomes the x-axis label substitute.
                lsubs.X = _labelValues(_labelVarIndex)
            Else
                lsubs.X = StringTable2.GetText(83544)
            End If
            ' The title substitute is the y label with a fixed suffix appended.
            lsubs.T = lsubs.Y & StringTable2.GetText(358464)
            lsubs.G = StringTable2.GetText(24170)
            lsubs.XVarDataType = _chartParams.LabelVarDataType
            ' All series and label substitutes are handed over in one call, after the last
            ' AddPoint, so nothing is drawn until every slot is filled.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.XbarLayout, _chartParams.obscount, TwoPVs, lsubs, ZBarLegendSerieNum, XBarLegendSerieNum, _labelIndices(_plotStage), _footnotes, _bins, _label, _axisSettings, _panelForm, 0)
        Catch ex As Exception
            _captionText = StringTable2.GetText(874291)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same steps as BuildXbarChart, but on the dispersion statistic with the R limits,
    ''' rcenter, and arbar/brbar, and has no spec lines.
    ''' </summary>
    Private Sub BuildRangeChart()
        If _chartParams.obscount < 1 Then Return
        Try
            Dim lsubs As ChartStructures.LabelSubstitutesType
            Dim TwoPVs() As AxisLayoutModule.QCPlotLineDataType
            ReDim TwoPVs(9)
            For i = 0 To 9
                TwoPVs(i).Reset(1)
            Next i
            Dim r As Double
            Dim ZBarLegendSerieNum As Integer
            Dim XBarLegendSerieNum As Integer
            ' These differ from the averages chart's legend numbers and are passed through
            ' unchanged.
            ZBarLegendSerieNum = 80
            XBarLegendSerieNum = 81
            For _pointIndex = 1 To _chartParams.obscount
                ' RangeChart = 0 plots the subgroup range, and any other value plots the standard
                ' deviation. Both use the same Rprilimits, RSecLimits and Rruns.
                If _chartParams.RangeChart = 0 Then
                    If _chartParams.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).Range, -1.7E+308, -1.7E+308, True, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Rruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                    Else
                        AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).Range, -1.7E+308, -1.7E+308, RuleFlags(_pointIndex).Range > RuleFlags(_pointIndex).Rprilimits.Upper Or RuleFlags(_pointIndex).Range < RuleFlags(_pointIndex).Rprilimits.Lower, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Rruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                    End If
                Else
                    If _chartParams.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Rruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                    Else
                        AxisLayoutModule.AddLimitLine((_pointIndex), RuleFlags(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, RuleFlags(_pointIndex).StandardDeviation > RuleFlags(_pointIndex).Rprilimits.Upper Or RuleFlags(_pointIndex).StandardDeviation < RuleFlags(_pointIndex).Rprilimits.Lower, TwoPVs(1).Groups(1), RuleFlags(_pointIndex).Rruns, _columnLabels(_pointIndex), _pointRemarks(_pointIndex))
                    End If
                End If
                ' Primary and secondary limits are drawn the same way for both statistics.
                If _chartParams.PrimaryFlag Then
                    AxisLayoutModule.AddPoint(_pointIndex, RuleFlags(_pointIndex).Rprilimits.Lower, RuleFlags(_pointIndex).Rprilimits.Upper, TwoPVs(4).Groups(1))
                End If
                If _chartParams.SecondaryFlag Then
                    AxisLayoutModule.AddPoint(_pointIndex, RuleFlags(_pointIndex).RSecLimits.Lower, RuleFlags(_pointIndex).RSecLimits.Upper, TwoPVs(5).Groups(1))
                End If
                'Plot segment boundaries (all the same).
                Dim lineKind As AxisLayoutModule.LineLabelKind = AxisLayoutModule.LineLabelKind.First
                ' Same zone widths and order as the averages chart. Here each band edge also
                ' passes through MathHelper.Larger with 0.0.
                For j = 3 To 1 Step -1
                    If _chartParams.PrimaryMult > 0 Then
                        ' As on the averages chart, the segment number indexes rcenter through
                        ' Abs.
                        r = (RuleFlags(_pointIndex).Rprilimits.Upper - _chartParams.rcenter(System.Math.Abs(RuleFlags(_pointIndex).Segment))) / _chartParams.PrimaryMult
                    Else
                        r = 0
                    End If
                    ' Example: centre 2, upper limit 5, PrimaryMult 3 gives r = 1. For j = 3 the
                    ' band runs from -1 to 5, and the lower edge is raised to 0. For j = 1 it runs
                    ' 1..3 and stays unchanged.
                    AxisLayoutModule.AddPoint(_pointIndex, MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)) + r * -j, 0.0), MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)) + r * j, 0.0), TwoPVs(lineKind).Groups(1))
                    lineKind += 1
                Next
                AxisLayoutModule.AddPoint(_pointIndex, _chartParams.rcenter(System.Math.Abs(RuleFlags(_pointIndex).Segment)), TwoPVs(2).Groups(1))
            Next
            'Plot fitted line boundaries (first and last observation only).
            Select Case _chartParams.CalcRows.Method
                Case 0 'Auto.
                    _rowStart = 1
                    _digitCount = _chartParams.obscount
                Case 1 'Chart Rows.
                    _rowStart = _chartParams.ChartRows.FirstRow
                    _digitCount = _chartParams.ChartRows.LastRow
                Case 2 'All.
                    _rowStart = 1
                    _digitCount = _chartParams.obscount
                Case 3 'Last
                    _rowStart = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                    _digitCount = _chartParams.ChartRows.Last
                Case 4 'Specified
                    _rowStart = RuleFlags(1).Row
                    _digitCount = RuleFlags(_chartParams.obscount).Row
                Case 5 'Segments
                    _rowStart = RuleFlags(1).Row
                    _digitCount = RuleFlags(_chartParams.obscount).Row
            End Select
            Dim TmpYY(2) As Double
            ' The trend uses the dispersion coefficients arbar and brbar, with the row range
            ' chosen above.
            TmpYY(1) = _chartParams.arbar(System.Math.Abs(RuleFlags(1).Segment)) + _chartParams.brbar(System.Math.Abs(RuleFlags(1).Segment)) * _rowStart
            TmpYY(2) = _chartParams.arbar(System.Math.Abs(RuleFlags(_chartParams.obscount).Segment)) + _chartParams.brbar(System.Math.Abs(RuleFlags(_chartParams.obscount).Segment)) * _digitCount
            AxisLayoutModule.AddPoint(1, TmpYY(1), TwoPVs(3).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, TmpYY(2), TwoPVs(3).Groups(1))
            ' The y label follows the same RangeChart switch as the plotted statistic.
            If _chartParams.RangeChart = 0 Then
                lsubs.Y = StringTable2.GetText(874588)
            Else
                lsubs.Y = StringTable2.GetText(874613)
            End If
            If _chartParams.LabelVar > 0 Then
                lsubs.X = _labelValues(_labelVarIndex)
            Else
                lsubs.X = StringTable2.GetText(83544)
            End If
            lsubs.T = lsubs.Y & StringTable2.GetText(358464)
            lsubs.G = StringTable2.GetText(24170)
            lsubs.XVarDataType = _chartParams.LabelVarDataType
            ' Same single final hand-off as the averages chart, but with the range layout kind.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.RangeLayout, _chartParams.obscount, TwoPVs, lsubs, ZBarLegendSerieNum, XBarLegendSerieNum, _labelIndices(_plotStage), _footnotes, _bins, _label, _axisSettings, _panelForm, 0)
        Catch ex As Exception
            ' On failure only the caption text is set, and no plot call is made from this method.
            _captionText = StringTable2.GetText(874672)
        End Try
    End Sub 'BuildRangeChart

End Class
End Namespace
