' Configures the cross-tab table from grid cell values and runs the totals pass. The totals pass
' copies sample and variable counts from CellGrid into Totals, builds the cross-tab, reads the
' power inputs and computes paired-proportion statistics. It then sets the page title by ProcId
' and lays out and writes the report. The ErrorFlag on _crossTab is the shared signal: a nonzero
' value after ComputeCrossTab or ReadPowerInputs ends the pass before any report output.
Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

Private Sub ConfigureTable()
		_crossTab.CreateArrays()
		_crossTab.RowJustification = 0
		_crossTab.DFmt(1) = Charting.FormatHelpers.FormatString(CellGrid(457).Values(0), 0)
		_crossTab.ShowTables = 1
		_crossTab.TablesDisplayed = 1
		_crossTab.ColumnJustifyType = CellGrid(453).Values(0)
		_crossTab.ColumnWidthType = CellGrid(454).Values(0)
		_crossTab.CustomColumnWidthString = CellGrid(459).Values(0)
		_crossTab.SplitColumnHeadings = 0
	End Sub

Private Sub ComputeTotals()
		' A zero in cell 422 forces all five sample counts to zero, whatever cells 425 to 429
		' hold.
		If (CellGrid(422).Values(0) = 0) Then
			Totals.SampleSize = 0
			Totals.df = 0
			Totals.DfError = 0
			Totals.DfCorrected = 0
			Totals.ZeroCorrelations = 0
		Else
			Totals.df = CellGrid(425).Values(0)
			Totals.DfError = CellGrid(427).Values(0)
			Totals.DfCorrected = CellGrid(428).Values(0)
			Totals.ZeroCorrelations = CellGrid(429).Values(0)
			' The sum is reduced to a 0/1 indicator: counts 3, 0, 0, 0 sum to 3 and become 1,
			' while all zeros leave 0.
			Totals.SampleSize = Totals.df + Totals.DfError + Totals.DfCorrected + Totals.ZeroCorrelations
			If (Totals.SampleSize <> 0) Then
				Totals.SampleSize = 1
			End If
		End If
		If (CellGrid(430).Values(0) = 0) Then
			Totals.nvars = 0
			Totals.PartialVariables = 0
			Totals.SideRowVariables = 0
			Totals.TopRowVariables = 0
			Totals.EntireCorrelations = 0
		Else
			Totals.PartialVariables = CellGrid(433).Values(0) 'number of variables
			Totals.SideRowVariables = CellGrid(439).Values(0) 'number of matrixes or outputs
			Totals.TopRowVariables = CellGrid(440).Values(0) 'number of grouping variables
			Totals.EntireCorrelations = CellGrid(441).Values(0) 'number of indepent variables.
			' The result is a plain sum, so counts 2, 1, 0 and 1 give nvars = 4.
			Totals.nvars = Totals.PartialVariables + Totals.SideRowVariables + Totals.TopRowVariables + Totals.EntireCorrelations
		End If
		' PopulateReport runs before the error variables are reset and before ErrorFlag is
		' cleared.
		PopulateReport()
		'Error reporting variables
		Totals.NumberOfSI = 0
		Totals.CurrentRowError = 0

		Totals.TerminateFlag = CellGrid(220).Values(0)
		' Cleared here so the checks below react only to a flag raised by ComputeCrossTab or
		' ReadPowerInputs.
		_crossTab.ErrorFlag = 0

		ComputeCrossTab()

		If (_crossTab.ErrorFlag <> 0) Then
			Exit Sub
		End If
		ReadPowerInputs()
		If (_crossTab.ErrorFlag <> 0) Then
			Exit Sub
		End If
		Charting.PairedProportions.ComputePairedProportionStatistics(ColumnOptions)
		Charting.ReportSettings.LayoutSettings.FactorCh = -1
		' EndTable is called only when the layout's EntireCorrelations count is positive.
		If (Charting.ReportSettings.LayoutSettings.EntireCorrelations > 0) Then
			Charting.ReportPrinter.EndTable(_report)
		End If
		' Any other ProcId value leaves the page title as it was.
		Select Case ProcId
		Case 339
			_report.PageTitle.Title = Charting.StringTable2.GetText(791377)
		Case 351
			_report.PageTitle.Title = Charting.StringTable2.GetText(1085090)
		Case 349
			_report.PageTitle.Title = Charting.StringTable2.GetText(1085205)
		Case 350
			_report.PageTitle.Title = Charting.StringTable2.GetText(1085310)
		End Select
		LayoutReport()

		Totals.NumberOfGroups = 0

		LoadRulers()

		' The report is initialized before WriteOutput produces it.
		InitializeReport()
		WriteOutput()

	End Sub

End Class
End Namespace
