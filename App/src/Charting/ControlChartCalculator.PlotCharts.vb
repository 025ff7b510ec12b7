Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator

#Region "Methods (16) "

	Private Sub PlotXbarChart()
		'sets up and fills the plot line data structures
		
		
		Dim ch As Integer
		Dim d As Double
		Dim j As Integer
        Dim k As Integer
        Dim l As ChartStructures.LabelSubstitutesType
		Dim m As Double
		Dim o As Integer
        Dim p As AxisLayoutModule.QCPlotLineDataType()
        Dim q As AxisLayoutModule.LineLabelKind
		Dim r As Double
        Dim t As Double()
        Dim u As Double()
		
		
        Try
            'action starts
            'action to fill the structures
            ' levey-jennings section --- xbar chart
            '----------------------- beginning of the segments statement construct
            If (_chartParams.obscount < 1) Then Exit Sub
            ' Ten series, indexes 0 to 9. Each loop below adds to a fixed index: 0 raw data, 1
            ' subgroup means, 2 center, 3 trend, 4 primary limits, 5 secondary limits, 9 target
            ' and spec.
            p = New AxisLayoutModule.QCPlotLineDataType(9) {}
            For k = 0 To 9
                p(k).Reset(1)
            Next
            ch = 64
            j = 65
            ' section for xbar points for each segment
            For Me.SubgroupIndex = 1 To _chartParams.obscount
                For o = 1 To _subgroups(Me.SubgroupIndex).NumRawData
                    ' Every raw value of a subgroup is plotted at that subgroup's x position.
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).RawData(o), p(0).Groups(1))
                Next
                'plot points for master line
                If _chartParams.PrimaryFlag = 0 Then
                    ' -1.7E+308 marks an absent value. With PrimaryFlag 0 every point is flagged
                    ' True. Otherwise a point is flagged only when xbar lies outside its primary
                    ' limits.
                    AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).xbar, -1.7E+308, -1.7E+308, True, p(1).Groups(1), _subgroups(Me.SubgroupIndex).Xruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                Else
                    AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).xbar, -1.7E+308, -1.7E+308, _subgroups(Me.SubgroupIndex).xbar > _subgroups(Me.SubgroupIndex).XPriLimits.Upper Or _subgroups(Me.SubgroupIndex).xbar < _subgroups(Me.SubgroupIndex).XPriLimits.Lower, p(1).Groups(1), _subgroups(Me.SubgroupIndex).Xruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                End If
                ' PrimaryFlag is tested as a Boolean under Option Strict Off, so any nonzero value
                ' draws the limits.
                If _chartParams.PrimaryFlag Then
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).XPriLimits.Lower, _subgroups(Me.SubgroupIndex).XPriLimits.Upper, p(4).Groups(1))
                End If
                If _chartParams.SecondaryFlag Then
                    'lower and upper values
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).XSecLimits.Lower, _subgroups(Me.SubgroupIndex).XSecLimits.Upper, p(5).Groups(1))
                End If
                '       plot secondary and primary lines
                q = AxisLayoutModule.LineLabelKind.First
                ' Zone lines are drawn at center plus and minus 3d, 2d and 1d, into three
                ' consecutive series starting at LineLabelKind.First. For example, center 10,
                ' primary upper 16 and PrimaryMult 3 give d = 2 and pairs 4/16, 6/14 and 8/12. A
                ' PrimaryMult of zero or less sets d to 0, so all three pairs fall on the center.
                For k = 3 To 1 Step -1
                    If _chartParams.PrimaryMult > 0 Then
                        ' Abs makes a negative segment number read the same center as its positive
                        ' one.
                        d = (_subgroups(Me.SubgroupIndex).XPriLimits.Upper - _chartParams.XCenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment))) / _chartParams.PrimaryMult
                    Else
                        d = 0
                    End If
                    r = _chartParams.XCenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)) + d * k
                    m = _chartParams.XCenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)) + d * - k
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, m, r, p(q).Groups(1))
                    q = q + 1
                Next
                'center line
                AxisLayoutModule.AddPoint(Me.SubgroupIndex, _chartParams.XCenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)), p(2).Groups(1))
            Next
            'end of section for xbar points for plotting

            'levey-jennings--- xbarlimits section
            '               param input  axbar(j)     - intercept coefficient for xbar-center-line
            '               param input  bxbar(j)     - slope coefficient for xbar-center-line
            '            calculate the range of rows to plot
            Select Case (_chartParams.CalcRows.Method)
                ' Precision and SelectionStart become the first and last row for the trend line.
                ' For example, Method 3 with Last 50 and N 20 gives 30 to 50. A Method outside 0
                ' to 5 leaves the values from an earlier call.
                Case 0
                    'show all actual rows
                    Me.Precision = 1
                    Me.SelectionStart = _chartParams.obscount
                Case 1
                    'use specified range
                    Me.Precision = _chartParams.ChartRows.FirstRow
                    Me.SelectionStart = _chartParams.ChartRows.LastRow
                Case 2
                    'use last N rows
                    Me.Precision = 1
                    Me.SelectionStart = _chartParams.obscount
                Case 3
                    'use ending at last column with N rows
                    Me.Precision = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                    Me.SelectionStart = _chartParams.ChartRows.Last
                Case 4
                    'all row values are realrowarray[]
                    Me.Precision = _subgroups(1).Row
                    Me.SelectionStart = _subgroups(_chartParams.obscount).Row
                Case 5
                    'all rowvalues are realrowarray[]
                    Me.Precision = _subgroups(1).Row
                    Me.SelectionStart = _subgroups(_chartParams.obscount).Row
            End Select
            'put points only at end of the lines
            u = New Double(2) {}
            ' Trend value is intercept plus slope times row number. For example, a = 10, b = 0.5
            ' and Precision = 4 give 12. Only the two end values are computed.
            u(1) = _chartParams.axbar(System.Math.Abs(_subgroups(1).Segment)) + _chartParams.bxbar(System.Math.Abs(_subgroups(1).Segment)) * Me.Precision
            u(2) = _chartParams.axbar(System.Math.Abs(_subgroups(_chartParams.obscount).Segment)) + _chartParams.bxbar(System.Math.Abs(_subgroups(_chartParams.obscount).Segment)) * Me.SelectionStart
            ' The values come from row numbers Precision and SelectionStart, but they are placed
            ' at x positions 1 and obscount.
            AxisLayoutModule.AddPoint(1, u(1), p(3).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, u(2), p(3).Groups(1))
            'section to plot target and limit lines  plot the target line and spec limit lines
            t = New Double(3) {}
            ' Disabled target or spec values get the same -1.7E+308 absent marker.
            If _chartParams.TargetFlag Then
                t(1) = _chartParams.Target
            Else
                t(1) = -1.7E+308
            End If
            If _chartParams.LowerSpecFlag Then
                t(2) = _chartParams.LowerSpec
            Else
                t(2) = -1.7E+308
            End If
            If _chartParams.UpperSpecFlag Then
                t(3) = _chartParams.UpperSpec
            Else
                t(3) = -1.7E+308
            End If
            ' out put the points
            AxisLayoutModule.AddPoint(1, t(1), t(2), t(3), False, p(9).Groups(1), 0, "")
            AxisLayoutModule.AddPoint(_chartParams.obscount, t(1), t(2), t(3), False, p(9).Groups(1), 0, "")
            ' now put out the spctext statement
            'section to put out spctext structure for label substitution
            '  new label substitution format

            l.Y = StringTable2.GetText(874252)
            ' Any positive LabelVar takes the x-axis label from Captions at index Maximum.
            ' Otherwise the label is the fixed text.
            If _chartParams.LabelVar > 0 Then
                'x varname
                l.X = Captions(Me.Maximum)
            Else
                l.X = StringTable2.GetText(83544)
            End If
            ' The title is the y-axis label followed by a fixed suffix.
            l.T = l.Y + StringTable2.GetText(358464)
            l.G = StringTable2.GetText(24170)
            l.XVarDataType = _chartParams.LabelVarDataType
            ' This is the only call that hands the series to the renderer. Nothing is drawn if an
            ' earlier step throws.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.XbarLayout, _chartParams.obscount, p, l, ch, j, Counts(Me.Capacity), Me.Keys, Me.Revision, Me.Comment, Me.ControlCharts, Me._panelForm, 0)
        Catch ex As Exception
			'string changed for localization
            Me.Caption = StringTable2.GetText(874291)
        End Try
		
		'action ends
	End Sub
	
	Private Sub PlotRangeChart()
        'sets up and plots the plot line data structures
		
        Dim d As Double
		Dim e As Integer
		Dim j As Integer
        Dim k As Integer
        Dim l As ChartStructures.LabelSubstitutesType
		Dim p As Integer
		Dim q As Integer
        Dim s As AxisLayoutModule.QCPlotLineDataType()
		Dim t As Double
        Dim u As AxisLayoutModule.LineLabelKind
		Dim v As Double
        Dim w As Double()
		
		Try
            'action starts
            'action to fill the structures
            ' empiric section ---- rbarchart
            '----------------------- beginning of the segments statement construct
            If (_chartParams.obscount < 1) Then Exit Sub
            s = New AxisLayoutModule.QCPlotLineDataType(9) {}
            For k = 0 To 9
                s(k).Reset(1)
            Next
            e = 80
            j = 81
            ' section for range points for each segment
            If _chartParams.MaxCount > 1 Then
                ' p is always q - 1. q is the first subgroup plotted, and p is handed to
                ' EditQCPlot as its last argument.
                p = 0
                q = 1
            Else
                ' When MaxCount is 1 or less, subgroup 1 is skipped (q = 2). This does not happen
                ' when the row selection starts after row 1: Method 1 with FirstRow other than 1,
                ' or Method 3 with N below Last.
                If _chartParams.CalcRows.Method = 1 Then
                    If _chartParams.CalcRows.FirstRow = 1 Then
                        p = 1
                        q = 2
                    Else
                        q = 1
                        p = 0
                    End If
                Else
                    If _chartParams.CalcRows.Method = 3 Then
                        If _chartParams.CalcRows.N >= _chartParams.ChartRows.Last Then
                            p = 1
                            q = 2
                        Else
                            q = 1
                            p = 0
                        End If
                    Else
                        p = 1
                        q = 2
                    End If
                End If
            End If
            For Me.SubgroupIndex = q To _chartParams.obscount
                ' RangeChart True plots StandardDeviation, and False plots Range. The same
                ' out-of-limits test is run against Rprilimits in both cases.
                If _chartParams.RangeChart Then
                    'plot points for master line
                    If _chartParams.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, s(1).Groups(1), _subgroups(Me.SubgroupIndex).Rruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).StandardDeviation, -1.7E+308, -1.7E+308, _subgroups(Me.SubgroupIndex).StandardDeviation > _subgroups(Me.SubgroupIndex).Rprilimits.Upper Or _subgroups(Me.SubgroupIndex).StandardDeviation < _subgroups(Me.SubgroupIndex).Rprilimits.Lower, s(1).Groups(1), _subgroups(Me.SubgroupIndex).Rruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                    End If
                Else
                    'plot points for master line for range chart
                    If _chartParams.PrimaryFlag = 0 Then
                        AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).Range, -1.7E+308, -1.7E+308, True, s(1).Groups(1), _subgroups(Me.SubgroupIndex).Rruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                    Else
                        AxisLayoutModule.AddLimitLine(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).Range, -1.7E+308, -1.7E+308, _subgroups(Me.SubgroupIndex).Range > _subgroups(Me.SubgroupIndex).Rprilimits.Upper Or _subgroups(Me.SubgroupIndex).Range < _subgroups(Me.SubgroupIndex).Rprilimits.Lower, s(1).Groups(1), _subgroups(Me.SubgroupIndex).Rruns, Names(Me.SubgroupIndex), Descriptions(Me.SubgroupIndex))
                    End If
                End If
                If _chartParams.PrimaryFlag Then
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).Rprilimits.Lower, _subgroups(Me.SubgroupIndex).Rprilimits.Upper, s(4).Groups(1))
                End If
                If _chartParams.SecondaryFlag Then
                    'lower and upper values
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, _subgroups(Me.SubgroupIndex).RSecLimits.Lower, _subgroups(Me.SubgroupIndex).RSecLimits.Upper, s(5).Groups(1))
                End If
                'plot secondary and primary lines
                u = AxisLayoutModule.LineLabelKind.First
                For k = 3 To 1 Step -1
                    If _chartParams.PrimaryMult > 0 Then
                        ' Segment indexes rcenter through Abs, as on the averages chart.
                        d = (_subgroups(Me.SubgroupIndex).Rprilimits.Upper - _chartParams.rcenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment))) / _chartParams.PrimaryMult
                    Else
                        d = 0
                    End If
                    ' Larger is applied to the zone lines only, not to the center line below.
                    v = MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)) + d * k, 0)
                    t = MathHelper.Larger(_chartParams.rcenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)) + d * - k, 0)
                    AxisLayoutModule.AddPoint(Me.SubgroupIndex, t, v, s(u).Groups(1))
                    u = u + 1
                Next
                'center line
                AxisLayoutModule.AddPoint(Me.SubgroupIndex, _chartParams.rcenter(System.Math.Abs(_subgroups(Me.SubgroupIndex).Segment)), s(2).Groups(1))
            Next
            'end of section for range points for plotting
            'empiric-- rbarlimits section
            '               param input  arbar(j)     - intercept coefficient for rbar-center-line
            '               param input  brbar(j)     - slope coefficient for rbar-center-line
            '            calculate the range of rows to plot
            Select Case (_chartParams.CalcRows.Method)
                Case 0
                    'show all actual rows
                    Me.Precision = 1
                    Me.SelectionStart = _chartParams.obscount
                Case 1
                    'use specified range
                    Me.Precision = _chartParams.ChartRows.FirstRow
                    Me.SelectionStart = _chartParams.ChartRows.LastRow
                Case 2
                    'use last N rows
                    Me.Precision = 1
                    Me.SelectionStart = _chartParams.obscount
                Case 3
                    'use ending at last column with N rows
                    Me.Precision = _chartParams.ChartRows.Last - _chartParams.ChartRows.N
                    Me.SelectionStart = _chartParams.ChartRows.Last
                Case 4
                    'all row values are realrowarray[]
                    Me.Precision = _subgroups(1).Row
                    Me.SelectionStart = _subgroups(_chartParams.obscount).Row
                Case 5
                    'all rowvalues are realrowarray[]
                    Me.Precision = _subgroups(1).Row
                    Me.SelectionStart = _subgroups(_chartParams.obscount).Row

            End Select

            'put points only at end of the lines
            w = New Double(2) {}

            ' The start uses subgroup q's segment and is placed at x = q, so a skipped first
            ' subgroup is skipped here as well.
            w(1) = _chartParams.arbar(System.Math.Abs(_subgroups(q).Segment)) + _chartParams.brbar(System.Math.Abs(_subgroups(q).Segment)) * Me.Precision
            w(2) = _chartParams.arbar(System.Math.Abs(_subgroups(_chartParams.obscount).Segment)) + _chartParams.brbar(System.Math.Abs(_subgroups(_chartParams.obscount).Segment)) * Me.SelectionStart
            AxisLayoutModule.AddPoint(q, w(1), s(3).Groups(1))
            AxisLayoutModule.AddPoint(_chartParams.obscount, w(2), s(3).Groups(1))

            ' now put out the spctext statement
            'section to put out spctext structure for label substitution
            '   new label substitution format

            If _chartParams.RangeChart Then
                ' The y-axis label follows the same RangeChart choice as the plotted statistic.
                l.Y = StringTable2.GetText(874613)
            Else
                l.Y = StringTable2.GetText(874588)
            End If

            If _chartParams.LabelVar > 0 Then
                'x varname
                l.X = Captions(Me.Maximum)
            Else
                l.X = StringTable2.GetText(83544)
            End If

            l.T = l.Y + StringTable2.GetText(358464)
            l.G = StringTable2.GetText(24170)
            l.XVarDataType = _chartParams.LabelVarDataType
            ' The range layout gets p as its last argument. The mean chart always passes 0.
            AxisLayoutModule.EditQCPlot(AxisLayoutModule.QCPlotKind.RangeLayout, _chartParams.obscount, s, l, e, j, Counts(Me.Capacity), Me.Keys, Me.Revision, Me.Comment, Me.ControlCharts, Me._panelForm, p)
        Catch ex As Exception
            'string changed for localization
            Me.Caption = StringTable2.GetText(874672)
        End Try

		'action ends
	End Sub

#End Region
	
End Class
End Namespace
