' Builds a tabular report in which each printed subject row is split into chunks of RowsPerSection
' item cells. FillTableAndFooter fills header cells and footers for the current Layout, and
' SetPageTitle fills the page title block. RunReport sets ReportStyle, MaxColumn and
' RowsPerSection before its loop, because WriteReportRows reads them when it writes the column
' headings. It calls WriteReportRows lazily before the first printed subject and again after each
' reset of _rowCount2. The methods share the field _rowIndex as their loop counter, along with
' RowCounter, SectionFlag and ItemText.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    Private Sub FillTableAndFooter()

        ' Column 0 of row 1 is left for the row heading set in the second Select, so item headers
        ' fill columns 1 to ColumnCount2.
        For ColumnIndex = 1 To ColumnCount2
            Select Case Layout
                Case 1, 2, 9
                    ' The header goes through ColumnMap, so column 3 shows RowNames(ColumnMap(3))
                    ' rather than RowNames(3).
                    Cells(1, ColumnIndex + 1 - 1) = RowNames(ColumnMap(ColumnIndex))
                Case 3, 4, 5
                    Cells(1, ColumnIndex + 1 - 1) = SectionTitles(45) & Format(ColumnIndex, "")
                Case 6, 11
                    ' The last column gets a fixed title instead of a label, so ColumnLabels is
                    ' read only up to ColumnCount2 - 1.
                    If ColumnIndex < ColumnCount2 Then
                        Cells(1, ColumnIndex + 1 - 1) = ColumnLabels(ColumnIndex)
                    Else
                        Cells(1, ColumnIndex + 1 - 1) = SectionTitles(46)
                    End If
                Case 7, 8
                    Cells(1, ColumnIndex + 1 - 1) = ColumnLabels(ColumnIndex)
                Case 10
                    Cells(1, ColumnIndex + 1 - 1) = SectionTitles(47) & Format(ColumnIndex, "")
                Case 12
                    If ColumnIndex < ColumnCount2 Then
                        Cells(1, ColumnIndex + 1 - 1) = ColumnLabels(ColumnIndex)
                    Else
                        Cells(1, ColumnIndex + 1 - 1) = SectionTitles(4)
                    End If
            End Select
        Next ColumnIndex

        Select Case Layout

            Case 1, 2, 9
                Printout.ColumnHeading = SectionTitles(13)
                Cells(1, 0) = SectionTitles(13)
            Case 3, 4, 5
                Cells(1, 0) = SectionTitles(13)
                Printout.ColumnHeading = SectionTitles(48)
            Case 6, 11
                Cells(1, 0) = SectionTitles(13)
                Printout.ColumnHeading = Suffix
            Case 7, 8
                Cells(1, 0) = SectionTitles(13)
                Printout.ColumnHeading = Suffix
            Case 10
                Cells(1, 0) = Suffix
                Printout.ColumnHeading = SectionTitles(49)
            Case 12
                Printout.ColumnHeading = SectionTitles(50)
                Cells(1, 0) = SectionTitles(51)
                SubTotal = 0
                Printout.Footer2 = SectionTitles(52)
                InnerStep = 0
                ' The footer text is SectionTitles(52) followed by the RowNames of rows with
                ' nonzero VisitState. InnerStep puts the separator text before every name but the
                ' first, so rows 2 and 5 give title, RowNames(2), separator, RowNames(5).
                For _rowIndex = 1 To _columnTotal
                    If VisitState(_rowIndex) <> 0 Then
                        If InnerStep = 1 Then
                            Printout.Footer2 = Printout.Footer2 & StringTable2.GetText(280137)
                        Else
                            InnerStep = 1
                        End If
                        Printout.Footer2 = Printout.Footer2 & RowNames(_rowIndex)
                    End If
                Next _rowIndex
                ' Text longer than 70 characters is dropped entirely, not shortened.
                If Len(Printout.Footer2) > 70 Then Printout.Footer2 = ""

                ' Adds the diagonal cells (1,1) through (MaxIndex,MaxIndex) only; row and column 0
                ' stay out of the sum.
                For _rowIndex = 1 To MaxIndex
                    SubTotal = SubTotal + ClassificationCounts(_rowIndex, _rowIndex)
                Next _rowIndex

                ' Example: ClassificationCounts(0,0)=100, MaxIndex=4, diagonal SubTotal=40 gives BetweenValue=75,
                ' WithinValue=15 and Ratio=0.2.
                Remainder = ClassificationCounts(0, 0) - SubTotal
                ' Both values subtract ClassificationCounts(0, 0) / MaxIndex, so they differ only
                ' by using (0,0) or the diagonal sum as the starting figure.
                BetweenValue = ClassificationCounts(0, 0) - (ClassificationCounts(0, 0) / MaxIndex)
                WithinValue = SubTotal - (ClassificationCounts(0, 0) / MaxIndex)

                Ratio = 0
                ' A zero or negative BetweenValue leaves Ratio at 0 instead of dividing.
                If BetweenValue > 0 Then Ratio = WithinValue / BetweenValue Else Ratio = 0

                Printout.Footer1 = SectionTitles(52) & Format(Ratio, StringTable2.GetText(907886))

        End Select
    End Sub

    Private Sub SetPageTitle()

        ' Fills the first two title lines from SectionTitles, RowNames(_targetIndex) and
        ' Tolerances.Separator, and blanks the third line.
        PageType.PageTitle.Title = SectionTitles(1)
        PageType.PageTitle.Line1a = SectionTitles(2)
        PageType.PageTitle.Line1b = RowNames(_targetIndex)
        PageType.PageTitle.Line2a = StringTable2.GetText(907903)
        PageType.PageTitle.Line2b = Tolerances.Separator
        PageType.PageTitle.Line3a = ""
        PageType.PageTitle.Line3b = ""

    End Sub

    Private Sub WriteReportRows()

        ' Sets the title ruler before PrintReport starts the page; the rulers applied later affect
        ' only the text written after them.
        PageType.TitleRuler = Rulers(6)
        ReportPrinter.PrintReport(PageType)

        ReportPrinter.ApplyTabsToSelection(Rulers(1), PageType)
        ReportPrinter.SetPosition(PageType, 1, 1)
        ' The same layout-specific title, SectionTitles(Layout + 40), goes both to the notes box
        ' and to the report.
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, SectionTitles(Layout + 40))
        ReportPrinter.WriteTitle(SectionTitles(Layout + 40), 0, PageType)
        ' Layouts up to 14 carry an extra lead column, which gets its own ruler and header cell.
        If Layout <= 14 Then
            ReportPrinter.ApplyTabsToSelection(Rulers(14), PageType)
            ReportPrinter.WriteCell("", 0, SectionTitles(58), 0, PageType)
            ReportPrinter.ApplyTabsToSelection(Rulers(5), PageType)
        Else
            ReportPrinter.ApplyTabsToSelection(Rulers(16), PageType)
        End If

        RowCounter = 0
        ' Writes column headings in chunks matching the data rows. With MaxColumn = 20 and
        ' RowsPerSection = 8, items 8, 16 and 20 get flag 2, and the chunks starting at 9 and 17
        ' begin with blank lead cells.
        For _rowIndex = 1 To MaxColumn
            If RowCounter = 0 Then
                ' The first chunk carries the lead headings; later chunks write empty lead cells
                ' so their items line up under the first chunk.
                If _rowIndex = 1 Then
                    ReportPrinter.BuildSectionText(0, SectionTitles(59), 0, PageType)
                    If Layout <= 14 Then
                        ReportPrinter.BuildSectionText(1, SectionTitles(51), 0, PageType)
                        ReportPrinter.BuildSectionText(1, SectionTitles(50), 0, PageType)
                    Else
                        ReportPrinter.BuildSectionText(1, Suffix, 0, PageType)
                    End If
                Else
                    ReportPrinter.BuildSectionText(0, "", 0, PageType)
                    ReportPrinter.BuildSectionText(1, "", 0, PageType)
                    If Layout <= 14 Then ReportPrinter.BuildSectionText(1, "", 0, PageType)
                End If
            End If
            RowCounter = RowCounter + 1
            If _rowIndex = MaxColumn Then
                SectionFlag = 2
            ElseIf RowCounter = RowsPerSection Then
                SectionFlag = 2
                RowCounter = 0
            Else
                SectionFlag = 1
            End If
            Select Case Layout
                Case 13, 14
                    ' Layouts 13 and 14 prefix the column number with a different title.
                    ItemText = SectionTitles(67) & Format(_rowIndex, "")
                Case Else
                    ItemText = SectionTitles(6) & Format(_rowIndex, "")
            End Select
            ReportPrinter.BuildSectionText(SectionFlag, ItemText, 0, PageType)
        Next _rowIndex
        ' Sets the position back to (0, 0) after the heading block, having set it to (1, 1) before
        ' the title.
        ReportPrinter.SetPosition(PageType, 0, 0)
    End Sub

    Private Sub RunReport()

        ' Nothing prints when EnteredCount is 0. Outside layout 13, a subject count above MaxItems
        ' also ends the run before any page starts.
        If EnteredCount = 0 Then Exit Sub
        If Layout = 13 Then
            ' Layout 13 derives the style from Remainder, which in this code is set only by
            ' FillTableAndFooter's layout 12 branch.
            ReportSettings.LayoutSettings.ReportStyle = 7 + Remainder
        ElseIf _subjectCount <= ReportSettings.MaxItems Then
            ReportSettings.LayoutSettings.ReportStyle = 7 + _subjectCount
        Else
            Exit Sub
        End If

        ' Layout 17 uses WideColumns item columns and section 57; every other layout uses MaxIndex
        ' and section 56.
        If Layout = 17 Then
            MaxColumn = WideColumns
            Call ReportPrinter.AddSection(57, 57, PageCounter, SectionLists)
        Else
            MaxColumn = MaxIndex
            Call ReportPrinter.AddSection(56, 56, PageCounter, SectionLists)
        End If
        RowsPerSection = 8
        ' ReDim clears Totals to zeros before any subject fills it.
        ReDim Totals(MaxIndex)

        ' A zero here makes the first printed subject write the headings through WriteReportRows.
        _rowCount2 = 0

        PageType.FirstSectionTitle = 1

        For _subjectIndex = 1 To _subjectCount

            If Layout = 13 Then
                PrintFlag = 1
                ' In layout 13 a subject prints only when its group (GroupIndex) differs from ClassifiedGroup and is
                ' positive. All other layouts print every subject.
                If _subjects(_subjectIndex).GroupIndex <> _subjects(_subjectIndex).ClassifiedGroup Then
                    If _subjects(_subjectIndex).GroupIndex > 0 Then PrintFlag = 0
                End If
            Else
                PrintFlag = 0
            End If
            If PrintFlag = 0 Then
                If _rowCount2 = 0 Then
                    Call WriteReportRows()
                End If
                _rowCount2 = _rowCount2 + 1

                ' Layouts up to 14 take their values from ScoreSubject. Higher layouts load the
                ' subject's row and then format it.
                If Layout <= 14 Then
                    If EnteredCount > 0 Then Call ScoreSubject()
                Else
                    Call ExportHelpers.ApplyRowValues(_subjects(_subjectIndex).obsIndex, _targetIndex, _arguments, _varValues, _missingState)
                    ComputeSubjectFunctions()
                End If

                RowCounter = 0
                ' Uses the same chunking and flag rules as the heading loop in WriteReportRows, so
                ' data cells fall under their headings.
                For _rowIndex = 1 To MaxColumn
                    If RowCounter = 0 Then
                        If _rowIndex = 1 Then
                            ReportPrinter.BuildSectionText(0, _subjects(_subjectIndex).obsIndex, 0, PageType)
                            ' Group labels are cut to 9 characters to fit the lead columns.
                            ReportPrinter.BuildSectionText(1, Left(ColumnLabels(_subjects(_subjectIndex).GroupIndex), 9), 0, PageType)
                            If Layout <= 14 Then
                                ReportPrinter.BuildSectionText(1, Left(ColumnLabels(_subjects(_subjectIndex).ClassifiedGroup), 9), 0, PageType)
                            End If
                        Else
                            ReportPrinter.BuildSectionText(0, "", 0, PageType)
                            ReportPrinter.BuildSectionText(1, "", 0, PageType)
                            If Layout <= 14 Then ReportPrinter.BuildSectionText(1, "", 0, PageType)
                        End If
                    End If

                    RowCounter = RowCounter + 1
                    If _rowIndex = MaxColumn Then
                        SectionFlag = 2
                    ElseIf RowCounter = RowsPerSection Then
                        SectionFlag = 2
                        RowCounter = 0
                    Else
                        SectionFlag = 1
                    End If
                    Select Case Layout
                        Case 13, 14
                            ' Scores are scaled by 100 before formatting, so 0.375 is formatted as
                            ' 37.5.
                            ItemText = FormatHelpers.FormatNumber(_scores(_rowIndex) * 100, StringTable2.GetText(907928))
                        Case 15
                            ' Layout 15 assigns Totals directly without a format pattern; layouts
                            ' 16 and 17 share one pattern.
                            ItemText = Totals(_rowIndex)
                        Case 16
                            ItemText = FormatHelpers.FormatNumber(Totals(_rowIndex), StringTable2.GetText(802553))
                        Case 17
                            ItemText = FormatHelpers.FormatNumber(Totals(_rowIndex), StringTable2.GetText(802553))
                    End Select
                    ' Data cells pass DoubleSpacing where the heading cells pass 0.
                    ReportPrinter.BuildSectionText(SectionFlag, ItemText, DoubleSpacing, PageType)
                Next _rowIndex
            End If
            ' Clearing _rowCount2 makes the next printed subject call WriteReportRows again, which
            ' restarts the page with headings. This runs for every subject, printed or not, once
            ' CurrentCount reaches MaxCount.
            If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Or _subjectIndex = _subjectCount Then _rowCount2 = 0
        Next _subjectIndex
        ' Commit runs once, after all subjects, and only when the early exits above were not
        ' taken.
        ReportPrinter.Commit(PageType)

    End Sub
End Class
End Namespace
