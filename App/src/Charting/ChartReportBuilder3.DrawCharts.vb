' Builds two control-chart panels from the subgroup records in _xbarRecords: one for subgroup
' means with their raw observations, and one for subgroup ranges or standard deviations. Each
' method fills a ten-slot array of plot-line series, one slot per role (raw points, plotted
' statistic, center line, a two-point straight line, primary and secondary limits, three bands,
' target and spec lines). It then passes the array and a set of axis labels to
' AxisLayoutModule.EditQCPlot. Both methods walk the shared _pointIndex field and read flags,
' multipliers and per-segment centers from _chartParams. Both also overwrite the shared PanelWidth
' and AxisType fields. Any exception ends drawing quietly, with FileName set to a looked-up text.
Option Strict Off
Option Explicit On

Imports System.Math

Namespace Charting

    Partial Friend NotInheritable Class ChartReportBuilder3

        ''' <summary>
        ''' Draws the mean chart, plotting every raw observation in addition to the subgroup mean.
        ''' </summary>
        Private Sub DrawXbarChart()
            Dim PlotFlag As Integer
            Dim ChartType As Integer

            Dim mycal() As Double
            Dim Xbar0 As Double
            Dim lowerVal, upperVal As Double
            Dim lineKind As AxisLayoutModule.LineLabelKind

            Dim mylimit() As Double
            Dim aline As ChartStructures.LabelSubstitutesType

            Dim myplot() As AxisLayoutModule.QCPlotLineDataType

            Dim I, j, K As Integer

            ' Later code reads _xbarRecords(1) and _xbarRecords(obscount) directly, so an empty
            ' data set must leave before either is touched.
            If _chartParams.obscount < 1 Then Exit Sub

            Try

                ' Slots are indexed 0 to 9, and each is reset to one group; every AddPoint below
                ' writes into Groups(1) of its slot.
                ReDim myplot(9) ' plot type array

                For I = 0 To 9
                    myplot(I).Reset(1)
                Next

                ' PlotFlag and ChartType are only passed through to EditQCPlot; the dispersion
                ' chart uses its own pair.
                PlotFlag = 64

                ChartType = 65

                ' _pointIndex is a class field rather than a local, so its value after this loop
                ' is visible to the rest of the class.
                For _pointIndex = 1 To _chartParams.obscount

                    ' Every raw value of the subgroup goes into slot 0 at the same x position, so
                    ' a subgroup of five values stacks five points in one column.
                    For j = 1 To _xbarRecords(_pointIndex).NumRawData

                        AxisLayoutModule.AddPoint(_pointIndex, _xbarRecords(_pointIndex).RawData(j), myplot(0).Groups(1))

                    Next

                    ' The fifth argument is the constant True when primary limits are off, and
                    ' otherwise whether the mean lies outside the primary limits. The -1.7E+308
                    ' arguments are the marker this code uses for an absent value.
                    If _chartParams.PrimaryFlag = False Then
                        AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).xbar, -1.7E+308, -1.7E+308, True, myplot(1).Groups(1), _xbarRecords(_pointIndex).Xruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).xbar, -1.7E+308, -1.7E+308, _xbarRecords(_pointIndex).xbar > _xbarRecords(_pointIndex).XPriLimits.Upper Or _
                        _xbarRecords(_pointIndex).xbar < _xbarRecords(_pointIndex).XPriLimits.Lower, myplot(1).Groups(1), _xbarRecords(_pointIndex).Xruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                    End If

                    ' Limits are added point by point rather than as one line, so they can step
                    ' where segments change.
                    If _chartParams.PrimaryFlag Then AxisLayoutModule.AddPoint(_pointIndex, _xbarRecords(_pointIndex).XPriLimits.Lower, _xbarRecords(_pointIndex).XPriLimits.Upper, myplot(4).Groups(1))
                    If _chartParams.SecondaryFlag Then AxisLayoutModule.AddPoint(_pointIndex, _xbarRecords(_pointIndex).XSecLimits.Lower, _xbarRecords(_pointIndex).XSecLimits.Upper, myplot(5).Groups(1))

                    ' K runs 3, 2, 1, so the first LineLabelKind slot gets the widest band and
                    ' each following slot a narrower one.
                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For K = 3 To 1 Step -1

                        ' Xbar0 is one band unit: the distance from the segment center to the
                        ' primary upper limit, divided by PrimaryMult. With center 10, upper 13
                        ' and PrimaryMult 3, Xbar0 is 1 and the bands are 7..13, 8..12 and 9..11.
                        ' With PrimaryMult at 0 or below, all three bands collapse onto the
                        ' center.
                        If _chartParams.PrimaryMult > 0 Then
                            Xbar0 = (_xbarRecords(_pointIndex).XPriLimits.Upper - _chartParams.XCenter(Abs(_xbarRecords(_pointIndex).Segment))) _
                            / _chartParams.PrimaryMult
                        Else
                            Xbar0 = 0
                        End If

                        ' Segment can be negative, so Abs turns it into the index of that
                        ' segment's center.
                        upperVal = _chartParams.XCenter(Abs(_xbarRecords(_pointIndex).Segment)) + Xbar0 * K
                        lowerVal = _chartParams.XCenter(Abs(_xbarRecords(_pointIndex).Segment)) + Xbar0 * -K
                        AxisLayoutModule.AddPoint(_pointIndex, lowerVal, upperVal, myplot(lineKind).Groups(1))
                        lineKind += 1
                    Next

                    AxisLayoutModule.AddPoint(_pointIndex, _chartParams.XCenter(Abs(_xbarRecords(_pointIndex).Segment)), myplot(2).Groups(1))

                Next

                ' adds lines connecting limits and connection lines
                Select Case _chartParams.CalcRows.Method
                    ' PanelWidth and AxisType receive the x values at which the straight line is
                    ' evaluated. Methods 0 and 2 span 1 to obscount, and method 1 uses the
                    ' configured first and last rows. Method 3 ends at Last and starts N rows
                    ' earlier, so Last 50 with N 20 gives 30 to 50. Methods 4 and 5 use the Row of
                    ' the first and last records. Any other method leaves both fields at their
                    ' previous values.
                    Case 0
                        PanelWidth = 1
                        AxisType = _chartParams.obscount
                    Case 1
                        PanelWidth = _chartParams.ChartRows.FirstRow
                        AxisType = _chartParams.ChartRows.LastRow
                    Case 2
                        PanelWidth = 1
                        AxisType = _chartParams.obscount
                    Case 3
                        PanelWidth = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                        AxisType = _chartParams.ChartRows.Last
                    Case 4
                        PanelWidth = _xbarRecords(1).Row
                        AxisType = _xbarRecords(_chartParams.obscount).Row
                    Case 5
                        PanelWidth = _xbarRecords(1).Row
                        AxisType = _xbarRecords(_chartParams.obscount).Row
                End Select

                ' The two ends are computed as a + b * x, using the coefficients of the first and
                ' last record's segments. For example, a = 2, b = 0.5 and x = 1 and 20 give 2.5
                ' and 12. They are drawn in slot 3 at positions 1 and obscount.
                ReDim mycal(2)

                mycal(1) = _chartParams.axbar(Abs(_xbarRecords(1).Segment)) + _chartParams.bxbar(Abs(_xbarRecords(1).Segment)) * PanelWidth
                mycal(2) = _chartParams.axbar(Abs(_xbarRecords(_chartParams.obscount).Segment)) + _chartParams.bxbar(Abs(_xbarRecords(_chartParams.obscount).Segment)) * AxisType

                AxisLayoutModule.AddPoint(1, mycal(1), myplot(3).Groups(1))
                AxisLayoutModule.AddPoint(_chartParams.obscount, mycal(2), myplot(3).Groups(1))

                ReDim mylimit(3)

                ' A disabled target or spec value gets the absent-value marker. The same triple is
                ' added at the first and last position so that slot 9 spans the chart.
                If _chartParams.TargetFlag Then mylimit(1) = _chartParams.Target Else mylimit(1) = -1.7E+308
                If _chartParams.LowerSpecFlag Then mylimit(2) = _chartParams.LowerSpec Else mylimit(2) = -1.7E+308
                If _chartParams.UpperSpecFlag Then mylimit(3) = _chartParams.UpperSpec Else mylimit(3) = -1.7E+308

                AxisLayoutModule.AddPoint(1, mylimit(1), mylimit(2), mylimit(3), False, myplot(9).Groups(1), 0, "")
                AxisLayoutModule.AddPoint(_chartParams.obscount, mylimit(1), mylimit(2), mylimit(3), False, myplot(9).Groups(1), 0, "")

                ' The X label is the category name when a label variable is set, and a fixed text
                ' otherwise. The title is the Y label followed by a fixed suffix.
                With aline
                    .Y = StringTable2.GetText(972002)
                    If _chartParams.LabelVar > 0 Then
                        .X = Categories(MaxCount)
                    Else
                        .X = StringTable2.GetText(755162)
                    End If
                    .T = .Y & StringTable2.GetText(358464)
                    .G = StringTable2.GetText(24170)
                    .XVarDataType = _chartParams.LabelVarDataType
                End With

                ' The final argument is 0 here, while the dispersion chart passes mylim1.
                AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Xbar, _chartParams.obscount, myplot, aline, PlotFlag, ChartType, PointIndices(Degrees), Aliases, Batch, Label, GridCells, _panel, 0)
            Catch ex As Exception
                ' Only FileName records the failure; series added before the exception are not
                ' drawn, because EditQCPlot is never reached.
                FileName = StringTable2.GetText(972035)

            End Try

        End Sub

        ''' <summary>
        ''' Draws the dispersion chart, which shows either the subgroup range or the standard
        ''' deviation depending on RangeChart.
        ''' </summary>
        Private Sub DrawRangeChart()
            Dim PlotFlag As Integer
            Dim ChartType As Integer

            Dim mycal() As Double
            Dim myr0 As Double
            Dim lowerVal, upperVal As Double
            Dim lineKind As AxisLayoutModule.LineLabelKind

            Dim aline As ChartStructures.LabelSubstitutesType

            Dim myplot() As AxisLayoutModule.QCPlotLineDataType
            Dim mylim1, mylim2 As Integer

            Dim I, K As Integer

            If _chartParams.obscount < 1 Then Exit Sub

            Try

                ReDim myplot(9) ' plot type array


                For I = 0 To 9
                    myplot(I).Reset(1)
                Next

                PlotFlag = 80

                ChartType = 81

                ' mylim2 is the first record plotted, and mylim1 is handed to EditQCPlot. With
                ' MaxCount above 1, plotting starts at record 1. Method 1 starts at 2 when
                ' FirstRow is 1, and method 3 starts at 2 when N reaches Last. Any other method
                ' also starts at 2, which leaves the first record unplotted.
                If _chartParams.MaxCount > 1 Then
                    mylim1 = 0 : mylim2 = 1
                ElseIf _chartParams.CalcRows.Method = 1 Then
                    If _chartParams.CalcRows.FirstRow = 1 Then
                        mylim1 = 1 : mylim2 = 2
                    Else
                        mylim2 = 1 : mylim1 = 0
                    End If

                ElseIf _chartParams.CalcRows.Method = 3 Then
                    If _chartParams.CalcRows.N >= _chartParams.ChartRows.Last Then
                        mylim1 = 1 : mylim2 = 2
                    Else
                        mylim2 = 1 : mylim1 = 0
                    End If
                Else
                    mylim1 = 1 : mylim2 = 2
                End If


                For _pointIndex = mylim2 To _chartParams.obscount

                    ' RangeChart 0 selects Range and any other value selects StandardDeviation.
                    ' The flag rule matches the mean chart, checked against the R primary limits,
                    ' and Rruns supplies the runs for both statistics.
                    If _chartParams.RangeChart = 0 Then
                        If _chartParams.PrimaryFlag = False Then
                            AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).Range, -1.7E+308, -1.7E+308, True, myplot(1).Groups(1), _xbarRecords(_pointIndex).Rruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                        Else
                            AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).Range, -1.7E+308, -1.7E+308, _xbarRecords(_pointIndex).Range > _xbarRecords(_pointIndex).Rprilimits.Upper Or _xbarRecords(_pointIndex).Range < _xbarRecords(_pointIndex).Rprilimits.Lower, myplot(1).Groups(1), _xbarRecords(_pointIndex).Rruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                        End If
                    ElseIf _chartParams.PrimaryFlag = False Then
                        AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, myplot(1).Groups(1), _xbarRecords(_pointIndex).Rruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(_pointIndex, _xbarRecords(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, _xbarRecords(_pointIndex).StandardDeviation > _xbarRecords(_pointIndex).Rprilimits.Upper Or _xbarRecords(_pointIndex).StandardDeviation < _xbarRecords(_pointIndex).Rprilimits.Lower, myplot(1).Groups(1), _xbarRecords(_pointIndex).Rruns, SeriesNames(_pointIndex), LegendNames(_pointIndex))
                    End If


                    If _chartParams.PrimaryFlag Then AxisLayoutModule.AddPoint(_pointIndex, _xbarRecords(_pointIndex).Rprilimits.Lower, _xbarRecords(_pointIndex).Rprilimits.Upper, myplot(4).Groups(1))
                    If _chartParams.SecondaryFlag Then AxisLayoutModule.AddPoint(_pointIndex, _xbarRecords(_pointIndex).RSecLimits.Lower, _xbarRecords(_pointIndex).RSecLimits.Upper, myplot(5).Groups(1))

                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For K = 3 To 1 Step -1
                        If _chartParams.PrimaryMult > 0 Then
                            ' The band unit comes from the R primary upper limit and the rcenter
                            ' of the segment, in the same way as Xbar0 in the mean chart.
                            myr0 = (_xbarRecords(_pointIndex).Rprilimits.Upper - _chartParams.rcenter(Abs(_xbarRecords(_pointIndex).Segment))) / _chartParams.PrimaryMult
                        Else
                            myr0 = 0
                        End If
                        ' Unlike the mean chart, each band edge is passed through
                        ' MathHelper.Larger together with 0.
                        upperVal = MathHelper.Larger(_chartParams.rcenter(Abs(_xbarRecords(_pointIndex).Segment)) + myr0 * K, 0)
                        lowerVal = MathHelper.Larger(_chartParams.rcenter(Abs(_xbarRecords(_pointIndex).Segment)) + myr0 * -K, 0)
                        AxisLayoutModule.AddPoint(_pointIndex, lowerVal, upperVal, myplot(lineKind).Groups(1))
                        lineKind += 1
                    Next

                    ' The center line for this chart comes from rcenter rather than XCenter.
                    AxisLayoutModule.AddPoint(_pointIndex, _chartParams.rcenter(Abs(_xbarRecords(_pointIndex).Segment)), myplot(2).Groups(1))

                Next

                'adds lines connecting limits and connection lines
                Select Case _chartParams.CalcRows.Method
                    Case 0
                        PanelWidth = 1
                        AxisType = _chartParams.obscount
                    Case 1
                        PanelWidth = _chartParams.ChartRows.FirstRow
                        AxisType = _chartParams.ChartRows.LastRow
                    Case 2
                        PanelWidth = 1
                        AxisType = _chartParams.obscount
                    Case 3
                        PanelWidth = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                        AxisType = _chartParams.ChartRows.Last
                    Case 4
                        PanelWidth = _xbarRecords(1).Row
                        AxisType = _xbarRecords(_chartParams.obscount).Row
                    Case 5
                        PanelWidth = _xbarRecords(1).Row
                        AxisType = _xbarRecords(_chartParams.obscount).Row
                End Select

                ReDim mycal(2)

                ' The line starts at mylim2 and uses that record's segment, so it begins where the
                ' plotted points begin.
                mycal(1) = _chartParams.arbar(Abs(_xbarRecords(mylim2).Segment)) + _chartParams.brbar(Abs(_xbarRecords(mylim2).Segment)) * PanelWidth
                mycal(2) = _chartParams.arbar(Abs(_xbarRecords(_chartParams.obscount).Segment)) + _chartParams.brbar(Abs(_xbarRecords(_chartParams.obscount).Segment)) * AxisType

                AxisLayoutModule.AddPoint(mylim2, mycal(1), myplot(3).Groups(1))
                AxisLayoutModule.AddPoint(_chartParams.obscount, mycal(2), myplot(3).Groups(1))

                ' Only the Y label depends on RangeChart; the X label, title suffix and G text
                ' follow the mean chart.
                If _chartParams.RangeChart = 0 Then
                    aline.Y = StringTable2.GetText(972104)
                Else
                    aline.Y = StringTable2.GetText(874613)
                End If

                If _chartParams.LabelVar > 0 Then
                    aline.X = Categories(MaxCount)
                Else
                    aline.X = StringTable2.GetText(755162)
                End If

                aline.T = aline.Y & StringTable2.GetText(358464)
                aline.G = StringTable2.GetText(24170)
                aline.XVarDataType = _chartParams.LabelVarDataType


                ' mylim1 is 0 only when plotting starts at record 1, and 1 when it starts at
                ' record 2.
                AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Range, _chartParams.obscount, myplot, aline, PlotFlag, ChartType, PointIndices(Degrees), Aliases, Batch, Label, GridCells, _panel, mylim1)
            Catch ex As Exception
                ' As in the mean chart, the failure is recorded only in FileName, with a text
                ' specific to this chart.
                FileName = StringTable2.GetText(874672)

            End Try
        End Sub
    End Class

End Namespace
