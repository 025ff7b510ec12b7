' Lays out a box plot by stacking titles, an outside legend, axis titles, tick labels, ticks and
' axis lines on each side, and stores the resulting edges in plot.Meta and the legend's Top and
' Left. The vertical pass builds the top side, fixes the data area at PD.DataHeight, then builds
' the bottom. The horizontal pass does the same for left and right with PD.DataWidth. Side numbers
' are shared throughout: 0 left, 1 right, 2 top, 3 bottom, for both plot.Axis and the per-side
' Meta arrays. DrawLegend draws from the Top and Left that LayoutAxes stores, so layout has to run
' first.
Namespace Charting
Partial Module BoxPlotModule

	''' <summary>
	''' Each side keeps a running edge that grows away from the page origin. On the top and left
	''' sides the first item placed is outermost and the data edge comes last. On the bottom and
	''' right sides the data edge comes first and the titles are outermost. So the order of steps is
	''' the order of the bands on the page.
	''' </summary>
	Public Sub LayoutAxes(ByRef plot As BoxPlotStructure, ByRef gr As Drawing.Graphics) 'Computes locations of axes, titles, labels and legend of box plots
		Dim iY As Integer, iX As Integer, iY1 As Integer, iX1 As Integer
		Dim iAxisBottom As Integer, iAxisTop As Integer, iAxisRight As Integer, iAxisLeft As Integer
		Dim i1 As Integer, i2 As Integer, t As Integer, j As Integer, k As Integer
		Dim s As Integer, m As Integer, n As Integer, o As Integer, q As Integer
		Dim r As Integer, t1 As Integer, t2 As Integer, t4 As Integer, ang As Integer
		Dim ang2 As Integer
		Dim top As Integer
		Dim MaxSize As Integer, W1 As Integer, W2 As Integer

		' The axis constants and the iX/iX1/iY/iY1 names address the same four slots, so
		' Axis(iAxisTop) pairs with Meta entries at iY, and so on.
		iAxisBottom = 3 : iAxisTop = 2 : iAxisLeft = 0 : iAxisRight = 1
		iY = 2 : iX = 0 : iY1 = 3 : iX1 = 1

		plot.Meta.iAxisActive(iAxisTop) = plot.Axis(iAxisTop).Line.Active
		plot.Meta.iAxisActive(iAxisBottom) = plot.Axis(iAxisBottom).Line.Active
		plot.Meta.iAxisActive(iAxisLeft) = plot.Axis(iAxisLeft).Line.Active
		plot.Meta.iAxisActive(iAxisRight) = plot.Axis(iAxisRight).Line.Active

		' iPlot holds the outer limits of the plotted content: its top and left are the bare
		' margins, while its bottom and right are the running edges after everything is stacked.
		plot.Meta.iPlot(iY) = plot.PD.Margin(iY)

		'Compose Title area
		plot.Meta.AxisLoc(iY) = plot.PD.Margin(iY)
		' The top band is built inward from the margin, starting with both top titles, so they are
		' outermost.
		AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iY), plot.Meta.Title1(iY), gr, plot.Labs.Title1(iY))
		AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iY), plot.Meta.Title2(iY), gr, plot.Labs.Title2(iY))

		' An outside legend gets its own band only for certain positions: top 0–2, bottom 3–5,
		' left 6–8, right 9–11. Positions 13–16 each reserve two sides: 13 top and left, 14 top
		' and right, 15 bottom and left, 16 bottom and right. Example: edge 60, Margin(top) 5,
		' Height 40, Margin(bottom) 5 gives Top 65 and a new edge of 110.
		If (plot.Legend.ShowLegend <> 0) And (plot.Legend.Inside = 0) Then
			Select Case plot.Legend.Position
				Case 0, 1, 2, 13, 14
					plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + plot.Legend.Margin(iY)
					plot.Legend.Top = plot.Meta.AxisLoc(iY)
					plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + _
						plot.Legend.Height + plot.Legend.Margin(iY1)
			End Select
		End If

		AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iY), plot.Meta.AxisLabelLoc(iY), gr, plot.Axis(iAxisTop).Label)

		t = plot.Axis(iAxisTop).Ref.Label.LayType

		' Unrotated tick labels add LabHeight. Rotated ones add LabWidth·sin(90−|rot|) +
		' LabHeight/2·cos(90−|rot|). Example: rotation 30 with width 40 and height 10 gives
		' 40·0.866 + 5·0.5 ≈ 37.1. Rotation 90 gives ang2 0 and so only LabHeight/2.
		If plot.Axis(iAxisTop).Ref.Active <> 0 Then
			If plot.Axis(iAxisTop).Ref.Label.Rotation(t) = 0 Then
				plot.Meta.AxisLoc(iY) = CSng(plot.Meta.AxisLoc(iY) + plot.Axis(iAxisTop).Ref.LabHeight)
			Else
				ang2 = 90 - System.Math.Abs(plot.Axis(iAxisTop).Ref.Label.Rotation(t))
				plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + _
						(plot.Axis(iAxisTop).Ref.LabWidth * GeometryUtil.SinDegrees(ang2) + _
						plot.Axis(iAxisTop).Ref.LabHeight / 2 * GeometryUtil.CosDegrees(ang2))
			End If
			plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + _
					plot.Axis(iAxisTop).Ref.Label.MarginAbove(t) + _
					plot.Axis(iAxisTop).Ref.Label.MarginBelow(t)
		End If

		i1 = GeometryUtil.GetTic(plot.Axis(iAxisTop).TickMajor)
		i2 = GeometryUtil.GetTic(plot.Axis(iAxisTop).TickMinor)

		' The tick band uses MathHelper.Larger over the major tick, the minor tick and
		' DataTickLength.
		plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + _
			MathHelper.Larger(i1, i2, plot.Axis(iAxisTop).DataTickLength)

		' Half the line width is added before AxisLineLoc is recorded. The stroke is centred on
		' that location, so its outer half fills exactly the reserved half width next to the
		' ticks.
		If (plot.Axis(iAxisTop).Line.Active <> 0) Then
			plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + plot.Axis(iAxisTop).Line.Group(0).Style.Width / 2
		End If
		plot.Meta.AxisLineLoc(iY) = plot.Meta.AxisLoc(iY)
		' The data area starts iExtend(iY1) past the line; from here on AxisLoc(iY) is the data
		' top, the reference for the rest of the layout.
		plot.Meta.AxisLoc(iY) = plot.Meta.AxisLoc(iY) + plot.Meta.iExtend(iY1)

		t = plot.Legend.Label.LayType

		' This Meta value is separate from plot.Legend.Top and starts below the top data edge.
		plot.Meta.LegendTop = plot.Meta.AxisLoc(iY) + _
					plot.Legend.Label.MarginAbove(t) + _
					plot.Legend.Label.MarginBelow(t)

		' Nothing later in this method changes LegendTop. It is the data top plus the legend
		' label's margins and a font-size-based spacing.
		plot.Meta.LegendTop = plot.Meta.LegendTop + _
					ChartAxisHelpers.ComputeLabelSpacing(plot.Legend.Label.Font.Size)

		' The bottom side mirrors the top from the data edge outward: gap, axis line, half stroke,
		' ticks, tick labels, axis title, legend, titles.
		plot.Meta.AxisLoc(iY1) = plot.Meta.AxisLoc(iY) + plot.PD.DataHeight

		top = plot.Meta.AxisLoc(iY1)
		top = top + plot.Meta.iExtend(iY)
		plot.Meta.AxisLineLoc(iY1) = top
		' top is an Integer, so half widths are rounded to even: edge 200 with width 1 gives
		' 200.5, stored as 200; width 3 gives 201.5, stored as 202.
		If (plot.Axis(iAxisBottom).Line.Active <> 0) Then top = top + plot.Axis(iAxisBottom).Line.Group(0).Style.Width / 2

		i1 = GeometryUtil.GetTic(plot.Axis(iAxisBottom).TickMajor)
		i2 = GeometryUtil.GetTic(plot.Axis(iAxisBottom).TickMinor)

		top = top + MathHelper.Larger(i1, i2, plot.Axis(iAxisBottom).DataTickLength)

		' Same rotated-height rule as the top axis, with CInt rounding the sum before it lands in
		' the Integer edge.
		With plot.Axis(iAxisBottom)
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

		AxisRangeCalculator.ReserveLabelSpace(top, plot.Meta.AxisLabelLoc(iY1), gr, plot.Axis(iAxisBottom).Label)

		If (plot.Legend.ShowLegend <> 0) And (plot.Legend.Inside = 0) Then
			Select Case plot.Legend.Position
				Case 3, 4, 5, 15, 16
					top = top + plot.Legend.Margin(iY)
					plot.Legend.Top = top
					top = top + plot.Legend.Height + plot.Legend.Margin(iY1)
			End Select
		End If

		AxisRangeCalculator.ReserveLabelSpace(top, plot.Meta.Title1(iY1), gr, plot.Labs.Title1(iY1))
		AxisRangeCalculator.ReserveLabelSpace(top, plot.Meta.Title2(iY1), gr, plot.Labs.Title2(iY1))

		' top is now the outer edge of all bottom content; adding the bottom margin gives the
		' total height in Meta.Bottom.
		plot.Meta.iPlot(iY1) = top

		plot.Meta.Bottom = top + plot.PD.Margin(iY1)

		' The horizontal pass runs after the vertical one, so positions 13 and 15 already have Top
		' set and only Left is assigned here.
		plot.Meta.AxisLoc(iX) = plot.PD.Margin(iX)
		plot.Meta.iPlot(iX) = plot.Meta.AxisLoc(iX)

		AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iX), plot.Meta.Title1(iX), gr, plot.Labs.Title1(iX))
		AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iX), plot.Meta.Title2(iX), gr, plot.Labs.Title2(iX))
		If (plot.Legend.ShowLegend <> 0) And (plot.Legend.Inside = 0) Then
			Select Case plot.Legend.Position
				Case 6, 7, 8, 13, 15
					plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + plot.Legend.Margin(iX)
					plot.Legend.Left = plot.Meta.AxisLoc(iX)
					plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + plot.Legend.Width + plot.Legend.Margin(iX1)
			End Select
		End If

		'Compute Axis Locations

		If (Len(plot.Axis(iAxisLeft).Label.Text) > 0) And plot.Axis(iAxisLeft).Label.Active Then
			t = plot.Axis(iAxisLeft).Label.LayType

			' Only an axis title with text that is active takes space. With Rotation 3 it is
			' measured by LabelRotExtent, and its first extent s is added as width after
			' MarginAbove, which is also where its location is set. Any other rotation goes
			' through ReserveLabelSpace like the other titles.
			If plot.Axis(iAxisLeft).Label.Rotation(t) = 3 Then
				AxisGeometry.LabelRotExtent(plot.Axis(iAxisLeft).Label, s, m, gr)
				plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + plot.Axis(iAxisLeft).Label.MarginAbove(t)
				plot.Meta.AxisLabelLoc(iX) = plot.Meta.AxisLoc(iX)
				plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + s + plot.Axis(iAxisLeft).Label.MarginBelow(t)
			Else
				AxisRangeCalculator.ReserveLabelSpace(plot.Meta.AxisLoc(iX), plot.Meta.AxisLabelLoc(iX), gr, plot.Axis(iAxisLeft).Label)
			End If
		End If

		With plot.Axis(iAxisLeft)
			If .Ref.Active <> 0 Then
				t = plot.Axis(iAxisLeft).Ref.Label.LayType
				' Tick-label width: at ±90 the text is vertical, so LabHeight is its horizontal
				' size, and at 0 LabWidth is. Other angles use LabWidth·sin|rot| +
				' LabHeight/2·cos|rot|, the angle taken directly since the extent runs along x.
				' Example: rotation 30, width 40, height 10 gives 20 + 4.3 ≈ 24.3.
				If .Ref.Label.Rotation(t) = 90 Then
					plot.Meta.AxisLoc(iX) = CSng(plot.Meta.AxisLoc(iX) + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = -90 Then
					plot.Meta.AxisLoc(iX) = CSng(plot.Meta.AxisLoc(iX) + .Ref.LabHeight)
				ElseIf .Ref.Label.Rotation(t) = 0 Then
					plot.Meta.AxisLoc(iX) = CSng(plot.Meta.AxisLoc(iX) + .Ref.LabWidth)
				Else
					ang = System.Math.Abs(.Ref.Label.Rotation(t))
					plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + (.Ref.LabWidth * GeometryUtil.SinDegrees(ang) + .Ref.LabHeight / 2 * GeometryUtil.CosDegrees(ang))
				End If
				plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + .Ref.Label.MarginAbove(t) + .Ref.Label.MarginBelow(t)
			End If

			t1 = GeometryUtil.GetTic(plot.Axis(iAxisLeft).TickMajor)
			t2 = GeometryUtil.GetTic(plot.Axis(iAxisLeft).TickMinor)

			plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + MathHelper.Larger(t1, t2, plot.Axis(iAxisLeft).DataTickLength)
			If (plot.Axis(iAxisLeft).Line.Active <> 0) Then
				plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + plot.Axis(iAxisLeft).Line.Group(0).Style.Width / 2
			End If
			plot.Meta.AxisLineLoc(iX) = plot.Meta.AxisLoc(iX)
			' AxisLoc(iX) is now the data left edge, past the iExtend(iX) gap. The data right edge
			' is DataWidth further on.
			plot.Meta.AxisLoc(iX) = plot.Meta.AxisLoc(iX) + plot.Meta.iExtend(iX)
		End With
		plot.Meta.AxisLoc(iX1) = plot.Meta.AxisLoc(iX) + plot.PD.DataWidth
		'Location for end Right

		MaxSize = plot.Meta.AxisLoc(iX1)

		' The right side grows outward from the data edge. AxisLineLoc(iX1) is recorded after the
		' gap and before the ticks and half line width are added. Tick labels, the axis title, the
		' legend and the titles follow.
		MaxSize = MaxSize + plot.Meta.iExtend(iX1)

		plot.Meta.AxisLineLoc(iX1) = MaxSize

		t1 = GeometryUtil.GetTic(plot.Axis(iAxisRight).TickMajor)
		t2 = GeometryUtil.GetTic(plot.Axis(iAxisRight).TickMinor)

		MaxSize = MaxSize + MathHelper.Larger(t1, t2, plot.Axis(iAxisRight).DataTickLength)

		If (plot.Axis(iAxisRight).Line.Active <> 0) Then
			MaxSize = MaxSize + plot.Axis(iAxisRight).Line.Group(0).Style.Width / 2
		End If

		With plot.Axis(iAxisRight)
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

		' The right axis title follows the same Rotation-3 split as the left, with k as its width.
		If (Len(plot.Axis(iAxisRight).Label.Text) > 0) And plot.Axis(iAxisRight).Label.Active Then
			t = plot.Axis(iAxisRight).Label.LayType
			If plot.Axis(iAxisRight).Label.Rotation(t) = 3 Then
				AxisGeometry.LabelRotExtent(plot.Axis(iAxisRight).Label, k, j, gr)
				MaxSize = MaxSize + plot.Axis(iAxisRight).Label.MarginAbove(t)
				plot.Meta.AxisLabelLoc(iX1) = MaxSize
				MaxSize = MaxSize + k + plot.Axis(iAxisRight).Label.MarginBelow(t)
			Else
				AxisRangeCalculator.ReserveLabelSpace(MaxSize, plot.Meta.AxisLabelLoc(iX1), gr, plot.Axis(iAxisRight).Label)
			End If
		End If

		' A legend on the right side gets its Left here, after the axis title, so it sits outside
		' it.
		If (plot.Legend.ShowLegend <> 0) And (plot.Legend.Inside = 0) Then
			Select Case plot.Legend.Position
				Case 9, 10, 11, 14, 16
					MaxSize = MaxSize + plot.Legend.Margin(iX)
					plot.Legend.Left = MaxSize
					MaxSize = MaxSize + plot.Legend.Width + plot.Legend.Margin(iX1)
			End Select
		End If

		' After the right titles, MaxSize is the outer right edge of all content, used below for
		' iPlot and RightEdge.
		AxisRangeCalculator.ReserveLabelSpace(MaxSize, plot.Meta.Title1(iX1), gr, plot.Labs.Title1(iX1))
		AxisRangeCalculator.ReserveLabelSpace(MaxSize, plot.Meta.Title2(iX1), gr, plot.Labs.Title2(iX1))

		' Position 12 centres the legend on the data area whether or not it is inside. Along any
		' axis where the legend is larger than the data area, it aligns to the data top or left
		' instead. Example: data 100–400 and Height 100 gives Top 100 + (300 − 100)/2 = 200.
		If (plot.Legend.ShowLegend <> 0) And (plot.Legend.Position = 12) Then
			W1 = System.Math.Abs(plot.Meta.AxisLoc(iY1) - plot.Meta.AxisLoc(iY))
			If W1 > plot.Legend.Height Then
				plot.Legend.Top = CInt(plot.Meta.AxisLoc(iY) + (W1 - plot.Legend.Height) / 2)
			Else
				plot.Legend.Top = plot.Meta.AxisLoc(iY)
			End If
			W2 = System.Math.Abs(plot.Meta.AxisLoc(iX) - plot.Meta.AxisLoc(iX1))
			If W2 > plot.Legend.Width Then
				plot.Legend.Left = CInt(plot.Meta.AxisLoc(iX) + (W2 - plot.Legend.Width) / 2)
			Else
				plot.Legend.Left = plot.Meta.AxisLoc(iX)
			End If
		End If

		' An inside legend sets its coordinate facing its side against the data edge, inset by the
		' margin. Example: position 3 with data bottom 400, Height 50 and Margin(bottom) 10 gives
		' Top 340.
		If (plot.Legend.ShowLegend <> 0) Then
			If (plot.Legend.Inside = 1) Then
				Select Case plot.Legend.Position
					Case 9, 10, 11
						plot.Legend.Left = plot.Meta.AxisLoc(iX1) - plot.Legend.Width - plot.Legend.Margin(iX1)
					Case 0, 1, 2
						plot.Legend.Top = plot.Meta.AxisLoc(iY) + plot.Legend.Margin(iY)
					Case 6, 7, 8
						plot.Legend.Left = plot.Meta.AxisLoc(iX) + plot.Legend.Margin(iX)
					Case 3, 4, 5
						plot.Legend.Top = plot.Meta.AxisLoc(iY1) - plot.Legend.Height - _
							plot.Legend.Margin(iY1)
				End Select
			End If

			' Sets the coordinate along the side. 6/9 and 0/3 align to the data top or left, 7/10
			' and 1/4 centre on the data area, and 8/11 and 2/5 align the far edge to the data
			' bottom or right. Outside legends sit flush and inside ones are inset by the margin.
			' Example: position 2 outside, data 100–400, Width 80 gives Left 320, so the legend
			' ends at 400.
			Select Case plot.Legend.Position
				Case 6, 9
					If plot.Legend.Inside = 0 Then
						plot.Legend.Top = plot.Meta.AxisLoc(iY)
					Else
						plot.Legend.Top = plot.Meta.AxisLoc(iY) + plot.Legend.Margin(iY)
					End If
				Case 7
					t4 = System.Math.Abs(plot.Meta.AxisLoc(iY1) - plot.Meta.AxisLoc(iY))
					If t4 > plot.Legend.Height Then
						plot.Legend.Top = CInt(plot.Meta.AxisLoc(iY) + (t4 - plot.Legend.Height) / 2)
					Else
						plot.Legend.Top = plot.Meta.AxisLoc(iY)
					End If
				Case 10
					t4 = System.Math.Abs(plot.Meta.AxisLoc(iY1) - plot.Meta.AxisLoc(iY))
					If t4 > plot.Legend.Height Then
						plot.Legend.Top = CInt(plot.Meta.AxisLoc(iY) + (t4 - plot.Legend.Height) / 2)
					Else
						plot.Legend.Top = plot.Meta.AxisLoc(iY)
					End If
				Case 8, 11
					If plot.Legend.Inside = 0 Then
						t4 = System.Math.Abs(plot.Meta.AxisLoc(iY1) - plot.Meta.AxisLoc(iY))
						If t4 > plot.Legend.Height Then
							plot.Legend.Top = plot.Meta.AxisLoc(iY) + CInt((t4 - plot.Legend.Height))
						Else
							plot.Legend.Top = plot.Meta.AxisLoc(iY)
						End If
					Else
						plot.Legend.Top = plot.Meta.AxisLoc(iY1) - plot.Legend.Height - plot.Legend.Margin(iY1)
					End If
				Case 0, 3
					If plot.Legend.Inside = 0 Then
						plot.Legend.Left = plot.Meta.AxisLoc(iX)
					Else
						plot.Legend.Left = plot.Meta.AxisLoc(iX) + plot.Legend.Margin(iX)
					End If
				Case 1, 4
					t4 = System.Math.Abs(plot.Meta.AxisLoc(iX) - plot.Meta.AxisLoc(iX1))
					If t4 > plot.Legend.Width Then
						plot.Legend.Left = CInt(plot.Meta.AxisLoc(iX) + (t4 - plot.Legend.Width) / 2)
					Else
						plot.Legend.Left = plot.Meta.AxisLoc(iX)
					End If
				Case 2, 5
					If plot.Legend.Inside = 0 Then
						t4 = System.Math.Abs(plot.Meta.AxisLoc(iX) - plot.Meta.AxisLoc(iX1))
						If t4 > plot.Legend.Width Then
							plot.Legend.Left = plot.Meta.AxisLoc(iX) + CInt((t4 - plot.Legend.Width))
						Else
							plot.Legend.Left = plot.Meta.AxisLoc(iX)
						End If
					Else
						plot.Legend.Left = plot.Meta.AxisLoc(iX1) - plot.Legend.Margin(iX1) - plot.Legend.Width
					End If
			End Select
			' Edges that were aligned to a data boundary move outward by that side's gap, so they
			' line up with the axis line instead. Inside legends shift the edge facing their side,
			' corners shift both edges, and outside ones shift only their flush edge. Unlisted
			' cases keep their values.
			Select Case plot.Legend.Inside
				Case 1
					Select Case plot.Legend.Position
						Case 1
							plot.Legend.Top = plot.Legend.Top - plot.Meta.iExtend(iY1)
						Case 4
							plot.Legend.Top = plot.Legend.Top + plot.Meta.iExtend(iY)
						Case 10
							plot.Legend.Left = plot.Legend.Left + plot.Meta.iExtend(iX1)
						Case 7
							plot.Legend.Left = plot.Legend.Left - plot.Meta.iExtend(iX)
						Case 0
							plot.Legend.Left = plot.Legend.Left - plot.Meta.iExtend(iX)
							plot.Legend.Top = plot.Legend.Top - plot.Meta.iExtend(iY1)
						Case 2
							plot.Legend.Top = plot.Legend.Top - plot.Meta.iExtend(iY1)
							plot.Legend.Left = plot.Legend.Left + plot.Meta.iExtend(iX1)
						Case 3
							plot.Legend.Left = plot.Legend.Left - plot.Meta.iExtend(iX)
							plot.Legend.Top = plot.Legend.Top + plot.Meta.iExtend(iY)
						Case 5
							plot.Legend.Top = plot.Legend.Top + plot.Meta.iExtend(iY)
							plot.Legend.Left = plot.Legend.Left + plot.Meta.iExtend(iX1)
					End Select
				Case 0
					Select Case plot.Legend.Position
						Case 0, 3
							plot.Legend.Left = plot.Legend.Left - plot.Meta.iExtend(iX)
						Case 2, 5
							plot.Legend.Left = plot.Legend.Left + plot.Meta.iExtend(iX1)
						Case 6, 9
							plot.Legend.Top = plot.Legend.Top - plot.Meta.iExtend(iY1)
						Case 8, 11
							plot.Legend.Top = plot.Legend.Top + plot.Meta.iExtend(iY)
					End Select
			End Select
		End If

		'Adjust vertical position of Y-labels
		t = plot.Axis(iAxisLeft).Label.LayType
		' A Rotation-3 left title is placed vertically by HortAlign: 0 at the data top, 1 centred,
		' 2 at the data bottom. Each is offset by half the second extent from LabelRotExtent.
		' Example: data 50–350, r 80, HortAlign 1 gives 200 − 40 = 160.
		If plot.Axis(iAxisLeft).Label.Rotation(t) = 3 Then
			AxisGeometry.LabelRotExtent(plot.Axis(iAxisLeft).Label, o, r, gr)
			Select Case plot.Axis(iAxisLeft).Label.HortAlign(t)
				Case 0
					plot.Axis(iAxisLeft).Label.VertPosition(t) = CInt(plot.Meta.AxisLoc(iY) - r / 2)
				Case 1
					plot.Axis(iAxisLeft).Label.VertPosition(t) = CInt((plot.Meta.AxisLoc(iY) + plot.Meta.AxisLoc(iY1)) / 2 - r / 2)
				Case 2
					plot.Axis(iAxisLeft).Label.VertPosition(t) = CInt(plot.Meta.AxisLoc(iY1) - r / 2)
			End Select
		End If

		' The right title follows the same rule, using q.
		t = plot.Axis(iAxisRight).Label.LayType
		If plot.Axis(iAxisRight).Label.Rotation(t) = 3 Then
			AxisGeometry.LabelRotExtent(plot.Axis(iAxisRight).Label, n, q, gr)
			Select Case plot.Axis(iAxisRight).Label.HortAlign(t)
				Case 0
					plot.Axis(iAxisRight).Label.VertPosition(t) = CInt(plot.Meta.AxisLoc(iY) - q / 2)
				Case 1
					plot.Axis(iAxisRight).Label.VertPosition(t) = CInt((plot.Meta.AxisLoc(iY) + plot.Meta.AxisLoc(iY1)) / 2 - q / 2)
				Case 2
					plot.Axis(iAxisRight).Label.VertPosition(t) = CInt(plot.Meta.AxisLoc(iY1) - q / 2)
			End Select
		End If

		' RightEdge is the total width: the outer right content plus the right margin.
		plot.Meta.RightEdge = MaxSize + plot.PD.Margin(iX1)

		'Update legend position
		plot.Meta.iPlot(iX1) = MaxSize

		' Shifts are applied after every placement rule, so they offset any position; a positive
		' ShiftV moves the legend up and a positive ShiftH moves it right.
		plot.Legend.Top = plot.Legend.Top - plot.Legend.ShiftV
		plot.Legend.Left = plot.Legend.Left + plot.Legend.ShiftH

		'Compute Axis Exact locations
		plot.Meta.AxisExactLoc(iX) = AxisGeometry.AxisLineLoc(plot.Axis(iAxisLeft).CrossesAxis, plot.Axis(iAxisLeft).ScaleOpposite, plot.Axis(iAxisLeft).LogBaseIdOpposite, plot.Meta.AxisLineLoc(iX), plot.Meta.AxisLineLoc(iX1), plot.Meta.Intercept(plot.Meta.iX), plot.Meta.Slope(plot.Meta.iX))
		plot.Meta.AxisExactLoc(iX1) = AxisGeometry.AxisLineLoc(plot.Axis(iAxisRight).CrossesAxis, plot.Axis(iAxisRight).ScaleOpposite, plot.Axis(iAxisRight).LogBaseIdOpposite, plot.Meta.AxisLineLoc(iX1), plot.Meta.AxisLineLoc(iX), plot.Meta.Intercept(plot.Meta.iX), plot.Meta.Slope(plot.Meta.iX))
		plot.Meta.AxisExactLoc(iY) = AxisGeometry.AxisLineLoc(plot.Axis(iAxisTop).CrossesAxis, plot.Axis(iAxisTop).ScaleOpposite, plot.Axis(iAxisTop).LogBaseIdOpposite, plot.Meta.AxisLineLoc(iY), plot.Meta.AxisLineLoc(iY1), plot.Meta.Intercept(plot.Meta.iY), plot.Meta.Slope(plot.Meta.iY))
		plot.Meta.AxisExactLoc(iY1) = AxisGeometry.AxisLineLoc(plot.Axis(iAxisBottom).CrossesAxis, plot.Axis(iAxisBottom).ScaleOpposite, plot.Axis(iAxisBottom).LogBaseIdOpposite, plot.Meta.AxisLineLoc(iY1), plot.Meta.AxisLineLoc(iY), plot.Meta.Intercept(plot.Meta.iY), plot.Meta.Slope(plot.Meta.iY))
	End Sub

	''' <summary>
	''' The legend box comes from the Left, Top, Width and Height stored by LayoutAxes. Fill is
	''' drawn before the frame, and both before the sections are laid out and rendered, so the
	''' contents draw on top.
	''' </summary>
	Public Sub DrawLegend(plot As BoxPlotStructure, ByRef g As Drawing.Graphics)
		'Draw legend
		Dim iX As Integer, iY As Integer, t As Integer

		t = 0
		' iX and iY are reused here as the box's left and right x, and t as its bottom y.
		iX = plot.Legend.Left
		If plot.Legend.ShowLegend Then
			iY = plot.Legend.Left + plot.Legend.Width
			t = plot.Legend.Top + plot.Legend.Height
			If plot.Legend.ShowFill Then LineRenderer.FillLegendArea(plot.Legend.Transparency, plot.Legend.Fill, iX, iY, plot.Legend.Top, t, g)
			If plot.Legend.ShowFrame Then LineRenderer.DrawLegendFrame(plot.Legend.Frame, iX, iY, plot.Legend.Top, t, g)
			LegendLayout.LayoutLegendSections(3, plot.Legend, g)
			RenderLegend(3, plot, g)
		End If
	End Sub

End Module
End Namespace
