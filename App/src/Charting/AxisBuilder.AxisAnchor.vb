' Places a chart axis and styles the plot area for charts drawn with the Nevron chart library.
' ApplyAxisAnchor reads up to two crossing entries from the axis parameters. It turns them into
' either a cross anchor, which ties the axis to positions on two other axes, or a dock anchor,
' which pins it to a fixed edge zone of the plot. The ApplyPlotStyle overloads paint the control
' background, its frame, the chart interior and the root panel margins. The contour overload
' copies its settings into a plot data record and hands it to the general overload.
Namespace Charting
Partial Module AxisBuilder

	''' <summary>
	''' Each axis side has two partner axes, held in slots 1 and 2, and the crossing entries are
	''' matched to those slots in order. The axes collection is indexed by the integer value of a
	''' StandardAxis.
	''' </summary>
	Public Sub ApplyAxisAnchor(ByVal side As AxisSide, ByVal axisParms As ChartStructures.AxisParmsType, ByRef axis As Nevron.Chart.NAxis, ByRef axes As Nevron.Chart.NAxisCollection)
		Dim aligns(2) As Nevron.HorzAlign

		Dim crossingParts(0) As String
		' The parts are read from index 1 upward, and partCount limits how many of the two slots
		' get an entry. A slot with no entry keeps both of its sentinels.
		Dim partCount As Integer = LineParser.GetColumnCount(axisParms.CrossesAxis, StringTable2.GetText(76844), crossingParts)

		Dim centerWords(1) As String : centerWords(0) = StringTable2.GetText(535782) : centerWords(1) = StringTable2.GetText(535795)
		Dim nearWords(3) As String : nearWords(0) = StringTable2.GetText(535808) : nearWords(1) = StringTable2.GetText(535823) : nearWords(2) = StringTable2.GetText(513106) : nearWords(3) = StringTable2.GetText(535830)
		Dim farWords(3) As String : farWords(0) = StringTable2.GetText(535843) : farWords(1) = StringTable2.GetText(535858) : farWords(2) = StringTable2.GetText(513144) : farWords(3) = StringTable2.GetText(535865)
		Dim crossValues(2) As Double

		Dim offset As New Nevron.GraphicsCore.NLength(0)

		Dim needsCrossAnchor As Boolean = False
		Dim hasCrossing As Boolean = False
		For idx As Integer = 1 To 2
			' -1.7E+308 marks that no numeric crossing was given and -1 marks that no alignment
			' word was given; both sentinels are tested again further down.
			crossValues(idx) = -1.7E+308
			aligns(idx) = -1

			If partCount >= idx Then
				' The part is upper-cased before the numeric test and the word lookups, and
				' Contains compares whole strings exactly. A part that matches no list leaves its
				' slot unset, the same as a missing part.
				crossingParts(idx) = UCase$(crossingParts(idx))
				If IsNumeric(crossingParts(idx)) Then
					crossValues(idx) = MathHelper.ReadDouble(crossingParts(idx))
					' Only a number or a center word needs a cross anchor. Near and far words
					' alone can be met by docking, so they set only hasCrossing.
					needsCrossAnchor = True
					hasCrossing = True
				ElseIf centerWords.Contains(crossingParts(idx)) Then
					aligns(idx) = Nevron.HorzAlign.Center
					needsCrossAnchor = True
					hasCrossing = True
				ElseIf nearWords.Contains(crossingParts(idx)) Then
					aligns(idx) = Nevron.HorzAlign.Left
					hasCrossing = True
				ElseIf farWords.Contains(crossingParts(idx)) Then
					aligns(idx) = Nevron.HorzAlign.Right
					hasCrossing = True
				End If
			End If
		Next

		If hasCrossing Then
			If needsCrossAnchor Then
				Dim anchor As Object = New Nevron.Chart.NCrossAxisAnchor()
				Dim crossings(2) As Object
				Dim crossAxes(2) As Nevron.Chart.StandardAxis

				' The anchor orientation follows the axis side, and the two partner axes are the
				' ones the axis crosses. For example, Left2 is vertical and crosses PrimaryX and
				' Depth.
				Select Case side
					Case AxisSide.Left2, AxisSide.MeanYFill
						anchor = New Nevron.Chart.NCrossAxisAnchor(Nevron.Chart.AxisOrientation.Vertical)
						crossAxes(1) = Nevron.Chart.StandardAxis.PrimaryX
						crossAxes(2) = Nevron.Chart.StandardAxis.Depth
					Case AxisSide.MeanXLine, AxisSide.Bottom2
						anchor = New Nevron.Chart.NCrossAxisAnchor(Nevron.Chart.AxisOrientation.Horizontal)
						crossAxes(1) = Nevron.Chart.StandardAxis.PrimaryY
						crossAxes(2) = Nevron.Chart.StandardAxis.Depth
					Case AxisSide.Front
						anchor = New Nevron.Chart.NCrossAxisAnchor(Nevron.Chart.AxisOrientation.Depth)
						crossAxes(1) = Nevron.Chart.StandardAxis.PrimaryX
						crossAxes(2) = Nevron.Chart.StandardAxis.PrimaryY
				End Select

				Dim defaultAlign As Nevron.HorzAlign
				Select Case side
					Case AxisSide.Left2, AxisSide.MeanXLine, AxisSide.Front
						defaultAlign = Nevron.HorzAlign.Left
					Case AxisSide.MeanYFill, AxisSide.Bottom2
						defaultAlign = Nevron.HorzAlign.Right
				End Select

				For idx As Integer = 1 To 2
					' For example, with side Left2 and parts "5" and a near word, slot 1 becomes a
					' value crossing at 5 on PrimaryX. Slot 2 becomes a model crossing on Depth,
					' aligned Left with zero offset. A slot with neither value nor word falls back
					' to the side's default alignment.
					If crossValues(idx) <> -1.7E+308 Then
						crossings(idx) = New Nevron.Chart.NValueAxisCrossing(axes(CInt(crossAxes(idx))), crossValues(idx))
					Else
						If aligns(idx) <> -1 Then
							crossings(idx) = New Nevron.Chart.NModelAxisCrossing(axes(CInt(crossAxes(idx))), aligns(idx), offset)
						Else
							crossings(idx) = New Nevron.Chart.NModelAxisCrossing(axes(CInt(crossAxes(idx))), defaultAlign, offset)
						End If
					End If

					' The crossing is added through late-bound member names taken from the string
					' table, so the members used depend on those table entries.
					CallByName(CallByName(anchor, StringTable2.GetText(535872), CallType.Get), StringTable2.GetText(325104), CallType.Method, crossings(idx))
				Next
				axis.Anchor = anchor
			Else
				Dim defaultAlign As Nevron.HorzAlign
				Select Case side
					Case AxisSide.Left2, AxisSide.MeanXLine, AxisSide.Front
						defaultAlign = Nevron.HorzAlign.Left
					Case AxisSide.MeanYFill, AxisSide.Bottom2
						defaultAlign = Nevron.HorzAlign.Right
				End Select
				' Unset slots take the side's default alignment, so each of the four left/right
				' combinations maps to exactly one dock zone. For example, Left2 with only a far
				' word in slot 1 gives Right then Left, which is FrontRight.
				If aligns(1) = -1 Then
					aligns(1) = defaultAlign
				End If
				If aligns(2) = -1 Then
					aligns(2) = defaultAlign
				End If

				Dim dockZone As Nevron.Chart.AxisDockZone
				Select Case side
					Case AxisSide.Left2, AxisSide.MeanYFill
						If aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.FrontLeft
						ElseIf aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.BackLeft
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.FrontRight
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.BackRight
						End If
					Case AxisSide.MeanXLine, AxisSide.Bottom2
						If aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.FrontBottom
						ElseIf aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.BackBottom
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.FrontTop
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.BackTop
						End If
					Case AxisSide.Front
						If aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.BottomLeft
						ElseIf aligns(1) = Nevron.HorzAlign.Left And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.TopLeft
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Left Then
							dockZone = Nevron.Chart.AxisDockZone.BottomRight
						ElseIf aligns(1) = Nevron.HorzAlign.Right And aligns(2) = Nevron.HorzAlign.Right Then
							dockZone = Nevron.Chart.AxisDockZone.TopRight
						End If
				End Select
				axis.Anchor = New Nevron.Chart.NDockAxisAnchor(dockZone, True)
			End If
		Else
			' With no recognised crossing entry at all, each side docks to a fixed zone of its
			' own.
			Dim dockZone As Nevron.Chart.AxisDockZone
			Select Case side
				Case AxisSide.Left2
					dockZone = Nevron.Chart.AxisDockZone.FrontLeft
				Case AxisSide.MeanYFill
					dockZone = Nevron.Chart.AxisDockZone.BackRight
				Case AxisSide.MeanXLine
					dockZone = Nevron.Chart.AxisDockZone.FrontBottom
				Case AxisSide.Bottom2
					dockZone = Nevron.Chart.AxisDockZone.BackTop
				Case AxisSide.Front
					dockZone = Nevron.Chart.AxisDockZone.BottomRight
			End Select
			axis.Anchor = New Nevron.Chart.NDockAxisAnchor(dockZone, True)
		End If
	End Sub

	Public Sub ApplyPlotStyle(ByVal plotData As ChartStructures.PlotDataType, ByRef chart As Nevron.Chart.NChart, ByRef chartControl As Nevron.Chart.WinForm.NChartControl)
		' Paint background
		Dim fillColor As Color
		Dim transparency As Integer
		If plotData.ShowBackgroundFill <> 0 Then
			' The stored transparency is turned into an alpha value for the colour and is also
			' passed on separately. When the fill is off, the colour is fully transparent and the
			' transparency is 100.
			fillColor = Color.[FromArgb](AxisRangeCalculator.TransparencyToAlpha(plotData.BackgroundTransparency), plotData.BackgroundFill.SolidColor)
			transparency = plotData.BackgroundTransparency
		Else
			fillColor = Color.[FromArgb](0, Color.Transparent)
			transparency = 100
		End If
		ApplyFillStyle(fillColor, transparency, chartControl.BackgroundStyle.FillStyle)

		Dim frameWidth As Integer = 0
		If plotData.ShowBackgroundFrame <> 0 Then
			' The frame colour and transparency always come from the group selected by Grp. Only
			' the width drops to 0 when the frame is hidden.
			frameWidth = plotData.BackgroundFrame.Group(plotData.BackgroundFrame.Grp).Style.Width
		End If
		ApplyFrameStyle(plotData.BackgroundFrame.Group(plotData.BackgroundFrame.Grp).Fill.SolidColor, plotData.BackgroundFrame.Group(plotData.BackgroundFrame.Grp).Transparency, frameWidth, chartControl.BackgroundStyle.FrameStyle)

		' Paint interior fill
		If plotData.ShowInteriorFill <> 0 Then
			' Unlike the background, the interior colour is used as stored, with no alpha
			' conversion; its transparency is passed only as the separate argument.
			fillColor = plotData.InteriorFill.SolidColor
			transparency = plotData.InteriorTransparency
		Else
			fillColor = Color.Transparent
			transparency = 100
		End If
		ApplyFillStyle(fillColor, transparency, chart.BackgroundFillStyle)

		' Margins
		chartControl.Document.RootPanel.Margins = CreateMargins(plotData.Margin(0), plotData.Margin(3), plotData.Margin(1), plotData.Margin(2))
	End Sub

	Public Sub ApplyPlotStyle(ByVal contourData As ContourRenderer.ContourPlotDataType, ByRef chart As Nevron.Chart.NChart, ByRef chartControl As Nevron.Chart.WinForm.NChartControl)
		Dim plotData As New ChartStructures.PlotDataType

		' Initialize sets defaults first, so any field not copied below keeps its initial value.
		plotData.Initialize()

		plotData.ShowBackgroundFill = contourData.ShowBackgroundFill
		plotData.BackgroundTransparency = contourData.BackgroundTransparency
		plotData.BackgroundFill = CType(contourData.BackgroundFill.Clone(), ChartStructures.FillStructure)

		plotData.ShowBackgroundFrame = contourData.ShowBackgroundFrame
		plotData.BackgroundFrame = CType(contourData.BackgroundFrame.Clone(), ChartStructures.LineGroupsStructure)

		plotData.ShowInteriorFill = contourData.ShowInteriorFill
		plotData.InteriorTransparency = contourData.InteriorTransparency
		plotData.InteriorFill = CType(contourData.InteriorFill.Clone(), ChartStructures.FillStructure)

		' A missing contour margin array leaves the margins that Initialize set.
		If contourData.Margin IsNot Nothing Then
			plotData.Margin = CType(contourData.Margin.Clone(), Integer())
		End If

		' All painting goes through the general overload, so both chart kinds follow the same
		' fill, frame and margin rules.
		ApplyPlotStyle(plotData, chart, chartControl)
	End Sub

End Module
End Namespace
