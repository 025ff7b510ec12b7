' Renders two paged tables with one row per index from 0 through ColumnCount2, filled from the
' Cells entries. RenderMainReport sets the group at GroupIndex beside entry 0, while
' RenderNotesReport shows that group alone and can also build a running text of its coefficients
' and GroupLabels. Both share _linesOnPage, _cellValues and Header with the rest of the class. A
' zero line count triggers a fresh page header, and a page closes with Commit and WriteFooterNotes
' once the count reaches MaxCount or the last index is written. Each method sets ReportStyle
' before AddSection and before any output.
Imports VB = Microsoft.VisualBasic

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2
	
	Private Sub RenderMainReport()
		' ReportStyle grows with ColumnCount, so a ColumnCount of 3 gives style 12.
		ReportSettings.LayoutSettings.ReportStyle = 9 + ColumnCount
		_linesOnPage = 0
		ReportPrinter.AddSection(145, 13, RowLimit, SectionLists)
		Header.FirstSectionTitle = 1
		For LoopIndex = 0 To ColumnCount2
			' The line count is zero at the start and after every page break, so the header block
			' is reprinted at the top of each page.
			If _linesOnPage = 0 Then
				Header.TitleRuler = _rulers(7)
				AppHelpers.Tick()
				ReportPrinter.PrintReport(Header)
				ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)
				ReportPrinter.SetPosition(Header, 1, 1)
				ReportPrinter.WriteTitle((Labels(13) + Summary), 0, Header)
				ReportPrinter.ApplyTabsToSelection(_rulers(7), Header)
				ReportPrinter.SetPosition(Header, 1, 0)
				ReportPrinter.WriteCell((""), 0, (Labels(35)), 0, (Labels(35)), 0, (Labels(36)), 0, (Labels(36)), 0, (Labels(41)), 0, (StringTable2.GetText(1075399)), 0, Header)
				ReportPrinter.WriteCell((Labels(11)), 0, (Labels(41)), 0, (StringTable2.GetText(1075399)), 0, (Labels(41)), 0, (StringTable2.GetText(1075399)), 0, (Labels(45)), 0, (Labels(45)), 0, Header)
				ReportPrinter.SetPosition(Header, 1, 1)
				ReportPrinter.WriteCell((Labels(7)), 0, (Labels(44)), 0, (Labels(44)), 0, (Labels(44)), 0, (Labels(44)), 0, (Labels(46)), 0, (Labels(46)), 0, Header)
				ReportPrinter.SetPosition(Header, 0, 0)
			End If
			_linesOnPage = _linesOnPage + 1
			' ReDim without Preserve clears all six slots for each row, so values from an earlier
			' row never carry over.
			ReDim _cellValues(6)
			_cellValues(1) = Cells(GroupIndex).Coefficients(LoopIndex)
			_cellValues(2) = Cells(0).Coefficients(LoopIndex)
			' The index 0 row fills only the two coefficient slots; deviations and standard errors
			' start at index 1, and slots 3 to 6 print empty for row 0.
			If LoopIndex > 0 Then
				_cellValues(3) = FormatHelpers.FormatNumber(Cells(GroupIndex).Deviations(LoopIndex), ColumnFormats(1))
				_cellValues(4) = FormatHelpers.FormatNumber(Cells(0).Deviations(LoopIndex), ColumnFormats(1))
				_cellValues(5) = Cells(GroupIndex).StandardErrors(LoopIndex)
				_cellValues(6) = Cells(0).StandardErrors(LoopIndex)
			End If
			ReportPrinter.WriteCell((GroupLabels(LoopIndex)), 0, _cellValues(1), IsDouble, _cellValues(2), IsDouble, _cellValues(3), IsDouble, _cellValues(4), IsDouble, _cellValues(5), IsDouble, _cellValues(6), IsDouble, Header)
			' A page closes at MaxCount rows or at the last index. For example, MaxCount 20 and
			' ColumnCount2 44 give 45 rows, split into pages of 20, 20 and 5.
			If _linesOnPage = ReportSettings.LayoutSettings.MaxCount Or LoopIndex = ColumnCount2 Then
				ReportPrinter.Commit(Header)
				' Each closed page gets the RSquared and ResidualSpread lines for both entries
				' before its footer notes.
				ReportPrinter.WriteCell(Labels(30), 0, FormatHelpers.FormatNumber(Cells(GroupIndex).RSquared, ColumnFormats(3)), IsDouble, FormatHelpers.FormatNumber(Cells(0).RSquared, ColumnFormats(3)), IsDouble, Header)
				ReportPrinter.WriteCell(StringTable2.GetText(755524), 0, FormatHelpers.FormatNumber(Cells(GroupIndex).ResidualSpread, ColumnFormats(4)), IsDouble, FormatHelpers.FormatNumber(Cells(0).ResidualSpread, ColumnFormats(4)), IsDouble, Header)
				ReportPrinter.Commit(Header)
				' Resetting the count makes the next row start a new page with its header.
				_linesOnPage = 0
				Call WriteFooterNotes()
			End If
		Next
	End Sub

	Private Sub RenderNotesReport()
		' With ColumnCount 3 the style is 10, or 12 when _showNotes is nonzero.
		ReportSettings.LayoutSettings.ReportStyle = 7 + ColumnCount
		If _showNotes <> 0 Then
			ReportSettings.LayoutSettings.ReportStyle = ReportSettings.LayoutSettings.ReportStyle + 2
		End If
		_linesOnPage = 0
		ReportPrinter.AddSection(146, 3, RowLimit, SectionLists)
		' Clearing the text first means it collects only this run's terms.
		_notesText = ("")
		Header.FirstSectionTitle = 1
		For LoopIndex = 0 To ColumnCount2
			If _linesOnPage = 0 Then
				Header.TitleRuler = _rulers(7)
				ReportPrinter.PrintReport(Header)
				Call AppHelpers.Tick()
				ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)
				ReportPrinter.SetPosition(Header, 1, 1)
				ReportPrinter.WriteTitle((Labels(3) + Summary), 0, Header)
				ReportPrinter.ApplyTabsToSelection(_rulers(7), Header)
				ReportPrinter.SetPosition(Header, 1, 0)
				ReportPrinter.WriteCell((""), 0, (""), 0, (""), 0, (Labels(36)), 0, Header)
				ReportPrinter.WriteCell((Labels(11)), 0, (Labels(42)), 0, (Labels(45)), 0, (Labels(42)), 0, Header)
				ReportPrinter.SetPosition(Header, 1, 1)
				ReportPrinter.WriteCell((Labels(7)), 0, (Labels(43)), 0, (Labels(46)), 0, (Labels(43)), 0, (StringTable2.GetText(1075408)), 0, Header)
				ReportPrinter.SetPosition(Header, 0, 0)
			End If
			_linesOnPage = _linesOnPage + 1
			ReDim _cellValues(6)
			_cellValues(1) = Cells(GroupIndex).Coefficients(LoopIndex)
			If LoopIndex > 0 Then
				_cellValues(2) = Cells(GroupIndex).StandardErrors(LoopIndex)
				_cellValues(3) = FormatHelpers.FormatNumber(Cells(GroupIndex).Deviations(LoopIndex), ColumnFormats(1))
				_cellValues(4) = FormatHelpers.FormatNumber(Cells(GroupIndex).VarianceFactors(LoopIndex), ColumnFormats(5))
			End If
			' Index 0 contributes its coefficient alone. Each later term appends its coefficient,
			' the GetText(181313) text and its group label.
			If _showNotes <> 0 Then
				If LoopIndex = 0 Then
					' When IsDouble is 2, the value is converted to Single before CStr, which
					' gives fewer digits.
					If IsDouble = 2 Then
						_notesText = CStr(CSng(Cells(GroupIndex).Coefficients(LoopIndex)))
					Else
						_notesText = CStr(Cells(GroupIndex).Coefficients(LoopIndex))
					End If
				Else
					If Len(_notesText) = 0 Then
						If IsDouble = 2 Then
							_notesText = CStr(CSng(Cells(GroupIndex).Coefficients(LoopIndex))) + StringTable2.GetText(181313) + GroupLabels(LoopIndex)
						Else
							_notesText = CStr(Cells(GroupIndex).Coefficients(LoopIndex)) + StringTable2.GetText(181313) + GroupLabels(LoopIndex)
						End If
					Else
						' The GetText(181242) separator is added only before a non-negative
						' coefficient.
						If Cells(GroupIndex).Coefficients(LoopIndex) >= 0 Then
							_notesText = _notesText + StringTable2.GetText(181242)
						End If
						If IsDouble = 2 Then
							_notesText = _notesText + CStr(CSng(Cells(GroupIndex).Coefficients(LoopIndex))) + StringTable2.GetText(181313) + GroupLabels(LoopIndex)
						Else
							_notesText = _notesText + CStr(Cells(GroupIndex).Coefficients(LoopIndex)) + StringTable2.GetText(181313) + GroupLabels(LoopIndex)
						End If
					End If
				End If
			End If
			ReportPrinter.WriteCell((GroupLabels(LoopIndex)), 0, _cellValues(1), IsDouble, _cellValues(2), IsDouble, _cellValues(3), IsDouble, _cellValues(4), IsDouble, Header)
			' Unlike the main table, a page here closes without the summary lines.
			If _linesOnPage = ReportSettings.LayoutSettings.MaxCount Or LoopIndex = ColumnCount2 Then
				_linesOnPage = 0
				ReportPrinter.Commit(Header)
				Call WriteFooterNotes()
			End If
		Next
		' The collected notes text is written once, after all pages, and then cleared.
		If _showNotes <> 0 Then
			ReportPrinter.WriteCell((StringTable2.GetText(527420)), 0, Header)
			ReportPrinter.WriteCell((_notesText), 0, Header)
			ReportPrinter.Commit(Header)
			_notesText = ("")
		End If
	End Sub

End Class
End Namespace
