' Draws a plot's legend onto a Graphics surface by walking the legend's entry-order list and
' handing each code to a drawing routine for group symbols, fitted or connecting lines, extra
' lines, or extra symbols. The two overloads share this dispatch, one for bar/area plots and one
' for dose-response plots. Only the way the connecting-line array is built differs between them.
' Entries are drawn in the order EntryOrder lists them, after EntryId is reset to zero.
Imports RENLEVO
Imports System.Drawing
Namespace Charting
Partial Module LegendLayout

	''' <summary>
	''' The bar/area overload builds its connecting-line list according to the plot's CurveFitFlag.
	''' </summary>
	Public Sub DrawLegend(ByVal plotId As Integer, ByRef plot As BarAreaPlots.BAPlotType, ByRef gr As Graphics)
		Dim i As Integer

		' EntryId is cleared before any entry routine runs, so each call starts from zero rather
		' than from the last drawn value.
		plot.Legend.EntryId = 0
		' The bound is inclusive, so EntryOrder must hold at least NumEntryOrder + 1 codes. Codes
		' other than 0 to 3 match no case and are skipped.
		For i = 0 To plot.Legend.NumEntryOrder
			Select Case plot.Legend.EntryOrder(i)
				Case 0
					'plot the symbols
					DrawGroupSymbolEntries(plotId, plot.PD.NumGroups, plot.Symbols, plot.Legend, gr)
				Case 1
					'plot the connecting lines
					Dim lines(17) As ChartStructures.LineType
					' With flag 0, slots 1 to 17 hold seventeen lines. With flag 1, only eight
					' lines are assigned, in a shorter order. With flag 2, six difference and
					' limit lines are added in slots 18 to 23.
					Select Case plot.CurveFitFlag
						Case 0
							ReDim lines(17)
							lines(1) = plot.RegLine.Clone
							lines(2) = plot.ResidLine.Clone
							lines(3) = plot.CLInd.Clone
							lines(4) = plot.CLMean.Clone
							lines(5) = plot.Poly.Clone
							lines(6) = plot.Loess.Clone
							lines(7) = plot.MedSmooth.Clone
							lines(8) = plot.Spline.Clone
							lines(9) = plot.ConnLine.Clone
							lines(10) = plot.MeanLineVert.Clone
							lines(11) = plot.MeanLineHort.Clone
							lines(12) = plot.LinRegXY.Clone
							lines(13) = plot.OrthReg.Clone
							lines(14) = plot.ConBand.Clone
							lines(15) = plot.ProbEllipse.Clone
							lines(16) = plot.RobRegM.Clone
							lines(17) = plot.RobRegQ.Clone
						Case 1
							' ReDim without Preserve gives a fresh 18-slot array, so slots 9 to 17
							' stay unassigned in this case.
							ReDim lines(17)
							lines(1) = plot.RegLine.Clone
							lines(2) = plot.ResidLine.Clone
							lines(3) = plot.CLInd.Clone
							lines(4) = plot.Loess.Clone
							lines(5) = plot.Spline.Clone
							lines(6) = plot.ConnLine.Clone
							lines(7) = plot.MeanLineVert.Clone
							lines(8) = plot.MeanLineHort.Clone
						Case 2
							' The array grows to 24 slots so that index 23 is valid.
							ReDim lines(23)
							lines(1) = plot.RegLine.Clone
							lines(2) = plot.ResidLine.Clone
							lines(3) = plot.CLInd.Clone
							lines(4) = plot.CLMean.Clone
							lines(5) = plot.Poly.Clone
							lines(6) = plot.Loess.Clone
							lines(7) = plot.MedSmooth.Clone
							lines(8) = plot.Spline.Clone
							lines(9) = plot.ConnLine.Clone
							lines(10) = plot.MeanLineVert.Clone
							lines(11) = plot.MeanLineHort.Clone
							lines(12) = plot.LinRegXY.Clone
							lines(13) = plot.OrthReg.Clone
							lines(14) = plot.ConBand.Clone
							lines(15) = plot.ProbEllipse.Clone
							lines(16) = plot.RobRegM.Clone
							lines(17) = plot.RobRegQ.Clone
							lines(18) = plot.DiffLine.Clone
							lines(19) = plot.LowerLine.Clone
							lines(20) = plot.UpperLine.Clone
							lines(21) = plot.DiffCILine.Clone
							lines(22) = plot.LowerCILine.Clone
							lines(23) = plot.UpperCILine.Clone
					End Select
					' The same slot numbers reach DrawSymbolLabels whatever the flag, so a slot's
					' meaning depends on which case filled it.
					DrawSymbolLabels(plotId, plot.PD.NumGroups, lines, plot.Symbols, plot.Legend, gr)
				Case 2
					'plot the extra lines
					DrawVerticalLabels(plotId, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line, gr)
				Case 3
					'plot the extra symbols
					DrawExtraSymbolEntries(plotId, plot.Legend, plot.ExtraSymbols, gr)
			End Select
		Next i
	End Sub

	''' <summary>
	''' The dose-response overload uses the same dispatch, but its line list does not depend on a
	''' flag.
	''' </summary>
	Public Sub DrawLegend(ByVal plotId As Integer, ByRef plot As DoseResponsePlots.DRPlotType, ByRef gr As Graphics)
		Dim i As Integer

		plot.Legend.EntryId = 0
		For i = 0 To plot.Legend.NumEntryOrder
			Select Case plot.Legend.EntryOrder(i)
				Case 0
					'plot the symbols
					DrawGroupSymbolEntries(plotId, plot.PD.NumGroups, plot.Symbols, plot.Legend, gr)
				Case 1
					'plot the connecting lines
					Dim lines(19) As ChartStructures.LineType
					lines(1) = plot.DemingRegLine.Clone
					lines(2) = plot.DemingResidLine.Clone
					lines(3) = plot.DemingCLMeanLine.Clone
					lines(4) = plot.RegLine.Clone
					lines(5) = plot.CLInd.Clone
					lines(6) = plot.ConBand.Clone
					lines(7) = plot.CLMean.Clone
					lines(8) = plot.ProbEllipse.Clone
					lines(9) = plot.LinRegXY.Clone
					lines(10) = plot.OrthReg.Clone
					lines(11) = plot.RobRegM.Clone
					lines(12) = plot.RobRegQ.Clone
					lines(13) = plot.Poly.Clone
					lines(14) = plot.Loess.Clone
					lines(15) = plot.MedSmooth.Clone
					lines(16) = plot.Spline.Clone
					lines(17) = plot.ConnLine.Clone
					lines(18) = plot.MeanLineVert.Clone
					lines(19) = plot.MeanLineHort.Clone
					DrawSymbolLabels(plotId, plot.PD.NumGroups, lines, plot.Symbols, plot.Legend, gr)
				Case 2
					'plot the extra lines
					DrawVerticalLabels(plotId, plot.NumLines, plot.Legend, plot.ExtraLines, plot.Line, gr)
				Case 3
					'plot the extra symbols
					DrawExtraSymbolEntries(plotId, plot.Legend, plot.ExtraSymbols, gr)
			End Select
		Next i
	End Sub

End Module
End Namespace
