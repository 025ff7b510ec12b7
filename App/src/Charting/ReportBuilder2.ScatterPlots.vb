' Builds two scatter plots of per-item results by group and computes a correlation matrix with its
' eigenvalues, all through fields shared across the partial class. Each plot method reads its
' settings from fixed ResultRows entries and fills one point per row and group, for rows 0 through
' ItemCount and groups 1 through ColumnCount2. It then hands the array to
' ChartHelpers.ShowScatterPlot. The two plot methods differ only in their settings rows, their
' captions and whether Y comes from Deviations or VarianceFactors. ComputeEigenSystem scales
' CorrelationMatrix entries by the square roots of their diagonals into Correlations and then
' decomposes it.
Imports System.Math

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2

	Private Sub BuildFirstScatterPlot()
		Dim inParms As ChartStructures.SpInParmsType
		inParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
		inParms.VariableLabels = CInt(ResultRows(210).Values(0))
		inParms.EditInteractive = CInt(ResultRows(45).Values(0))
		Dim plotArray() As ChartStructures.PlotArrayType
		Dim i As Integer
		With ResultRows(44)
			inParms.PlotSubType = .PlotSubType
			inParms.ShowRadiusPct = .ShowRadiusPct
			inParms.ShowAlpha = .ShowAlpha
			inParms.ShowNoInt = .ShowNoInt
		End With
		' One point per group for each of the ItemCount + 1 rows; for example, 4 items and 3
		' groups give 15 points.
		TotalRows = (ItemCount + 1) * ColumnCount2
		inParms.Overlay = 0
		inParms.NumGroups = ColumnCount2
		ReDim inParms.GroupName(ColumnCount2)
		For i = 1 To ColumnCount2
			inParms.GroupName(i) = GroupLabels(i)
		Next
		inParms.NumRows = TotalRows
		inParms.OutMsg = StringTable2.GetText(581045)
		inParms.Labels.XVar = StringTable2.GetText(413393)
		inParms.Labels.YVar = StringTable2.GetText(1137116)
		inParms.Labels.X = inParms.Labels.XVar
		inParms.Labels.Y = inParms.Labels.YVar
		' The title joins a caption with the label of the group at LastGroupIndex.
		inParms.Labels.T = StringTable2.GetText(1075205) & GroupLabels(LastGroupIndex)
		inParms.Labels.G = StringTable2.GetText(527551)
		inParms.Labels.T1 = ""
		inParms.Labels.T2 = ""
		inParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
		inParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2
		' plotArray is filled from index 1, so index 0 stays unused and an upper bound of NumRows
		' fits the last point exactly.
		ReDim plotArray(inParms.NumRows)
		PlotRowCount = 0
		For CellValue = 0 To ItemCount
			If CellValue = 0 Then
				' Row 0 has no X of its own, so it is placed at a tenth of the first item's X. For
				' example, Cells(1).CellValue = 5 gives X = 0.5. Its Y values still come from
				' Cells(0).
				PlotX = Cells(1).CellValue / 10
			Else
				PlotX = Cells(CellValue).CellValue
			End If
			For LoopIndex = 1 To ColumnCount2
				' The counter is raised before each write, which keeps the array 1-based.
				PlotRowCount = PlotRowCount + 1
				With plotArray(PlotRowCount)
					.X = PlotX
					.Group = LoopIndex
					.Y = Cells(CellValue).Deviations(LoopIndex)
					.W = 1
					.F = 1
					.Text = ""
				End With
			Next
		Next
		AppHelpers.Tick()
		If PlotRowCount > 0 Then
			' NumRows is reset to the count actually filled, which here equals TotalRows.
			inParms.NumRows = PlotRowCount
			ChartHelpers.ShowScatterPlot(inParms, plotArray, ResultLabelIndex, ResultNames, ResultRows(44).Values(0), _panelForm)
		End If
	End Sub

	Private Sub BuildSecondScatterPlot()
		Dim inParms As ChartStructures.SpInParmsType
		inParms.Formtype = BRAVATRO.Enums._FormType.ScatPlotFrm1
		inParms.VariableLabels = CInt(ResultRows(210).Values(0))
		inParms.EditInteractive = CInt(ResultRows(53).Values(0))
		Dim plotArray() As ChartStructures.PlotArrayType
		Dim i As Integer
		With ResultRows(52)
			inParms.PlotSubType = .PlotSubType
			inParms.ShowRadiusPct = .ShowRadiusPct
			inParms.ShowAlpha = .ShowAlpha
			inParms.ShowNoInt = .ShowNoInt
		End With
		TotalRows = (ItemCount + 1) * ColumnCount2
		inParms.Overlay = 0
		inParms.NumGroups = ColumnCount2
		ReDim inParms.GroupName(ColumnCount2)
		For i = 1 To ColumnCount2
			inParms.GroupName(i) = GroupLabels(i)
		Next
		inParms.NumRows = TotalRows
		inParms.OutMsg = StringTable2.GetText(581068)
		inParms.Labels.XVar = StringTable2.GetText(413393)
		' Here the Y axis is named after the group at LastGroupIndex rather than after a fixed
		' caption.
		inParms.Labels.YVar = GroupLabels(LastGroupIndex)
		inParms.Labels.X = inParms.Labels.XVar
		inParms.Labels.Y = inParms.Labels.YVar
		inParms.Labels.T = StringTable2.GetText(1137153) & inParms.Labels.YVar
		inParms.Labels.G = StringTable2.GetText(527551)
		inParms.Labels.T1 = ""
		inParms.Labels.T2 = ""
		inParms.Labels.XVarDataType = ValueModule.DataKind.Ascending2
		inParms.Labels.YVarDataType = ValueModule.DataKind.Ascending2
		ReDim plotArray(inParms.NumRows)
		PlotRowCount = 0
		For CellValue = 0 To ItemCount
			If CellValue = 0 Then
				' Same offset as the first plot: row 0 sits at a tenth of Cells(1).CellValue.
				PlotX = Cells(1).CellValue / 10
			Else
				PlotX = Cells(CellValue).CellValue
			End If
			For LoopIndex = 1 To ColumnCount2
				PlotRowCount = PlotRowCount + 1
				With plotArray(PlotRowCount)
					.X = PlotX
					.Group = LoopIndex
					' VarianceFactors takes the place of the first plot's Deviations; the point
					' layout is the same.
					.Y = Cells(CellValue).VarianceFactors(LoopIndex)
					.W = 1
					.F = 1
					.Text = ""
				End With
			Next
		Next
		AppHelpers.Tick()
		If PlotRowCount > 0 Then
			inParms.NumRows = PlotRowCount
			ChartHelpers.ShowScatterPlot(inParms, plotArray, ResultLabelIndex, ResultNames, ResultRows(52).Values(0), _panelForm)
		End If
	End Sub

	Private Sub ComputeEigenSystem()
		ReDim Correlations(ColumnCount, ColumnCount)
		ReDim SumsOfSquares(ColumnCount)
		RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, Labels(16))
		For OuterIndex = 1 To ColumnCount
			' PivotColumn and PivotRow are then used as the storage position of diagonal element
			' (OuterIndex, OuterIndex) in CorrelationMatrix.
			MatrixPrinter.ComputeBlockPosition(OuterIndex, OuterIndex, PivotColumn, PivotRow)
			' Progress ticks only every 50 columns so large matrices don't tick on each pass.
			If OuterIndex Mod 50 = 0 Then
				AppHelpers.Tick()
			End If
			MatrixValue = CorrelationMatrix(PivotColumn, PivotRow)
			' Diagonal values below Tolerance, including negative ones, count as zero, so the
			' square root below never sees a negative product.
			If MatrixValue < ReportSettings.Tolerance Then
				MatrixValue = 0
			End If
			SumsOfSquares(OuterIndex) = MatrixValue
			' Only the upper triangle is computed and then mirrored, so Correlations stays
			' symmetric.
			For InnerIndex = OuterIndex To ColumnCount
				MatrixPrinter.ComputeBlockPosition(OuterIndex, InnerIndex, RowIndexB, ColIndexA)
				MatrixPrinter.ComputeBlockPosition(InnerIndex, InnerIndex, RowIndexA, KIndex)
				' DegreesOfFreedom comes only from the last diagonal element.
				If OuterIndex = ColumnCount And InnerIndex = ColumnCount Then
					DegreesOfFreedom = CorrelationMatrix(RowIndexB, ColIndexA)
				End If
				DiagonalValue = CorrelationMatrix(RowIndexA, KIndex)
				If DiagonalValue < ReportSettings.Tolerance Then
					DiagonalValue = 0
				End If
				' For example, diagonals 4 and 9 give a denominator of 6, so an off-diagonal value
				' of 3 becomes 0.5.
				Denominator = MatrixValue * DiagonalValue
				If Denominator < ReportSettings.Tolerance Then
					Denominator = 0
				Else
					Denominator = Sqrt(Denominator)
				End If
				Numerator = CorrelationMatrix(RowIndexB, ColIndexA)
				If Abs(Numerator) < ReportSettings.Tolerance Then
					Numerator = 0
				End If
				' With a zero denominator, the entry keeps the zero that the ReDim gave it.
				If Denominator > 0 Then
					Correlations(OuterIndex, InnerIndex) = Numerator / Denominator
					Correlations(InnerIndex, OuterIndex) = Correlations(OuterIndex, InnerIndex)
				End If
			Next
		Next
		AppHelpers.Tick()
		ReDim Eigenvalues(ColumnCount2)
		ReDim Eigenvectors(ColumnCount2, ColumnCount2)
		MatrixPrinter.EigenDecompose(ColumnCount2, 1, Correlations, Eigenvalues, Eigenvectors)
		For LoopIndex = 1 To ColumnCount2
			' Negative eigenvalues are clamped to zero. SignFlipped is set to 1 here but never
			' cleared, so it stays 1 once any clamping has happened.
			If Eigenvalues(LoopIndex) < 0 Then
				Eigenvalues(LoopIndex) = 0
				SignFlipped = 1
			End If
		Next
		AppHelpers.Tick()
	End Sub

End Class
End Namespace
