' Builds the line data for two quality-control charts, one of subgroup means and one of subgroup
' ranges or standard deviations, and hands each to AxisLayoutModule.EditQCPlot. Each routine reads
' per-point records from XbarTypes and settings from _parameters, and fills ten line groups: raw
' readings, plotted values with run and out-of-limit flags, center, trend, primary and secondary
' limits, three nested bands and spec lines. Both routines use the class fields _pointIndex,
' _dataRowCount and _rowEnd as working state, so those fields hold the last loop and row-range
' values after a call. Any exception replaces _errorMessage with a table text.
Namespace Charting
Partial Friend NotInheritable Class ChartDataBuilder

#Region "Class Fields"

#End Region

#Region " Begin Xbar Plot "

	''' <summary>
	''' Does nothing when there are no observations. On failure the local line groups are discarded
	''' and EditQCPlot is not reached if the error comes before it.
	''' </summary>
	Private Sub PlotXbarChart()

		'Verify that observations exist.

		If (_parameters.obscount >= 1) Then

			Try

				'Now, start the plots.  
				Dim arg(9) As AxisLayoutModule.QCPlotLineDataType

				Dim i_arg As Integer


				'Initialize xbarline.
				For i_arg = 0 To 9
					' Every group is reset before use. Slots are addressed from 0 to 9, and group
					' 1 of each slot holds the points.
					arg(i_arg).Reset(1)
				Next i_arg

				Dim RCI As Integer = 64
				Dim RCDI As Integer = 65

				' _pointIndex is a class field, so after this loop it holds obscount + 1.
				For _pointIndex = 1 To _parameters.obscount

					Dim jj As Integer
					For jj = 1 To XbarTypes(_pointIndex).NumRawData
						' Group 0 gets one point per raw reading at the same x, so a subgroup with
						' five readings adds five points at _pointIndex.
						AxisLayoutModule.AddPoint(_pointIndex, XbarTypes(_pointIndex).RawData(jj), arg(0).Groups(1))
					Next


					' With primary limits off, every mean is passed with the flag True. Otherwise
					' the flag is set only when the mean lies strictly outside XPriLimits.
					If _parameters.PrimaryFlag = 0 Then
						AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).xbar, -1.7E+308, -1.7E+308, True, arg(1).Groups(1), XbarTypes(_pointIndex).Xruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))

					Else
						AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).xbar, -1.7E+308, -1.7E+308, ((XbarTypes(_pointIndex).xbar > XbarTypes(_pointIndex).XPriLimits.Upper) Or (XbarTypes(_pointIndex).xbar < XbarTypes(_pointIndex).XPriLimits.Lower)), arg(1).Groups(1), XbarTypes(_pointIndex).Xruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))
					End If



					If _parameters.PrimaryFlag <> 0 Then
						AxisLayoutModule.AddPoint(_pointIndex, XbarTypes(_pointIndex).XPriLimits.Lower, XbarTypes(_pointIndex).XPriLimits.Upper, arg(4).Groups(1))

					End If

					If _parameters.SecondaryFlag <> 0 Then
						AxisLayoutModule.AddPoint(_pointIndex, XbarTypes(_pointIndex).XSecLimits.Lower, XbarTypes(_pointIndex).XSecLimits.Upper, arg(5).Groups(1))

					End If


					Dim i As AxisLayoutModule.LineLabelKind
					Dim A As Integer
					Dim xlow As Double
					Dim xhi As Double
					Dim Step_ As Double


					i = AxisLayoutModule.LineLabelKind.First


					' Builds three nested bands around the segment center, widest first. One step
					' is (Upper − center) / PrimaryMult. With Upper 13, center 10 and PrimaryMult
					' 3, the step is 1, giving 7–13, 8–12 and 9–11. The bands go into three
					' consecutive slots starting at LineLabelKind.First. A PrimaryMult of zero or
					' less makes every band collapse onto the center.
					For A = 3 To 1 Step -1 ' addded loop so that sds below the mean are plotted
						If _parameters.PrimaryMult > 0 Then

							' Math.Abs(Segment) is the index into the per-segment arrays, so a
							' negative segment number reads the same slot as its positive value.
							Step_ = (XbarTypes(_pointIndex).XPriLimits.Upper - _parameters.XCenter(Math.Abs(XbarTypes(_pointIndex).Segment))) / _parameters.PrimaryMult
						Else
							Step_ = 0
						End If

						xhi = _parameters.XCenter(Math.Abs(XbarTypes(_pointIndex).Segment)) + Step_ * A
						xlow = _parameters.XCenter(Math.Abs(XbarTypes(_pointIndex).Segment)) + Step_ * -A

						AxisLayoutModule.AddPoint(_pointIndex, xlow, xhi, arg(i).Groups(1))

						i += 1

					Next A

					AxisLayoutModule.AddPoint(_pointIndex, _parameters.XCenter(Math.Abs(XbarTypes(_pointIndex).Segment)), arg(2).Groups(1))


				Next _pointIndex

				' Picks the first and last row used as x in the trend line below. A method outside
				' 0–5 leaves both fields at whatever an earlier call set.
				Select Case _parameters.CalcRows.Method
					Case 0 : _dataRowCount = 1 : _rowEnd = _parameters.obscount
					Case 1 : _dataRowCount = _parameters.ChartRows.FirstRow : _rowEnd = _parameters.ChartRows.LastRow
					Case 2 : _dataRowCount = 1 : _rowEnd = _parameters.obscount
					Case 3 : _dataRowCount = _parameters.ChartRows.Last - _parameters.ChartRows.N : _rowEnd = _parameters.ChartRows.Last
					Case 4 : _dataRowCount = XbarTypes(1).Row : _rowEnd = XbarTypes(_parameters.obscount).Row
					Case 5 : _dataRowCount = XbarTypes(1).Row : _rowEnd = XbarTypes(_parameters.obscount).Row

				End Select


				Dim aLine(2) As Double

				'Plot Xbarbar line centerline.
				'We want the line to span the entire graph, it should
				' plot from the first day as specified in the FIRSTDATE
				' DATE option to the last observation.
				'You need to scale this because the line segments are 
				' scaled for time.

				aLine(1) = _parameters.axbar(Math.Abs(XbarTypes(1).Segment)) + _parameters.bxbar(Math.Abs(XbarTypes(1).Segment)) * _dataRowCount
				' The trend line is the straight line a + b·row, evaluated at the two ends. The
				' first end uses the first point's segment coefficients and the last end uses the
				' last point's. With a = 10, b = 0.5 and rows 1 to 20, the ends are 10.5 and 20.
				aLine(2) = _parameters.axbar(Math.Abs(XbarTypes(_parameters.obscount).Segment)) + _parameters.bxbar(Math.Abs(XbarTypes(_parameters.obscount).Segment)) * _rowEnd


				' Only the two endpoints are added, at x 1 and obscount, so the line spans the
				' whole chart.
				AxisLayoutModule.AddPoint(1, aLine(1), arg(3).Groups(1))
				AxisLayoutModule.AddPoint(_parameters.obscount, aLine(2), arg(3).Groups(1))

				Dim aSpecs(3) As Double


				'Add target and spec lines if required
				aSpecs(1) = If(_parameters.TargetFlag <> 0, _parameters.Target, -1.7E+308)
				' A spec or target that is switched off is passed as -1.7E+308 instead of its
				' value.
				aSpecs(2) = If(_parameters.LowerSpecFlag <> 0, _parameters.LowerSpec, -1.7E+308)
				aSpecs(3) = If(_parameters.UpperSpecFlag <> 0, _parameters.UpperSpec, -1.7E+308)

				' The spec lines are likewise drawn from the first point to the last.
				AxisLayoutModule.AddPoint(1, aSpecs(1), aSpecs(2), aSpecs(3), False, arg(9).Groups(1), 0, "")
				AxisLayoutModule.AddPoint(_parameters.obscount, aSpecs(1), aSpecs(2), aSpecs(3), False, arg(9).Groups(1), 0, "")

				Dim LblSub As New ChartStructures.LabelSubstitutesType

				LblSub.Y = StringTable2.GetText(874252)

				If _parameters.LabelVar > 0 Then
					' With a label variable set, the x-axis title comes from the current group's
					' label. Otherwise a fixed table text is used.
					LblSub.X = _groupLabels(_labelIndex)
				Else
					LblSub.X = StringTable2.GetText(83544)
				End If

				' The title is the y text with another table text appended.
				LblSub.T = LblSub.Y & StringTable2.GetText(358464)
				LblSub.G = StringTable2.GetText(24170)
				LblSub.XVarDataType = _parameters.LabelVarDataType

				Dim plotKind As AxisLayoutModule.QCPlotKind = AxisLayoutModule.QCPlotKind.XbarLayout
				' The final argument 0 tells EditQCPlot to skip no leading point. The range chart
				' can pass 1 here.
				AxisLayoutModule.EditQCPlot(plotKind, _parameters.obscount, arg, LblSub, RCI, RCDI, _groupIndices(_groupIndex), _columnNames, _extraCount, _extraLabel, _chartSegments, _panel, 0)

			Catch ex As Exception
				_errorMessage = StringTable2.GetText(874291)
			End Try

		End If
	End Sub

#End Region

#Region " Begin R Plot "

	Private Sub PlotRangeChart()

		'Verify that observations exist.

		If (_parameters.obscount >= 1) Then

			Try

				Dim arg(9) As AxisLayoutModule.QCPlotLineDataType

				Dim i_arg As Integer
				'Initialize xbarline.
				For i_arg = 0 To 9
					arg(i_arg).Reset(1)
				Next i_arg

				Dim RCI As Integer = 80
				Dim RCDI As Integer = 81

				Dim skipFirst As Integer
				Dim firstIndex As Integer

				' Decides whether the first point is dropped from the range chart. It is kept when
				' MaxCount exceeds 1, or when method 1 does not start at row 1, or when method 3
				' has N below Last. In every other case plotting starts at point 2 and skipFirst
				' becomes 1.
				If _parameters.MaxCount > 1 Then
					skipFirst = 0
					firstIndex = 1
				ElseIf _parameters.CalcRows.Method = 1 Then
					If _parameters.CalcRows.FirstRow = 1 Then
						skipFirst = 1
						firstIndex = 2
					Else
						firstIndex = 1
						skipFirst = 0
					End If
				ElseIf _parameters.CalcRows.Method = 3 Then
					If _parameters.CalcRows.N >= _parameters.ChartRows.Last Then
						skipFirst = 1
						firstIndex = 2
					Else
						firstIndex = 1
						skipFirst = 0
					End If
				Else
					skipFirst = 1
					firstIndex = 2
				End If

				For _pointIndex = firstIndex To _parameters.obscount

					' RangeChart 0 plots each point's Range, and any other value plots its
					' StandardDeviation. Both choices are checked against Rprilimits and use Rruns
					' for runs.
					If _parameters.RangeChart = 0 Then
						If _parameters.PrimaryFlag = 0 Then
							AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).Range, -1.7E+308, -1.7E+308, True, arg(1).Groups(1), XbarTypes(_pointIndex).Rruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))

						Else
							AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).Range, -1.7E+308, -1.7E+308, ((XbarTypes(_pointIndex).Range > XbarTypes(_pointIndex).Rprilimits.Upper) Or (XbarTypes(_pointIndex).Range < XbarTypes(_pointIndex).Rprilimits.Lower)), arg(1).Groups(1), XbarTypes(_pointIndex).Rruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))
						End If
					ElseIf _parameters.PrimaryFlag = 0 Then
						AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, True, arg(1).Groups(1), XbarTypes(_pointIndex).Rruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))
					Else
						AxisLayoutModule.AddLimitLine(_pointIndex, XbarTypes(_pointIndex).StandardDeviation, -1.7E+308, -1.7E+308, ((XbarTypes(_pointIndex).StandardDeviation > XbarTypes(_pointIndex).Rprilimits.Upper) Or (XbarTypes(_pointIndex).StandardDeviation < XbarTypes(_pointIndex).Rprilimits.Lower)), arg(1).Groups(1), XbarTypes(_pointIndex).Rruns, _pointLabels(_pointIndex), _axisNames(_pointIndex))
					End If

					If _parameters.PrimaryFlag <> 0 Then
						AxisLayoutModule.AddPoint(_pointIndex, XbarTypes(_pointIndex).Rprilimits.Lower, XbarTypes(_pointIndex).Rprilimits.Upper, arg(4).Groups(1))
					End If

					If _parameters.SecondaryFlag <> 0 Then
						AxisLayoutModule.AddPoint(_pointIndex, XbarTypes(_pointIndex).RSecLimits.Lower, XbarTypes(_pointIndex).RSecLimits.Upper, arg(5).Groups(1))
					End If


					Dim i As AxisLayoutModule.LineLabelKind
					Dim A As Integer
					Dim rlow As Double
					Dim rhi As Double
					Dim Step_ As Double

					i = AxisLayoutModule.LineLabelKind.First

					' The bands use the same step rule as the mean chart, built on rcenter and
					' Rprilimits.Upper.
					For A = 3 To 1 Step -1 ' addded loop so that sds below the mean are plotted
						If _parameters.PrimaryMult > 0 Then
							Step_ = (XbarTypes(_pointIndex).Rprilimits.Upper - _parameters.rcenter(Math.Abs(XbarTypes(_pointIndex).Segment))) / _parameters.PrimaryMult
						Else
							Step_ = 0
						End If

						' Each band edge is paired with 0 in MathHelper.Larger before it is
						' plotted.
						rhi = MathHelper.Larger(_parameters.rcenter(Math.Abs(XbarTypes(_pointIndex).Segment)) + Step_ * A, 0)
						rlow = MathHelper.Larger(_parameters.rcenter(Math.Abs(XbarTypes(_pointIndex).Segment)) + Step_ * -A, 0)

						AxisLayoutModule.AddPoint(_pointIndex, rlow, rhi, arg(i).Groups(1))

						i += 1

					Next A

					AxisLayoutModule.AddPoint(_pointIndex, _parameters.rcenter(Math.Abs(XbarTypes(_pointIndex).Segment)), arg(2).Groups(1))
				Next _pointIndex

				' This uses the same row-range choice as the mean chart. It writes the shared
				' _dataRowCount and _rowEnd fields again.
				Select Case _parameters.CalcRows.Method
					Case 0 : _dataRowCount = 1 : _rowEnd = _parameters.obscount
					Case 1 : _dataRowCount = _parameters.ChartRows.FirstRow : _rowEnd = _parameters.ChartRows.LastRow
					Case 2 : _dataRowCount = 1 : _rowEnd = _parameters.obscount
					Case 3 : _dataRowCount = _parameters.ChartRows.Last - _parameters.ChartRows.N : _rowEnd = _parameters.ChartRows.Last
					Case 4 : _dataRowCount = XbarTypes(1).Row : _rowEnd = XbarTypes(_parameters.obscount).Row
					Case 5 : _dataRowCount = XbarTypes(1).Row : _rowEnd = XbarTypes(_parameters.obscount).Row

				End Select


				Dim rLine(2) As Double

				'Plot S centerline.
				'We want the line to span the entire graph, it should
				' plot from the first day as specified in the FIRSTDATE
				' DATE option to the last observation.
				'You need to scale this because the line segments are 
				' scaled for time.

				rLine(1) = _parameters.arbar(Math.Abs(XbarTypes(firstIndex).Segment)) + _parameters.brbar(Math.Abs(XbarTypes(firstIndex).Segment)) * _dataRowCount
				' Unlike the mean chart, the start of this trend line uses firstIndex's segment
				' and is placed at x firstIndex.
				rLine(2) = _parameters.arbar(Math.Abs(XbarTypes(_parameters.obscount).Segment)) + _parameters.brbar(Math.Abs(XbarTypes(_parameters.obscount).Segment)) * _rowEnd

				AxisLayoutModule.AddPoint(firstIndex, rLine(1), arg(3).Groups(1))
				AxisLayoutModule.AddPoint(_parameters.obscount, rLine(2), arg(3).Groups(1))

				Dim LblSub As New ChartStructures.LabelSubstitutesType

				If _parameters.RangeChart = 0 Then
					LblSub.Y = StringTable2.GetText(874588)
				Else
					LblSub.Y = StringTable2.GetText(874613)
				End If

				If _parameters.LabelVar > 0 Then
					LblSub.X = _groupLabels(_labelIndex)
				Else
					LblSub.X = StringTable2.GetText(83544)
				End If

				LblSub.T = LblSub.Y & StringTable2.GetText(358464)
				LblSub.G = StringTable2.GetText(24170)
				LblSub.XVarDataType = _parameters.LabelVarDataType

				Dim plotKind As AxisLayoutModule.QCPlotKind = AxisLayoutModule.QCPlotKind.RangeLayout
				' skipFirst passes the choice made above on to EditQCPlot.
				AxisLayoutModule.EditQCPlot(plotKind, _parameters.obscount, arg, LblSub, RCI, RCDI, _groupIndices(_groupIndex), _columnNames, _extraCount, _extraLabel, _chartSegments, _panel, skipFirst)

			Catch ex As Exception
				_errorMessage = StringTable2.GetText(874672)
			End Try

		End If
	End Sub

#End Region

End Class
End Namespace
