Namespace Charting
Partial Module BoxPlotModule

	''' <summary>
	''' Builds each direction outward from a margin with a running offset, so the order of the bands
	''' is the order they appear on screen. It fills AxisLoc, AxisLineLoc, AxisLabelLoc, iPlot,
	''' Bottom, RightEdge and the legend Top/Left.
	''' </summary>
	Public Sub LayoutAxes(ByRef d As BoxPlotStructure, ByRef e As Drawing.Graphics) 'Computes locations of axes, titles, labels and legend of box plots
		Dim iY As Integer, iX As Integer, iY1 As Integer, iX1 As Integer
		Dim iAxisBottom As Integer, iAxisTop As Integer, iAxisRight As Integer, iAxisLeft As Integer
		Dim i1 As Integer, i2 As Integer, t As Integer, j As Integer, k As Integer
		Dim s As Integer, m As Integer, n As Integer, o As Integer, q As Integer
		Dim r As Integer, t1 As Integer, t2 As Integer, t4 As Integer, ang As Integer
		Dim ang2 As Integer
		Dim top As Integer
		Dim MaxSize As Integer, W1 As Integer, W2 As Integer

		' The axis indexes and the location slots share values, so AxisLoc(iY) is the top axis
		' side, AxisLoc(iY1) the bottom, AxisLoc(iX) the left and AxisLoc(iX1) the right; both
		' sets must change together.
		iAxisBottom = 3 : iAxisTop = 2 : iAxisLeft = 0 : iAxisRight = 1
		iY = 2 : iX = 0 : iY1 = 3 : iX1 = 1

		d.Meta.iAxisActive(iAxisTop) = d.Axis(iAxisTop).Line.Active
		d.Meta.iAxisActive(iAxisBottom) = d.Axis(iAxisBottom).Line.Active
		d.Meta.iAxisActive(iAxisLeft) = d.Axis(iAxisLeft).Line.Active
		d.Meta.iAxisActive(iAxisRight) = d.Axis(iAxisRight).Line.Active

		d.Meta.iPlot(iY) = d.PD.Margin(iY)

		'Compose Title area
		d.Meta.AxisLoc(iY) = d.PD.Margin(iY)
		AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iY), d.Meta.Title1(iY), e, d.Labs.Title1(iY))
		AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iY), d.Meta.Title2(iY), e, d.Labs.Title2(iY))

		' Outside positions reserve a band on each side: 0, 1, 2, 13 and 14 above; 3, 4, 5, 15 and
		' 16 below; 6, 7, 8, 13 and 15 left; 9, 10, 11, 14 and 16 right. Corner positions 13 to 16
		' get both Top and Left from two of these bands.
		If (d.Legend.ShowLegend <> 0) And (d.Legend.Inside = 0) Then
			Select Case d.Legend.Position
				Case 0, 1, 2, 13, 14
					d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + d.Legend.Margin(iY)
					d.Legend.Top = d.Meta.AxisLoc(iY)
					d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + _
						d.Legend.Height + d.Legend.Margin(iY1)
			End Select
		End If

		AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iY), d.Meta.AxisLabelLoc(iY), e, d.Axis(iAxisTop).Label)

		t = d.Axis(iAxisTop).Ref.Label.LayType

		If d.Axis(iAxisTop).Ref.Active <> 0 Then
			If d.Axis(iAxisTop).Ref.Label.Rotation(t) = 0 Then
				d.Meta.AxisLoc(iY) = CSng(d.Meta.AxisLoc(iY) + d.Axis(iAxisTop).Ref.LabHeight)
			Else
				' The vertical extent of a rotated tick label is LabWidth*Sin(90-|rot|) +
				' LabHeight/2*Cos(90-|rot|). A rotation of 30 or -30 both give ang2 = 60. A
				' rotation of 0 takes the other branch.
				ang2 = 90 - System.Math.Abs(d.Axis(iAxisTop).Ref.Label.Rotation(t))
				d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + _
						(d.Axis(iAxisTop).Ref.LabWidth * GeometryUtil.SinDegrees(ang2) + _
						d.Axis(iAxisTop).Ref.LabHeight / 2 * GeometryUtil.CosDegrees(ang2))
			End If
			d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + _
					d.Axis(iAxisTop).Ref.Label.MarginAbove(t) + _
					d.Axis(iAxisTop).Ref.Label.MarginBelow(t)
		End If

		i1 = GeometryUtil.GetTic(d.Axis(iAxisTop).TickMajor)
		i2 = GeometryUtil.GetTic(d.Axis(iAxisTop).TickMinor)

		d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + _
			MathHelper.ScaleValue(i1, i2, d.Axis(iAxisTop).DataTickLength)

		If (d.Axis(iAxisTop).Line.Active <> 0) Then
			d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + d.Axis(iAxisTop).Line.Group(0).Style.Width / 2
		End If
		' The axis line is recorded after the ticks and half the stroke, and before the gap to the
		' data area.
		d.Meta.AxisLineLoc(iY) = d.Meta.AxisLoc(iY)
		d.Meta.AxisLoc(iY) = d.Meta.AxisLoc(iY) + d.Meta.iExtend(iY1)

		t = d.Legend.Label.LayType

		' This Meta value is separate from d.Legend.Top and starts below the top data edge.
		d.Meta.LegendTop = d.Meta.AxisLoc(iY) + _
					d.Legend.Label.MarginAbove(t) + _
					d.Legend.Label.MarginBelow(t)

		d.Meta.LegendTop = d.Meta.LegendTop + _
					ChartAxisHelpers.ComputeLabelSpacing(d.Legend.Label.Font.Size)

		' The data area keeps the fixed PD.DataHeight, and the chart grows around it.
		d.Meta.AxisLoc(iY1) = d.Meta.AxisLoc(iY) + d.PD.DataHeight

		' From here, top runs downward from the data area's bottom edge. Its bands mirror the top
		' side in reverse order.
		top = d.Meta.AxisLoc(iY1)
		top = top + d.Meta.iExtend(iY)
		d.Meta.AxisLineLoc(iY1) = top
		' Half the stroke lies outside the line's position, so the ticks start beyond it.
		If (d.Axis(iAxisBottom).Line.Active <> 0) Then top = top + d.Axis(iAxisBottom).Line.Group(0).Style.Width / 2

		i1 = GeometryUtil.GetTic(d.Axis(iAxisBottom).TickMajor)
		i2 = GeometryUtil.GetTic(d.Axis(iAxisBottom).TickMinor)

		top = top + MathHelper.ScaleValue(i1, i2, d.Axis(iAxisBottom).DataTickLength)

		With d.Axis(iAxisBottom)
			If .Ref.Active <> 0 Then
				t = .Ref.Label.LayType
				If (.Ref.Label.Rotation(t) = 0) Then
					top = CInt(top + .Ref.LabHeight)
				Else
					ang2 = (90 - System.Math.Abs(.Ref.Label.Rotation(t)))
					top = CInt(top + (.Ref.LabWidth * GeometryUtil.SinDegrees(ang2) + .Ref.LabHeight / 2 * GeometryUtil.CosDegrees(ang2)))
				End If
				top = top + .Ref.Label.MarginAbove(t) + .Ref.Label.MarginBelow(t)
			End If
		End With

		AxisRangeCalculator.ReserveLabelSpace(top, d.Meta.AxisLabelLoc(iY1), e, d.Axis(iAxisBottom).Label)

		If (d.Legend.ShowLegend <> 0) And (d.Legend.Inside = 0) Then
			Select Case d.Legend.Position
				Case 3, 4, 5, 15, 16
					top = top + d.Legend.Margin(iY)
					d.Legend.Top = top
					top = top + d.Legend.Height + d.Legend.Margin(iY1)
			End Select
		End If

		AxisRangeCalculator.ReserveLabelSpace(top, d.Meta.Title1(iY1), e, d.Labs.Title1(iY1))
		AxisRangeCalculator.ReserveLabelSpace(top, d.Meta.Title2(iY1), e, d.Labs.Title2(iY1))

		' This is the outer edge of the content; Bottom adds the bottom margin after it.
		d.Meta.iPlot(iY1) = top

		d.Meta.Bottom = top + d.PD.Margin(iY1)

		d.Meta.AxisLoc(iX) = d.PD.Margin(iX)
		d.Meta.iPlot(iX) = d.Meta.AxisLoc(iX)

		AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iX), d.Meta.Title1(iX), e, d.Labs.Title1(iX))
		AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iX), d.Meta.Title2(iX), e, d.Labs.Title2(iX))
		If (d.Legend.ShowLegend <> 0) And (d.Legend.Inside = 0) Then
			Select Case d.Legend.Position
				Case 6, 7, 8, 13, 15
					d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + d.Legend.Margin(iX)
					d.Legend.Left = d.Meta.AxisLoc(iX)
					d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + d.Legend.Width + d.Legend.Margin(iX1)
			End Select
		End If

		'Compute Axis Locations

		If (Len(d.Axis(iAxisLeft).Label.Text) > 0) And d.Axis(iAxisLeft).Label.Active Then
			t = d.Axis(iAxisLeft).Label.LayType

			' A vertical title's width s comes from DoVerticalLabel. The second output is not
			' needed here.
			If d.Axis(iAxisLeft).Label.Rotation(t) = 3 Then
				AxisGeometry.LabelRotExtent(d.Axis(iAxisLeft).Label, s, m, e)
				d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + d.Axis(iAxisLeft).Label.MarginAbove(t)
				d.Meta.AxisLabelLoc(iX) = d.Meta.AxisLoc(iX)
				d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + s + d.Axis(iAxisLeft).Label.MarginBelow(t)
			Else
				AxisRangeCalculator.ReserveLabelSpace(d.Meta.AxisLoc(iX), d.Meta.AxisLabelLoc(iX), e, d.Axis(iAxisLeft).Label)
			End If
		End If

		With d.Axis(iAxisLeft)
			If .Ref.Active <> 0 Then
				t = d.Axis(iAxisLeft).Ref.Label.LayType
				If .Ref.Label.Rotation(t) = 90 Then
					d.Meta.AxisLoc(iX) = CSng(d.Meta.AxisLoc(iX) + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = -90 Then
					d.Meta.AxisLoc(iX) = CSng(d.Meta.AxisLoc(iX) + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = 0 Then
					d.Meta.AxisLoc(iX) = CSng(d.Meta.AxisLoc(iX) + .Ref.LabWidth)
				Else
					' Side axes measure horizontal extent, so the angle is used directly, not 90
					' minus it. Rotations of ±90 and 0 are exact cases above.
					ang = System.Math.Abs(.Ref.Label.Rotation(t))
					d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + (.Ref.LabWidth * GeometryUtil.SinDegrees(ang) + .Ref.LabHeight / 2 * GeometryUtil.CosDegrees(ang))
				End If
				d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + .Ref.Label.MarginAbove(t) + .Ref.Label.MarginBelow(t)
			End If

			t1 = GeometryUtil.GetTic(d.Axis(iAxisLeft).TickMajor)
			t2 = GeometryUtil.GetTic(d.Axis(iAxisLeft).TickMinor)

			d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + MathHelper.ScaleValue(t1, t2, d.Axis(iAxisLeft).DataTickLength)
			If (d.Axis(iAxisLeft).Line.Active <> 0) Then
				d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + d.Axis(iAxisLeft).Line.Group(0).Style.Width / 2
			End If
			d.Meta.AxisLineLoc(iX) = d.Meta.AxisLoc(iX)
			d.Meta.AxisLoc(iX) = d.Meta.AxisLoc(iX) + d.Meta.iExtend(iX)
		End With
		' The right data edge is the left data edge plus the fixed PD.DataWidth.
		d.Meta.AxisLoc(iX1) = d.Meta.AxisLoc(iX) + d.PD.DataWidth
		'Location for end Right

		MaxSize = d.Meta.AxisLoc(iX1)

		MaxSize = MaxSize + d.Meta.iExtend(iX1)

		d.Meta.AxisLineLoc(iX1) = MaxSize

		t1 = GeometryUtil.GetTic(d.Axis(iAxisRight).TickMajor)
		t2 = GeometryUtil.GetTic(d.Axis(iAxisRight).TickMinor)

		MaxSize = MaxSize + MathHelper.ScaleValue(t1, t2, d.Axis(iAxisRight).DataTickLength)

		If (d.Axis(iAxisRight).Line.Active <> 0) Then
			MaxSize = MaxSize + d.Axis(iAxisRight).Line.Group(0).Style.Width / 2
		End If

		With d.Axis(iAxisRight)
			If .Ref.Active <> 0 Then
				t = .Ref.Label.LayType
				If .Ref.Label.Rotation(t) = 90 Then
					MaxSize = CInt(MaxSize + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = -90 Then
					MaxSize = CInt(MaxSize + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = 0 Then
					MaxSize = CInt(MaxSize + .Ref.LabWidth)
				Else
					W2 = System.Math.Abs(.Ref.Label.Rotation(t))
					MaxSize = CInt(MaxSize + _
							(.Ref.LabWidth * GeometryUtil.SinDegrees(W2) + _
							.Ref.LabHeight / 2 * GeometryUtil.CosDegrees(W2)))
				End If
				MaxSize = MaxSize + .Ref.Label.MarginAbove(t) + .Ref.Label.MarginBelow(t)
			End If
		End With

		If (Len(d.Axis(iAxisRight).Label.Text) > 0) And d.Axis(iAxisRight).Label.Active Then
			t = d.Axis(iAxisRight).Label.LayType
			If d.Axis(iAxisRight).Label.Rotation(t) = 3 Then
				AxisGeometry.LabelRotExtent(d.Axis(iAxisRight).Label, k, j, e)
				MaxSize = MaxSize + d.Axis(iAxisRight).Label.MarginAbove(t)
				d.Meta.AxisLabelLoc(iX1) = MaxSize
				MaxSize = MaxSize + k + d.Axis(iAxisRight).Label.MarginBelow(t)
			Else
				AxisRangeCalculator.ReserveLabelSpace(MaxSize, d.Meta.AxisLabelLoc(iX1), e, d.Axis(iAxisRight).Label)
			End If
		End If

		If (d.Legend.ShowLegend <> 0) And (d.Legend.Inside = 0) Then
			Select Case d.Legend.Position
				Case 9, 10, 11, 14, 16
					MaxSize = MaxSize + d.Legend.Margin(iX)
					d.Legend.Left = MaxSize
					MaxSize = MaxSize + d.Legend.Width + d.Legend.Margin(iX1)
			End Select
		End If

		AxisRangeCalculator.ReserveLabelSpace(MaxSize, d.Meta.Title1(iX1), e, d.Labs.Title1(iX1))
		AxisRangeCalculator.ReserveLabelSpace(MaxSize, d.Meta.Title2(iX1), e, d.Labs.Title2(iX1))

		' Position 12 centres the legend over the data area. If the legend is taller or wider than
		' that area, it aligns to the top or left edge instead.
		If (d.Legend.ShowLegend <> 0) And (d.Legend.Position = 12) Then
			W1 = System.Math.Abs(d.Meta.AxisLoc(iY1) - d.Meta.AxisLoc(iY))
			If W1 > d.Legend.Height Then
				d.Legend.Top = CInt(d.Meta.AxisLoc(iY) + (W1 - d.Legend.Height) / 2)
			Else
				d.Legend.Top = d.Meta.AxisLoc(iY)
			End If
			W2 = System.Math.Abs(d.Meta.AxisLoc(iX) - d.Meta.AxisLoc(iX1))
			If W2 > d.Legend.Width Then
				d.Legend.Left = CInt(d.Meta.AxisLoc(iX) + (W2 - d.Legend.Width) / 2)
			Else
				d.Legend.Left = d.Meta.AxisLoc(iX)
			End If
		End If

		' Inside legends sit within the data area, against the matching edge and its margin.
		If (d.Legend.ShowLegend <> 0) Then
			If (d.Legend.Inside = 1) Then
				Select Case d.Legend.Position
					Case 9, 10, 11
						d.Legend.Left = d.Meta.AxisLoc(iX1) - d.Legend.Width - d.Legend.Margin(iX1)
					Case 0, 1, 2
						d.Legend.Top = d.Meta.AxisLoc(iY) + d.Legend.Margin(iY)
					Case 6, 7, 8
						d.Legend.Left = d.Meta.AxisLoc(iX) + d.Legend.Margin(iX)
					Case 3, 4, 5
						d.Legend.Top = d.Meta.AxisLoc(iY1) - d.Legend.Height - _
							d.Legend.Margin(iY1)
				End Select
			End If

			' Sets the coordinate along the side. 6/9 and 0/3 align to the start edge, 7/10 and
			' 1/4 centre whatever Inside is, and 8/11 and 2/5 align to the far edge.
			Select Case d.Legend.Position
				Case 6, 9
					If d.Legend.Inside = 0 Then
						d.Legend.Top = d.Meta.AxisLoc(iY)
					Else
						d.Legend.Top = d.Meta.AxisLoc(iY) + d.Legend.Margin(iY)
					End If
				Case 7
					t4 = System.Math.Abs(d.Meta.AxisLoc(iY1) - d.Meta.AxisLoc(iY))
					If t4 > d.Legend.Height Then
						d.Legend.Top = CInt(d.Meta.AxisLoc(iY) + (t4 - d.Legend.Height) / 2)
					Else
						d.Legend.Top = d.Meta.AxisLoc(iY)
					End If
				Case 10
					t4 = System.Math.Abs(d.Meta.AxisLoc(iY1) - d.Meta.AxisLoc(iY))
					If t4 > d.Legend.Height Then
						d.Legend.Top = CInt(d.Meta.AxisLoc(iY) + (t4 - d.Legend.Height) / 2)
					Else
						d.Legend.Top = d.Meta.AxisLoc(iY)
					End If
				Case 8, 11
					If d.Legend.Inside = 0 Then
						t4 = System.Math.Abs(d.Meta.AxisLoc(iY1) - d.Meta.AxisLoc(iY))
						If t4 > d.Legend.Height Then
							' The legend's bottom lines up with the data area's bottom: with a
							' span of 300 and a height of 80, Top = AxisLoc(iY) + 220.
							d.Legend.Top = d.Meta.AxisLoc(iY) + CInt((t4 - d.Legend.Height))
						Else
							d.Legend.Top = d.Meta.AxisLoc(iY)
						End If
					Else
						d.Legend.Top = d.Meta.AxisLoc(iY1) - d.Legend.Height - d.Legend.Margin(iY1)
					End If
				Case 0, 3
					If d.Legend.Inside = 0 Then
						d.Legend.Left = d.Meta.AxisLoc(iX)
					Else
						d.Legend.Left = d.Meta.AxisLoc(iX) + d.Legend.Margin(iX)
					End If
				Case 1, 4
					t4 = System.Math.Abs(d.Meta.AxisLoc(iX) - d.Meta.AxisLoc(iX1))
					If t4 > d.Legend.Width Then
						d.Legend.Left = CInt(d.Meta.AxisLoc(iX) + (t4 - d.Legend.Width) / 2)
					Else
						d.Legend.Left = d.Meta.AxisLoc(iX)
					End If
				Case 2, 5
					If d.Legend.Inside = 0 Then
						t4 = System.Math.Abs(d.Meta.AxisLoc(iX) - d.Meta.AxisLoc(iX1))
						If t4 > d.Legend.Width Then
							d.Legend.Left = d.Meta.AxisLoc(iX) + CInt((t4 - d.Legend.Width))
						Else
							d.Legend.Left = d.Meta.AxisLoc(iX)
						End If
					Else
						d.Legend.Left = d.Meta.AxisLoc(iX1) - d.Legend.Margin(iX1) - d.Legend.Width
					End If
			End Select
			' These shifts move inside legends, and outside legends aligned to an edge, by the
			' extension gap. Their offsets are then measured from the axis lines, since
			' AxisLineLoc(iY) = AxisLoc(iY) - iExtend(iY1) and AxisLineLoc(iY1) = AxisLoc(iY1) +
			' iExtend(iY).
			Select Case d.Legend.Inside
				Case 1
					Select Case d.Legend.Position
						Case 1
							d.Legend.Top = d.Legend.Top - d.Meta.iExtend(iY1)
						Case 4
							d.Legend.Top = d.Legend.Top + d.Meta.iExtend(iY)
						Case 10
							d.Legend.Left = d.Legend.Left + d.Meta.iExtend(iX1)
						Case 7
							d.Legend.Left = d.Legend.Left - d.Meta.iExtend(iX)
						Case 0
							d.Legend.Left = d.Legend.Left - d.Meta.iExtend(iX)
							d.Legend.Top = d.Legend.Top - d.Meta.iExtend(iY1)
						Case 2
							d.Legend.Top = d.Legend.Top - d.Meta.iExtend(iY1)
							d.Legend.Left = d.Legend.Left + d.Meta.iExtend(iX1)
						Case 3
							d.Legend.Left = d.Legend.Left - d.Meta.iExtend(iX)
							d.Legend.Top = d.Legend.Top + d.Meta.iExtend(iY)
						Case 5
							d.Legend.Top = d.Legend.Top + d.Meta.iExtend(iY)
							d.Legend.Left = d.Legend.Left + d.Meta.iExtend(iX1)
					End Select
				Case 0
					Select Case d.Legend.Position
						Case 0, 3
							d.Legend.Left = d.Legend.Left - d.Meta.iExtend(iX)
						Case 2, 5
							d.Legend.Left = d.Legend.Left + d.Meta.iExtend(iX1)
						Case 6, 9
							d.Legend.Top = d.Legend.Top - d.Meta.iExtend(iY1)
						Case 8, 11
							d.Legend.Top = d.Legend.Top + d.Meta.iExtend(iY)
					End Select
			End Select
		End If

		'Adjust vertical position of Y-labels
		t = d.Axis(iAxisLeft).Label.LayType
		' Rotation 3 marks a vertical title, and r is its height. HortAlign picks the top (0),
		' centre (1) or bottom (2) of the data area. With a top of 50, a bottom of 350 and r =
		' 100, case 1 gives 200 - 50 = 150.
		If d.Axis(iAxisLeft).Label.Rotation(t) = 3 Then
			AxisGeometry.LabelRotExtent(d.Axis(iAxisLeft).Label, o, r, e)
			Select Case d.Axis(iAxisLeft).Label.HortAlign(t)
				Case 0
					d.Axis(iAxisLeft).Label.VertPosition(t) = CInt(d.Meta.AxisLoc(iY) - r / 2)
				Case 1
					d.Axis(iAxisLeft).Label.VertPosition(t) = CInt((d.Meta.AxisLoc(iY) + d.Meta.AxisLoc(iY1)) / 2 - r / 2)
				Case 2
					d.Axis(iAxisLeft).Label.VertPosition(t) = CInt(d.Meta.AxisLoc(iY1) - r / 2)
			End Select
		End If

		t = d.Axis(iAxisRight).Label.LayType
		If d.Axis(iAxisRight).Label.Rotation(t) = 3 Then
			AxisGeometry.LabelRotExtent(d.Axis(iAxisRight).Label, n, q, e)
			Select Case d.Axis(iAxisRight).Label.HortAlign(t)
				Case 0
					d.Axis(iAxisRight).Label.VertPosition(t) = CInt(d.Meta.AxisLoc(iY) - q / 2)
				Case 1
					d.Axis(iAxisRight).Label.VertPosition(t) = CInt((d.Meta.AxisLoc(iY) + d.Meta.AxisLoc(iY1)) / 2 - q / 2)
				Case 2
					d.Axis(iAxisRight).Label.VertPosition(t) = CInt(d.Meta.AxisLoc(iY1) - q / 2)
			End Select
		End If

		d.Meta.RightEdge = MaxSize + d.PD.Margin(iX1)

		'Update legend position
		d.Meta.iPlot(iX1) = MaxSize

		' The user nudge is applied after every placement rule. A positive ShiftV moves the legend
		' up, and a positive ShiftH moves it right.
		d.Legend.Top = d.Legend.Top - d.Legend.ShiftV
		d.Legend.Left = d.Legend.Left + d.Legend.ShiftH

		'Compute Axis Exact locations
		d.Meta.AxisExactLoc(iX) = AxisGeometry.AxisLineLoc(d.Axis(iAxisLeft).CrossesAxis, d.Axis(iAxisLeft).ScaleOpposite, d.Axis(iAxisLeft).LogBaseIdOpposite, d.Meta.AxisLineLoc(iX), d.Meta.AxisLineLoc(iX1), d.Meta.Intercept(d.Meta.iX), d.Meta.Slope(d.Meta.iX))
		d.Meta.AxisExactLoc(iX1) = AxisGeometry.AxisLineLoc(d.Axis(iAxisRight).CrossesAxis, d.Axis(iAxisRight).ScaleOpposite, d.Axis(iAxisRight).LogBaseIdOpposite, d.Meta.AxisLineLoc(iX1), d.Meta.AxisLineLoc(iX), d.Meta.Intercept(d.Meta.iX), d.Meta.Slope(d.Meta.iX))
		d.Meta.AxisExactLoc(iY) = AxisGeometry.AxisLineLoc(d.Axis(iAxisTop).CrossesAxis, d.Axis(iAxisTop).ScaleOpposite, d.Axis(iAxisTop).LogBaseIdOpposite, d.Meta.AxisLineLoc(iY), d.Meta.AxisLineLoc(iY1), d.Meta.Intercept(d.Meta.iY), d.Meta.Slope(d.Meta.iY))
		d.Meta.AxisExactLoc(iY1) = AxisGeometry.AxisLineLoc(d.Axis(iAxisBottom).CrossesAxis, d.Axis(iAxisBottom).ScaleOpposite, d.Axis(iAxisBottom).LogBaseIdOpposite, d.Meta.AxisLineLoc(iY1), d.Meta.AxisLineLoc(iY), d.Meta.Intercept(d.Meta.iY), d.Meta.Slope(d.Meta.iY))
	End Sub

	''' <summary>
	''' Draws nothing unless ShowLegend is set.
	''' </summary>
	Public Sub DrawLegend(plot As BoxPlotStructure, ByRef g As Drawing.Graphics)
		'Draw legend
		Dim iX As Integer, iY As Integer, t As Integer

		t = 0
		iX = plot.Legend.Left
		If plot.Legend.ShowLegend Then
			' iY holds the right edge here and t the bottom; they are not axis indexes.
			iY = plot.Legend.Left + plot.Legend.Width
			t = plot.Legend.Top + plot.Legend.Height
			' The fill comes before the frame so the frame is drawn on top. Both take left, right,
			' top, bottom.
			If plot.Legend.ShowFill Then LineRenderer.FillLegendArea(plot.Legend.Transparency, plot.Legend.Fill, iX, iY, plot.Legend.Top, t, g)
			If plot.Legend.ShowFrame Then LineRenderer.DrawLegendFrame(plot.Legend.Frame, iX, iY, plot.Legend.Top, t, g)
			' Sections are laid out before rendering, which draws them with that same section
			' argument.
			LegendLayout.LayoutLegendSections(3, plot.Legend, g)
			RenderLegend(3, plot, g)
		End If
	End Sub

End Module
End Namespace
