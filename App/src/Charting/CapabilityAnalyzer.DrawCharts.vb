' Builds three quality-control plots: a cusum chart, a range or standard-deviation chart, and an
' EWMA chart. Each fills a ten-slot array of plot line data from the per-observation values in
' _observations. It then hands that array, with axis label text and shared output state, to
' AxisLayoutModule.EditQCPlot. Each method walks observations 1 through _chartParams.obscount with
' the class field _obsIndex as its loop variable, so that field is left at obscount + 1 afterward.
' Slot 1 holds the plotted series and slot 4 the primary limit band; the other slots carry center
' lines, trends or extra bands depending on the chart.
Namespace Charting
Partial Friend NotInheritable Class CapabilityAnalyzer

#Region " QC Plots "

    ''' <summary>
    ''' Plots the lower and upper cusum of each observation into slot 1, each flagged when it leaves
    ''' the band from -CusumH to CusumH, plus a fixed band at ±CusumH in slot 4.
    ''' </summary>
    Private Sub DrawXbarChart()

        ' Plot cusum chart

        If _chartParams.obscount < 1 Then
            Exit Sub
        End If

        Dim XbarLineCol, RangeLineCol As Integer
        Dim LowerOut, UpperOut As Boolean
        Dim i As Integer

        Try

            ' Initializations

            Dim QCDat(9) As AxisLayoutModule.QCPlotLineDataType
            For i = 0 To 9
                ' Reset(1) prepares each slot with one group, and every add below writes only to
                ' Groups(1).
                QCDat(i).Reset(1)
            Next

            ' These two values go straight through to EditQCPlot; each chart uses its own pair
            ' (76/77 here, 80/81 for range, 84/85 for EWMA).
            XbarLineCol = 76 : RangeLineCol = 77

            For _obsIndex = 1 To _chartParams.obscount
                ' The comparisons are strict, so with CusumH = 5 a lower cusum of -6 or 5.5 is
                ' flagged while -5 or 5 is not.
                LowerOut = _observations(_obsIndex).Cusum.Lower > _chartParams.CusumH Or _observations(_obsIndex).Cusum.Lower < -_chartParams.CusumH
                UpperOut = _observations(_obsIndex).Cusum.Upper > _chartParams.CusumH Or _observations(_obsIndex).Cusum.Upper < -_chartParams.CusumH
                ' QCLineValsCharts gets both cusum values and both out flags for the same x
                ' position, together with that observation's header and footer names.
                AxisLayoutModule.QCLineValsCharts(_obsIndex, _
                               _observations(_obsIndex).Cusum.Lower, _observations(_obsIndex).Cusum.Upper, _
                               LowerOut, UpperOut, _
                               QCDat(1).Groups(1), _headerNames(_obsIndex), _footerNames(_obsIndex))
            Next

            ' The band is only two points, at the first and last observation, so it spans the
            ' whole chart as one strip rather than a per-observation series.
            AxisLayoutModule.AddPoint(1, -_chartParams.CusumH, _chartParams.CusumH, QCDat(4).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, -_chartParams.CusumH, _chartParams.CusumH, QCDat(4).Groups(1))
            ' Padding the Y range by one unit past ±CusumH puts the limit lines inside the plot
            ' range rather than on its border; CusumH = 5 gives a range of -6 to 6.
            QCDat(4).Groups(1).YMinMax.Min = -_chartParams.CusumH - 1
            QCDat(4).Groups(1).YMinMax.Max = _chartParams.CusumH + 1

            Dim LabelSub As ChartStructures.LabelSubstitutesType
            LabelSub.Y = StringTable2.GetText(790225)
            ' The X axis is named after the chosen label variable when LabelVar is positive;
            ' otherwise a fixed text is used.
            If _chartParams.LabelVar > 0 Then
                LabelSub.X = _labelNames(_labelIndex)
            Else
                LabelSub.X = StringTable2.GetText(83544)
            End If
            ' The title is the Y label with a fixed suffix appended, so changing the Y text also
            ' changes the title.
            LabelSub.T = LabelSub.Y & StringTable2.GetText(358464)
            LabelSub.G = StringTable2.GetText(24170)
            LabelSub.XVarDataType = _chartParams.LabelVarDataType

            ' EditQCPlot runs last inside the Try, so if any earlier step throws, nothing is
            ' handed on and only _errorMessage changes.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Cusum, _chartParams.obscount, QCDat, LabelSub, XbarLineCol, RangeLineCol, _
                                     _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _
                                     _chartRecords, _panelForm, 0)

        Catch e As Exception
            _errorMessage = StringTable2.GetText(1210671)
        End Try
    End Sub

    ''' <summary>
    ''' Plots each observation's Range when RangeChart is 0, or its StandardDeviation for any other
    ''' value. Adds primary and secondary limit bands, three symmetric bands around the segment
    ''' center, the center line and a linear trend.
    ''' </summary>
    Private Sub DrawRangeChart()

        ' ********************************************************
        ' Plot range or sigma chart
        ' ********************************************************


        If _chartParams.obscount < 1 Then
            Exit Sub
        End If

        Dim Var As AxisLayoutModule.LineLabelKind
        Dim XbarLineCol, RangeLineCol As Integer

        Dim i As Integer

        Try

            ' Initializations

            Dim QCDat(9) As AxisLayoutModule.QCPlotLineDataType
            For i = 0 To 9
                QCDat(i).Reset(1)
            Next

            XbarLineCol = 80 : RangeLineCol = 81

            ' Plot R or S

            For _obsIndex = 1 To _chartParams.obscount

                ' The four branches cover value choice times limit checking: with PrimaryFlag = 0
                ' every point is passed as True, otherwise a point is flagged only when strictly
                ' above Rprilimits.Upper or below Rprilimits.Lower.
                If _chartParams.RangeChart = 0 Then
                    If _chartParams.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine(_obsIndex, _
                                       _observations(_obsIndex).Range, -1.7E+308, -1.7E+308, _
                                       True, _
                                       QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                       _headerNames(_obsIndex), _footerNames(_obsIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(_obsIndex, _
                                       _observations(_obsIndex).Range, -1.7E+308, -1.7E+308, _
                                       _observations(_obsIndex).Range > _observations(_obsIndex).Rprilimits.Upper Or _observations(_obsIndex).Range < _observations(_obsIndex).Rprilimits.Lower, _
                                       QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                       _headerNames(_obsIndex), _footerNames(_obsIndex))
                    End If
                ElseIf _chartParams.PrimaryFlag = 0 Then
                    AxisLayoutModule.AddLimitLine(_obsIndex, _
                                   _observations(_obsIndex).StandardDeviation, -1.7E+308, -1.7E+308, _
                                   True, _
                                   QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                   _headerNames(_obsIndex), _footerNames(_obsIndex))
                Else
                    AxisLayoutModule.AddLimitLine(_obsIndex, _
                                   _observations(_obsIndex).StandardDeviation, -1.7E+308, -1.7E+308, _
                                   _observations(_obsIndex).StandardDeviation > _observations(_obsIndex).Rprilimits.Upper Or _observations(_obsIndex).StandardDeviation < _observations(_obsIndex).Rprilimits.Lower, _
                                   QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                   _headerNames(_obsIndex), _footerNames(_obsIndex))
                End If

                ' Primary limits go to slot 4 and secondary limits to slot 5, each only when its
                ' flag is set; both come from the observation, so the bands can differ from point
                ' to point.
                If _chartParams.PrimaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).Rprilimits.Lower, _
                               _observations(_obsIndex).Rprilimits.Upper, _
                               QCDat(4).Groups(1))
                End If
                If _chartParams.SecondaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).RSecLimits.Lower, _
                               _observations(_obsIndex).RSecLimits.Upper, _
                               QCDat(5).Groups(1))
                End If

                Dim LoopCounter As Integer
                ' Var starts at LineLabelKind.First and advances once per pass, so the three bands
                ' fill three consecutive slots, widest first.
                Var = AxisLayoutModule.LineLabelKind.First

                For LoopCounter = 3 To 1 Step -1
                    Dim step0 As Double
                    If _chartParams.PrimaryMult > 0 Then
                        ' step0 is the distance from the center to the primary upper limit divided
                        ' by PrimaryMult. With a center of 4, an upper limit of 7 and PrimaryMult
                        ' 3, step0 is 1, and the passes give 1 and 7, then 2 and 6, then 3 and 5
                        ' before MathHelper.Larger is applied with 0. When PrimaryMult is 0 or
                        ' less, all three bands collapse onto the center.
                        step0 = (_observations(_obsIndex).Rprilimits.Upper - _chartParams.rcenter(Math.Abs(_observations(_obsIndex).Segment))) / _chartParams.PrimaryMult
                    Else
                        step0 = 0
                    End If
                    Dim ucl As Double
                    ucl = MathHelper.Larger(_chartParams.rcenter(Math.Abs(_observations(_obsIndex).Segment)) + step0 * LoopCounter, 0)
                    Dim lcl As Double
                    lcl = MathHelper.Larger(_chartParams.rcenter(Math.Abs(_observations(_obsIndex).Segment)) + step0 * -LoopCounter, 0)
                    AxisLayoutModule.AddPoint(_obsIndex, lcl, ucl, QCDat(Var).Groups(1))
                    Var += 1
                Next

                ' The center is looked up by the absolute segment number, so segments -2 and 2
                ' share rcenter(2).
                AxisLayoutModule.AddPoint(_obsIndex, _chartParams.rcenter(Math.Abs(_observations(_obsIndex).Segment)), QCDat(2).Groups(1))
            Next

            ' Plot Linear Trend
            Dim LinearTrend(2) As Double
            ' The trend joins two points of arbar + brbar * x: x = 1 with the first observation's
            ' segment coefficients and x = obscount with the last one's. With arbar 2, brbar 0.5
            ' and 10 observations it runs from 2.5 to 7. If the first and last observations lie in
            ' different segments, the two ends come from different coefficient pairs.
            LinearTrend(1) = _chartParams.arbar(Math.Abs(_observations(1).Segment)) + _chartParams.brbar(Math.Abs(_observations(1).Segment))
            LinearTrend(2) = _chartParams.arbar(Math.Abs(_observations(_chartParams.obscount).Segment)) + _chartParams.brbar(Math.Abs(_observations(_chartParams.obscount).Segment)) * _chartParams.obscount
            AxisLayoutModule.AddPoint(1, LinearTrend(1), QCDat(3).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, LinearTrend(2), QCDat(3).Groups(1))
            Dim LabelSub As ChartStructures.LabelSubstitutesType
            ' Only the Y label text differs between the range and deviation forms; the title
            ' follows from it.
            If _chartParams.RangeChart = 0 Then
                LabelSub.Y = StringTable2.GetText(874588)
            Else
                LabelSub.Y = StringTable2.GetText(874613)
            End If
            If _chartParams.LabelVar > 0 Then
                LabelSub.X = _labelNames(_labelIndex)
            Else
                LabelSub.X = StringTable2.GetText(83544)
            End If
            LabelSub.T = LabelSub.Y & StringTable2.GetText(358464)
            LabelSub.G = StringTable2.GetText(24170)
            LabelSub.XVarDataType = _chartParams.LabelVarDataType

            ' Same inputs and output state as the cusum chart, but tagged QCPlotKind.Range so
            ' EditQCPlot lays it out as this kind.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Range, _chartParams.obscount, QCDat, LabelSub, XbarLineCol, RangeLineCol, _
                                     _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _
                                     _chartRecords, _panelForm, 0)

        Catch e As Exception
            _errorMessage = StringTable2.GetText(874672)
        End Try
    End Sub

    ''' <summary>
    ''' Plots the EWMA range value of each observation against its ErLimits band and the segment
    ''' center; unlike the range chart it adds no secondary band, multiple bands or trend.
    ''' </summary>
    Private Sub DrawEwmaChart()

        ' ********************************************************
        ' * Plot Ewma bar and Sigma or R  charts
        ' ********************************************************

        If _chartParams.obscount < 1 Then
            Exit Sub
        End If

        Dim XbarLineCol, RangeLineCol As Integer

        Dim i As Integer

        Try

            ' Initializations

            Dim QCDat(9) As AxisLayoutModule.QCPlotLineDataType
            For i = 0 To 9
                QCDat(i).Reset(1)
            Next

            XbarLineCol = 84 : RangeLineCol = 85

            ' Plot EwmaRBar

            For _obsIndex = 1 To _chartParams.obscount
                ' RangeChart is not consulted for the data: the plotted value is always EwmaRbar,
                ' and with PrimaryFlag = 0 each point is passed as True instead of being checked
                ' against ErLimits.
                If _chartParams.PrimaryFlag = 0 Then
                    AxisLayoutModule.AddLimitLine(_obsIndex, _
                                   _observations(_obsIndex).EwmaRbar, -1.7E+308, -1.7E+308, _
                                   True, _
                                   QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                   _headerNames(_obsIndex), _footerNames(_obsIndex))
                Else
                    AxisLayoutModule.AddLimitLine(_obsIndex, _
                                   _observations(_obsIndex).EwmaRbar, -1.7E+308, -1.7E+308, _
                                   _observations(_obsIndex).EwmaRbar > _observations(_obsIndex).ErLimits.Upper Or _observations(_obsIndex).EwmaRbar < _observations(_obsIndex).ErLimits.Lower, _
                                   QCDat(1).Groups(1), _observations(_obsIndex).Rruns, _
                                   _headerNames(_obsIndex), _footerNames(_obsIndex))
                End If

                If _chartParams.PrimaryFlag <> 0 Then
                    AxisLayoutModule.AddPoint(_obsIndex, _observations(_obsIndex).ErLimits.Lower, _
                               _observations(_obsIndex).ErLimits.Upper, _
                               QCDat(4).Groups(1))
                End If

                ' The center line uses the same rcenter values as the range chart, looked up by
                ' absolute segment number.
                AxisLayoutModule.AddPoint(_obsIndex, _chartParams.rcenter(Math.Abs(_observations(_obsIndex).Segment)), QCDat(2).Groups(1))
            Next

            Dim LabelSub As ChartStructures.LabelSubstitutesType
            ' Here RangeChart only picks which Y label text is shown.
            If _chartParams.RangeChart = 0 Then
                LabelSub.Y = StringTable2.GetText(434112)
            Else
                LabelSub.Y = StringTable2.GetText(874729)
            End If
            If _chartParams.LabelVar > 0 Then
                LabelSub.X = _labelNames(_labelIndex)
            Else
                LabelSub.X = StringTable2.GetText(83544)
            End If
            LabelSub.T = LabelSub.Y & StringTable2.GetText(358464)
            LabelSub.G = StringTable2.GetText(24170)
            LabelSub.XVarDataType = _chartParams.LabelVarDataType

            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.Ewma, _chartParams.obscount, QCDat, LabelSub, XbarLineCol, RangeLineCol, _
                                     _codeArray(_chartState), _axisLabels, _outputIndex, _outputName, _
                                     _chartRecords, _panelForm, 0)

        Catch e As Exception
            ' A failure in any step leaves this EWMA-specific text in _errorMessage, and
            ' EditQCPlot is not reached, so nothing is plotted.
            _errorMessage = StringTable2.GetText(874750)
        End Try
    End Sub

#End Region
End Class
End Namespace
