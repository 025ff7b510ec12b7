' Holds the state of one panel procedure that works from a two-by-two table of counts and sets up
' its report output. Run is the entry point: it keeps the panel's records, the panel and the
' procedure number in fields, copies the four table counts from records 1 to 4 into the analysis
' input, allocates the rulers, and then calls ConfigureTable and ComputeTotals in that order.
' PopulateReport turns record values into a column index, a threshold and number formats on Totals
' and ColumnOptions. LoadRulers sets tab stops on two of the rulers, so both depend on Run having
' filled CellGrid and _rulers first.
Namespace BRAVATRO
Partial Public NotInheritable Class Props2corr2014

	Private FormatMode As Integer
	Private ReportTitle As String
	Private Panel As PanelFrm
	Private Caption As String
	Private Footnote As String
	Private Subtitle As String
	Private Heading As String
	Private _report As Charting.PlotData.HeType
	Private _crossTab As Charting.CrossTabModule.CrossTab22Type
	Private ColumnOptions As Charting.Context.ColumnOptionsType
	''' <summary>
	''' Shares the array passed to Run and is indexed by cell number; each setting is read from
	''' Values(0) of its cell.
	''' </summary>
	Private CellGrid() As Charting.PlotData.VariableInfo
	Private _rowValues() As Object
	Private RowCount As Integer
	''' <summary>
	''' Analysis settings and the four counts; the column index and threshold are written both here
	''' and on InputValues, so the two stay equal.
	''' </summary>
	Private Totals As Charting.Statistics.AnalysisInput
	Private Tolerance As Double
	Private Labels() As String
	Private _rulers() As Charting.PlotData.RulerType
	Private ColumnCount As Integer
	Private SectionLists() As Charting.PlotData.SectionListType
	Private Indices() As Integer
	Private PageNumber As Integer
	Private Offset As Integer
	Private Scale As Double
	Private Layout As Charting.PlotData.AnalysisRow
	Private PlotFiles() As String
	Private Units As String
	Private PlotCount As Integer
	Private IsEnabled As Boolean
	Private MinWidth As Integer
	Private PlotSettingsCell As Integer
	Private PlotEditCell As Integer
	Private Widths() As Integer
	Private ProcId As Integer

	' The rulers of the output sections: ruler 1 for the section titles, ruler 2 for the title
	' lines (the tables set their own rulers from preset widths).
	Private Sub LoadRulers()
		' The second argument matches the seven nonzero positions that follow, and the trailing
		' zeros fill the unused places.
		Charting.ReportPrinter.SetTabStops(_rulers(1), 7, 0.5, 2, 2.75, 3.75, 4.75, 5.75, 6.75, 0, 0, 0, 0, 0, 0, 0)
		Charting.ReportPrinter.SetTabStops(_rulers(2), 7, 0.5, 1.5, 2.75, 4.0#, 5.25, 6.5, 7.0#, 0, 0, 0, 0, 0, 0, 0)
	End Sub

	Private Sub PopulateReport()

		' A positive cell 91 turns the column choice on, and otherwise the index is 0. With cell
		' 43 at 2, the index becomes 3; CInt rounds halves to even.
		If CellGrid(91).Values(0) > 0 Then
			Totals.ColumnIndex = CInt(CellGrid(43).Values(0) + 1)
			Totals.InputValues.ColumnIndex = CInt(CellGrid(43).Values(0) + 1)
		Else
			Totals.ColumnIndex = 0
			Totals.InputValues.ColumnIndex = 0
		End If

		' Only the magnitude is kept, so -0.05 and 0.05 both give a threshold of 0.05.
		Totals.Threshold = System.Math.Abs(Charting.MathHelper.ReadDouble(CellGrid(44).Values(0)))
		Totals.InputValues.Threshold = System.Math.Abs(Charting.MathHelper.ReadDouble(CellGrid(44).Values(0)))

		With Totals
			' Each format comes from its cell's value and FormatMode, and the same cells feed
			' Totals and ColumnOptions, so their shared formats always agree.
			.VarianceFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(457).Values(0), FormatMode)
		End With

		With Totals
			.CovarianceFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(456).Values(0), FormatMode)
		End With

		With Totals
			.LabelFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(20).Values(0), FormatMode)
		End With

		With Totals
			.CountFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(7).Values(0), FormatMode)
		End With

		With Totals
			.MeanFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(19).Values(0), FormatMode)
		End With

		With Totals
			' Reads cell 20, the same cell as LabelFormat, so these two formats always match.
			.DeviationFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(20).Values(0), FormatMode)
		End With

		With Totals
			.ConstantFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(15).Values(0), FormatMode)
		End With

		With ColumnOptions
			.VarianceFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(457).Values(0), FormatMode)
		End With

		With ColumnOptions
			.ConstantFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(15).Values(0), FormatMode)
		End With

		With ColumnOptions
			.CountFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(7).Values(0), FormatMode)
		End With

		With ColumnOptions
			.MeanFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(19).Values(0), FormatMode)
		End With

		With ColumnOptions
			.LabelFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(20).Values(0), FormatMode)
		End With

		With ColumnOptions
			.DetailFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(508).Values(0), FormatMode)
		End With

		With ColumnOptions
			.SummaryFormat = Charting.FormatHelpers.GetNumberFormat(CellGrid(509).Values(0), FormatMode)
		End With

	End Sub


	''' <summary>
	''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
	''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
	''' their order (reading and set-up first).
	''' </summary>
	Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
		' Arrays are references, so CellGrid sees any later change the caller makes to the
		' records.
		CellGrid = Records
		Panel = Frm
		ProcId = ProcIdNum
		' The four counts of the paired table, as the panel's labels read them (cells 1 to 4).
		Totals.InputValues.Cell11 = Charting.MathHelper.ReadDouble(Records(1).Values(0)) : Totals.InputValues.Value1 = Totals.InputValues.Cell11
		Totals.InputValues.Cell12 = Charting.MathHelper.ReadDouble(Records(2).Values(0)) : Totals.InputValues.Value2 = Totals.InputValues.Cell12
		Totals.InputValues.Cell21 = Charting.MathHelper.ReadDouble(Records(3).Values(0)) : Totals.InputValues.Value3 = Totals.InputValues.Cell21
		Totals.InputValues.Cell22 = Charting.MathHelper.ReadDouble(Records(4).Values(0)) : Totals.InputValues.Value4 = Totals.InputValues.Cell22
		' Gives indices 0 to 15. LoadRulers uses 1 and 2 and would throw a NullReferenceException
		' if called before this allocation.
		ReDim _rulers(15)
		' Runs only after the counts and rulers are in place.
		ConfigureTable()
		ComputeTotals()
	End Sub
End Class
End Namespace
