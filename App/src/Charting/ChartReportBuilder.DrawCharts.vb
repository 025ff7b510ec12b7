' Builds the two panels of a control chart: the subgroup-mean (Xbar) chart, and a companion chart
' of ranges or standard deviations. Each method fills ten plot line groups point by point, works
' out a trend line and axis labels, and hands everything to AxisLayoutModule.EditQCPlot. Both read
' Parameters, the Bars array indexed from 1 to Parameters.obscount, and the per-point notes and
' comments. Both also write CurrentIndex, FirstRowIndex and LastRowIndex, which are held outside
' the methods, so those values outlast each call. Any exception is caught, and only ErrorMessage
' is set.
Namespace Charting
    Friend NotInheritable Partial Class ChartReportBuilder

        ''' <summary>
        ''' Builds the Xbar chart. Group 0 holds raw values, 1 the subgroup means, 2 the centre
        ''' line, 3 the trend, 4 and 5 the primary and secondary limits, and 9 the target and spec
        ''' lines. The sigma bands go in the groups that start at LineLabelKind.First.
        ''' </summary>
        Private Sub DrawXbarChart()
            ' With no subgroups there is nothing to plot, and Bars(1) and Bars(obscount) would be
            ' read below, so the method returns before building any groups.
            If Parameters.obscount < 1 Then
                Exit Sub
            End If
            Dim sdlowercap As Double
            Dim lrID1 As Integer
            Dim lrID2 As Integer
            Dim selections As ChartStructures.LabelSubstitutesType
            Dim ochartgrpx() As AxisLayoutModule.QCPlotLineDataType
            Dim capLower As Double
            Dim linecap() As Double
            Dim sdcap() As Double
            Dim capUpper As Double
            Dim lineKind As AxisLayoutModule.LineLabelKind
            Dim tn As Integer
            Dim j2 As Integer
            Dim mult As Integer

            Try
                ' Ten groups are created even when some stay empty, so that EditQCPlot always gets
                ' the same fixed index layout.
                ReDim ochartgrpx(0 To 9)
                For tn = 0 To 9
                    ochartgrpx(tn).Reset(1)
                Next tn

                ' Layout identifiers passed on to EditQCPlot; the range chart uses 80 and 81
                ' instead.
                lrID1 = 64
                lrID2 = 65
                For CurrentIndex = 1 To Parameters.obscount
                    For j2 = 1 To Bars(CurrentIndex).NumRawData
                        ' Every raw value in a subgroup is plotted at that subgroup's x position,
                        ' so a subgroup with five readings adds five points at the same index.
                        AxisLayoutModule.AddPoint(CurrentIndex, Bars(CurrentIndex).RawData(j2), ochartgrpx(0).Groups(1))
                    Next j2
                    ' Without primary limits, the flag argument is passed as True. With primary
                    ' limits, it is True only when the mean lies strictly outside the lower or
                    ' upper limit.
                    If Parameters.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).xbar, -1.7E+308, -1.7E+308, True, ochartgrpx(1).Groups(1), Bars(CurrentIndex).Xruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).xbar, -1.7E+308, -1.7E+308, ((Bars(CurrentIndex).xbar > Bars(CurrentIndex).XPriLimits.Upper) Or (Bars(CurrentIndex).xbar < Bars(CurrentIndex).XPriLimits.Lower)), ochartgrpx(1).Groups(1), Bars(CurrentIndex).Xruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                    End If

                    If Parameters.PrimaryFlag <> 0 Then
                        AxisLayoutModule.AddPoint(CurrentIndex, Bars(CurrentIndex).XPriLimits.Lower, Bars(CurrentIndex).XPriLimits.Upper, ochartgrpx(4).Groups(1))
                    End If
                    If Parameters.SecondaryFlag <> 0 Then
                        AxisLayoutModule.AddPoint(CurrentIndex, Bars(CurrentIndex).XSecLimits.Lower, Bars(CurrentIndex).XSecLimits.Upper, ochartgrpx(5).Groups(1))
                    End If

                    ' The inner loop goes from widest to narrowest band. The 3-sigma band lands in
                    ' LineLabelKind.First, and each pass moves to the next kind.
                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For mult = 3 To 1 Step -1
                        If Parameters.PrimaryMult > 0 Then
                            ' One sigma is worked out from the distance between the primary upper
                            ' limit and the segment centre. For example, upper 13, centre 10 and
                            ' PrimaryMult 3 give sigma 1. The value is the same on each pass of
                            ' the mult loop. If PrimaryMult is 0 or less, sigma is 0 and all bands
                            ' collapse onto the centre.
                            sdlowercap = (Bars(CurrentIndex).XPriLimits.Upper - Parameters.XCenter(Math.Abs(Bars(CurrentIndex).Segment))) / Parameters.PrimaryMult
                        Else
                            sdlowercap = 0
                        End If
                        ' Continuing the example, mult 3, 2 and 1 give bands of 7 to 13, 8 to 12
                        ' and 9 to 11.
                        capUpper = Parameters.XCenter(Math.Abs(Bars(CurrentIndex).Segment)) + (sdlowercap * mult)
                        capLower = Parameters.XCenter(Math.Abs(Bars(CurrentIndex).Segment)) + (sdlowercap * (-mult))

                        AxisLayoutModule.AddPoint(CurrentIndex, capLower, capUpper, ochartgrpx(lineKind).Groups(1))
                        lineKind = CType(lineKind + 1, AxisLayoutModule.LineLabelKind)
                    Next mult

                    ' The centre value is looked up per bar by the absolute segment number, so the
                    ' centre line can step between segments.
                    AxisLayoutModule.AddPoint(CurrentIndex, Parameters.XCenter(Math.Abs(Bars(CurrentIndex).Segment)), ochartgrpx(2).Groups(1))
                Next CurrentIndex

                ' Chooses the row numbers that the trend formula is evaluated at. Methods 0 and 2
                ' use 1 to obscount, and methods 4 and 5 use the Row values of the first and last
                ' bars. Any other value leaves FirstRowIndex and LastRowIndex as they were before
                ' this call.
                Select Case Parameters.CalcRows.Method
                    Case 0
                        FirstRowIndex = 1
                        LastRowIndex = Parameters.obscount

                    Case 1
                        FirstRowIndex = Parameters.ChartRows.FirstRow
                        LastRowIndex = Parameters.ChartRows.LastRow

                    Case 2
                        FirstRowIndex = 1
                        LastRowIndex = Parameters.obscount

                    ' The start row is Last minus N. For example, Last 50 and N 20 give rows 30 to
                    ' 50.
                    Case 3
                        FirstRowIndex = Parameters.ChartRows.Last - Parameters.ChartRows.N
                        LastRowIndex = Parameters.ChartRows.Last

                    Case 4
                        FirstRowIndex = Bars(1).Row
                        LastRowIndex = Bars(Parameters.obscount).Row

                    Case 5
                        FirstRowIndex = Bars(1).Row
                        LastRowIndex = Bars(Parameters.obscount).Row
                End Select

                ' Index 0 of sdcap is unused. The trend is a straight line a + b × row, drawn from
                ' x position 1 to obscount.
                ReDim sdcap(2)
                ' For example, axbar 5, bxbar 0.1 and FirstRowIndex 1 give 5.1 at the left end.
                ' The first bar's segment supplies the coefficients here, and the last bar's
                ' segment supplies them for the right end.
                sdcap(1) = Parameters.axbar(Math.Abs(Bars(1).Segment)) + (Parameters.bxbar(Math.Abs(Bars(1).Segment)) * FirstRowIndex)
                sdcap(2) = Parameters.axbar(Math.Abs(Bars(Parameters.obscount).Segment)) + (Parameters.bxbar(Math.Abs(Bars(Parameters.obscount).Segment)) * LastRowIndex)
                AxisLayoutModule.AddPoint(1, sdcap(1), ochartgrpx(3).Groups(1))
                AxisLayoutModule.AddPoint(Parameters.obscount, sdcap(2), ochartgrpx(3).Groups(1))

                ' Index 0 is unused. The value -1.7E+308 is passed for any line whose flag is off,
                ' the same value used for the unused arguments of AddLimitLine above.
                ReDim linecap(3)
                If Parameters.TargetFlag <> 0 Then
                    linecap(1) = Parameters.Target
                Else
                    linecap(1) = -1.7E+308
                End If
                If Parameters.LowerSpecFlag <> 0 Then
                    linecap(2) = Parameters.LowerSpec
                Else
                    linecap(2) = -1.7E+308
                End If
                If Parameters.UpperSpecFlag <> 0 Then
                    linecap(3) = Parameters.UpperSpec
                Else
                    linecap(3) = -1.7E+308
                End If
                ' Target, lower spec and upper spec are added at x positions 1 and obscount, so
                ' each line spans the full chart width.
                AxisLayoutModule.AddPoint(1, linecap(1), linecap(2), linecap(3), False, ochartgrpx(9).Groups(1), 0, "")
                AxisLayoutModule.AddPoint(Parameters.obscount, linecap(1), linecap(2), linecap(3), False, ochartgrpx(9).Groups(1), 0, "")

                ' The title is the Y-axis text plus a fixed suffix. The X-axis uses the chosen
                ' label variable's name when LabelVar is positive.
                selections.Y = StringTable2.GetText(874252)
                If Parameters.LabelVar > 0 Then
                    selections.X = VarLabels(LabelVarIndex)
                Else
                    selections.X = StringTable2.GetText(83544)
                End If
                selections.T = selections.Y & StringTable2.GetText(358464)
                selections.G = StringTable2.GetText(24170)
                selections.XVarDataType = Parameters.LabelVarDataType

                ' The trailing 0 is the lowest observation offset; the range chart passes obsminrs
                ' here instead.
                AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.XbarLayout, Parameters.obscount, ochartgrpx, selections, lrID1, lrID2, GroupCounts(CurrentGroup), SegmentLabels, PlotRowCount, ChartTitle, SubgroupRecords, Panel, 0)
            Catch e As Exception
                ' The exception itself is dropped, and only a fixed message text is stored.
                ErrorMessage = StringTable2.GetText(874291)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the companion chart. It uses the same group layout as the Xbar chart, except that
        ''' groups 0 and 9 (raw values, target and specs) are left empty.
        ''' </summary>
        Private Sub DrawRangeChart()
            If Parameters.obscount < 1 Then
                Exit Sub
            End If
            Dim sduppercap As Double
            Dim lrID1 As Integer
            Dim lrID2 As Integer
            Dim selections As ChartStructures.LabelSubstitutesType
            Dim ochartgrpr() As AxisLayoutModule.QCPlotLineDataType
            Dim barsval As Double
            Dim obsminrs As Integer
            Dim obsmaxrs As Integer
            Dim sdcap() As Double
            Dim barudval As Double
            Dim lineKind As AxisLayoutModule.LineLabelKind
            Dim tn As Integer
            Dim mult As Integer

            Try
                ReDim ochartgrpr(0 To 9)
                For tn = 0 To 9
                    ochartgrpr(tn).Reset(1)
                Next tn

                ' Layout identifiers for the range layout in EditQCPlot.
                lrID1 = 80
                lrID2 = 81
                ' obsmaxrs is the first bar plotted, and obsminrs is passed to EditQCPlot.
                ' Starting at 2 means bar 1 gets no point, no limit band and no centre value. When
                ' MaxCount is above 1, plotting always starts at bar 1.
                If Parameters.MaxCount > 1 Then
                    obsminrs = 0
                    obsmaxrs = 1
                ElseIf Parameters.CalcRows.Method = 1 Then
                    If Parameters.CalcRows.FirstRow = 1 Then
                        obsminrs = 1
                        obsmaxrs = 2
                    Else
                        obsmaxrs = 1
                        obsminrs = 0
                    End If
                ElseIf Parameters.CalcRows.Method = 3 Then
                    If Parameters.CalcRows.N >= Parameters.ChartRows.Last Then
                        obsminrs = 1
                        obsmaxrs = 2
                    Else
                        obsmaxrs = 1
                        obsminrs = 0
                    End If
                Else
                    obsminrs = 1
                    obsmaxrs = 2
                End If

                For CurrentIndex = obsmaxrs To Parameters.obscount
                    ' RangeChart = 0 plots each subgroup's range; any other value plots its
                    ' standard deviation. Both use Rprilimits for the out-of-limit test and Rruns
                    ' for the run data.
                    If Parameters.RangeChart = 0 Then
                        If Parameters.PrimaryFlag = 0 Then
                            AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).Range, -1.7E+308, -1.7E+308, True, ochartgrpr(1).Groups(1), Bars(CurrentIndex).Rruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                        Else
                            AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).Range, -1.7E+308, -1.7E+308, ((Bars(CurrentIndex).Range > Bars(CurrentIndex).Rprilimits.Upper) Or (Bars(CurrentIndex).Range < Bars(CurrentIndex).Rprilimits.Lower)), ochartgrpr(1).Groups(1), Bars(CurrentIndex).Rruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                        End If
                    Else
                        If Parameters.PrimaryFlag = 0 Then
                            AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, ochartgrpr(1).Groups(1), Bars(CurrentIndex).Rruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                        Else
                            AxisLayoutModule.AddLimitLine(CurrentIndex, Bars(CurrentIndex).StandardDeviation, -1.7E+308, -1.7E+308, ((Bars(CurrentIndex).StandardDeviation > Bars(CurrentIndex).Rprilimits.Upper) Or (Bars(CurrentIndex).StandardDeviation < Bars(CurrentIndex).Rprilimits.Lower)), ochartgrpr(1).Groups(1), Bars(CurrentIndex).Rruns, PointNotes(CurrentIndex), PointComments(CurrentIndex))
                        End If
                    End If
                    If Parameters.PrimaryFlag <> 0 Then
                        AxisLayoutModule.AddPoint(CurrentIndex, Bars(CurrentIndex).Rprilimits.Lower, Bars(CurrentIndex).Rprilimits.Upper, ochartgrpr(4).Groups(1))
                    End If
                    If Parameters.SecondaryFlag <> 0 Then
                        AxisLayoutModule.AddPoint(CurrentIndex, Bars(CurrentIndex).RSecLimits.Lower, Bars(CurrentIndex).RSecLimits.Upper, ochartgrpr(5).Groups(1))
                    End If

                    lineKind = AxisLayoutModule.LineLabelKind.First
                    For mult = 3 To 1 Step -1
                        If Parameters.PrimaryMult > 0 Then
                            ' Sigma is derived from the upper primary limit, as in the Xbar chart.
                            ' Segment is used here with Math.Abs, as in the Xbar chart.
                            sduppercap = (Bars(CurrentIndex).Rprilimits.Upper - Parameters.rcenter(Math.Abs(Bars(CurrentIndex).Segment))) / Parameters.PrimaryMult
                        Else
                            sduppercap = 0
                        End If

                        ' Each band edge is passed together with 0 to MathHelper.Larger before
                        ' plotting. This uses the same sigma derivation as the Xbar bands, but
                        ' with rcenter.
                        barudval = MathHelper.Larger(Parameters.rcenter(Math.Abs(Bars(CurrentIndex).Segment)) + (sduppercap * mult), 0)
                        barsval = MathHelper.Larger(Parameters.rcenter(Math.Abs(Bars(CurrentIndex).Segment)) + (sduppercap * (-mult)), 0)

                        AxisLayoutModule.AddPoint(CurrentIndex, barsval, barudval, ochartgrpr(lineKind).Groups(1))
                        lineKind = CType(lineKind + 1, AxisLayoutModule.LineLabelKind)
                    Next mult

                    ' The centre line follows each bar's segment, as in the Xbar chart.
                    AxisLayoutModule.AddPoint(CurrentIndex, Parameters.rcenter(Math.Abs(Bars(CurrentIndex).Segment)), ochartgrpr(2).Groups(1))
                Next CurrentIndex

                Select Case Parameters.CalcRows.Method
                    Case 0
                        FirstRowIndex = 1
                        LastRowIndex = Parameters.obscount

                    Case 1
                        FirstRowIndex = Parameters.ChartRows.FirstRow
                        LastRowIndex = Parameters.ChartRows.LastRow

                    Case 2
                        FirstRowIndex = 1
                        LastRowIndex = Parameters.obscount

                    Case 3
                        FirstRowIndex = Parameters.ChartRows.Last - Parameters.ChartRows.N
                        LastRowIndex = Parameters.ChartRows.Last

                    Case 4
                        FirstRowIndex = Bars(1).Row
                        LastRowIndex = Bars(Parameters.obscount).Row

                    Case 5
                        FirstRowIndex = Bars(1).Row
                        LastRowIndex = Bars(Parameters.obscount).Row
                End Select

                ReDim sdcap(2)
                ' The trend's left end sits at obsmaxrs rather than 1 and takes that bar's segment
                ' coefficients. This keeps it aligned with the first point actually plotted.
                sdcap(1) = Parameters.arbar(Math.Abs(Bars(obsmaxrs).Segment)) + (Parameters.brbar(Math.Abs(Bars(obsmaxrs).Segment)) * FirstRowIndex)
                sdcap(2) = Parameters.arbar(Math.Abs(Bars(Parameters.obscount).Segment)) + (Parameters.brbar(Math.Abs(Bars(Parameters.obscount).Segment)) * LastRowIndex)
                AxisLayoutModule.AddPoint(obsmaxrs, sdcap(1), ochartgrpr(3).Groups(1))
                AxisLayoutModule.AddPoint(Parameters.obscount, sdcap(2), ochartgrpr(3).Groups(1))

                ' The Y-axis text follows the same RangeChart switch that chose range or standard
                ' deviation above.
                If Parameters.RangeChart = 0 Then
                    selections.Y = StringTable2.GetText(874588)
                Else
                    selections.Y = StringTable2.GetText(874613)
                End If
                If Parameters.LabelVar > 0 Then
                    selections.X = VarLabels(LabelVarIndex)
                Else
                    selections.X = StringTable2.GetText(83544)
                End If
                selections.T = selections.Y & StringTable2.GetText(358464)
                selections.G = StringTable2.GetText(24170)
                selections.XVarDataType = Parameters.LabelVarDataType

                ' obsminrs is passed so that the layout knows whether bar 1 was left unplotted.
                AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.RangeLayout, Parameters.obscount, ochartgrpr, selections, lrID1, lrID2, GroupCounts(CurrentGroup), SegmentLabels, PlotRowCount, ChartTitle, SubgroupRecords, Panel, obsminrs)
            Catch e As Exception
                ' As in the Xbar chart, only a fixed message text is kept and the exception is
                ' discarded.
                ErrorMessage = StringTable2.GetText(874672)
            End Try
        End Sub

    End Class
End Namespace
