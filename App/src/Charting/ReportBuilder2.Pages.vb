' Writes three report pages from statistics the class already holds: a header page with per-group
' summary statistics, a detail matrix of each cell's Deviations and a summary matrix of each
' cell's VarianceFactors. All three share class fields (Header, MatPrinter, Report, DisplayValues,
' ColumnHeaders, the loop counters), so each page resets what it uses before printing. Both matrix
' pages use the same printer setup and differ only in section label, column format and the cell
' array they copy.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2

	Private Sub WriteHeaderPage()
		' With 3 columns the report style becomes 7.
		ReportSettings.LayoutSettings.ReportStyle = 4 + ColumnCount
		Header.TitleRuler = _rulers(6)
		Call ReportPrinter.PrintReport(Header)
		Call ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)
		ReportPrinter.SetPosition(Header, 1, 1)
		Header.FirstSectionTitle = 1
		ReportPrinter.WriteTitle(Labels(6), 0, Header)
		ReportPrinter.AddSection(144, 6, RowLimit, SectionLists)
		ReportPrinter.ApplyTabsToSelection(_rulers(8), Header)
		ReportPrinter.SetPosition(Header, 1, 0)
		' Three blank cells before the label push it to the fourth tab stop.
		ReportPrinter.WriteCell((""), 0, (""), 0, (""), 0, Labels(23), 0, Header)
		ReportPrinter.SetPosition(Header, 1, 1)
		' These six titles line up with the six values written per group in the loop below.
		Call ReportPrinter.WriteCell(Labels(7), 0, Labels(9), 0, Labels(18), 0, Labels(20), 0, Labels(168), 0, Labels(169), 0, Header)
		ReportPrinter.SetPosition(Header, 0, 0)
		For LoopIndex = 1 To ColumnCount
			' Passes LoopIndex as both arguments and gets back the indices used to read
			' CorrelationMatrix for that group.
			MatrixPrinter.ComputeBlockPosition(LoopIndex, LoopIndex, SampleIndex, ColumnNumber)
			' Sentinel kept when the entry is not positive or there are fewer than two samples, so
			' no square root of a non-positive value and no division by zero is attempted.
			StdDev = -1.7E+308
			' Standard deviation is the square root of the entry over n - 1: an entry of 18 with
			' SampleCount 10 gives Sqrt(2), about 1.414.
			If CorrelationMatrix(SampleIndex, ColumnNumber) > 0.0# And SampleCount > 1 Then StdDev = System.Math.Sqrt(CorrelationMatrix(SampleIndex, ColumnNumber) / (SampleCount - 1))
			Call ReportPrinter.WriteCell(GroupLabels(LoopIndex), 0, SampleCount, IsDouble, Means(LoopIndex), IsDouble, StdDev, IsDouble, Maxima(LoopIndex), IsDouble, Sizes(LoopIndex), IsDouble, Header)
		Next
		ReportPrinter.Commit(Header)
	End Sub

	Private Sub WriteDetailPage()
		ReportPrinter.AddSection(115, 115, RowLimit, SectionLists)
		ReportSettings.LayoutSettings.ReportStyle = 4 + ItemCount

		MatrixPrinter.InitPrinter(MatPrinter)
		MatPrinter.Page = Header.PageTitle
		MatPrinter.SectionTitle = Labels(115)
		MatPrinter.Dbl = IsDouble
		' Six formats cover the six columns allowed by MaxColumns.
		For LoopIndex = 1 To 6
			MatPrinter.ColFormat(LoopIndex) = ColumnFormats(1)
		Next
		MatPrinter.NumHeaders = 1
		' -1 is the Visual Basic True value for these flags.
		MatPrinter.BoldHeaders = -1
		MatPrinter.UnderlineHeaders = -1
		MatPrinter.MatFormat = 1
		MatPrinter.NumRows = ItemCount + 1
		MatPrinter.NumColumns = ColumnCount2
		MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
		AppHelpers.Tick()
		MatPrinter.MaxColumns = 6
		MatPrinter.LabelRuler = _rulers(2)
		MatPrinter.DataRuler = _rulers(2)
		MatPrinter.CornerText1 = StringTable2.GetText(1137224)
		ReDim DisplayValues(ItemCount + 1)
		' Display row i shows Cells(i - 1), so rows 1 to ItemCount + 1 cover Cells(0) to
		' Cells(ItemCount).
		For LoopIndex = 1 To ItemCount + 1
			PrevIndex = LoopIndex - 1
			' Zero and values of at least 1E-08 use the format; negatives and tiny positives such
			' as 5E-09 go through CStr unformatted.
			If Cells(PrevIndex).CellValue >= 0.00000001 Or Cells(PrevIndex).CellValue = 0.0# Then
				DisplayValues(LoopIndex) = FormatHelpers.FormatNumber(Cells(PrevIndex).CellValue, ColumnFormats(2))
			Else
				DisplayValues(LoopIndex) = CStr(Cells(PrevIndex).CellValue)
			End If
		Next
		ReDim ColumnHeaders(ColumnCount2)
		For LoopIndex = 1 To ColumnCount2 : ColumnHeaders(LoopIndex) = _factors(ColumnOrder(LoopIndex)).VarName : Next

		' Row r of Report holds Cells(r - 1), matching the shift used for DisplayValues.
		ReDim Report(ItemCount + 1, ColumnCount2)
		For DataRowIndex = 1 To ItemCount + 1
			For LoopIndex = 1 To ColumnCount2
				' The detail page prints Deviations; the summary page prints VarianceFactors.
				Report(DataRowIndex, LoopIndex) = Cells(DataRowIndex - 1).Deviations(LoopIndex)
			Next
		Next
		Call MatrixPrinter.PrintMatrixTable(0, MatPrinter, Report, DisplayValues, ColumnHeaders, GroupLabels, Header)
		' Zeroes the shared Report buffer after printing while keeping its dimensions.
		Array.Clear(Report, 0, Report.Length)
	End Sub

	Private Sub WriteSummaryPage()
		ReportPrinter.AddSection(63, 63, RowLimit, SectionLists)

		ReportSettings.LayoutSettings.ReportStyle = 4 + ItemCount
		MatrixPrinter.InitPrinter(MatPrinter)
		MatPrinter.Page = Header.PageTitle
		MatPrinter.SectionTitle = Labels(63)
		MatPrinter.Dbl = IsDouble
		For LoopIndex = 1 To 6
			' Same layout as the detail page, but the summary columns use ColumnFormats(5).
			MatPrinter.ColFormat(LoopIndex) = ColumnFormats(5)
		Next
		MatPrinter.NumHeaders = 1
		MatPrinter.BoldHeaders = -1
		MatPrinter.UnderlineHeaders = -1
		MatPrinter.MatFormat = 1
		MatPrinter.NumRows = ItemCount + 1
		MatPrinter.NumColumns = ColumnCount2
		MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
		AppHelpers.Tick()
		MatPrinter.MaxColumns = 6

		MatPrinter.LabelRuler = _rulers(2)
		MatPrinter.DataRuler = _rulers(2)
		MatPrinter.CornerText1 = StringTable2.GetText(1137224)
		ReDim DisplayValues(ItemCount + 1)
		For LoopIndex = 1 To ItemCount + 1
			PrevIndex = LoopIndex - 1
			If Cells(PrevIndex).CellValue >= 0.00000001 Or Cells(PrevIndex).CellValue = 0.0# Then
				DisplayValues(LoopIndex) = FormatHelpers.FormatNumber(Cells(PrevIndex).CellValue, ColumnFormats(2))
			Else
				DisplayValues(LoopIndex) = CStr(Cells(PrevIndex).CellValue)
			End If
		Next
		ReDim ColumnHeaders(ColumnCount2)
		For LoopIndex = 1 To ColumnCount2 : ColumnHeaders(LoopIndex) = _factors(ColumnOrder(LoopIndex)).VarName : Next

		ReDim Report(ItemCount + 1, ColumnCount2)
		For DataRowIndex = 1 To ItemCount + 1
			For LoopIndex = 1 To ColumnCount2
				' Copies VarianceFactors, where the detail page copies Deviations.
				Report(DataRowIndex, LoopIndex) = Cells(DataRowIndex - 1).VarianceFactors(LoopIndex)
			Next
		Next
		Call MatrixPrinter.PrintMatrixTable(0, MatPrinter, Report, DisplayValues, ColumnHeaders, GroupLabels, Header)
		ReportPrinter.Commit(Header)
		Array.Clear(Report, 0, Report.Length)
	End Sub
End Class
End Namespace
