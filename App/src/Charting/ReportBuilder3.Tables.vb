' Builds and prints matrix tables for a report from shared class state: factor rows, the two
' column sets sized by HalfColumnCount, and several matrices. BuildFirstTable prints two tables of
' HalfColumnCount columns each, for consecutive row ranges of Factors. BuildExpandedTable joins
' both column sets side by side in one table. BuildBlocks splits all 2 * HalfColumnCount columns
' into page-width blocks and calls WriteResultsToPanel once per block. The procedures reuse the
' shared PrintSettings, ColumnHeaders, RowLabels and Index, so each table rebuilds them before it
' prints.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3
	
	Private Sub BuildFirstTable()
		
		' Each table follows the same order: add the section, set the style, reset PrintSettings
		' with InitPrinter, fill its fields and labels, print, then commit.
		ReportPrinter.AddSection(23, 23, PageCount, Sections)
		
		ReportSettings.LayoutSettings.ReportStyle = 4 + HalfColumnCount
		
		MatrixPrinter.InitPrinter(PrintSettings)
		PrintSettings.Page = Header.PageTitle
		With PrintSettings
			.SectionTitle = Messages(21) & StringTable2.GetText(50052) & ColumnLabelPrefix & StringTable2.GetText(50052) & Messages(22)
			.Dbl = DoubleSpacing
			For Index = 1 To 6
				.ColFormat(Index) = StringTable2.GetText(802534)
			Next Index
			.NumHeaders = 1
			.BoldHeaders = True
			.UnderlineHeaders = True
			.MatFormat = 1
			.NumColumns = HalfColumnCount
			.NumRows = OffsetRow
			.MaxRows = ReportSettings.LayoutSettings.MaxCount
			.BoldRowLabels = 1
			.MaxColumns = 5
			.LabelRuler = Rulers(8)
			.DataRuler = Rulers(8)
		End With
		
		' ReDim discards the old headers; the loops fill from 1, so element 0 stays empty.
		ReDim ColumnHeaders(HalfColumnCount)
		' Make the column labels
		For Index = 1 To HalfColumnCount
			ColumnHeaders(Index) = ColumnLabelPrefix & CStr(Index)
		Next Index
		ReDim RowLabels(OffsetRow)
		' Set up the row labels
		For Index = 1 To OffsetRow
			' The first OffsetRow factors label the rows of FirstMatrix.
			RowLabels(Index) = StorageHelper.GetVariableDisplayName(Factors(Index), FactorSeed, 0)
		Next Index
		Call MatrixPrinter.PrintMatrixTable(0, PrintSettings, FirstMatrix, RowLabels, ColumnHeaders, ColumnHeaders, Header)
		Call ReportPrinter.Commit(Header)
		
		ReportPrinter.AddSection(23, 23, PageCount, Sections)
		
		ReportSettings.LayoutSettings.ReportStyle = 4 + HalfColumnCount
		
		MatrixPrinter.InitPrinter(PrintSettings)
		PrintSettings.Page = Header.PageTitle
		With PrintSettings
			.SectionTitle = Messages(21) & StringTable2.GetText(50052) & Label & StringTable2.GetText(50052) & Messages(22)
			.Dbl = DoubleSpacing
			For Index = 1 To 6
				.ColFormat(Index) = StringTable2.GetText(802534)
			Next Index
			.NumHeaders = 1
			.BoldHeaders = True
			.UnderlineHeaders = True
			.MatFormat = 1
			.NumRows = SecondBlockSize
			.NumColumns = HalfColumnCount
			.MaxRows = ReportSettings.LayoutSettings.MaxCount
			.BoldRowLabels = 1
			.MaxColumns = 5
			.LabelRuler = Rulers(8)
			.DataRuler = Rulers(8)
		End With
		
		ReDim ColumnHeaders(HalfColumnCount)
		' Make the column labels
		For Index = 1 To HalfColumnCount
			ColumnHeaders(Index) = Label & CStr(Index)
		Next Index
		ReDim RowLabels(SecondBlockSize)
		' Set up the row labels
		For Index = 1 + OffsetRow To SecondBlockSize + OffsetRow
			RowLabels(Index - OffsetRow) = StorageHelper.GetVariableDisplayName(Factors(Index), FactorSeed, 0)
		Next Index
		Call MatrixPrinter.PrintMatrixTable(0, PrintSettings, CrossMatrix, RowLabels, ColumnHeaders, ColumnHeaders, Header)
		Call ReportPrinter.Commit(Header)
		
		' EndTable runs once, after both tables have been committed.
		Call ReportPrinter.EndTable(Header)
		
	End Sub
	
	
	Private Sub BuildExpandedTable()
		
		AppHelpers.Tick()
		ReportPrinter.AddSection(50, 50, PageCount, Sections)
		
		ReportSettings.LayoutSettings.ReportStyle = 4 + OffsetRow + SecondBlockSize
		
		MatrixPrinter.InitPrinter(PrintSettings)
		PrintSettings.Page = Header.PageTitle
		With PrintSettings
			.SectionTitle = Messages(50)
			.Dbl = DoubleSpacing
			For Index = 1 To 6
				.ColFormat(Index) = StringTable2.GetText(802534)
			Next Index
			.NumHeaders = 1
			.BoldHeaders = True
			.UnderlineHeaders = True
			.MatFormat = 1
			.NumRows = OffsetRow + SecondBlockSize
			.NumColumns = 2 * HalfColumnCount
			.MaxRows = ReportSettings.LayoutSettings.MaxCount
			.BoldRowLabels = 1
			.MaxColumns = 5
			.LabelRuler = Rulers(8)
			.DataRuler = Rulers(8)
		End With
		
		' The first HalfColumnCount headers use ColumnLabelPrefix and the rest use Label, each
		' numbered from 1; with HalfColumnCount = 3 the numbers run 1, 2, 3, then 1, 2, 3 again.
		ReDim ColumnHeaders((HalfColumnCount * 2))
		For Index = 1 To HalfColumnCount
			ColumnHeaders(Index) = ColumnLabelPrefix & CStr(Index)
		Next Index
		For Index = HalfColumnCount + 1 To HalfColumnCount + HalfColumnCount
			ColumnHeaders(Index) = Label & CStr(Index - HalfColumnCount)
		Next Index
		
		ReDim RowLabels(OffsetRow + SecondBlockSize)
		For Index = 1 To OffsetRow + SecondBlockSize
			RowLabels(Index) = StorageHelper.GetVariableDisplayName(Factors(Index), FactorSeed, 0)
		Next Index
		
		' Set up the Matrix array to be printed.
		ReDim ExpandedMatrix(OffsetRow + SecondBlockSize, (HalfColumnCount * 2))
		' Left columns copy SourceMatrix directly, while right columns skip ColumnOffset columns.
		' With HalfColumnCount = 3 and ColumnOffset = 4, expanded column 4 reads source column 5
		' and column 6 reads source column 7.
		For ColumnIndex = 1 To OffsetRow + SecondBlockSize
			For ColumnIndex2 = 1 To 2 * HalfColumnCount
				If ColumnIndex2 <= HalfColumnCount Then
					ExpandedMatrix(ColumnIndex, ColumnIndex2) = SourceMatrix(ColumnIndex, ColumnIndex2)
				Else
					ExpandedMatrix(ColumnIndex, ColumnIndex2) = SourceMatrix(ColumnIndex, ColumnIndex2 + ColumnOffset - HalfColumnCount)
				End If
			Next ColumnIndex2
		Next ColumnIndex
		
		Call MatrixPrinter.PrintMatrixTable(0, PrintSettings, ExpandedMatrix, RowLabels, ColumnHeaders, ColumnHeaders, Header)
		Call ReportPrinter.Commit(Header)
		Call ReportPrinter.EndTable(Header)
		
	End Sub
	
	Private Sub BuildBlocks()
		
		' Scores are computed only when CompletedFlag is 0, and nothing is printed if that step
		' set ErrorMessage.
		If CompletedFlag = 0 Then
			ComputeCanonicalScores()
			If Len(ErrorMessage) > 0 Then Exit Sub
		End If
		
		' Initialize some variables
		BlockSize = 6 ' Six columns per page.
		' The headers are built the same way as in the expanded table, and WriteResultsToPanel
		' picks from them by BlockFirst and BlockLast.
		ReDim ColumnHeaders(HalfColumnCount * 2)
		For Index = 1 To HalfColumnCount
			ColumnHeaders(Index) = ColumnLabelPrefix & CStr(Index)
		Next Index
		For Index = 1 To HalfColumnCount
			ColumnHeaders(Index + HalfColumnCount) = Label & CStr(Index)
		Next Index
		
		' Initialize the loop counters
		
		If 2 * HalfColumnCount <= BlockSize Then
			' One set of column headings will be enough.
			BlockFirst = 1
			' With HalfColumnCount = 3, all six columns fit one block, 1 to 6.
			BlockLast = HalfColumnCount * 2
			WriteResultsToPanel()
		ElseIf HalfColumnCount <= BlockSize Then
			' With HalfColumnCount = 5, ten columns exceed six, so each column set gets its own
			' block: 1 to 5, then 6 to 10.
			BlockFirst = 1
			BlockLast = HalfColumnCount
			WriteResultsToPanel()
			BlockFirst = 1 + HalfColumnCount
			BlockLast = HalfColumnCount * 2
			WriteResultsToPanel()
		Else
			' With HalfColumnCount = 8, the blocks are 1 to 6, 7 to 12, and 13 to 16, because the
			' last block is clamped to the column count.
			For BlockStart = 1 To 2 * HalfColumnCount Step BlockSize
				BlockFirst = BlockStart
				BlockLast = BlockStart + BlockSize - 1
				If BlockLast > 2 * HalfColumnCount Then BlockLast = 2 * HalfColumnCount
				WriteResultsToPanel()
			Next BlockStart
		End If
		
		AppHelpers.Tick()
	End Sub
End Class
End Namespace
