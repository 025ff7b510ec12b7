' Builds two report tables, one row per item. Each method resets the report layout from ItemCount,
' writes a title, registers a section, sets tab rulers and header rows, then writes the item rows
' and commits. BuildWrappedSection lists each item's name together with prefixed variants that
' RotationEncoder reduces. BuildStatisticsReport writes a summary row of grand mean and scale,
' then lists the items by the absolute size of their effect estimates.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder
	
	Private Sub BuildWrappedSection()
		ReportSettings.LayoutSettings.ReportStyle = 5 + ItemCount
		ReportPrinter.PrintReport(Report)
		ReportPrinter.SetPosition(Report, 1, 1)
		Report.FirstSectionTitle = 1
		ReportPrinter.WriteTitle(_labels(3), 0, Report)
		ReportPrinter.AddSection(1, 3, _sectionIndex, Sections)
		ReportPrinter.Commit(Report)
		ReportPrinter.ApplyTabsToSelection(_rulers(5), Report)
		ReportPrinter.WriteCell(StringTable2.GetText(529864), 0, StringTable2.GetText(847084), 0, Report)
		ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(910094), 0, Report)
		ReportPrinter.SetPosition(Report, 0, 0)
		' A MaxLength of exactly 100 is replaced by FactorCount, and the result is the length
		' limit for every variant below.
		If MaxLength = 100 Then
			MaxLength = FactorCount
		End If
		ReDim Descriptions2(ItemCount)
		' Slot 1 holds the term's own name, and at most DefiningWordCount encoded alternatives follow it.
		ReDim Candidates(DefiningWordCount + 1)
		ColumnWidth = 6
		For FirstRank = 1 To ItemCount
			' Counting starts at 1 because slot 1 already holds the item's own name.
			GridColumns = 1
			Candidates(1) = ColumnNames(FirstRank)
			For GridRows = 1 To DefiningWordCount
				CandidateWord = DefiningWords(GridRows) & ColumnNames(FirstRank)
				RotationEncoder.ReduceEffectWord(CandidateWord)
				' A variant is kept only if its reduced form fits within MaxLength and is not just
				' the bare name again.
				If Len(CandidateWord) <= MaxLength And CandidateWord <> ColumnNames(FirstRank) Then
					GridColumns = GridColumns + 1
					Candidates(GridColumns) = CandidateWord
				End If
			Next
			If GridColumns = 0 Then
				Descriptions2(FirstRank) = ""
			ElseIf GridColumns = 1 Then
				Descriptions2(FirstRank) = Candidates(GridColumns)
			Else
				MatchCount = 0
				' Candidates are joined from shortest to longest, and equal lengths keep their
				' slot order. For example, with MaxLength 3, a name "AB" and variants "ABC" and
				' "A" give "A", "AB" and "ABC" in that order. A candidate longer than MaxLength,
				' even the name itself, is left out of the join.
				For Iterations = 1 To MaxLength
					For Decimals = 1 To GridColumns
						If Len(Candidates(Decimals)) = Iterations Then
							MatchCount = MatchCount + 1
							If MatchCount = 1 Then
								Descriptions2(FirstRank) = Candidates(Decimals)
							Else
								Descriptions2(FirstRank) = Descriptions2(FirstRank) & StringTable2.GetText(181242) & Candidates(Decimals)
							End If
						End If
					Next
				Next
			End If
			' Items flagged in Indices get an extra marker text while Horizon is positive. An
			' empty description is replaced by a separate text instead.
			If Horizon > 0 AndAlso Indices(FirstRank) = 1 Then
				If Descriptions2(FirstRank) = "" Then
					Descriptions2(FirstRank) = StringTable2.GetText(714283)
				Else
					Descriptions2(FirstRank) = Descriptions2(FirstRank) & StringTable2.GetText(910115)
				End If
			End If
			ReportPrinter.WriteCell(CStr(FirstRank), 0, Descriptions2(FirstRank), 0, Report)
		Next
		ReportPrinter.Commit(Report)
	End Sub

	Private Sub BuildStatisticsReport()
		ReportSettings.LayoutSettings.ReportStyle = 4 + ItemCount
		ReportPrinter.PrintReport(Report)
		ReportPrinter.SetPosition(Report, 1, 1)
		Report.FirstSectionTitle = 1
		ReportPrinter.WriteTitle(_labels(4) & StringTable2.GetText(50052) & Factors(1).VarName, 0, Report)
		ReportPrinter.AddSection(1, 4, _sectionIndex, Sections)
		ReportPrinter.Commit(Report)
		ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
		ReportPrinter.SetPosition(Report, 0, 0)
		ReportPrinter.SetPosition(Report, 1, 1)
		ReportPrinter.ApplyTabsToSelection(_rulers(4), Report)
		ReportPrinter.WriteCell(StringTable2.GetText(529864), 0, StringTable2.GetText(529864), 0, "", 0, "", 0, StringTable2.GetText(756746), 0, StringTable2.GetText(127550), 0, Report)
		ReportPrinter.WriteCell(StringTable2.GetText(528569), 0, StringTable2.GetText(64941), 0, StringTable2.GetText(910130), 0, StringTable2.GetText(910143), 0, StringTable2.GetText(713192), 0, StringTable2.GetText(267634), 0, Report)
		ReportPrinter.SetPosition(Report, 0, 0)
		' With no samples the scale prints as 0, which avoids dividing by zero.
		If _sampleCount > 0 Then
			Scale = Math.Sqrt(ErrorMeanSquare / _sampleCount)
		Else
			Scale = 0
		End If
		ReportPrinter.WriteCell(StringTable2.GetText(5584), 0, StringTable2.GetText(910156), 0, "", 0, "", 0, FormatHelpers.FormatNumber(GrandMean, NumberFormat), Alignment, FormatHelpers.FormatNumber(Scale, NumberFormat), Alignment, Report)
		If ErrorMeanSquare > 0 Then
			' This is twice the scale printed above, from the same ErrorMeanSquare and _sampleCount. For
			' example, ErrorMeanSquare 50 and 8 samples give 2.5 above and 5 here. Every ranked row
			' repeats this value.
			Scale = Math.Sqrt(4 * ErrorMeanSquare / _sampleCount)
		Else
			Scale = 0
		End If
		ReDim Breaks(ItemCount)
		ReDim AbsoluteValues(ItemCount)
		For ListIndex = 1 To ItemCount
			AbsoluteValues(ListIndex) = Math.Abs(EffectEstimates(ListIndex))
		Next
		' Breaks receives item indices ordered by AbsoluteValues. The loop below reads Breaks from
		' its last entry back to its first.
		RankUtilities.SortIndices2(ItemCount, AbsoluteValues, Breaks)
		For ListIndex = 1 To ItemCount
			' FirstRank is shared state, and NormalizeItem runs before the row is written, which
			' uses Caption2.
			FirstRank = Breaks(ItemCount - ListIndex + 1)
			NormalizeItem()
			ReportPrinter.WriteCell(CStr(FirstRank), 0, Caption2, 0, FormatHelpers.FormatNumber(MinusMeans(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(PlusMeans(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(EffectEstimates(FirstRank), NumberFormat), Alignment, FormatHelpers.FormatNumber(Scale, NumberFormat), Alignment, Report)
		Next
		' The working arrays are emptied once every row has been written.
		Array.Clear(AbsoluteValues, 0, AbsoluteValues.Length)
		Erase Breaks
		ReportPrinter.Commit(Report)
	End Sub
End Class
End Namespace
