' Builds three control-chart layouts from the analyzer's per-observation data: one for the
' subgroup mean (xbar), one for Ewmaxbar and one for MovingAverage. Each builder fills a ten-slot
' array of plot lines. It then adds spec lines and label substitutions, and finally hands
' everything to AxisLayoutModule.EditQCPlot with its own plot kind. The builders share the class
' field _obsIndex as their loop counter and read observations 1 to obscount from _observations,
' _headerNames and _footerNames. Any failure is turned into a string-table message in
' _errorMessage and is not rethrown.
Namespace Charting

    Partial Friend NotInheritable Class CapabilityAnalyzer

        '-----------------------------------------------------------------
        Private Sub BuildXbarPlot()

            '==========================================================
            'XBar Chart
            '==========================================================
            If (_chartParams.obscount < 1) Then Exit Sub

            ' Any exception here is caught below and only recorded. EditQCPlot is the last step,
            ' so an earlier failure means no plot is submitted.
            Try
                ' Slots are fixed by what the code puts in them: 0 raw data, 1 the plotted mean, 2
                ' center, 3 trend, 4 primary limits, 5 secondary limits and 9 target/spec lines.
                ' The zone lines go into the slots starting at LineLabelKind.First. Reset(1)
                ' prepares one group per slot, and only Groups(1) is filled.
                Dim plotLines(9) As AxisLayoutModule.QCPlotLineDataType
                Dim lineIndex As Integer
                For lineIndex = 0 To 9
                    plotLines(lineIndex).Reset(1)
                Next

                ' This builder's pair of values is passed unchanged to EditQCPlot. The other
                ' builders use 68/69 and 72/73.
                Dim CharNum As Integer = 64
                Dim lp As Integer = 65
                Dim k As Integer
                Dim i As Integer
                Dim diff2 As Double
                Dim yp2 As Double
                Dim ym2 As Double
                Dim lineKind As AxisLayoutModule.LineLabelKind

                ' _obsIndex is a class field, not a local, so it is left at obscount + 1 after the
                ' loop. _headerNames and _footerNames are read with the same 1-based index, so
                ' they need at least obscount entries.
                For _obsIndex = 1 To _chartParams.obscount

                    ' Every raw value of the subgroup is placed at x = the observation number, so
                    ' a subgroup of five gives five points stacked at one x.
                    For k = 1 To _observations(_obsIndex).NumRawData
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).RawData(k), plotLines(0).Groups(1))
                    Next k

                    ' With no primary limits, every mean is passed with the flag True. Otherwise
                    ' the flag is True only when the mean lies strictly outside XPriLimits, so a
                    ' mean equal to a limit is not flagged. The two -1.7E+308 arguments fill value
                    ' slots this chart does not use.
                    If _chartParams.PrimaryFlag = 0 Then
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).xbar, -1.7E+308, -1.7E+308, True, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    Else
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).xbar, -1.7E+308, -1.7E+308, _observations(_obsIndex).xbar > _observations(_obsIndex).XPriLimits.Upper Or _observations(_obsIndex).xbar < _observations(_obsIndex).XPriLimits.Lower, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    End If

                    ' Both bounds are read from the observation itself, so the limit lines can
                    ' step from one observation to the next.
                    If _chartParams.PrimaryFlag <> 0 Then
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).XPriLimits.Lower, _observations(_obsIndex).XPriLimits.Upper, plotLines(4).Groups(1))
                    End If

                    If _chartParams.SecondaryFlag <> 0 Then
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).XSecLimits.Lower, _observations(_obsIndex).XSecLimits.Upper, plotLines(5).Groups(1))
                    End If

                    ' Three passes with i = 3, 2, 1 put the pair center ± i·step into three
                    ' consecutive slots from LineLabelKind.First, with the outermost pair first.
                    ' For example, upper 13, center 10 and PrimaryMult 3 give step 1 and the pairs
                    ' 7/13, 8/12 and 9/11, so the pair at i = PrimaryMult meets the upper limit.
                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For i = 3 To 1 Step -1

                        ' If PrimaryMult is zero or negative, the step is 0 and all three pairs
                        ' collapse onto the center line instead of dividing by zero.
                        If _chartParams.PrimaryMult > 0 Then
                            diff2 = (_observations(_obsIndex).XPriLimits.Upper - _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment))) / _chartParams.PrimaryMult
                        Else
                            diff2 = 0
                        End If

                        ' Segment may be negative, and its absolute value selects the center for
                        ' that observation's segment.
                        yp2 = _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment)) + diff2 * i
                        ym2 = _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment)) + diff2 * (-i)

                        Call AxisLayoutModule.AddPoint(_obsIndex, ym2, yp2, plotLines(lineKind).Groups(1))
                        ' lineKind is an enum, so the incremented value has to be converted back
                        ' with CType.
                        lineKind = CType(lineKind + 1, AxisLayoutModule.LineLabelKind)

                    Next

                    ' The center follows the observation's segment, so it can change level where
                    ' the segment changes.
                    Call AxisLayoutModule.AddPoint(_obsIndex, _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment)), plotLines(2).Groups(1))

                Next

                ' Only the two endpoints of the trend line are added, at x = 1 and x = obscount.
                ' Each is a + b·x using the axbar/bxbar of that endpoint's own segment. For
                ' example, a = 10, b = 0.5 and 20 observations give 10.5 and 20. Index 0 of obs
                ' and lcl is unused.
                Dim obs(2) As Double

                obs(1) = _chartParams.axbar(Math.Abs(_observations(1).Segment)) + _chartParams.bxbar(Math.Abs(_observations(1).Segment))
                obs(2) = _chartParams.axbar(Math.Abs(_observations(_chartParams.obscount).Segment)) + _chartParams.bxbar(Math.Abs(_observations(_chartParams.obscount).Segment)) * _chartParams.obscount

                Call AxisLayoutModule.AddPoint(1, obs(1), plotLines(3).Groups(1))
                Call AxisLayoutModule.AddPoint(_chartParams.obscount, obs(2), plotLines(3).Groups(1))

                Dim lcl(3) As Double

                ' Target, lower spec and upper spec are stored as one three-value point at each
                ' end, giving horizontal lines from x = 1 to x = obscount. A disabled line gets
                ' -1.7E+308 in its place.
                lcl(1) = If(_chartParams.TargetFlag <> 0, _chartParams.Target, -1.7E+308)
                lcl(2) = If(_chartParams.LowerSpecFlag <> 0, _chartParams.LowerSpec, -1.7E+308)
                lcl(3) = If(_chartParams.UpperSpecFlag <> 0, _chartParams.UpperSpec, -1.7E+308)
                Call AxisLayoutModule.AddPoint(1, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")
                Call AxisLayoutModule.AddPoint(_chartParams.obscount, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")

                Dim labelSubstitutes As ChartStructures.LabelSubstitutesType
                With labelSubstitutes
                    ' T is built by appending to Y, so Y must be set first. X is the label
                    ' variable's name at _labelIndex when LabelVar > 0, and a fixed string-table
                    ' text otherwise.
                    .Y = StringTable2.GetText(874252)          'Set label substitutions for top of form and in plots
                    If _chartParams.LabelVar > 0 Then           'Here find name for substitution
                        .X = _labelNames(_labelIndex)
                    Else
                        .X = StringTable2.GetText(83544)
                    End If
                    .T = .Y + StringTable2.GetText(358464)
                    .G = StringTable2.GetText(24170)
                    .XVarDataType = _chartParams.LabelVarDataType
                End With

                Dim plotKind As AxisLayoutModule.QCPlotKind = AxisLayoutModule.QCPlotKind.XbarLayout
                ' This call is the only place the filled lines leave the method, together with the
                ' analyzer's output and chart-record state.
                Call AxisLayoutModule.EditQCPlot(plotKind, _chartParams.obscount, plotLines, labelSubstitutes, CharNum, lp, _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _chartRecords, _panelForm, 0)

            Catch ex As Exception
                ' The exception itself is discarded, so callers learn of the failure only through
                ' _errorMessage.
                _errorMessage = StringTable2.GetText(874291)
            End Try

        End Sub


        '-----------------------------------------------------------------
        Private Sub BuildEwmaPlot()

            '==========================================================
            'EWMA Chart
            '==========================================================
            If (_chartParams.obscount < 1) Then Exit Sub

            ' Follows the subgroup-mean builder but plots Ewmaxbar against ExLimits. Secondary
            ' limits, zone lines and the trend line are never added, so slots 3, 5 and the zone
            ' slots get no points here.
            Try
                Dim plotLines(9) As AxisLayoutModule.QCPlotLineDataType
                Dim lineIndex As Integer
                For lineIndex = 0 To 9
                    plotLines(lineIndex).Reset(1)
                Next

                Dim CharNum As Integer = 68
                Dim lp As Integer = 69
                Dim k As Integer

                For _obsIndex = 1 To _chartParams.obscount
                    For k = 1 To _observations(_obsIndex).NumRawData
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).RawData(k), plotLines(0).Groups(1))
                    Next k

                    ' The flag rule matches the mean chart, tested against ExLimits: True for
                    ' every point without primary limits, otherwise True only strictly outside
                    ' them.
                    If _chartParams.PrimaryFlag = 0 Then
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).Ewmaxbar, -1.7E+308, -1.7E+308, True, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    Else
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).Ewmaxbar, -1.7E+308, -1.7E+308, _observations(_obsIndex).Ewmaxbar > _observations(_obsIndex).ExLimits.Upper Or _observations(_obsIndex).Ewmaxbar < _observations(_obsIndex).ExLimits.Lower, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    End If


                    ' ExLimits are per observation, so these limit lines may vary along the chart.
                    If _chartParams.PrimaryFlag <> 0 Then
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).ExLimits.Lower, _observations(_obsIndex).ExLimits.Upper, plotLines(4).Groups(1))
                    End If

                    ' The center is indexed by the segment's absolute value, as in the
                    ' subgroup-mean chart.
                    Call AxisLayoutModule.AddPoint(_obsIndex, _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment)), plotLines(2).Groups(1))

                Next

                ' The target and spec lines are built exactly as in the mean chart, with -1.7E+308
                ' for any that are disabled.
                Dim lcl(3) As Double

                lcl(1) = If(_chartParams.TargetFlag <> 0, _chartParams.Target, -1.7E+308)
                lcl(2) = If(_chartParams.LowerSpecFlag <> 0, _chartParams.LowerSpec, -1.7E+308)
                lcl(3) = If(_chartParams.UpperSpecFlag <> 0, _chartParams.UpperSpec, -1.7E+308)
                Call AxisLayoutModule.AddPoint(1, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")
                Call AxisLayoutModule.AddPoint(_chartParams.obscount, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")

                Dim labelSubstitutes As ChartStructures.LabelSubstitutesType
                With labelSubstitutes
                    ' Only the Y text differs from the other builders, and T is derived from it.
                    .Y = StringTable2.GetText(433185)          'Set label substitutions for top of form and in plots
                    If _chartParams.LabelVar > 0 Then           'Here find name for substitution
                        .X = _labelNames(_labelIndex)
                    Else
                        .X = StringTable2.GetText(83544)
                    End If
                    .T = .Y + StringTable2.GetText(358464)
                    .G = StringTable2.GetText(24170)
                    .XVarDataType = _chartParams.LabelVarDataType
                End With

                ' EwmaLayout selects this chart's layout inside EditQCPlot; the other arguments
                ' match the other builders.
                Dim plotKind As AxisLayoutModule.QCPlotKind = AxisLayoutModule.QCPlotKind.EwmaLayout
                Call AxisLayoutModule.EditQCPlot(plotKind, _chartParams.obscount, plotLines, labelSubstitutes, CharNum, lp, _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _chartRecords, _panelForm, 0)

            Catch ex As Exception
                ' Each builder records its own message text, so the stored text shows which chart
                ' failed.
                _errorMessage = StringTable2.GetText(874348)
            End Try

        End Sub


        '-----------------------------------------------------------------
        Private Sub BuildMovingAveragePlot()

            '==========================================================
            'Moving Average Chart
            '==========================================================
            If (_chartParams.obscount < 1) Then Exit Sub

            ' Same structure as the Ewmaxbar builder, but it plots MovingAverage against MaLimits,
            ' with no secondary limits, zone lines or trend line.
            Try
                Dim plotLines(9) As AxisLayoutModule.QCPlotLineDataType
                Dim lineIndex As Integer
                For lineIndex = 0 To 9
                    plotLines(lineIndex).Reset(1)
                Next

                Dim CharNum As Integer = 72
                Dim lp As Integer = 73
                Dim k As Integer

                For _obsIndex = 1 To _chartParams.obscount
                    For k = 1 To _observations(_obsIndex).NumRawData
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).RawData(k), plotLines(0).Groups(1))
                    Next k

                    ' A moving average equal to an MaLimits bound is not flagged, because both
                    ' comparisons are strict.
                    If _chartParams.PrimaryFlag = 0 Then
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).MovingAverage, -1.7E+308, -1.7E+308, True, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    Else
                        Call AxisLayoutModule.AddLimitLine(_obsIndex, _observations(_obsIndex).MovingAverage, -1.7E+308, -1.7E+308, _observations(_obsIndex).MovingAverage > _observations(_obsIndex).MaLimits.Upper Or _observations(_obsIndex).MovingAverage < _observations(_obsIndex).MaLimits.Lower, plotLines(1).Groups(1), _observations(_obsIndex).Xruns, _headerNames(_obsIndex), _footerNames(_obsIndex))
                    End If


                    ' The MaLimits bounds are read per observation, like the other builders'
                    ' limits.
                    If _chartParams.PrimaryFlag <> 0 Then
                        Call AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).MaLimits.Lower, _observations(_obsIndex).MaLimits.Upper, plotLines(4).Groups(1))
                    End If

                    ' The segment's absolute value is the XCenter index, as in the subgroup-mean chart.
                    Call AxisLayoutModule.AddPoint(_obsIndex, _chartParams.XCenter(Math.Abs(_observations(_obsIndex).Segment)), plotLines(2).Groups(1))

                Next

                ' Spec lines span the first to the last observation, as in the other builders.
                Dim lcl(3) As Double

                lcl(1) = If(_chartParams.TargetFlag <> 0, _chartParams.Target, -1.7E+308)
                lcl(2) = If(_chartParams.LowerSpecFlag <> 0, _chartParams.LowerSpec, -1.7E+308)
                lcl(3) = If(_chartParams.UpperSpecFlag <> 0, _chartParams.UpperSpec, -1.7E+308)
                Call AxisLayoutModule.AddPoint(1, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")
                Call AxisLayoutModule.AddPoint(_chartParams.obscount, lcl(1), lcl(2), lcl(3), False, plotLines(9).Groups(1), 0, "")

                Dim labelSubstitutes As ChartStructures.LabelSubstitutesType
                With labelSubstitutes
                    ' This chart's Y text also becomes the start of T.
                    .Y = StringTable2.GetText(433389)          'Set label substitutions for top of form and in plots
                    If _chartParams.LabelVar > 0 Then           'Here find name for substitution
                        .X = _labelNames(_labelIndex)
                    Else
                        .X = StringTable2.GetText(83544)
                    End If
                    .T = .Y + StringTable2.GetText(358464)
                    .G = StringTable2.GetText(24170)
                    .XVarDataType = _chartParams.LabelVarDataType
                End With

                ' MovingAverageLayout is the only plot-kind difference from the other calls.
                Dim plotKind As AxisLayoutModule.QCPlotKind = AxisLayoutModule.QCPlotKind.MovingAverageLayout
                Call AxisLayoutModule.EditQCPlot(plotKind, _chartParams.obscount, plotLines, labelSubstitutes, CharNum, lp, _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _chartRecords, _panelForm, 0)

            Catch ex As Exception
                ' The failure is reported only through this chart-specific message in
                ' _errorMessage.
                _errorMessage = StringTable2.GetText(874415)
            End Try

        End Sub

    End Class

End Namespace
