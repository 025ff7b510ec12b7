Imports Charting

Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11
	Dim ExtraValues As Object()


	Private Sub BuildNormalEquations()
		'** Calculate DesignMatrix
		ReDim DesignMatrix(CoefficientCount, WorkLength)
		For ColumnIndex = 1 To CoefficientCount
			' Each entry packs a block and a position as block*1000 + position, so 2003 means
			' position 3 of SeasonalArCoefficients. SubtractOffsets must decode it the same way.
			BlockIndex = Int(CoefficientCodes(ColumnIndex) / 1000)
			ColumnIndex2 = CoefficientCodes(ColumnIndex) - (BlockIndex * 1000)
			Select Case BlockIndex
				Case 1
					SavedCoefficient = ArCoefficients2(ColumnIndex2)
					ArCoefficients2(ColumnIndex2) = ArCoefficients2(ColumnIndex2) + PerturbationStep
				Case 2
					SavedCoefficient = SeasonalArCoefficients(ColumnIndex2)
					SeasonalArCoefficients(ColumnIndex2) = SeasonalArCoefficients(ColumnIndex2) + PerturbationStep
				Case 3
					SavedCoefficient = MaCoefficients2(ColumnIndex2)
					MaCoefficients2(ColumnIndex2) = MaCoefficients2(ColumnIndex2) + PerturbationStep
				Case Else
					SavedCoefficient = SeasonalMaCoefficients(ColumnIndex2)
					SeasonalMaCoefficients(ColumnIndex2) = SeasonalMaCoefficients(ColumnIndex2) + PerturbationStep
			End Select
			' Runs the model with only the current parameter moved by PerturbationStep. Its output
			' lands in PerturbedResiduals.
			Call ArimaModule.ForwardBackwardPass(PerturbedResiduals, WorkingSeries, BackwardResiduals, ArCoefficients2, SeasonalArCoefficients, MaCoefficients2, SeasonalMaCoefficients, SeasonLength, SeriesOffset, SeriesLength, WorkLength, EdgePadding, ArOrder2, MaOrder2, SeasonalArOrder2, SeasonalMaOrder2, ResidualSumOfSquares)
			AppHelpers.Tick()
			' Exits without restoring the perturbed parameter or finishing DesignMatrix.
			If ResidualSumOfSquares = -100 Then HandleFitFailure() : Exit Sub

			' Puts the saved value back before the next parameter is perturbed, so each row of
			' DesignMatrix reflects exactly one changed parameter.
			Select Case BlockIndex
				Case 1
					ArCoefficients2(ColumnIndex2) = SavedCoefficient
				Case 2
					SeasonalArCoefficients(ColumnIndex2) = SavedCoefficient
				Case 3
					MaCoefficients2(ColumnIndex2) = SavedCoefficient
				Case Else
					SeasonalMaCoefficients(ColumnIndex2) = SavedCoefficient
			End Select

			For ColIndex = 1 To WorkLength
				' Forward difference against the unperturbed values in PassResiduals. PerturbationStep
				' must be nonzero.
				DesignMatrix(ColumnIndex, ColIndex) = (PassResiduals(ColIndex) - PerturbedResiduals(ColIndex)) / PerturbationStep
			Next ColIndex
		Next ColumnIndex
		'** zero out CovarianceMatrix & find ScaleVector
		ReDim CovarianceMatrix(CoefficientCount, CoefficientCount), ScaleVector(CoefficientCount)
		For ColumnIndex2 = 1 To WorkLength
			For ColumnIndex = 1 To CoefficientCount
				ScaleVector(ColumnIndex) = ScaleVector(ColumnIndex) + DesignMatrix(ColumnIndex, ColumnIndex2) * PassResiduals(ColumnIndex2)
				' Only the upper triangle is summed here. The loop after this one mirrors it into
				' the lower triangle.
				For ColIndex = ColumnIndex To CoefficientCount
					CovarianceMatrix(ColumnIndex, ColIndex) = CovarianceMatrix(ColumnIndex, ColIndex) + DesignMatrix(ColumnIndex, ColumnIndex2) * DesignMatrix(ColIndex, ColumnIndex2)
				Next ColIndex
			Next ColumnIndex
		Next ColumnIndex2
		For ColumnIndex = 1 To CoefficientCount
			For ColIndex = 1 To ColumnIndex - 1
				CovarianceMatrix(ColumnIndex, ColIndex) = CovarianceMatrix(ColIndex, ColumnIndex)
			Next ColIndex
		Next ColumnIndex
	End Sub


	Private Sub SubtractOffsets()
		'** Subtract the parameter changes
		For ColumnIndex = 1 To CoefficientCount
			BlockIndex = Int(CoefficientCodes(ColumnIndex) / 1000)
			ColumnIndex2 = CoefficientCodes(ColumnIndex) - (BlockIndex * 1000)
			Select Case BlockIndex
				Case 1
					' DeltaVector(i) belongs to the parameter named by CoefficientCodes(i), the same
					' ordering used to build DesignMatrix.
					ArCoefficients2(ColumnIndex2) = ArCoefficients2(ColumnIndex2) - DeltaVector(ColumnIndex)
				Case 2
					SeasonalArCoefficients(ColumnIndex2) = SeasonalArCoefficients(ColumnIndex2) - DeltaVector(ColumnIndex)
				Case 3
					MaCoefficients2(ColumnIndex2) = MaCoefficients2(ColumnIndex2) - DeltaVector(ColumnIndex)
				Case Else
					SeasonalMaCoefficients(ColumnIndex2) = SeasonalMaCoefficients(ColumnIndex2) - DeltaVector(ColumnIndex)
			End Select
		Next ColumnIndex
	End Sub


	Private Sub WriteReport()
		'** Output covariance matrix of estimates
		ReportSettings.LayoutSettings.ReportStyle = ReportPageCount + 4
		HeaderWritten = 0
		Document.FirstSectionTitle = 1
		For ColumnIndex2 = 0 To SolveCount
			' HeaderWritten is 0 whenever a page starts, so the title and column headers are
			' written again on every page.
			If HeaderWritten = 0 Then
				HeaderWritten = 1
				Document.TitleRuler = RulerList(1)
				ReportPrinter.PrintReport(Document)
				ReportPrinter.ApplyTabsToSelection(RulerList(1), Document)
				ReportPrinter.SetPosition(Document, 1, 1)
				ReportPrinter.WriteTitle(LabelTexts(2), 0, Document)
				ReDim ExtraValues(4)
				' At most four parameter headers fit. With fewer parameters, the remaining slots
				' stay Nothing.
				For ColumnIndex = 1 To 4
					If ColumnIndex <= CoefficientCount Then
						ExtraValues(ColumnIndex) = HeaderLabels(ColumnIndex)
					End If
				Next ColumnIndex
				ReportPrinter.ApplyTabsToSelection(RulerList(7), Document)
				ReportPrinter.WriteCell(StringTable2.GetText(807781), 0, StringTable2.GetText(725614), 0, "", 0, Document)
				ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(725633), 0, StringTable2.GetText(725654), 0, ExtraValues(1), 0, ExtraValues(2), 0, ExtraValues(3), 0, ExtraValues(4), 0, Document)
				ReportPrinter.SetPosition(Document, 0, 0)
				ReportPrinter.AddSection(144, 2, SectionCount, SectionList)
			End If
			ReDim ExtraValues(4)
			' ExtraValues holds only slots 1 to 4, so ColumnCount above 4 overflows it.
			For ColIndex = 1 To ColumnCount
				ExtraValues(ColIndex) = DataTable(ColIndex + 1, ColumnIndex2 + 1)
			Next ColIndex
			ReportPrinter.WriteCell(ColumnIndex2, 0, DataTable(1, ColumnIndex2 + 1), CellWidth, DataTable(0, ColumnIndex2 + 1), CellWidth, ExtraValues(1), CellWidth, ExtraValues(2), CellWidth, ExtraValues(3), CellWidth, ExtraValues(4), CellWidth, Document)
			' Reaching MaxCount forces a new page and clears HeaderWritten so the next row
			' reprints the headers.
			If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then ReportSettings.LayoutSettings.NewPage = -1 : HeaderWritten = 0
		Next ColumnIndex2
		If Len(StopMessage) > 0 Then ReportPrinter.WriteCell(StopMessage, 0, Document)
		If InterpolationFlag = 1 Then ReportPrinter.WriteCell(StringTable2.GetText(809017), 0, Document)
		ReportPrinter.Commit(Document)
	End Sub


End Class
End Namespace
