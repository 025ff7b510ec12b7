' Draws the decorations of a Kaplan-Meier style chart onto a Graphics surface: markers that run
' from a curve to the axes at listed reference values, with their numeric labels, plus point
' symbols, group curves, confidence-bound curves, a diagonal line and a horizontal line at one
' value. The routines that compute pixels map a data value as value times plot.Meta.Slope plus
' Intercept for the iX or iY axis. iExtend(0) to iExtend(3) push the left, right, bottom and top
' edges outward. Axis(3) supplies the x range and Axis(0) the y range. Every routine except the
' label routine wraps its work in an empty Catch, so an exception only stops that routine's
' drawing.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports BRAVATRO
Namespace Charting 'Start NameSpace
Partial Module KMPlotHelpers
#Region "Kaplan Meier (Do not change or delete this line.)"

	'----------------------------------------------------------------------------
	'  Do Ref Lines
	'----------------------------------------------------------------------------
	Private Sub DrawReferenceValues(ByVal orientation As Enums._VertHort, ByRef plot As KMPlotType, ByVal lineData() As ChartStructures.LinePlotDataType, ByRef gr As Graphics)

		Dim texts() As String
		Dim isMatch As Boolean
		Dim parseMessage As String
		Dim bounds() As ChartStructures.XYMinMaxType
		Dim lineFormat As ChartStructures.LineStructure
		Dim refCount As Integer
		Dim pts() As Point
		Dim px, py As Double
		Dim refValues() As Double
		Dim refIdx, groupIdx, pointIdx As Integer
		Dim vRefIdx, vGroupIdx, vPointIdx As Integer

		' Any exception abandons the remaining markers silently, and the array shrinking at the
		' end is then skipped.
		Try

			Select Case orientation

				' Each x reference value is located on each active group's curve. The marker runs
				' from the bottom edge up to the curve at that x, then left to the y-axis side,
				' forming an L.
				Case Enums._VertHort.Horizontal

					'Find Reference Lines
					If Trim(plot.XRefValsLine.Txt) <> "" Then

						' Fills refValues(1..refCount) from the user's text, accepting any value
						' within plus or minus 1.7E+308; parseMessage is not examined afterwards.
						ParserHelpers.ParseDistribution(plot.XRefValsLine.Txt, StringTable2.GetText(509830), -1.7E+308, 1.7E+308, refCount, refValues, parseMessage)

						' The loops are 1-based, so the array is sized to refCount and slot 0 goes
						' unused.
						ReDim Preserve refValues(refCount)

						For refIdx = 1 To refCount

							' Values outside the x data range (Axis(3) DataMin..DataMax) are
							' skipped for every group.
							If refValues(refIdx) > plot.Axis(3).Ref.DataMax Then
								Continue For
							End If

							If refValues(refIdx) < plot.Axis(3).Ref.DataMin Then
								Continue For
							End If

							' A fresh bounds array for each reference value; each group's slot
							' gathers its marker's pixel extents, which the label test below
							' reads.
							ReDim bounds(plot.PD.NumGroups)

							For groupIdx = 1 To plot.PD.NumGroups

								' The group's label entry must be active (Active = 1) for the line
								' itself to be drawn, not only its label.
								If plot.XRefValsLabs.RefVals(groupIdx).RefValTxt.Active <> 1 Then
									Continue For
								End If

								' Three vertices: bottom edge, point on the curve, left edge.
								ReDim pts(2)

								' Walks backward so the first uncensored point with X <= the
								' reference is the step level in effect there. For X = 0, 5, 10
								' and a reference of 7, X = 10 is skipped and X = 5 supplies Y.
								For pointIdx = lineData(groupIdx).NumDataPoints To 1 Step -1

									If lineData(groupIdx).XYData(pointIdx).Censor <> 0 Then Continue For

									If refValues(refIdx) < lineData(groupIdx).XYData(pointIdx).X Then Continue For
									' A reference beyond the group's last X, censored or not,
									' rejects every point, so that group gets no marker.
									If refValues(refIdx) > lineData(groupIdx).XYData(lineData(groupIdx).NumDataPoints).X Then Continue For

									' A point outside the plot area ends this group's search
									' without drawing.
									If Not LineRenderer.IsInPlotArea(refValues(refIdx), lineData(groupIdx).XYData(pointIdx).Y, plot.Meta) Then
										Exit For
									End If

									' First vertex: reference x on the bottom edge, extended by
									' iExtend(2).
									px = refValues(refIdx) * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
									py = plot.Axis(0).Ref.Minimum * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY) + plot.Meta.iExtend(2)
									AxisGeometry.SetPoint(pts(0), False, CInt(px), CInt(py), bounds(groupIdx))


									' Second vertex: same x, at the matched point's Y on the
									' curve.
									px = refValues(refIdx) * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
									py = lineData(groupIdx).XYData(pointIdx).Y * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
									AxisGeometry.SetPoint(pts(1), False, CInt(px), CInt(py), bounds(groupIdx))


									' Third vertex: left edge minus iExtend(0) at the curve's Y,
									' so the last segment runs horizontally to the y-axis side.
									px = plot.Axis(3).Ref.Minimum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) - plot.Meta.iExtend(0)
									py = lineData(groupIdx).XYData(pointIdx).Y * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
									AxisGeometry.SetPoint(pts(2), False, CInt(px), CInt(py), bounds(groupIdx))

									' The group's format is chosen from the reference-line
									' settings, with the first plot line's settings passed as a
									' second source.
									lineFormat = LineRenderer.GetLineFormat(groupIdx, plot.XRefValsLine.Line, plot.PlotLines(1).PlotLine.Line)
									LineRenderer.DrawPolyline(0, lineFormat, 2, pts, bounds(groupIdx), gr)


									' The label test reads bounds(groupIdx), which was passed to
									' each SetPoint call and to the polyline draw above.
									If plot.XRefValsLabs.Active = Enums._YesNo.Yes Then

										' A label is drawn only when the marker has nonzero
										' vertical extent; it shows the curve's Y, not the
										' reference x.
										If bounds(groupIdx).YMax > bounds(groupIdx).YMin Then
											DrawReferenceLabel(False, lineData(groupIdx).XYData(pointIdx).Y, groupIdx, Enums._VertHort.Horizontal, plot.XRefValsLabs, plot.Axis(0), plot.Axis(3), plot.Meta, gr)
										End If
									End If

									' Only the first matching point per group is drawn.
									Exit For
								Next

							Next

						Next

					End If

				' Each y reference value is matched to the first point where the curve reaches it.
				' The marker runs from the left edge across to that point, then down to the bottom
				' edge.
				Case Enums._VertHort.Vertical

					If Trim(plot.YRefValsLine.Txt) <> "" Then

						ParserHelpers.ParseDistribution(plot.YRefValsLine.Txt, StringTable2.GetText(509830), -1.7E+308, 1.7E+308, refCount, refValues, parseMessage)

						ReDim Preserve refValues(refCount)

						For vRefIdx = 1 To refCount

							' Values outside the y data range (Axis(0) DataMin..DataMax) are
							' skipped for every group.
							If refValues(vRefIdx) > plot.Axis(0).Ref.DataMax Then
								Continue For
							End If

							If refValues(vRefIdx) < plot.Axis(0).Ref.DataMin Then
								Continue For
							End If

							ReDim bounds(plot.PD.NumGroups)

							For vGroupIdx = 1 To plot.PD.NumGroups

								If plot.YRefValsLabs.RefVals(vGroupIdx).RefValTxt.Active <> 1 Then
									Continue For
								End If

								ReDim pts(2)

								' Unlike the horizontal case, this search runs forward from the
								' first point.
								For vPointIdx = 1 To lineData(vGroupIdx).NumDataPoints

									If lineData(vGroupIdx).XYData(vPointIdx).Censor <> 0 Then
										Continue For
									Else
										' For PercentPlain the first point whose Y is at or below
										' the reference matches, for a falling curve; the other
										' three listed kinds want Y at or above it. With Y = 1.0,
										' 0.8, 0.5 and reference 0.6, PercentPlain matches the
										' third point.
										Select Case plot.DataType
											Case DataKind.PercentPlain
												isMatch = refValues(vRefIdx) >= lineData(vGroupIdx).XYData(vPointIdx).Y
											Case DataKind.NumberPlain, DataKind.PercentBand, DataKind.DataPercentSymbols
												isMatch = refValues(vRefIdx) <= lineData(vGroupIdx).XYData(vPointIdx).Y
										End Select
									End If


									If isMatch Then

										' A crossing outside the plot area ends this group's
										' search without drawing.
										If Not LineRenderer.IsInPlotArea(lineData(vGroupIdx).XYData(vPointIdx).X, refValues(vRefIdx), plot.Meta) Then
											Exit For
										End If


										' First vertex: left edge minus iExtend(0) at the
										' reference y.
										px = plot.Axis(3).Ref.Minimum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) - plot.Meta.iExtend(0)
										py = refValues(vRefIdx) * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
										AxisGeometry.SetPoint(pts(0), False, CInt(px), CInt(py), bounds(vGroupIdx))

										' Second vertex: the matched point's X at the reference y.
										px = lineData(vGroupIdx).XYData(vPointIdx).X * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
										py = refValues(vRefIdx) * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
										AxisGeometry.SetPoint(pts(1), False, CInt(px), CInt(py), bounds(vGroupIdx))

										' Third vertex: same X on the bottom edge plus iExtend(2),
										' so the last segment drops vertically.
										px = lineData(vGroupIdx).XYData(vPointIdx).X * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
										py = plot.Axis(0).Ref.Minimum * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY) + plot.Meta.iExtend(2)
										AxisGeometry.SetPoint(pts(2), False, CInt(px), CInt(py), bounds(vGroupIdx))

										lineFormat = LineRenderer.GetLineFormat(vGroupIdx, plot.YRefValsLine.Line, plot.PlotLines(1).PlotLine.Line)
										LineRenderer.DrawPolyline(0, lineFormat, 2, pts, bounds(vGroupIdx), gr)


										If plot.YRefValsLabs.Active = Enums._YesNo.Yes Then

											' A label needs nonzero horizontal extent; it shows
											' the matched point's X.
											If bounds(vGroupIdx).XMax > bounds(vGroupIdx).XMin Then
												DrawReferenceLabel(False, lineData(vGroupIdx).XYData(vPointIdx).X, vGroupIdx, Enums._VertHort.Vertical, plot.YRefValsLabs, plot.Axis(0), plot.Axis(3), plot.Meta, gr)
											End If
										End If

										Exit For
									End If
								Next

							Next

						Next

					End If

			End Select

			' Arrays are shrunk once all markers are drawn.
			ReDim pts(0)
			ReDim refValues(0)
			ReDim bounds(0)
			ReDim texts(0)

		Catch ex As Exception

		End Try

	End Sub
	'----------------------------------------------------------------------------
	'Do reference line labels
	'----------------------------------------------------------------------------
	Private Sub DrawReferenceLabel(ByVal drawFlag As Boolean, ByVal value As Double, ByVal groupIndex As Integer, ByVal orientation As Enums._VertHort, ByVal refVals As ChartStructures.RefValsStructure, ByVal yAxis As ChartStructures.AxisParmsType, ByVal xAxis As ChartStructures.AxisParmsType, ByVal meta As ChartStructures.MetaType, ByRef gr As Graphics)

		Dim axisEdge, valuePos As Integer
		Dim shiftH As Single
		Dim rotation As Integer
		Dim shiftV As Single
		Dim label As ChartStructures.TextLineStructure
		Dim labelText As String
		Dim textHeight, textWidth, addH, addV As Single
		Dim axisMax, axisMin As Double
		Dim groups() As ChartStructures.RefValCustomGroupStructure
		Dim groupIdx As Integer

		' Nothing is drawn unless labels are enabled and this group's entry is active.
		If refVals.Active = Enums._YesNo.Yes Then

			groups = refVals.RefVals
			groupIdx = groupIndex

			If groups(groupIdx).RefValTxt.Active <> 1 Then Exit Sub

			' Entry 0 acts as the shared default text for groups without their own font or layout,
			' so the label starts from a clone of it.
			label = refVals.RefVals(0).RefValTxt.Clone

			' A custom label is shown verbatim; otherwise the value is formatted as a number.
			If groups(groupIdx).CustomLabel = Enums._YesNo.Yes Then
				labelText = groups(groupIdx).RefValTxt.Text
			Else
				' Automatic decimals come from the range of the axis the value lies on: a vertical
				' marker labels an X value, so the x range is used, and a horizontal one uses the
				' y range.
				If refVals.Format.DecimalsAuto Then
					Select Case orientation
						Case Enums._VertHort.Vertical
							axisMin = xAxis.Ref.Minimum
							axisMax = xAxis.Ref.Maximum
						Case Enums._VertHort.Horizontal
							axisMin = yAxis.Ref.Minimum
							axisMax = yAxis.Ref.Maximum
					End Select
					LineRenderer.SetAutoDecimals(axisMin, axisMax, refVals.Format)
				Else
					refVals.Format.NumDecimals = refVals.Format.NumCustomDecimals
				End If
				' Format strings are rebuilt after the decimal count is set, before formatting.
				refVals.Format.BuildFormatStrings()
				labelText = Format(value, refVals.Format.OutNumberFormatString)
			End If
			label.Text = labelText

			' A custom font overrides font, color and transparency only.
			If groups(groupIdx).CustomFont = Enums._YesNo.Yes Then
				label.Font = groups(groupIdx).RefValTxt.Font
				label.Color = groups(groupIdx).RefValTxt.Color
				label.Transparency = groups(groupIdx).RefValTxt.Transparency
			End If

			'Txt to get width and height
			TextMeasurer.MeasureText(label, textWidth, textHeight, gr)

			' Shifts and rotation come from the group's own entry when its layout is custom,
			' otherwise from entry 0.
			If groups(groupIdx).CustomLayout = Enums._YesNo.Yes Then
				shiftV = groups(groupIdx).RefValTxt.ShiftV(0)
				shiftH = groups(groupIdx).RefValTxt.ShiftH(0)
				rotation = groups(groupIdx).RefValTxt.Rotation(0)
			Else
				shiftV = refVals.RefVals(0).RefValTxt.ShiftV(0)
				shiftH = refVals.RefVals(0).RefValTxt.ShiftH(0)
				rotation = refVals.RefVals(0).RefValTxt.Rotation(0)
			End If

			Select Case orientation

				Case Enums._VertHort.Vertical

					' Anchored at the value on x and at the y-axis minimum, the bottom.
					label.LocationH(0) = value
					label.LocationV(0) = yAxis.Ref.Minimum
					axisEdge = CInt(AxisGeometry.ToPixel(xAxis.Ref.Maximum, xAxis.Ref.Maximum, xAxis.Intercept, xAxis.Slope))
					valuePos = CInt(AxisGeometry.ToPixel(value, value, xAxis.Intercept, xAxis.Slope))

					'X shift to place text versus top
					'If too long, shift to the left
					If valuePos + textWidth + 10.0! > axisEdge Then
						addH = -(textWidth + 10.0!)
					Else
						addH = 10.0!
					End If

					' The vertical offset is the text height plus 10, less the bottom extension.
					addV = textHeight + 10.0! - meta.iExtend(2)

				Case Enums._VertHort.Horizontal

					' Anchored at the x-axis minimum and at the value on y.
					label.LocationH(0) = xAxis.Ref.Minimum
					label.LocationV(0) = value
					axisEdge = CInt(AxisGeometry.ToPixel(yAxis.Ref.Maximum, yAxis.Ref.Maximum, yAxis.Intercept, yAxis.Slope))
					valuePos = CInt(AxisGeometry.ToPixel(value, value, yAxis.Intercept, yAxis.Slope))

					' Compares the value's pixel position, less text height plus 10, against the
					' y-axis maximum's pixel. With valuePos 60, textHeight 12 and axisEdge 50, 38
					' <= 50 gives addV = -10.
					If valuePos - (textHeight + 10.0!) <= axisEdge Then
						addV = -10.0!
					Else
						addV = textHeight + 10.0!
					End If

					' The horizontal offset is 10 less the left extension.
					addH = 10 - meta.iExtend(0)

			End Select

			' User shifts are added to the computed offsets and rounded to integers.
			label.ShiftV(0) = CInt(shiftV + addV)
			label.ShiftH(0) = CInt(shiftH + addH)
			label.Rotation(0) = rotation

			' drawFlag is passed through; the calls in this module pass False.
			LineRenderer.DrawValueLabel(drawFlag, label, yAxis, xAxis, meta, gr)
		End If

	End Sub
	'----------------------------------------------------------------------------
	'Draw the point symbols of each group
	'----------------------------------------------------------------------------
	Private Sub DrawLinePlotPoints(ByVal size As Double, ByRef lineData As ChartStructures.LinePlotLineDataType, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As Graphics)

		Dim lineFormat As ChartStructures.LineStructure
		Dim groupIdx, pointIdx As Integer

		Try

			' Groups are 1-based, each getting its format from its own plot-line settings.
			For groupIdx = 1 To lineData.NumGroups
				lineFormat = LineRenderer.GetLineFormat(groupIdx, plotLine.PlotLine.Line)

				With lineData.Groups(groupIdx)
					For pointIdx = 1 To .NumDataPoints


						'test for censor
						If .XYData(pointIdx).Censor <> 0 Then Continue For
						'test for missing
						If .XYData(pointIdx).X = -1.7E+308 Or .XYData(pointIdx).Y = -1.7E+308 Then Continue For

						' Any nonzero Censor, or either coordinate at -1.7E+308, skips the symbol.
						LineRenderer.DrawPointSymbol(.XYData(pointIdx).X, .XYData(pointIdx).X, size, .XYData(pointIdx).Y, lineFormat, meta, gr)

					Next
				End With
			Next

		Catch ex As Exception
		End Try

	End Sub
	'----------------------------------------------------------------------------
	'  Single Reference Line
	'----------------------------------------------------------------------------
	Private Sub DrawReferenceLine(ByRef plot As KMPlotType, ByRef gr As Graphics)

		Dim intercept As Double
		Dim contours As LineRenderer.ContourSet
		Dim slope As Double
		Dim xRight, xLeft, yTop, yBottom As Integer
		Dim xs(), ys() As Double

		Try

			' The pixel images of the data points (0,0) and (1,1) define a y = x line in pixel
			' space. With x slope 100 and intercept 50, and y slope -80 and intercept 400, they
			' map to (50,400) and (150,320), giving slope -0.8 and intercept 440.
			ReDim xs(2)
			ReDim ys(2)
			xs(1) = plot.Meta.Intercept(plot.Meta.iX)
			ys(1) = plot.Meta.Intercept(plot.Meta.iY)
			xs(2) = plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX)
			ys(2) = plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
			slope = (ys(2) - ys(1)) / (xs(2) - xs(1))
			intercept = ys(1) - slope * xs(1)

			' Plot rectangle edges, each pushed out by its iExtend value.
			xLeft = CInt(plot.Axis(3).Ref.Minimum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) - plot.Meta.iExtend(0))
			yBottom = CInt(plot.Axis(0).Ref.Minimum * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY) + plot.Meta.iExtend(2))
			xRight = CInt(plot.Axis(3).Ref.Maximum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) + plot.Meta.iExtend(1))
			yTop = CInt(plot.Axis(0).Ref.Maximum * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY) - plot.Meta.iExtend(3))

			' The line is evaluated at the left and right edges, then clipped to the rectangle.
			xs(1) = xLeft
			ys(1) = xLeft * slope + intercept
			xs(2) = xRight
			ys(2) = xRight * slope + intercept

			LineRenderer.ClipPolygonToBounds(2, xs, ys, xLeft, xRight, yBottom, yTop, plot.Meta, contours)

			' Only the first clipped contour is drawn, from its first two points.
			With contours.Contours(1)
				LineRenderer.DrawSimpleLine(2, CInt(.Points(0).X), CInt(.Points(0).Y), CInt(.Points(1).X), CInt(.Points(1).Y), plot.RefLineSingle.Line.Group(0), gr)
			End With

		Catch ex As Exception

		End Try

	End Sub

	'---------------------------------------------------------------------
	'  If Reference Line is Active, Draw Line Across to edge
	'---------------------------------------------------------------------
	Private Sub DrawVerticalReferenceLine(ByRef plot As KMPlotType, ByVal value As Double, ByRef gr As Graphics)

		Try

			' Drawn only when value lies within the y-axis Minimum..Maximum, inclusive.
			If value <= plot.Axis(0).Ref.Maximum And value >= plot.Axis(0).Ref.Minimum Then

				Dim xs(2) As Double
				Dim ys(2) As Double

				' Both ends share the value's pixel y, so the line is horizontal from the extended
				' left edge to the extended right edge.
				xs(1) = plot.Axis(3).Ref.Minimum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) - plot.Meta.iExtend(0)
				ys(1) = value * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)
				xs(2) = plot.Axis(3).Ref.Maximum * plot.Meta.Slope(plot.Meta.iX) + plot.Meta.Intercept(plot.Meta.iX) + plot.Meta.iExtend(1)
				ys(2) = value * plot.Meta.Slope(plot.Meta.iY) + plot.Meta.Intercept(plot.Meta.iY)

				' LineAddEnds is passed along to the line drawer.
				LineRenderer.DrawExtendedLine(2, CInt(xs(1)), CInt(ys(1)), CInt(xs(2)), CInt(ys(2)), plot.RefLineSingle.Line.Group(0), plot.RefLineSingle.LineAddEnds, gr)

			End If

		Catch ex As Exception

		End Try

	End Sub
	'----------------------------------------------------------------------------
	'Draw the plot lines of each group
	'----------------------------------------------------------------------------
	Private Sub DrawLinePlotLines(ByRef lineData As ChartStructures.LinePlotLineDataType, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef defaultLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As Graphics)

		Dim lineFormat As ChartStructures.LineStructure
		Dim pointCount As Integer
		Dim xs(), ys() As Double
		Dim groupIdx, pointIdx As Integer

		Try

			For groupIdx = 1 To lineData.NumGroups

				With lineData.Groups(groupIdx)
					' Buffers sized to the group's point count; kept points are compacted into
					' indices 1..pointCount.
					ReDim xs(.NumDataPoints)
					ReDim ys(.NumDataPoints)

					pointCount = 0

					' Only a positive Censor drops a point here, and so does an X or Y of
					' -1.7E+308.
					For pointIdx = 1 To .NumDataPoints

						'do we censor this one
						If .XYData(pointIdx).Censor > 0 Then Continue For
						'Test for missing
						If .XYData(pointIdx).X = -1.7E+308 Or .XYData(pointIdx).Y = -1.7E+308 Then Continue For

						pointCount += 1
						xs(pointCount) = .XYData(pointIdx).X
						ys(pointCount) = .XYData(pointIdx).Y

					Next pointIdx

					' A group with no kept points draws nothing.
					If pointCount <= 0 Then Continue For

					' Arrays are trimmed so their upper bound equals the kept count.
					ReDim Preserve xs(pointCount)
					ReDim Preserve ys(pointCount)

					' Format sources are the group's plot line, then the default line.
					lineFormat = LineRenderer.GetLineFormat(groupIdx, plotLine.PlotLine.Line, defaultLine.PlotLine.Line)

					LineRenderer.DrawCurveWithArrows(1, pointCount, xs, ys, lineFormat, meta, gr)

				End With

			Next   'End to next group

			ReDim xs(0)
			ReDim ys(0)

		Catch ex As Exception

		End Try

	End Sub
	'----------------------------------------------------------------------------
	'Do Confidence or Comparison Intervals
	'----------------------------------------------------------------------------
	Private Sub DrawConfidenceBands(ByRef data() As ChartStructures.LinePlotDataType, ByVal numGroups As Integer, ByRef plotLine As ChartStructures.LinePlotLineType, ByRef defaultLine As ChartStructures.LinePlotLineType, ByRef meta As ChartStructures.MetaType, ByRef gr As Graphics)

		Dim lineFormat As ChartStructures.LineStructure
		Dim lowerCount, upperCount As Integer
		Dim lowerX() As Double, upperX() As Double
		Dim lowerY() As Double, upperY() As Double
		Dim groupIdx, pointIdx As Integer

		Try

			For groupIdx = 1 To numGroups


				' Upper and lower bounds get separate buffers because either can be missing at a
				' point independently of the other.
				ReDim upperX(data(groupIdx).NumDataPoints)
				ReDim lowerX(data(groupIdx).NumDataPoints)

				ReDim upperY(data(groupIdx).NumDataPoints)
				ReDim lowerY(data(groupIdx).NumDataPoints)
				upperCount = 0
				lowerCount = 0

				With data(groupIdx)
					' A positive Censor or a missing X (-1.7E+308) drops both bounds of that
					' point.
					For pointIdx = 1 To .NumDataPoints

						'Test of Censoring
						If .XYData(pointIdx).Censor > 0 Then Continue For

						'Test for missing
						If .XYData(pointIdx).X = -1.7E+308 Then Continue For

						'Test for missing
						If .XYData(pointIdx).Upper <> -1.7E+308 Then
							' A missing upper bound only skips that point. Upper values at X = 1
							' and 3 but not 2 give upperCount 2, and the curve joins X = 1 to X =
							' 3.
							upperCount += 1
							upperX(upperCount) = .XYData(pointIdx).X
							upperY(upperCount) = .XYData(pointIdx).Upper
						End If
						'Test for missing
						If .XYData(pointIdx).Lower <> -1.7E+308 Then
							lowerCount += 1
							lowerX(lowerCount) = .XYData(pointIdx).X
							lowerY(lowerCount) = .XYData(pointIdx).Lower
						End If
					Next
				End With

				' A group is skipped only when both bounds are empty; if just one is empty, that
				' curve is still drawn with count 0.
				If upperCount = 0 And lowerCount <= 0 Then Continue For
				ReDim Preserve upperX(upperCount)
				ReDim Preserve upperY(upperCount)
				ReDim Preserve lowerX(lowerCount)
				ReDim Preserve lowerY(lowerCount)

				' Format sources are the confidence line, then the plot line, then the default
				' line.
				lineFormat = LineRenderer.GetLineFormat(groupIdx, plotLine.CLLine.Line, plotLine.PlotLine.Line, defaultLine.PlotLine.Line)

				' Upper and lower bounds are drawn as two separate curves, not as a filled band.
				LineRenderer.DrawCurveWithArrows(1, upperCount, upperX, upperY, lineFormat, meta, gr)
				LineRenderer.DrawCurveWithArrows(1, lowerCount, lowerX, lowerY, lineFormat, meta, gr)

			Next

			' Buffers are shrunk after all groups are drawn.
			ReDim upperX(0)
			ReDim upperY(0)
			ReDim lowerX(0)
			ReDim lowerY(0)

		Catch ex As Exception

		End Try

	End Sub

#End Region

End Module
End Namespace 'End NameSpace
