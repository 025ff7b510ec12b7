' Prints two paged tables of per-index cluster statistics into the shared _report. Each method
' loops _loopIndex from 0 through _dataCount. When _itemCount is 0 it writes a header block, then
' writes one row per index. When a page reaches LayoutSettings.MaxCount rows, or the last index is
' written, it commits, calls WriteNotes and resets _itemCount so the next row starts a new header.
' RenderSummaryPage sets cluster _current beside clusters _dataCount and 0 and adds a fit footer
' to each page. RenderNotesPage shows cluster _current alone and can build a running text line
' that it prints once after the table.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15
    ''' <summary>
    ''' Holds the current row's cells in slots 1 to 6; slot 0 is never filled. Each row reallocates
    ''' it, so unset slots print as Nothing.
    ''' </summary>
    Private _rowValues As Object()

    ''' <summary>
    ''' Prints the comparison table, one row per index from 0 through _dataCount inclusive, so each
    ''' Coefficients, StandardizedBetas, StdErrors and _rowLabels array must hold at least _dataCount
    ''' + 1 entries.
    ''' </summary>
    Private Sub RenderSummaryPage()
        ReportSettings.LayoutSettings.ReportStyle = 9 + Me._column
        ' Rows written on the current page; zero means the next row must first print a header.
        Me._itemCount = 0
        ReportPrinter.AddSection(145, 13, Me._end, Me._sectionLists)
        Me._report.FirstSectionTitle = 1
        ' The bound is inclusive, so _dataCount + 1 rows are printed. _clusters must also have an
        ' entry at index _dataCount, because columns 2 and 6 read from it.
        For Me._loopIndex = 0 To Me._dataCount
            If Me._itemCount = 0 Then
                Me._report.TitleRuler = Me._rulers(7)
                AppHelpers.Tick()
                ReportPrinter.PrintReport(Me._report)
                ReportPrinter.ApplyTabsToSelection(Me._rulers(1), Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 1)
                ReportPrinter.WriteTitle(Me._labels2(13) & Me._message, 0, Me._report)
                ReportPrinter.ApplyTabsToSelection(Me._rulers(7), Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 0)
                ReportPrinter.WriteCell("", 0, Me._labels2(35), 0, Me._labels2(35), 0, Me._labels2(36), 0, Me._labels2(36), 0, Me._labels2(41), 0, StringTable2.GetText(1075399), 0, Me._report)
                ReportPrinter.WriteCell(Me._labels2(11), 0, Me._labels2(41), 0, StringTable2.GetText(1075399), 0, Me._labels2(41), 0, StringTable2.GetText(1075399), 0, Me._labels2(45), 0, Me._labels2(45), 0, Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 1)
                ReportPrinter.WriteCell(Me._labels2(7), 0, Me._labels2(44), 0, Me._labels2(44), 0, Me._labels2(44), 0, Me._labels2(44), 0, Me._labels2(46), 0, Me._labels2(46), 0, Me._report)
                ReportPrinter.SetPosition(Me._report, 0, 0)
            End If
            Me._itemCount = Me._itemCount + 1
            ' A fresh array keeps the previous row's values out of row 0, which fills only slots 1
            ' and 2.
            Me._rowValues = New Object(6) {}
            Me._rowValues(1) = Me._clusters(Me._current).Coefficients(Me._loopIndex)
            Me._rowValues(2) = Me._clusters(Me._dataCount).Coefficients(Me._loopIndex)

            ' Row 0 carries coefficients only. Its standardized, error columns stay blank.
            If Me._loopIndex > 0 Then
                Me._rowValues(3) = FormatHelpers.FormatNumber(Me._clusters(Me._current).StandardizedBetas(Me._loopIndex), Me._formats(1))
                Me._rowValues(4) = FormatHelpers.FormatNumber(Me._clusters(0).StandardizedBetas(Me._loopIndex), Me._formats(1))
                Me._rowValues(5) = Me._clusters(Me._current).StdErrors(Me._loopIndex)
                Me._rowValues(6) = Me._clusters(Me._dataCount).StdErrors(Me._loopIndex)
            End If
            ReportPrinter.WriteCell(Me._rowLabels(Me._loopIndex), 0, Me._rowValues(1), Me._alignment, Me._rowValues(2), Me._alignment, Me._rowValues(3), Me._alignment, Me._rowValues(4), Me._alignment, Me._rowValues(5), Me._alignment, Me._rowValues(6), Me._alignment, Me._report)
            ' Example: with MaxCount 10 and _dataCount 12 there are 13 rows. Pages break after
            ' indexes 9 and 12, and index 10 starts with a new header. The RSquared/RootMse footer
            ' is written on every page, not only the last.
            If Me._itemCount = ReportSettings.LayoutSettings.MaxCount Or Me._loopIndex = Me._dataCount Then
                ReportPrinter.Commit(Me._report)
                ReportPrinter.WriteCell(Me._labels2(30), 0, FormatHelpers.FormatNumber(Me._clusters(Me._current).RSquared, Me._formats(3)), Me._alignment, FormatHelpers.FormatNumber(Me._clusters(0).RSquared, Me._formats(3)), Me._alignment, Me._report)
                ReportPrinter.WriteCell(StringTable2.GetText(755524), 0, FormatHelpers.FormatNumber(Me._clusters(Me._current).RootMse, Me._formats(4)), Me._alignment, FormatHelpers.FormatNumber(Me._clusters(0).RootMse, Me._formats(4)), Me._alignment, Me._report)
                ReportPrinter.Commit(Me._report)
                ' Resetting here makes the next iteration print a fresh header.
                Me._itemCount = 0
                WriteNotes()
            End If
        Next

    End Sub


    Private Sub RenderNotesPage()
        ' The base style is 7 + _column. Enabling notes raises it by 2, to the same value
        ' RenderSummaryPage uses.
        ReportSettings.LayoutSettings.ReportStyle = 7 + Me._column

        If Me._includeNotes <> 0 Then
            ReportSettings.LayoutSettings.ReportStyle = ReportSettings.LayoutSettings.ReportStyle + 2
        End If

        Me._itemCount = 0
        ReportPrinter.AddSection(146, 3, Me._end, Me._sectionLists)
        ' Cleared so the text line starts empty for this table. It is not cleared at page breaks,
        ' so it spans every page.
        Me._noteText = ""

        Me._report.FirstSectionTitle = 1
        For Me._loopIndex = 0 To Me._dataCount
            If Me._itemCount = 0 Then
                Me._report.TitleRuler = Me._rulers(7)
                ReportPrinter.PrintReport(Me._report)
                AppHelpers.Tick()
                ReportPrinter.ApplyTabsToSelection(Me._rulers(1), Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 1)
                ReportPrinter.WriteTitle(Me._labels2(3) & Me._message, 0, Me._report)
                ReportPrinter.ApplyTabsToSelection(Me._rulers(7), Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 0)
                ReportPrinter.WriteCell("", 0, "", 0, "", 0, Me._labels2(36), 0, Me._report)
                ReportPrinter.WriteCell(Me._labels2(11), 0, Me._labels2(42), 0, Me._labels2(45), 0, Me._labels2(42), 0, Me._report)
                ReportPrinter.SetPosition(Me._report, 1, 1)
                ReportPrinter.WriteCell(Me._labels2(7), 0, Me._labels2(43), 0, Me._labels2(46), 0, Me._labels2(43), 0, StringTable2.GetText(1075408), 0, Me._report)
                ReportPrinter.SetPosition(Me._report, 0, 0)
            End If
            Me._itemCount = Me._itemCount + 1
            ' Row 0 fills only slot 1. Later rows fill slots 1 to 4, and slots 5 and 6 are never
            ' printed here.
            Me._rowValues = New Object(6) {}
            Me._rowValues(1) = Me._clusters(Me._current).Coefficients(Me._loopIndex)
            If Me._loopIndex > 0 Then
                Me._rowValues(2) = Me._clusters(Me._current).StdErrors(Me._loopIndex)
                Me._rowValues(3) = FormatHelpers.FormatNumber(Me._clusters(Me._current).StandardizedBetas(Me._loopIndex), Me._formats(1))
                Me._rowValues(4) = FormatHelpers.FormatNumber(Me._clusters(Me._current).VarianceFactors(Me._loopIndex), Me._formats(5))
            End If
            ' Adds the current index's coefficient to _noteText. Index 0 contributes the bare
            ' coefficient. Later indexes add the coefficient followed by text 181313 and the row
            ' label.
            If Me._includeNotes <> 0 Then
                If Me._loopIndex = 0 Then
                    ' When _alignment is 2, the coefficient is narrowed to Single before CStr,
                    ' giving fewer digits. Otherwise CStr formats the original value.
                    If Me._alignment = 2 Then
                        Me._noteText = CStr(CSng(Me._clusters(Me._current).Coefficients(Me._loopIndex)))
                    Else
                        Me._noteText = CStr(Me._clusters(Me._current).Coefficients(Me._loopIndex))
                    End If
                Else
                    ' With no text accumulated yet, the term is written without the 181242 prefix.
                    If Len(Me._noteText) = 0 Then
                        If Me._alignment = 2 Then
                            Me._noteText = CStr(CSng(Me._clusters(Me._current).Coefficients(Me._loopIndex))) & StringTable2.GetText(181313) & Me._rowLabels(Me._loopIndex)
                        Else
                            Me._noteText = CStr(Me._clusters(Me._current).Coefficients(Me._loopIndex)) & StringTable2.GetText(181313) & Me._rowLabels(Me._loopIndex)
                        End If
                    Else
                        ' Only non-negative coefficients get text 181242 before them. Negative
                        ' ones already begin with the minus sign that CStr produces.
                        If Me._clusters(Me._current).Coefficients(Me._loopIndex) >= 0 Then Me._noteText = Me._noteText & StringTable2.GetText(181242)
                        If Me._alignment = 2 Then
                            Me._noteText = Me._noteText & CStr(CSng(Me._clusters(Me._current).Coefficients(Me._loopIndex))) & StringTable2.GetText(181313) & Me._rowLabels(Me._loopIndex)
                        Else
                            Me._noteText = Me._noteText & CStr(Me._clusters(Me._current).Coefficients(Me._loopIndex)) & StringTable2.GetText(181313) & Me._rowLabels(Me._loopIndex)
                        End If

                    End If
                End If
            End If

            ReportPrinter.WriteCell(Me._rowLabels(Me._loopIndex), 0, Me._rowValues(1), Me._alignment, Me._rowValues(2), Me._alignment, Me._rowValues(3), Me._alignment, Me._rowValues(4), Me._alignment, Me._report)

            ' Paging works as in RenderSummaryPage but without a footer. The counter is reset
            ' before Commit and WriteNotes.
            If Me._itemCount = ReportSettings.LayoutSettings.MaxCount Or Me._loopIndex = Me._dataCount Then
                Me._itemCount = 0
                ReportPrinter.Commit(Me._report)
                WriteNotes()
            End If

        Next
        ' Runs only after the loop, so the accumulated text is printed once, under the heading
        ' from text 527420. It is then cleared.
        If Me._includeNotes <> 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(527420), 0, Me._report)
            ReportPrinter.WriteCell(Me._noteText, 0, Me._report)
            ReportPrinter.Commit(Me._report)
            Me._noteText = ""
        End If
    End Sub

End Class
End Namespace
