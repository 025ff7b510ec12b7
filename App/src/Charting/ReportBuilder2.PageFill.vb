' Each of the three routines fills one report section in the same order: it registers the section
' with ReportPrinter.AddSection, sets the report style, resets MatPrinter with
' MatrixPrinter.InitPrinter and then sets its properties, builds the arrays, prints them with
' MatrixPrinter.PrintMatrixTable and finishes with ReportPrinter.Commit(Header). FillSummaryPage
' turns each entry of Cells into one row of fit statistics and aggregates. FillShortPage prints
' Correlations as a square table. FillDetailPage prints Eigenvalues beside the transposed
' Eigenvectors. They share class fields such as MatPrinter, Header, Labels, ColumnFormats,
' GroupLabels and the loop counters.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2
	
	Private Sub FillSummaryPage()
		
		' The second argument, 29, is the same Labels index that is used for the section title
		' below. FillShortPage uses 12 and FillDetailPage uses 79 in the same way.
		Call ReportPrinter.AddSection(29, 29, RowLimit, SectionLists)
		
		' The style grows with the row count. For example, 3 items give style 7.
		ReportSettings.LayoutSettings.ReportStyle = 4 + ItemCount
		
		Call MatrixPrinter.InitPrinter(MatPrinter)
		
		MatPrinter.Page = Header.PageTitle
		MatPrinter.SectionTitle = Labels(29)
		MatPrinter.Dbl = IsDouble
		' The five column formats follow Report's columns: R-squared, spread, sum of squares, mean
		' and maximum. The mean and the maximum share ColumnFormats(5).
		MatPrinter.ColFormat(1) = ColumnFormats(3)
		MatPrinter.ColFormat(2) = ColumnFormats(4)
		MatPrinter.ColFormat(3) = ColumnFormats(1)
		MatPrinter.ColFormat(4) = ColumnFormats(5)
		MatPrinter.ColFormat(5) = ColumnFormats(5)
		MatPrinter.NumHeaders = 1
		MatPrinter.BoldHeaders = -1
		MatPrinter.UnderlineHeaders = -1
		
		MatPrinter.MatFormat = 1
		' The row count matches the data loops, which run from 1 to ItemCount + 1. The five
		' columns match ColumnHeaders and the second dimension of Report.
		MatPrinter.NumRows = ItemCount + 1
		MatPrinter.NumColumns = 5
		MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
		
		Call AppHelpers.Tick()
		
		MatPrinter.MaxColumns = 6
		
		MatPrinter.LabelRuler = _rulers(2)
		MatPrinter.DataRuler = _rulers(2)
		
		MatPrinter.CornerText1 = StringTable2.GetText(1137224)
		' Index 0 stays unused. Row LoopIndex reads Cells(LoopIndex - 1), so Cells must cover
		' indexes 0 to ItemCount.
		DisplayValues = New String(ItemCount + 1) {}
		LoopIndex = 1
		Do While LoopIndex <= ItemCount + 1
			PrevIndex = LoopIndex - 1
			' Values of at least 1E-08, or exactly zero, use ColumnFormats(2). Negative values and
			' tiny positive values such as 1E-09 fall through to plain CStr.
			If Cells(PrevIndex).CellValue >= 0.00000001 Or Cells(PrevIndex).CellValue = 0.0# Then
				DisplayValues(LoopIndex) = FormatHelpers.FormatNumber(Cells(PrevIndex).CellValue, ColumnFormats(2))

			Else
				DisplayValues(LoopIndex) = CStr(Cells(PrevIndex).CellValue)
			End If
			LoopIndex = LoopIndex + 1
		Loop 
		
		ChartColumnCount = 5
		ColumnHeaders = New String(ChartColumnCount) {}
		
		ColumnHeaders(1) = StringTable2.GetText(748708)
		ColumnHeaders(2) = StringTable2.GetText(755524)
		ColumnHeaders(3) = StringTable2.GetText(1075362)
		ColumnHeaders(4) = StringTable2.GetText(1075369)
		ColumnHeaders(5) = StringTable2.GetText(1075384)
		Report = New Double(ItemCount + 1, ChartColumnCount) {}
		DataRowIndex = 1
		Do While DataRowIndex <= ItemCount + 1
			PrevRowIndex = DataRowIndex - 1
			Report(DataRowIndex, 1) = Cells(PrevRowIndex).RSquared
			Report(DataRowIndex, 2) = Cells(PrevRowIndex).ResidualSpread
			SumOfSquares = 0.0#
			' Seeding the maximum with element 1 instead of 0 keeps the result right when every
			' factor is negative.
			MaxValue = Cells(PrevRowIndex).VarianceFactors(1)
			Sum = 0.0#
			For LoopIndex = 1 To ColumnCount2

				CurrentValue = Cells(PrevRowIndex).VarianceFactors(LoopIndex)
				Sum = Sum + CurrentValue
				If MaxValue < CurrentValue Then
					MaxValue = CurrentValue
				End If
				' The sum of squares comes from Deviations, not VarianceFactors. For example, deviations 1
				' and -2 give 5.
				SumOfSquares = SumOfSquares + Cells(PrevRowIndex).Deviations(LoopIndex) ^ 2.0#

			Next 
			Report(DataRowIndex, 3) = SumOfSquares
			' This is the mean of the factors. For example, factors 2 and 4 give 3. If
			' ColumnCount2 is zero, the loop never runs and the Double division 0/0 gives NaN.
			Report(DataRowIndex, 4) = Sum / ColumnCount2
			Report(DataRowIndex, 5) = MaxValue
			DataRowIndex = DataRowIndex + 1
		Loop 
		
		Call MatrixPrinter.PrintMatrixTable(0, MatPrinter, Report, DisplayValues, ColumnHeaders, GroupLabels, Header)
		
		Call ReportPrinter.Commit(Header)
		
		' Clearing zeroes the elements after the table has been printed and committed. The array
		' keeps its size.
		System.Array.Clear(Report, 0, Report.Length)
	End Sub
	
	Private Sub FillShortPage()
		
		Call ReportPrinter.AddSection(156, 12, RowLimit, SectionLists)
		
		ReportSettings.LayoutSettings.ReportStyle = 4 + ColumnCount
		
		Call MatrixPrinter.InitPrinter(MatPrinter)
		
		MatPrinter.Page = Header.PageTitle
		MatPrinter.SectionTitle = Labels(12)
		MatPrinter.Dbl = IsDouble
		
		' All six column formats get the same format text, because every cell holds the same kind
		' of value.
		For LoopIndex = 1 To 6
			MatPrinter.ColFormat(LoopIndex) = StringTable2.GetText(802534)
		Next 
		MatPrinter.NumHeaders = 1
		MatPrinter.BoldHeaders = -1
		MatPrinter.UnderlineHeaders = -1
		
		MatPrinter.MatFormat = 1
		' The table is ColumnCount by ColumnCount, with one row and one column for each group.
		MatPrinter.NumRows = ColumnCount
		MatPrinter.NumColumns = ColumnCount
		
		MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
		MatPrinter.MaxColumns = 6
		
		MatPrinter.LabelRuler = _rulers(2)
		MatPrinter.DataRuler = _rulers(2)
		
		' The square table uses GroupLabels for row keys, titles and headers, so Correlations must
		' be at least ColumnCount by ColumnCount.
		Call MatrixPrinter.PrintMatrixTable(0, MatPrinter, Correlations, GroupLabels, GroupLabels, GroupLabels, Header)
		
		Call ReportPrinter.Commit(Header)
		
	End Sub
	
	Private Sub FillDetailPage()
		
		ReportSettings.LayoutSettings.ReportStyle = 4 + ColumnCount
		
		Call MatrixPrinter.InitPrinter(MatPrinter)
		
		' Eigenvalues and Eigenvectors must cover indexes 1 to ColumnCount2 in every dimension.
		RowCount = ColumnCount2
		MatPrinter.SectionTitle = Labels(79)
		
		Call ReportPrinter.AddSection(158, 79, RowLimit, SectionLists)
		MatPrinter.Page = Header.PageTitle
		MatPrinter.Dbl = IsDouble
		
		' FixedColumn also sets the shift in the eigenvector write below, so changing it moves
		' those columns.
		MatPrinter.FixedColumn = 1
		MatPrinter.FixedColumnLabel1 = Labels(77)
		MatPrinter.FixedColumnFormat = StringTable2.GetText(802553)
		
		MatPrinter.NumRows = RowCount
		MatPrinter.NumColumns = RowCount
		
		MatPrinter.MaxRows = ReportSettings.LayoutSettings.MaxCount
		MatPrinter.MaxColumns = 5
		
		MatPrinter.ColFormat(1) = ColumnFormats(6)
		MatPrinter.ColFormat(2) = ColumnFormats(6)
		MatPrinter.ColFormat(3) = ColumnFormats(6)
		MatPrinter.ColFormat(4) = ColumnFormats(6)
		MatPrinter.ColFormat(5) = ColumnFormats(6)
		MatPrinter.NumHeaders = 1
		MatPrinter.BoldHeaders = -1
		MatPrinter.UnderlineHeaders = -1
		
		MatPrinter.MatFormat = 1
		
		MatPrinter.LabelRuler = _rulers(3)
		MatPrinter.DataRuler = _rulers(3)
		
		MatPrinter.CornerText1 = Labels(74)
		' These arrays use indexes 1 to RowCount, and index 0 stays unused, matching GroupLabels
		' and Eigenvalues.
		RowKeys = New String(RowCount) {}
		RowTitles = New String(RowCount) {}
		' Column 1 holds the eigenvalue, so eigenvector entries are shifted right by FixedColumn. That needs
		' RowCount + 1 columns.
		ReportMatrix = New Double(RowCount, RowCount + 1) {}
		For RowIndex2 = 1 To RowCount
			If (RowIndex2 = ColumnCount2 + 1) Then
				RowTitles(RowIndex2) = Labels(32)
			Else
				RowTitles(RowIndex2) = GroupLabels(RowIndex2)
			End If
			RowKeys(RowIndex2) = Format(RowIndex2, "")
			ReportMatrix(RowIndex2, 1) = Eigenvalues(RowIndex2)
			For ColumnIndex = 1 To RowCount
				If Eigenvalues(ColumnIndex) > 0.0# Then
					' This write is transposed: Eigenvectors(r, c) goes to row c, column r + 1. For
					' example, Eigenvectors(2, 3) lands at (3, 3). Entries whose eigenvalue is not
					' positive stay 0.0.
					ReportMatrix(ColumnIndex, RowIndex2 + MatPrinter.FixedColumn) = Eigenvectors(RowIndex2, ColumnIndex)
				End If
			Next 
		Next 
		
		' RowTitles is passed both as the row titles and as the column headers, so the eigenvector
		' columns carry the same group names as the rows.
		Call MatrixPrinter.PrintMatrixTable(0, MatPrinter, ReportMatrix, RowKeys, RowTitles, RowTitles, Header)
		
		' Clear Arrays Needed For Resizing
		
		System.Array.Clear(RowTitles, 0, RowTitles.Length)
		System.Array.Clear(RowKeys, 0, RowKeys.Length)
		
		Call ReportPrinter.Commit(Header)
	End Sub
End Class
End Namespace
