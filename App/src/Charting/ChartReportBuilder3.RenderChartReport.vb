' Builds one chart report for the entry at _currentIndex by writing a fixed series of titled
' sections through ReportPrinter into HeKind. Values come from _chartParams and from the class
' arrays Mesh, Matrix, Transform and OffsetMatrix, each read at row _currentIndex. RangeChart
' chooses between the rbar and sbar bounds, and Segment and SigmaColumn choose which input rows
' appear. Each block follows the same order: apply a ruler's tabs, set the position, write a label
' or cells, then Commit, with AppHelpers.Tick called between the larger blocks.
Namespace Charting
    Partial Friend NotInheritable Class ChartReportBuilder3

        Private Sub RenderChartReport()

            ' RangeChart 0 selects the rbar bounds and their note text, and any nonzero value
            ' selects the sbar ones. LeftInset and TopInset hold these bounds until the output
            ' section writes them.
            If (_chartParams.RangeChart = 0) Then
                NoteText = StringTable2.GetText(179036)
                LeftInset = _chartParams.rbarLow(_currentIndex)
                TopInset = _chartParams.rbarUp(_currentIndex)
            Else
                NoteText = StringTable2.GetText(413402)
                LeftInset = _chartParams.sbarLow(_currentIndex)
                TopInset = _chartParams.sbarUp(_currentIndex)
            End If

            ' Only the lower bound is clamped. For example, an rbarLow of -0.4 is written as 0,
            ' while TopInset is written unchanged even if it is negative.
            If LeftInset < 0 Then
                LeftInset = 0
            End If

            ' ReportStyle is set before PrintReport runs, so the report is printed with style 25.
            ReportSettings.LayoutSettings.ReportStyle = 25

            ' AxisLabels(20) is appended to the notes box of _panel before any report output.
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(20))

            ' TitleRuler is assigned before PrintReport so that the call sees _rulers(6).
            HeKind.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(HeKind)

            ReportPrinter.ApplyTabsToSelection(_rulers(1), HeKind)
            AppHelpers.Tick()

            ' SetPosition(HeKind, 1, 1) comes before each title or heading row, and
            ' SetPosition(HeKind, 0, 0) comes before the value rows. This pattern repeats in every
            ' section below.
            ReportPrinter.SetPosition(HeKind, 1, 1)
            HeKind.FirstSectionTitle = 1
            ' The same title-plus-Footnote text is passed as both the first and second argument.
            ReportPrinter.WriteLabel(StringTable2.GetText(972129) & Footnote, StringTable2.GetText(972129) & Footnote, 0, HeKind)

            'Input Setting Information--------------------------------------------------------------

            ReportPrinter.AddSection(124, 20, ShapeIndex, Sections)

            ReportPrinter.ApplyTabsToSelection(_rulers(2), HeKind)
            ReportPrinter.SetPosition(HeKind, 0, 0)

            ' Cells that hold a data value pass RowIndex after the value, while cells that hold
            ' only text pass 0.
            ReportPrinter.WriteCell(StringTable2.GetText(972168), 0, Ranks(_currentIndex), RowIndex, HeKind)

            ReportPrinter.Commit(HeKind)

            ReportPrinter.ApplyTabsToSelection(_rulers(10), HeKind)
            ReportPrinter.SetPosition(HeKind, 1, 1)

            ' This is a two-column heading row for the input settings that follow.
            ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, HeKind)

            ReportPrinter.SetPosition(HeKind, 0, 0)

            ReportPrinter.WriteCell(StringTable2.GetText(820264), 0, Mesh(_currentIndex, 1), RowIndex, HeKind)
            ' The target mean row appears only when FixedMeanInt is nonzero. Otherwise only the
            ' column-1 value of Mesh is shown.
            If _chartParams.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(StringTable2.GetText(820311), 0, Mesh(_currentIndex, 0), RowIndex, HeKind)
            End If

            ' Segment picks which sigma or constant inputs are listed. With 0, SigmaColumn picks the
            ' Matrix or Transform column. With 1, RangeChart picks the column. Any other value
            ' lists the OffsetMatrix value plus a RangeChart-dependent column.
            Select Case Segment
                ' Example: with Segment 0 and SigmaColumn 2, Matrix(_currentIndex, 1) is listed.
                ' With SigmaColumn 3 or any other value, Transform(_currentIndex, 3) is listed
                ' instead.
                Case 0
                    If SigmaColumn = 2 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, Matrix(_currentIndex, 1), RowIndex, HeKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(875196), 0, Transform(_currentIndex, 3), RowIndex, HeKind)
                    End If

                Case 1
                    If _chartParams.RangeChart = 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, Matrix(_currentIndex, 1), RowIndex, HeKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972236), 0, Transform(_currentIndex, 1), RowIndex, HeKind)
                    End If
                ' Segment 2 and 3 land here, and they also get the extra block written after the
                ' output table further down.
                Case Else
                    ReportPrinter.WriteCell(StringTable2.GetText(972283), 0, OffsetMatrix(_currentIndex, 0), RowIndex, HeKind)
                    If _chartParams.RangeChart = 0 Then
                        ReportPrinter.WriteCell(StringTable2.GetText(972342), 0, Matrix(_currentIndex, 0), RowIndex, HeKind)
                    Else
                        ReportPrinter.WriteCell(StringTable2.GetText(972381), 0, Transform(_currentIndex, 0), RowIndex, HeKind)
                    End If
            End Select

            ' This Commit closes the input rows before the output section title is written.
            ReportPrinter.Commit(HeKind)

            'Output Setting Information--------------------------------------------------------------

            ReportPrinter.SetPosition(HeKind, 1, 1)

            'Set the first line of the section title
            HeKind.FirstSectionTitle = 1

            ReportPrinter.WriteLabel(StringTable2.GetText(972420) & Footnote, StringTable2.GetText(972420) & Footnote, 0, HeKind)

            'Define locations of text on output worksheets
            ReportPrinter.AddSection(124, 20, ShapeIndex, Sections)

            ReportPrinter.ApplyTabsToSelection(_rulers(9), HeKind)
            ReportPrinter.SetPosition(HeKind, 0, 0)
            ReportPrinter.SetPosition(HeKind, 1, 1)
            ReportPrinter.Commit(HeKind)

            ' Underline -1 is set before the heading rows, and this method does not reset it
            ' afterward.
            HeKind.Underline = -1
            ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, HeKind)

            ' There is a label column plus two headings, matching the lower and upper value pairs
            ' written below.
            ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, HeKind)

            ReportPrinter.SetPosition(HeKind, 0, 0)

            ' The xbar lower and upper bounds are written for _currentIndex. The next row uses the
            ' clamped LeftInset and TopInset chosen at the start.
            ReportPrinter.WriteCell(StringTable2.GetText(434780), 0, _chartParams.xbarLow(_currentIndex), RowIndex, _chartParams.xbarUp(_currentIndex), RowIndex, HeKind)

            'R_Bar or S_Bar
            ReportPrinter.WriteCell(StringTable2.GetText(972104), 0, LeftInset, RowIndex, TopInset, RowIndex, HeKind)

            ReportPrinter.Commit(HeKind)

            ' Tick is called after the output bounds are committed and before the next section
            ' begins.
            AppHelpers.Tick()

            ReportPrinter.ApplyTabsToSelection(_rulers(11), HeKind)
            ReportPrinter.SetPosition(HeKind, 1, 1)
            HeKind.FirstSectionTitle = 1

            ' The third section title gets the same Footnote suffix as the earlier titles.
            ReportPrinter.WriteLabel(StringTable2.GetText(820368) & Footnote, StringTable2.GetText(820368) & Footnote, 0, HeKind)

            'Define locations of text on output worksheets
            ReportPrinter.AddSection(125, 25, ShapeIndex, Sections)

            ReportPrinter.Commit(HeKind)

            HeKind.Underline = -1
            ' Two underlined heading rows of three cells each sit over the Matrix and OffsetMatrix
            ' column-2 row.
            ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, HeKind)
            ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, HeKind)

            ReportPrinter.SetPosition(HeKind, 0, 0)

            ' Title is set twice on purpose. This value only affects the label on the next row,
            ' when SigmaColumn is 2. The value set after that row is what the Segment 2 or 3 block
            ' reads. Moving either assignment changes which row gets the suffix.
            If SigmaColumn = 2 Then
                Title = StringTable2.GetText(181313)
            Else
                Title = ""
            End If

            ' Matrix column 2 and OffsetMatrix column 2 share this row. The label carries the
            ' suffix only when SigmaColumn is 2.
            ReportPrinter.WriteCell(StringTable2.GetText(972551) & Title, 0, Matrix(_currentIndex, 2), RowIndex, OffsetMatrix(_currentIndex, 2), RowIndex, HeKind)

            If SigmaColumn = 3 Then
                Title = StringTable2.GetText(181313)
            Else
                Title = ""
            End If

            ReportPrinter.Commit(HeKind)

            ' Example: with Segment 3 and SigmaColumn 3, the second heading gets the suffix. With
            ' SigmaColumn 2, this block shows no suffix even though the row above it had one.
            If Segment = 2 Or Segment = 3 Then
                ReportPrinter.SetPosition(HeKind, 1, 1)
                ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, HeKind)
                ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & Title, 0, HeKind)

                ReportPrinter.SetPosition(HeKind, 0, 0)
                ' Values are written in the order OffsetMatrix then Matrix, both column 0, under
                ' the two headings above.
                ReportPrinter.WriteCell(OffsetMatrix(_currentIndex, 0), RowIndex, Matrix(_currentIndex, 0), RowIndex, HeKind)
                ReportPrinter.Commit(HeKind)
            End If

            ' A final text row closes the report, followed by two Commit calls in a row.
            ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, HeKind)
            ReportPrinter.Commit(HeKind)
            ReportPrinter.Commit(HeKind)

        End Sub

    End Class
End Namespace
