' Builds a contour surface by evaluating a term-by-term expression over a grid of two chosen
' variables. The other variables are held at fixed values, and the resulting X/Y/Z points go to
' ContourRenderer. RunContourCalculation runs the calculation steps in order, stores R squared,
' and uses ClampSmallDifferences to fill per-term sums of squares. WriteNotes can append a
' probability plot of the sorted, non-missing SeriesArray09 values. All members share state
' through class fields, such as the bin counts, axis indexes and coefficient arrays.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

	''' <summary>
	''' Returns d+1 up to 99, then coarser steps: 100 gives 110, 109 gives 200, 110 gives 250, 114
	''' gives 450, 115 gives 500. Any other value above 99 returns 0, the default of e. The ByRef
	''' argument is not changed.
	''' </summary>
	Function NextStepSize(ByRef d As Integer) As Integer
		Dim e As Integer
		If d <= 99 Then
			Return d + 1
		End If
		Select Case d
			Case 100 To 109
				e = (d - 89) * 10
			Case 110 To 114
				e = 50 * (d - 105)
			Case 115
				e = 500
		End Select
		Return e
	End Function
	Private Sub ConfigureContourPlot()
		ScatterPlotArray(2).NumItems = 400
		TextOption23 = TextArray07(IntOption78)
		TextOption22 = TextArray07(IntOption79)
		TextOption21 = TextArray07(_slotCount)
		ScatterPlotArray(2).SunFlower.NumXBins = IntOption90
		ScatterPlotArray(2).SunFlower.NumYBins = IntOption89
		ScatterPlotArray(2).SunFlower.NumZBins = IntOption88
		ScatterPlotArray(2).SunFlower.Active = GraphItemArray(125).Options(0)

		' Decimal settings are read from GraphItemArray at index variable*4+10, so variable 3 uses
		' item 22.
		ScatterInputB.vdecimals = GraphItemArray(IntOption79 * 4 + 10).Options(0)
		ScatterInputB.hdecimals = GraphItemArray(IntOption78 * 4 + 10).Options(0)

		ScatterPlotArray(2).PlotData.XMin = _slotMinimums(IntOption78)
		ScatterPlotArray(2).PlotData.XMax = _slotMaximums(IntOption78)
		ScatterPlotArray(2).PlotData.YMin = _slotMinimums(IntOption79)
		ScatterPlotArray(2).PlotData.YMax = _slotMaximums(IntOption79)
		PlotCalculations.ComputeAxisScale(ScatterPlotArray(2).PlotData.XMin, ScatterPlotArray(2).PlotData.XMax, ScatterPlotArray(2).PlotData.XMin, ScatterPlotArray(2).PlotData.XMax, 0)
		PlotCalculations.ComputeAxisScale(ScatterPlotArray(2).PlotData.YMin, ScatterPlotArray(2).PlotData.YMax, ScatterPlotArray(2).PlotData.YMin, ScatterPlotArray(2).PlotData.YMax, 0)
		ScatterPlotArray(2).PlotData.XAxisSet = 0
		ScatterPlotArray(2).PlotData.YAxisSet = 0
		ScatterPlotArray(2).PlotData.ZAxisSet = 0

		' Text limits for each axis are applied after the automatic scale, and the ranges are
		' widened only after that.
		PlotCalculations.ApplyAxisLimits(TextArray04(IntOption79), TextArray05(IntOption79), ScatterPlotArray(2).PlotData.YMin, ScatterPlotArray(2).PlotData.YMax, ScatterPlotArray(2).PlotData.YAxisSet)
		PlotCalculations.ApplyAxisLimits(TextArray04(IntOption78), TextArray05(IntOption78), ScatterPlotArray(2).PlotData.XMin, ScatterPlotArray(2).PlotData.XMax, ScatterPlotArray(2).PlotData.XAxisSet)
		PlotCalculations.ExpandAxisRange(ScatterPlotArray(2).PlotData.YMin, ScatterPlotArray(2).PlotData.YMax, 0)
		PlotCalculations.ExpandAxisRange(ScatterPlotArray(2).PlotData.XMin, ScatterPlotArray(2).PlotData.XMax, 0)

		' Sets the grid cell size, for example a Y range of 0 to 10 with 20 bins gives 0.5, so row
		' 0 is centred at 0.25.
		RealOption73 = (ScatterPlotArray(2).PlotData.YMax - ScatterPlotArray(2).PlotData.YMin) / IntOption89
		RealOption72 = (ScatterPlotArray(2).PlotData.XMax - ScatterPlotArray(2).PlotData.XMin) / IntOption90

		IntOption77 = IntOption89 * IntOption90
		ScatterPlotArray(2).PlotData.N = IntOption77
		IntOption75 = 0
		AppHelpers.Tick()

		' The arrays hold IntOption77+1 slots, and the counter is incremented before each store,
		' so data fills slots 1 to N.
		ReDim SeriesArray27(IntOption77)
		ReDim SeriesArray28(IntOption77)
		ReDim SeriesArray29(IntOption77)

		For IntOption74 = 0 To IntOption89 - 1
			RealOption71 = RealOption73 * (IntOption74 + 0.5) + ScatterPlotArray(2).PlotData.YMin
			AppHelpers.Tick()
			For IntOption73 = 0 To IntOption90 - 1
				IntOption75 = IntOption75 + 1
				RealOption70 = RealOption72 * (IntOption73 + 0.5) + ScatterPlotArray(2).PlotData.XMin

				PlotArrayA = PlotArrayB
				PlotArrayA.X = RealOption70
				PlotArrayA.Y = RealOption71
				' Builds the evaluation point: the X and Y variables take the cell centre, and
				' every other variable takes SeriesArray04 unless it holds the -1.7E+308 sentinel,
				' in which case it takes SeriesArray03.
				ReDim SeriesArray01(_size)
				For IntOption104 = 1 To _size
					If IntOption104 = IntOption78 Then
						SeriesArray01(IntOption104) = RealOption70
					ElseIf IntOption104 = IntOption79 Then
						SeriesArray01(IntOption104) = RealOption71
					Else
						If SeriesArray04(IntOption104) = -1.7E+308 Then
							SeriesArray01(IntOption104) = SeriesArray03(IntOption104)
						Else
							SeriesArray01(IntOption104) = SeriesArray04(IntOption104)
						End If
					End If
				Next IntOption104
				' Starts the sum from coefficient 0 and adds each term in turn.
				RealOption69 = SeriesArray16(0)
				For IntOption103 = 1 To IntOption72

					' A four-character label is read as variable, power, variable, power using
					' single digits. For example, "1223" gives coefficient*x1^2*x2^3, and a third
					' digit of 0 leaves out the second factor.
					If Len(Labels(IntOption103)) = 4 Then
						IntOption71 = CInt(Val(Mid(Labels(IntOption103), 1, 1)))
						IntOption70 = CInt(Val(Mid(Labels(IntOption103), 2, 1)))
						IntOption69 = CInt(Val(Mid(Labels(IntOption103), 3, 1)))
						IntOption68 = CInt(Val(Mid(Labels(IntOption103), 4, 1)))
						RealOption68 = SeriesArray16(IntOption103)
						For IntOption67 = 1 To IntOption70
							RealOption68 = RealOption68 * SeriesArray01(IntOption71)
						Next IntOption67
						If IntOption69 > 0 Then
							For IntOption67 = 1 To IntOption68
								RealOption68 = RealOption68 * SeriesArray01(IntOption69)
							Next IntOption67
						End If
						RealOption69 = RealOption69 + RealOption68
					Else
						' Labels of any other length multiply the coefficient by the stored
						' SeriesArray21 value, not by the grid point.
						RealOption69 = RealOption69 + SeriesArray16(IntOption103) * SeriesArray21(IntOption103)
					End If
				Next IntOption103
				PlotArrayA.Z = RealOption69
				' ZMin and ZMax only ever widen here, so their starting values come from before
				' this loop.
				If RealOption69 < ScatterPlotArray(2).PlotData.ZMin Then
					ScatterPlotArray(2).PlotData.ZMin = RealOption69
				End If
				If RealOption69 > ScatterPlotArray(2).PlotData.ZMax Then
					ScatterPlotArray(2).PlotData.ZMax = RealOption69
				End If
				SeriesArray27(IntOption75) = PlotArrayA.X
				SeriesArray28(IntOption75) = PlotArrayA.Y
				SeriesArray29(IntOption75) = PlotArrayA.Z
			Next IntOption73
		Next IntOption74
		LabelSubstitutesValue.T = StringTable2.GetText(1174466)
		LabelSubstitutesValue.X = TextOption23
		LabelSubstitutesValue.XVar = TextOption23
		LabelSubstitutesValue.Y = TextOption22
		LabelSubstitutesValue.YVar = TextOption22
		LabelSubstitutesValue.Z = TextOption21
		LabelSubstitutesValue.ZVar = TextOption21

		ContourRenderer.EditContourPlot(ContourSubTypeValue, IntOption75, SeriesArray27, SeriesArray28, SeriesArray29, LabelSubstitutesValue, IntOption112, TextArray09, IntOption115, IntOption114, GraphItemArray, _panelForm)
	End Sub
	Private Sub WriteNotes()
		With _panelForm
			RichTextHelper.AppendNote(.RichTextBox_Notes, _messageTexts(21))
		End With
		' The probability plot is built only when the flag in IntArray15(1) is set.
		If IntArray15(1) Then
			IntOption116 = 84
			IntOption117 = 85
			RunRecursion()
			ReDim _sortOrder(_rowCount)

			RankUtilities.SortIndices2(_rowCount, SeriesArray09, _sortOrder)

			' The array is sized for rows minus missing rows, and is filled from index 1 in sorted
			' order.
			ReDim SeriesArray22(_rowCount - _missingRowCount)
			IntOption64 = 0
			For IntOption75 = 1 To _rowCount
				' Every 1000 rows, a progress note is written and AppHelpers.Tick is called.
				If IntOption75 Mod 1000 = 0 Then
					AppHelpers.Tick()
					With _panelForm
						RichTextHelper.AppendNote(.RichTextBox_Notes, StringTable2.GetText(1174505) & IntOption75)
					End With

				End If

				' Skips the -1.7E+308 sentinel so that missing values do not enter the plot.
				If SeriesArray09(_sortOrder(IntOption75)) <> -1.7E+308 Then
					IntOption64 = IntOption64 + 1
					SeriesArray22(IntOption64) = SeriesArray09(_sortOrder(IntOption75))
				End If
			Next IntOption75

			' At least two values are needed before the plot is shown.
			If IntOption64 > 1 Then
				PlotDialogs.ShowProbabilityPlot(GraphItemArray(IntOption116), GraphItemArray(IntOption117), IntOption105, IntOption112, TextArray09, IntOption64, SeriesArray22, TextArray07(_slotCount), _panelForm, 1, 0)
			End If
		End If
		AppHelpers.Tick()
	End Sub
	Private Sub RunContourCalculation()
		BuildLabels()

		' Stops if BuildLabels set an error message, so no later step runs on bad labels.
		If Len(_errorMessage) > 0 Then
			Exit Sub
		End If

		IntOption72 = IntOption63
		IntOption62 = _size - 1
		ColumnCount = 1 + IntOption72

		SolveTableau()


		If IntOption98 = 1 Then
			RealOption67 = RealOption74
		Else
			RealOption67 = -1
		End If
		ProcessCodes()
		' For example, a residual of 20 against a total of 100 gives an R squared of 0.8.
		_rSquared = 1 - Matrix03(IntOption60, IntOption59) / _totalSS
		InitializeMatrices()
		ClampSmallDifferences()
		Solve()

	End Sub
	Private Sub ClampSmallDifferences()
		' For each term with an assignment above -1, records the absolute gap between Matrix03 and
		' Matrix02 at the same cell. The reading sits between two InvertBasis calls, and gaps
		' below ReportSettings.Tolerance are stored as 0.
		For IntOption58 = 1 To IntOption72
			If Assignments(IntOption58) > -1 Then
				InvertBasis()
				_termSS(IntOption58) = Math.Abs(Matrix03(IntOption60, IntOption59) - Matrix02(IntOption60, IntOption59))
				If _termSS(IntOption58) < ReportSettings.Tolerance Then
					_termSS(IntOption58) = 0
				End If
				InvertBasis()
			End If

		Next IntOption58

	End Sub


End Class
End Namespace
