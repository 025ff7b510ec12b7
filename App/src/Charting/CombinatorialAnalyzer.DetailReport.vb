' Writes two paged tables into the shared _document: a detail table of the rows whose Mask entry
' is 1, and a summary table with one row per pending item. Both methods follow the same order of
' calls: they add a note to the notes box, set report style 20, register a section, then loop over
' rows. Whenever _bandCount is zero, they write a page header before the next row. When a page
' fills, they reset _bandCount, and they finish with Commit. The methods reuse the class fields
' _bandCount, _rowIndex2 and _cachedObjects, so calls to them must not overlap.
Option Strict Off
Option Explicit On

Namespace Charting

	Partial Friend NotInheritable Class CombinatorialAnalyzer

		Private Sub WriteDetailReport()

			RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(12))

			ReportSettings.LayoutSettings.ReportStyle = 20

			_document.TitleRuler = _rulers(1)
			ReportPrinter.AddSection(12, 12, _sectionCount, _sectionLists)

			_bandCount = 0

			' The running total adds up widths across rows on all pages and is reset only here.
			_runningTotal = 0
			_document.FirstSectionTitle = 1

			' Rows whose Mask value is not 1 are skipped, so they add nothing to the total and use
			' no band.
			For _rowIndex2 = 0 To _lastIndex
				If _rowIndex2 Mod 20 = 0 Then
					AppHelpers.Tick()
				End If
				If Mask(_rowIndex2) = 1 Then

					' A page header counts as two bands, because it writes two heading lines
					' before the data rows.
					If _bandCount = 0 Then
						ReportPrinter.PrintReport(_document)
						ReportPrinter.ApplyTabsToSelection(_rulers(5), _document)
						ReportPrinter.SetPosition(_document, 1, 1)
						ReportPrinter.WriteTitle(_messages(12), 0, _document)
						ReportPrinter.SetPosition(_document, 0, 0)
						ReportPrinter.WriteCell(_messages(76) & StringTable2.GetText(50052) & StartWord, 0, _document)
						ReportPrinter.SetPosition(_document, 1, 1)
						ReportPrinter.Commit(_document)
						ReportPrinter.WriteCell(_messages(20), 0, _messages(14), 0, _messages(15), 0, _document)
						ReportPrinter.WriteCell(_messages(10), 0, _messages(30), 0, _messages(30), 0, _document)
						_bandCount = _bandCount + 2
						ReportPrinter.SetPosition(_document, 0, 0)
					End If

					' ReDim gives a fresh array for each row, and only indexes 1 to 3 are used.
					ReDim _cachedObjects(3)
					_cachedObjects(1) = Vocabulary(_rowIndex2)
					' The total gains a row's width before that row is written, so each row shows
					' a cumulative sum that includes itself. For example, widths 3 and 5 give
					' totals 3 and 8.
					_runningTotal = _runningTotal + _cellWidths(_rowIndex2)
					_cachedObjects(2) = _cellWidths(_rowIndex2)
					_cachedObjects(3) = _runningTotal

					ReportPrinter.WriteCell(_cachedObjects(1), 0, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _document)
					_bandCount = _bandCount + 1
					' The page is full when the layout's own count reaches MaxCount. No new header
					' is queued after the last index, so a final row that fills a page does not
					' trigger another header.
					If (ReportSettings.LayoutSettings.CurrentCount = ReportSettings.LayoutSettings.MaxCount) And (_rowIndex2 < _lastIndex) Then
						_bandCount = 0
					End If

				End If

			Next
			ReportPrinter.Commit(_document)

		End Sub

		Private Sub WriteSummaryReport()

			RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(5))

			ReportSettings.LayoutSettings.ReportStyle = 20

			_document.TitleRuler = _rulers(1)
			ReportPrinter.AddSection(8, 8, _sectionCount, _sectionLists)

			_bandCount = 0

			_document.FirstSectionTitle = 1

			' Rows here are numbered from 1 and cover every pending item, with no mask.
			For _rowIndex2 = 1 To PendingCount
				If _rowIndex2 Mod 8 = 0 Then
					AppHelpers.Tick()
				End If

				If _bandCount = 0 Then
					ReportPrinter.PrintReport(_document)
					ReportPrinter.ApplyTabsToSelection(_rulers(4), _document)
					ReportPrinter.SetPosition(_document, 1, 1)
					ReportPrinter.WriteTitle(_messages(8), 0, _document)

					ReportPrinter.Commit(_document)

					ReportPrinter.WriteCell("", 0, _messages(25), 0, _messages(27), 0, _messages(26), 0, _messages(27), 0, "", 0, _document)
					ReportPrinter.WriteCell(_messages(30), 0, _messages(31), 0, _messages(28), 0, _messages(31), 0, _messages(28), 0, _messages(20), 0, _document)
					_bandCount = _bandCount + 2
					ReportPrinter.SetPosition(_document, 0, 0)
				End If

				ReDim _cachedObjects(6)
				_cachedObjects(1) = Counts(_rowIndex2)
				_cachedObjects(2) = FormatHelpers.FormatNumber(LikelihoodRatioStats(_rowIndex2), StringTable2.GetText(804256))
				' Columns 3 and 5 show one minus what MathHelper2.Evaluate returns for the
				' statistic and that row's count.
				_cachedObjects(3) = FormatHelpers.FormatNumber(1 - MathHelper2.Evaluate(LikelihoodRatioStats(_rowIndex2), Counts(_rowIndex2)), StringTable2.GetText(804723))
				_cachedObjects(4) = FormatHelpers.FormatNumber(PearsonStats(_rowIndex2), StringTable2.GetText(804256))
				_cachedObjects(5) = FormatHelpers.FormatNumber(1 - MathHelper2.Evaluate(PearsonStats(_rowIndex2), Counts(_rowIndex2)), StringTable2.GetText(804723))
				_cachedObjects(6) = Labels(_rowIndex2)

				ReportPrinter.WriteCell(_cachedObjects(1), _cellSpacing, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _cachedObjects(4), _cellSpacing, _cachedObjects(5), _cellSpacing, _cachedObjects(6), 0, _document)
				_bandCount = _bandCount + 1
				' The page-full check uses _bandCount itself. With MaxCount 10, the 2 header bands
				' plus 8 rows reach 10 and start a new page.
				If (_bandCount = ReportSettings.LayoutSettings.MaxCount) And (_rowIndex2 < PendingCount) Then
					_bandCount = 0
				End If
			Next
			ReportPrinter.Commit(_document)

		End Sub
	End Class
End Namespace
