' Draws chart line shapes with GDI+: preview samples for the line-style dialog, bounding boxes,
' ellipses, arrowed curves, connectors, polylines and legend boxes. Most paths build a
' LinePointsStructure box and hand it, with a black one-pixel pen, to DrawStyledLine, which sets
' up the pen for the line format before the pen draws. Drawing limited to the plot area goes
' through ClipPolygonToAxes or ClipPolygonToBounds, whose ContourSet holds the surviving pieces at
' indexes 1 to ContourCount. Overloads that take line groups set Grp and resolve one LineStructure
' through GetLineFormat before drawing.
Option Strict Off
Option Explicit On
Imports System.Convert
Imports System.Math
Imports BRAVATRO
Imports BRAVATRO.Enums
Imports Charting.ChartStructures
Namespace Charting
Partial Module LineRenderer

	''' <summary>
	''' Lets the user edit a line format in the dialog. The form gets clones, so edits reach
	''' LineData and LineAddEnds only when the dialog is not cancelled. Accepting also repaints the
	''' preview button. Cancelling reassigns the saved copies.
	''' </summary>
	Friend Sub ShowLineStyleDialog(ByVal ReportNumber As Integer, ByVal Name As String, ByRef pssButDefaultStyle As System.Windows.Forms.Button, ByRef LineData As LineGroupsStructure, ByRef LineAddEnds As LineAddEndsType, ByVal SampleText As String, ByVal FillData As FillGroupsStructure, ByVal IsTitle As Boolean, ByVal TitleNumber As Integer)
		Dim frm As LineDefaultStyle3DFrm
		Dim SaveLineData As LineGroupsStructure
		Dim SaveLineAddEnds As LineAddEndsType
		' Taken before the form sees anything, so a cancelled dialog can put back the values as
		' they were on entry.
		SaveLineData = LineData.Clone
		SaveLineAddEnds = LineAddEnds.Clone
		' Uses the form's default instance rather than constructing a new one; it is disposed at
		' the end of this call.
		frm = LineDefaultStyle3DFrm
		With frm
			.LineDefaultStyle3DButton = ReportNumber
			.Height = 600
			.Width = 550
		End With
		' The fixed 600 by 550 size is set before the DPI scaling runs on the form.
		DpiScaler.ScaleForm(LineDefaultStyle3DFrm, True)
		With frm
			.Text = Name
			.LineDefaultStyle3DFrmSampleText = SampleText
		End With
		With frm
			.Line = LineData.Clone
			.LineAddEnds = LineAddEnds.Clone
			.Color = FillData.Clone
			.IsTitle = IsTitle
			.TitleNo = TitleNumber
		End With
		frm.ShowDialog()
		If Not frm.Cancelled Then
			LineData = frm.Line.Clone
			LineAddEnds = frm.LineAddEnds.Clone
			PaintPreview(LineData, pssButDefaultStyle)
		Else
			LineData = SaveLineData.Clone
			LineAddEnds = SaveLineAddEnds.Clone
		End If
		frm.Dispose()
		frm = Nothing
	End Sub

	''' <summary>
	''' Renders a preview into a bitmap two pixels smaller than the picture box: a vertical axis, a
	''' horizontal axis and a diagonal inset 15 pixels. Before each segment, DrawStyledLine
	''' reconfigures the shared pen. It gets a direction code (1 vertical, 0 horizontal, 2 diagonal)
	''' and the whole bitmap as the box. Example: a 182 by 122 box gives 180 by 120 and a spacer of
	''' 30. That draws (30,90)-(30,30), then (30,90)-(150,90), then the diagonal (45,75)-(135,45).
	''' </summary>
	Friend Sub DrawLineSample(ByRef PicBox As System.Windows.Forms.PictureBox, ByVal LineData As LineGroupsStructure, ByRef FillData As FillGroupsStructure)
		Dim PicScaleWidth As Single
		Dim PicScaleHeight As Single
		PicScaleWidth = PicBox.Width - 2
		PicScaleHeight = PicBox.Height - 2
		Dim SmallSpacer As Single
		SmallSpacer = PicScaleWidth / 6
		Dim bp As Integer
		bp = PicScaleWidth / 6
		Dim lpoints As LinePointsStructure
		Dim linet As LineStructure
		Dim Pen1 As System.Drawing.Pen
		' The starting width is group 0's width, raised to at least 1 so a zero width still gives
		' a visible pen.
		Pen1 = New System.Drawing.Pen(System.Drawing.Color.Black, MathHelper.Larger(LineData.Group(0).Style.Width, 1))

		Dim bmp As System.Drawing.Bitmap
		bmp = New System.Drawing.Bitmap(CInt(PicScaleWidth), CInt(PicScaleHeight))
		' Resolves the current group's format once; every segment below uses it.
		linet = GetLineFormat(LineData)
		Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			With lpoints
				Dim ox, ox2, oy, oy2 As Single
				Dim iBorderThickness As Integer
				ox = SmallSpacer
				ox2 = PicScaleWidth - SmallSpacer
				' The spacer comes from the width and is also used vertically, so the margins stay
				' square.
				oy = PicScaleHeight - SmallSpacer
				oy2 = SmallSpacer
				.BX1 = 0
				.BY1 = 0
				.BX2 = PicScaleWidth
				.BY2 = PicScaleHeight
				.X1 = ox
				.X2 = ox
				.Y1 = oy
				.Y2 = oy2
				DrawStyledLine(1, linet, lpoints, Pen1)
				g.DrawLine(Pen1, ox, oy, ox, oy2)
				.X1 = ox
				.X2 = ox2
				.Y1 = oy
				.Y2 = oy
				DrawStyledLine(0, linet, lpoints, Pen1)
				g.DrawLine(Pen1, ox, oy, ox2, oy)
				iBorderThickness = 15
				ox = ox + iBorderThickness
				ox2 = ox2 - iBorderThickness
				oy = oy - iBorderThickness
				oy2 = oy2 + iBorderThickness
				.X1 = ox
				.X2 = ox2
				.Y1 = oy
				.Y2 = oy2
				DrawStyledLine(2, linet, lpoints, Pen1)
				g.DrawLine(Pen1, ox, oy, ox2, oy2)
			End With
		End Using
		PicBox.Image = CType(bmp, System.Drawing.Image)

		Pen1.Dispose()
	End Sub

	''' <summary>
	''' Same layout and trace as the group overload, but for a format that is already resolved.
	''' </summary>
	Friend Sub DrawLineSample(ByRef PicBox As System.Windows.Forms.PictureBox, ByVal LineData As LineStructure, ByRef FillData As FillGroupsStructure)
		Dim PicScaleWidth As Single
		Dim PicScaleHeight As Single
		PicScaleWidth = PicBox.Width - 2
		PicScaleHeight = PicBox.Height - 2
		Dim SmallSpacer As Single
		SmallSpacer = PicScaleWidth / 6
		Dim bp As Integer
		bp = PicScaleWidth / 6
		Dim lpoints As LinePointsStructure
		Dim Pen1 As System.Drawing.Pen
		Pen1 = New System.Drawing.Pen(System.Drawing.Color.Black, MathHelper.Larger(LineData.Style.Width, 1))

		Dim bmp As System.Drawing.Bitmap
		bmp = New System.Drawing.Bitmap(CInt(PicScaleWidth), CInt(PicScaleHeight))
		With LineData
			Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
				g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
				With lpoints
					Dim ox, ox2, oy, oy2 As Single
					Dim iBorderThickness As Integer
					ox = SmallSpacer
					ox2 = PicScaleWidth - SmallSpacer
					oy = PicScaleHeight - SmallSpacer
					oy2 = SmallSpacer
					.BX1 = 0
					.BY1 = 0
					.BX2 = PicScaleWidth
					.BY2 = PicScaleHeight
					.X1 = ox
					.X2 = ox
					.Y1 = oy
					.Y2 = oy2
					DrawStyledLine(1, LineData, lpoints, Pen1)
					g.DrawLine(Pen1, ox, oy, ox, oy2)
					.X1 = ox
					.X2 = ox2
					.Y1 = oy
					.Y2 = oy
					DrawStyledLine(0, LineData, lpoints, Pen1)
					g.DrawLine(Pen1, ox, oy, ox2, oy)
					iBorderThickness = 15
					ox = ox + iBorderThickness
					ox2 = ox2 - iBorderThickness
					oy = oy - iBorderThickness
					oy2 = oy2 + iBorderThickness
					.X1 = ox
					.X2 = ox2
					.Y1 = oy
					.Y2 = oy2
					DrawStyledLine(2, LineData, lpoints, Pen1)
					g.DrawLine(Pen1, ox, oy, ox2, oy2)
				End With
			End Using
		End With
		PicBox.Image = CType(bmp, System.Drawing.Image)

		Pen1.Dispose()
	End Sub

	''' <summary>
	''' Outlines the box spanned by the two corners in the line's format, whichever order the
	''' corners come in; a width of 0 draws nothing. Direction code 5 and the box itself configure
	''' the pen.
	''' </summary>
	Friend Sub DrawBoundingBox(ByVal LineData As LineStructure, ByVal px1 As Integer, ByVal px2 As Integer, ByVal py1 As Integer, ByVal py2 As Integer, ByRef g As System.Drawing.Graphics)
		Dim LinePoint As LinePointsStructure
		Dim delta_x As Integer
		Dim delta_y As Integer
		Dim x2, y2 As Integer
		Dim Pen1 As System.Drawing.Pen
		Pen1 = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		delta_x = Math.Abs(px2 - px1)
		delta_y = Math.Abs(py2 - py1)
		' After this, (x2, y2) is the top-left corner, and delta_x and delta_y are the nonnegative
		' sizes.
		x2 = MathHelper.MinValue(px1, px2)
		y2 = MathHelper.MinValue(py1, py2)
		Dim left As Single = x2
		Dim right As Single = x2 + delta_x
		Dim bottom As Single = y2 + delta_y
		Dim top As Single = y2
		With LinePoint
			.BX1 = x2
			.BY1 = y2
			.BX2 = x2 + delta_x
			.BY2 = y2 + delta_y
			.X1 = .BX1
			.X2 = .BX2
			.Y1 = .BY1
			.Y2 = .BY2
		End With
		If LineData.Style.Width > 0 Then
			Dim linewidth As Integer
			Dim offset As Single
			linewidth = LineData.Style.Width
			DrawStyledLine(5, LineData, LinePoint, Pen1)
			'draw outline
			If LineData.Style.EndArrow = 0 And LineData.Style.BeginArrow = 0 Then
				offset = LineData.Style.Width / 2
			Else
				offset = 0
			End If
			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			g.DrawLine(Pen1, left, bottom + offset, left, top)
			g.DrawLine(Pen1, left - offset, top, right, top)
			g.DrawLine(Pen1, right, top - offset, right, bottom)
			g.DrawLine(Pen1, right + offset, bottom, left, bottom)
			LineData.Style.Width = linewidth
		End If
		Pen1.Dispose()
	End Sub

	''' <summary>
	''' Outlines the rectangle from (x1,y1) to (x2,y2) in the current group's format, clipped to the
	''' plot area. It is drawn as one closed five-point path through LineGroupSegments.
	''' LineFormatSymbol picks curve or straight segments.
	''' </summary>
	Friend Sub DrawRectangleOutline(ByVal Inverted As Boolean, ByVal LineFormatSymbol As Integer, ByVal LineData As LineGroupsStructure, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		Dim PointArray(4) As System.Drawing.Point
		Dim MinMax As XYMinMaxType
		Select Case Inverted
			Case False
				' The fifth point repeats the first to close the outline; MinMax is then passed as
				' the bounds that size the pen's fill.
				AxisGeometry.SetPoint(PointArray(0), Inverted, x1, y1, MinMax)
				AxisGeometry.SetPoint(PointArray(1), Inverted, x1, y2, MinMax)
				AxisGeometry.SetPoint(PointArray(2), Inverted, x2, y2, MinMax)
				AxisGeometry.SetPoint(PointArray(3), Inverted, x2, y1, MinMax)
				AxisGeometry.SetPoint(PointArray(4), Inverted, x1, y1, MinMax)
			Case True
				AxisGeometry.SetPoint(PointArray(0), Inverted, x1, y1, MinMax)
				AxisGeometry.SetPoint(PointArray(1), Inverted, x1, y2, MinMax)
				AxisGeometry.SetPoint(PointArray(2), Inverted, x2, y2, MinMax)
				AxisGeometry.SetPoint(PointArray(3), Inverted, x2, y1, MinMax)
				AxisGeometry.SetPoint(PointArray(4), Inverted, x1, y1, MinMax)
		End Select
		' firstIndex 0 and lastIndex 4 take all five points.
		LineGroupSegments(0, LineFormatSymbol, LineData, 4, PointArray, MinMax, MetaType, g)
	End Sub

	''' <summary>
	''' Strokes an ellipse whose bounding rectangle runs from StartPoint to EndPoint. The pen is
	''' built from the line's fill brush at the line's transparency, so the outline carries the
	''' fill. No interior is painted. A width of 0 draws nothing.
	''' </summary>
	Friend Sub DrawFilledEllipse(ByVal LineData As LineStructure, ByVal StartPoint As System.Drawing.Point, ByVal EndPoint As System.Drawing.Point, ByRef g As System.Drawing.Graphics)
		Dim myfill As FillStructure
		Dim interiorbrush As System.Drawing.Brush = Nothing
		Dim x1, x2, bottom, Top As Single
		' Works on a clone, so turning off IsColorBar and setting Bounds leave LineData.Fill
		' untouched.
		myfill = LineData.Fill.Clone
		With myfill
			.IsColorBar = False
			x1 = StartPoint.X
			x2 = EndPoint.X

			bottom = StartPoint.Y
			Top = EndPoint.Y

			.Bounds.Height = EndPoint.Y - StartPoint.Y
			.Bounds.Width = x2 - x1
			.Bounds.X = x1
			.Bounds.Y = bottom
		End With
		ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(LineData.Transparency), 0, myfill, interiorbrush)
		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		Dim bigRect As System.Drawing.RectangleF
		bigRect = New System.Drawing.RectangleF(x1, bottom, myfill.Bounds.Width, myfill.Bounds.Height)
		If LineData.Style.Width > 0 Then
			Using pen As System.Drawing.Pen = New System.Drawing.Pen(interiorbrush, LineData.Style.Width)
				ChartHelpers.ApplyDashPattern(LineData.Style.Pattern.PatternChoice, pen)
				g.DrawEllipse(pen, bigRect)
			End Using
		End If
		interiorbrush.Dispose()
	End Sub

	''' <summary>
	''' Samples an ellipse inscribed in the StartPoint–EndPoint box into NumberPoints points. The
	''' centre is the box midpoint and the semi-axes are half its width and height. angle is 0, so
	''' the rotation terms reduce to plain x = cx + a·cos t, y = cy + b·sin t. The first and last
	''' points are both forced to t = 0, which closes the curve. Example: (0,0) to (100,50) gives
	''' centre (50,25), and t = 0 lands on (100,25).
	''' </summary>
	Private Sub ComputeEllipsePoints(ByVal StartPoint As System.Drawing.Point, ByVal EndPoint As System.Drawing.Point, ByRef NumberPoints As Integer, ByRef PointArray() As System.Drawing.Point, ByRef MinMax As XYMinMaxType)
		Dim posx, negx, posy, negy As Double
		Dim sign As Double
		Dim xdif, ydif As Double
		Dim angle, cosangle, sinangle As Double
		Dim xyangle As Double
		Dim iData As Integer
		Dim Q As Double
		Dim newangle As Double
		Dim stepd As Double
		Dim xnew, ynew As Double
		xdif = Math.Abs(EndPoint.X - StartPoint.X) / 2
		ydif = Math.Abs(EndPoint.Y - StartPoint.Y) / 2
		sign = If(EndPoint.Y > StartPoint.Y, 1, -1)
		angle = 0
		cosangle = Cos(angle)
		sinangle = Sin(angle)
		xyangle = 0
		' For 200 points the step is 360/199, about 1.81 degrees. Points 2 to 199 advance by one
		' step each, and point 200 returns to 0.
		stepd = 360 / (NumberPoints - 1)
		' Resizes the caller's array to exactly NumberPoints entries, indexes 0 to NumberPoints-1.
		ReDim PointArray(NumberPoints - 1)
		For iData = 1 To NumberPoints
			If iData = 1 Or iData = NumberPoints Then
				xyangle = 0
			Else
				xyangle = xyangle + stepd
			End If
			newangle = xyangle * Math.PI / 180
			Q = Cos(newangle)
			negx = Sin(newangle)
			' The centre moves left or right, or up or down, from StartPoint toward EndPoint, so
			' the box may be given in any corner order.
			xnew = StartPoint.X + If(EndPoint.X >= StartPoint.X, xdif, -xdif) + ((xdif * Q * cosangle) - ydif * negx * sinangle)
			ynew = StartPoint.Y + (sign * ydif) + (xdif * Q * sinangle + ydif * negx * cosangle)
			With PointArray(iData - 1)
				' CInt rounds to the nearest pixel; MinMax is passed with each point.
				AxisGeometry.SetPoint(PointArray(iData - 1), False, CInt(xnew), CInt(ynew), MinMax)
			End With
		Next
	End Sub

	''' <summary>
	''' Draws an ellipse between two points against a rectangle built from the four axis locations.
	''' When both points are inside it, the ellipse is stroked directly. Otherwise the ellipse is
	''' sampled into 200 points and drawn as a polyline clipped to the plot area, so the parts
	''' outside are cut.
	''' </summary>
	Friend Sub DrawShapeInArea(ByVal LineData As LineStructure, ByVal StartPoint As System.Drawing.Point, ByVal EndPoint As System.Drawing.Point, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		Dim mr As System.Drawing.RectangleF
		Dim bottom, Top As Integer
		bottom = MetaType.AxisLoc(MetaType.LoVert)
		Top = MetaType.AxisLoc(MetaType.HiVert)
		Dim left, right As Integer
		left = MetaType.AxisLoc(MetaType.LoHort)
		right = MetaType.AxisLoc(MetaType.HiHort)
		mr = New System.Drawing.RectangleF(bottom, right, Top - bottom, left - right)
		If mr.Contains(StartPoint) And mr.Contains(EndPoint) Then
			DrawFilledEllipse(LineData, StartPoint, EndPoint, g)
		Else
			Dim NumberPoints As Integer
			NumberPoints = 200
			Dim PointArray() As System.Drawing.Point
			Dim MinMaxTemp As XYMinMaxType
			ComputeEllipsePoints(StartPoint, EndPoint, NumberPoints, PointArray, MinMaxTemp)
			' lastIndex 199 takes all 200 sampled points; MinMaxTemp sizes the pen's fill.
			DrawPolyline(0, LineData, NumberPoints - 1, PointArray, MinMaxTemp, MetaType, g)
		End If


	End Sub

	''' <summary>
	''' Clipping can split the curve into several pieces, held in MinMax.Contours(1) to
	''' MinMax.Contours(ContourCount). The begin arrow goes only on the first piece and the end arrow
	''' only on the last. An empty CustomLineCap clears a cap left on Pen1 by an earlier piece.
	''' Pieces from 3 on keep the empty caps set at piece 2. With a single piece, the caps stay as
	''' DrawStyledLine left them. Fewer than 2 vertices draws nothing.
	''' </summary>
	Friend Sub DrawCurveWithArrows(ByVal LineFormatSymbol As Integer, ByVal NumberOfVertices As Integer, ByVal xvertices() As Double, ByVal yvertices() As Double, ByVal LineData As LineStructure, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		If NumberOfVertices <= 1 Then
			Exit Sub
		End If
		Dim lpoints As LinePointsStructure
		Dim Pen1 As System.Drawing.Pen
		Dim MinMax As ContourSet
		' Clips the vertices into pieces; the resulting Bounds feed the pen box below.
		ClipPolygonToBounds(NumberOfVertices, xvertices, yvertices, -1.7E+308, -1.7E+308, -1.7E+308, -1.7E+308, MetaType, MinMax)
		With lpoints
			' The pen box is the clipped curve's bounds, further limited to the span between
			' AxisLoc(0) and AxisLoc(1) horizontally and AxisLoc(2) and AxisLoc(3) vertically.
			.BX1 = MathHelper.Larger(MinMax.Bounds.XMin, MathHelper.MinValue(MetaType.AxisLoc(0), MetaType.AxisLoc(1)))
			.BY1 = MathHelper.Larger(MinMax.Bounds.YMin, MathHelper.MinValue(MetaType.AxisLoc(3), MetaType.AxisLoc(2)))
			.BX2 = MathHelper.MinValue(MinMax.Bounds.XMax, MathHelper.Larger(MetaType.AxisLoc(0), MetaType.AxisLoc(1)))
			.BY2 = MathHelper.MinValue(MinMax.Bounds.YMax, MathHelper.Larger(MetaType.AxisLoc(3), MetaType.AxisLoc(2)))
			.X1 = .BX1
			.X2 = .BX2
			.Y1 = .BY1
			.Y2 = .BY2
		End With
		Pen1 = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		' Direction code 2 sets width, pattern, colour and caps for the whole curve before the
		' loop changes any caps.
		DrawStyledLine(2, LineData, lpoints, Pen1)
		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		Const strt As Integer = 1
		Dim iData As Integer
		For iData = strt To MinMax.ContourCount
			If MinMax.ContourCount > 1 Then
				If iData = 1 Then
					ChartHelpers.ApplyArrowCap(0, LineData.Style.BeginArrow, Pen1)
					Pen1.CustomEndCap = New System.Drawing.Drawing2D.CustomLineCap(Nothing, New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding))
				ElseIf iData = MinMax.ContourCount Then
					Pen1.CustomStartCap = New System.Drawing.Drawing2D.CustomLineCap(Nothing, New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding))
					ChartHelpers.ApplyArrowCap(1, LineData.Style.EndArrow, Pen1)
				ElseIf iData = 2 Then
					Pen1.CustomStartCap = New System.Drawing.Drawing2D.CustomLineCap(Nothing, New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding))
					Pen1.CustomEndCap = New System.Drawing.Drawing2D.CustomLineCap(Nothing, New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding))
				End If
			End If
			' Pieces of one point are skipped. LineFormatSymbol 0 draws a smooth curve through the
			' piece, 1 straight segments, and any other value nothing.
			If MinMax.Contours(iData).PointCount > 1 Then
				Select Case LineFormatSymbol
					Case 0
						' An exception while drawing one piece is ignored, and the remaining
						' pieces are still drawn.
						Try
							g.DrawCurve(Pen1, MinMax.Contours(iData).PointsF)
						Catch ex As Exception
						End Try
					Case 1
						Try
							g.DrawLines(Pen1, MinMax.Contours(iData).PointsF)
						Catch ex As Exception
						End Try
				End Select
			End If
		Next iData
		Pen1.Dispose()
	End Sub

	''' <summary>
	''' Draws one segment with a black pen that DrawStyledLine sets up for Direction, using the
	''' segment's own endpoints as the box. Code 16 is drawn as code 2 with the points as given. A
	''' vertical line is reordered to run from the larger y to the smaller. A horizontal line is
	''' reordered to run from the smaller x to the larger. Example: (10,20)-(10,80) is drawn from
	''' (10,80) to (10,20).
	''' </summary>
	Friend Sub DrawSimpleLine(ByVal LineDirection As Integer, ByVal px1 As Integer, ByVal py1 As Integer, ByVal px2 As Integer, ByVal py2 As Integer, ByRef LineData As LineStructure, ByRef g As System.Drawing.Graphics)
		Dim LinePoint As LinePointsStructure
		Dim x1, y1, x2, y2 As Single
		Dim Direction As Integer
		Dim Pen1 As System.Drawing.Pen
		Pen1 = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		x1 = px1
		x2 = px2
		y1 = py1
		y2 = py2
		Direction = LineDirection
		' Checked before the vertical and horizontal tests, so a direction-16 line keeps its point
		' order even when it is vertical or horizontal.
		If Direction = 16 Then
			Direction = 2
		ElseIf px1 = px2 Then
			' vertical
			If py1 > py2 Then
				y1 = py1
				y2 = py2
			Else
				y1 = py2
				y2 = py1
			End If
		ElseIf py1 = py2 Then
			' horizontal
			If px1 < px2 Then
				x1 = px1
				x2 = px2
			Else
				x1 = px2
				x2 = px1
			End If
		End If
		' Any negative coordinate skips the drawing entirely; the pen is still disposed.
		If x1 >= 0 And x2 >= 0 And y1 >= 0 And y2 >= 0 Then
			With LinePoint
				.BX1 = x1
				.BY1 = y1
				.BX2 = x2
				.BY2 = y2
				.X1 = x1
				.X2 = x2
				.Y1 = y1
				.Y2 = y2
			End With
			DrawStyledLine(Direction, LineData, LinePoint, Pen1)
			g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			g.DrawLine(Pen1, x1, y1, x2, y2)
		End If
		Pen1.Dispose()
	End Sub

	''' <summary>
	''' Clips the two-point segment to the axes and draws it only when exactly one piece of at least
	''' two points survives; any other piece count draws nothing. The clipped Single coordinates
	''' pass into Integer parameters, so they are rounded (banker's rounding, 10.5 becomes 10). The
	''' format merges both fill sources through GetLineFormat.
	''' </summary>
	Friend Sub DrawConnector(ByVal Direction As _LineDirection, ByVal px1 As Integer, ByVal py1 As Integer,
				   ByVal px2 As Integer, ByVal py2 As Integer, ByRef LineData As LineGroupsStructure, ByRef FillData As FillGroupsStructure, ByRef Fillat As FillGroupsStructure, ByRef MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		Dim MinMax As ContourSet
		Dim ipoints(1) As System.Drawing.Point
		Dim p1, p2 As System.Drawing.Point
		p1 = New System.Drawing.Point(px1, py1)
		p2 = New System.Drawing.Point(px2, py2)
		ipoints(0) = p1
		ipoints(1) = p2
		ClipPolygonToAxes(1, ipoints, MetaType, MinMax)
		If MinMax.ContourCount = 1 Then
			With MinMax.Contours(1)
				If .PointCount > 1 Then
					DrawSimpleLine(Direction, .PointsF(0).X,
								.PointsF(0).Y, .PointsF(1).X, .PointsF(1).Y,
								GetLineFormat(LineData, FillData, Fillat), g)
				End If
			End With
		End If
	End Sub

	''' <summary>
	''' As the overload above, with the format resolved from LineData and FillData only.
	''' </summary>
	Friend Sub DrawConnector(ByVal Direction As _LineDirection, ByVal px1 As Integer, ByVal py1 As Integer,
			   ByVal px2 As Integer, ByVal py2 As Integer, ByRef LineData As LineGroupsStructure, ByRef FillData As FillGroupsStructure, ByRef MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		Dim MinMax As ContourSet
		Dim ipoints(1) As System.Drawing.Point
		Dim p1, p2 As System.Drawing.Point
		p1 = New System.Drawing.Point(px1, py1)
		p2 = New System.Drawing.Point(px2, py2)
		ipoints(0) = p1
		ipoints(1) = p2
		ClipPolygonToAxes(1, ipoints, MetaType, MinMax)
		If MinMax.ContourCount = 1 Then
			With MinMax.Contours(1)
				If .PointCount > 1 Then
					DrawSimpleLine(Direction, .PointsF(0).X,
								.PointsF(0).Y, .PointsF(1).X, .PointsF(1).Y,
								GetLineFormat(LineData, FillData), g)
				End If
			End With
		End If
	End Sub

	''' <summary>
	''' Draws the line from (px1, py1) to (px2, py2) in the format of group groupIndex of LineData, its fill
	''' following the symbols when the lines are formatted by group.
	''' </summary>
	Friend Sub DrawPlotLine(ByVal Direction As _LineDirection, ByVal px1 As Integer, ByVal py1 As Integer, ByVal px2 As Integer, ByVal py2 As Integer, ByVal groupIndex As Integer, ByVal LineData As LineGroupsStructure, ByVal Symbols As SymbolGroupsStructure, ByRef g As System.Drawing.Graphics)
		' Selecting the group first makes GetLineFormat resolve that group's format.
		LineData.Grp = groupIndex
		DrawSimpleLine(Direction, px1, py1, px2, py2, GetLineFormat(LineData, Symbols), g)
	End Sub

	''' <summary>
	''' Draws the line of a dot plot from (x1, y1) to (x2, y2), given along the category and value axes, in the
	''' format of group groupIndex, clipped to the axes; Rotated charts have the categories on the vertical axis.
	''' </summary>
	Friend Sub DrawPlotLine(ByVal Rotated As Boolean, ByVal VertDirection As Integer, ByVal groupIndex As Integer, ByVal x1 As Integer, ByVal y1 As Integer,
				   ByVal x2 As Integer, ByVal y2 As Integer, ByVal LineData As LineGroupsStructure, ByVal FillData As FillGroupsStructure, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		LineData.Grp = groupIndex
		' Rotated swaps each point's coordinates and draws horizontally. Example: (3,100)-(3,40)
		' becomes (100,3)-(40,3). Unrotated points are drawn as a vertical connector.
		If Rotated Then
			DrawConnector(_LineDirection.Horizontal, y1, x1, y2, x2, LineData, FillData, MetaType, g)
		Else
			DrawConnector(_LineDirection.Vertical, x1, y1, x2, y2, LineData, FillData, MetaType, g)
		End If
	End Sub

	''' <summary>Draws lines through points(0) to points(lastIndex) with the pen.</summary>
	Friend Sub DrawPolyline(ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal linePen As System.Drawing.Pen, ByRef g As System.Drawing.Graphics)
		' Fewer than two points draws nothing. Only lastIndex+1 points are copied, because the
		' array may be longer than the path.
		If lastIndex < 1 Then Exit Sub
		Dim path(lastIndex) As System.Drawing.Point
		Array.Copy(points, path, lastIndex + 1)
		g.DrawLines(linePen, path)
	End Sub

	''' <summary>DrawPolyline clipped to the plot area: each piece inside the axes is drawn.</summary>
	Friend Sub DrawMetaPolyline(ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal linePen As System.Drawing.Pen, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		Dim pieces As ContourSet
		' lastIndex is passed as the clip count, matching the DrawConnector calls, which pass 1
		' for two points.
		ClipPolygonToAxes(lastIndex, points, MetaType, pieces)
		For piece As Integer = 1 To pieces.ContourCount
			DrawPolyline(pieces.Contours(piece).LastIndex, pieces.Contours(piece).Points, linePen, g)
		Next piece
	End Sub

	''' <summary>
	''' Draws points(firstIndex) to points(lastIndex) in a line format, its fill spread over the points' bounds.
	''' </summary>
	Friend Sub DrawPolyline(ByVal firstIndex As Integer, ByVal LineData As LineStructure, ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal Bounds As XYMinMaxType, ByRef g As System.Drawing.Graphics)
		' The range is copied into a zero-based path. Example: firstIndex 2 and lastIndex 5 copy
		' four points. The pen's fill spans Bounds, not just the range.
		If lastIndex - firstIndex < 1 Then Exit Sub
		Dim linePen As System.Drawing.Pen = PolylinePen(LineData, Bounds)
		Dim path(lastIndex - firstIndex) As System.Drawing.Point
		Array.Copy(points, firstIndex, path, 0, lastIndex - firstIndex + 1)
		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		DrawPolyline(lastIndex - firstIndex, path, linePen, g)
		' The pen is created by PolylinePen for this call and disposed here.
		linePen.Dispose()
	End Sub

	''' <summary>The same, clipped to the plot area.</summary>
	Friend Sub DrawPolyline(ByVal firstIndex As Integer, ByVal LineData As LineStructure, ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal Bounds As XYMinMaxType, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		If lastIndex - firstIndex < 1 Then Exit Sub
		Dim linePen As System.Drawing.Pen = PolylinePen(LineData, Bounds)
		Dim path(lastIndex - firstIndex) As System.Drawing.Point
		Array.Copy(points, firstIndex, path, 0, lastIndex - firstIndex + 1)
		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		' Same copy as the unclipped overload, then each piece inside the axes is drawn with the
		' one pen.
		DrawMetaPolyline(lastIndex - firstIndex, path, linePen, MetaType, g)
		linePen.Dispose()
	End Sub

	''' <summary>The pen of a line format whose fill spans the box of the given bounds.</summary>
	Private Function PolylinePen(ByVal LineData As LineStructure, ByVal Bounds As XYMinMaxType) As System.Drawing.Pen
		' Bounds become the box, and the whole line too, so DrawStyledLine with code 5 sizes the
		' fill over all the points. The caller owns the returned pen and must dispose it.
		Dim box As LinePointsStructure
		box.BX1 = Bounds.XMin : box.BY1 = Bounds.YMin : box.BX2 = Bounds.XMax : box.BY2 = Bounds.YMax
		box.X1 = box.BX1 : box.Y1 = box.BY1 : box.X2 = box.BX2 : box.Y2 = box.BY2
		Dim linePen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		DrawStyledLine(5, LineData, box, linePen)
		Return linePen
	End Function

	''' <summary>Draws the line from (px1, py1) to (px2, py2) in the current group's format of LineData.</summary>
	Friend Sub DrawLine(ByVal Direction As Integer, ByVal px1 As Integer, ByVal py1 As Integer, ByVal px2 As Integer, ByVal py2 As Integer, ByVal LineData As LineGroupsStructure, ByRef g As System.Drawing.Graphics)
		' The current Grp of LineData decides the format.
		DrawSimpleLine(Direction, px1, py1, px2, py2, GetLineFormat(LineData), g)
	End Sub

	''' <summary>Fills a legend's box (left, right, top, bottom) with its fill at its transparency.</summary>
	Friend Sub FillLegendArea(ByVal Transparency As Integer, ByVal Fill As FillStructure, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByRef g As System.Drawing.Graphics)
		' An empty or inverted box fills nothing.
		If right <= left Or bottom <= top Then Exit Sub
		' Bounds is set before the brush is created and is also the rectangle that gets filled.
		Fill.Bounds = New System.Drawing.RectangleF(left, top, right - left, bottom - top)
		Dim legendBrush As System.Drawing.Brush = Nothing
		ChartHelpers.CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(Transparency), 0, Fill, legendBrush)
		g.FillRectangle(legendBrush, Fill.Bounds)
		legendBrush.Dispose()
	End Sub

	''' <summary>Draws a legend's frame around its box (left, right, top, bottom) in the frame's line format.</summary>
	Friend Sub DrawLegendFrame(ByVal Frame As LineGroupsStructure, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByRef g As System.Drawing.Graphics)
		' Five corners with the last equal to the first close the frame. The frame goes through
		' the unclipped DrawPolyline, so it may lie outside the plot area. The box doubles as the
		' bounds for the pen's fill.
		Dim corners(4) As System.Drawing.Point
		corners(0) = New System.Drawing.Point(left, top)
		corners(1) = New System.Drawing.Point(right, top)
		corners(2) = New System.Drawing.Point(right, bottom)
		corners(3) = New System.Drawing.Point(left, bottom)
		corners(4) = corners(0)
		Dim bounds As XYMinMaxType
		bounds.XMin = left : bounds.XMax = right : bounds.YMin = top : bounds.YMax = bottom
		DrawPolyline(0, GetLineFormat(Frame), 4, corners, bounds, g)
	End Sub

	''' <summary>DrawLegendFrame for a frame whose transparency the caller passes first (it is the frame's own).</summary>
	Friend Sub DrawLegendFrame(ByVal Transparency As Integer, ByVal Frame As LineGroupsStructure, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByRef g As System.Drawing.Graphics)
		DrawLegendFrame(Frame, left, right, top, bottom, g)
	End Sub

	''' <summary>
	''' Sets a number format's decimals for values from low to high: enough to tell apart tenths of the range
	''' (a range of 0.5 gives 2 decimals, a range of 20 gives none).
	''' </summary>
	Friend Sub SetAutoDecimals(ByVal low As Double, ByVal high As Double, ByRef format As NumberFormatStructure)
		' Abs makes the order of low and high irrelevant, and an equal pair gives 0 decimals.
		Dim span As Double = Math.Abs(high - low) / 10
		If span <= 0 Then
			format.NumDecimals = 0
		Else
			' Example: a range of 0.003 gives span 0.0003, log10 about -3.52, floor -4, so 4
			' decimals. A range of 1000 gives span 100 and -2, and Max turns that into 0.
			format.NumDecimals = Math.Max(0, CInt(-Math.Floor(Math.Log10(span))))
		End If
	End Sub

	''' <summary>The line format of group groupIndex, its fill following the symbols (see the overload without a group).</summary>
	Friend Function GetLineFormat(ByVal groupIndex As Integer, ByVal lineGroups As LineGroupsStructure, ByVal symbolSource As SymbolGroupsStructure) As LineStructure
		' Selects the group, then resolves through the symbol-aware overload.
		lineGroups.Grp = groupIndex
		Return GetLineFormat(lineGroups, symbolSource)
	End Function

	''' <summary>
	''' Draws points(firstIndex) to points(lastIndex) in the current group's format of LineData, clipped to the
	''' plot area, as a smooth curve (LineFormatSymbol 0) or as straight segments (1); other values draw nothing.
	''' </summary>
	Friend Sub LineGroupSegments(ByVal firstIndex As Integer, ByVal LineFormatSymbol As Integer, ByVal LineData As LineGroupsStructure, ByVal lastIndex As Integer, ByVal points() As System.Drawing.Point, ByVal Bounds As XYMinMaxType, ByVal MetaType As MetaType, ByRef g As System.Drawing.Graphics)
		' The copy is clipped first. The pen's fill spans the unclipped Bounds, so the fill is
		' laid out over the whole shape rather than each piece. Unlike DrawCurveWithArrows, no
		' exceptions are caught here and no caps are changed per piece.
		If lastIndex - firstIndex < 1 Then Exit Sub
		Dim path(lastIndex - firstIndex) As System.Drawing.Point
		Array.Copy(points, firstIndex, path, 0, lastIndex - firstIndex + 1)
		Dim pieces As ContourSet
		ClipPolygonToAxes(lastIndex - firstIndex, path, MetaType, pieces)
		Dim linePen As System.Drawing.Pen = PolylinePen(GetLineFormat(LineData), Bounds)
		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		For piece As Integer = 1 To pieces.ContourCount
			' Pieces of one point are skipped; LineFormatSymbol values other than 0 and 1 draw
			' nothing.
			If pieces.Contours(piece).PointCount > 1 Then
				Select Case LineFormatSymbol
					Case 0
						g.DrawCurve(linePen, pieces.Contours(piece).PointsF)
					Case 1
						g.DrawLines(linePen, pieces.Contours(piece).PointsF)
				End Select
			End If
		Next piece
		linePen.Dispose()
	End Sub
End Module
End Namespace
