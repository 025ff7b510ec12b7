' Assembles a report by appending notes to the panel's rich text box and then drawing charts and
' writing sections, all steered by DegreesOfFreedom and the flags in _chartParams. When
' DegreesOfFreedom is 2, it may draw X-bar and range charts and write one block of row sections
' before the per-segment loop. Each loop pass labels one segment, then builds a range section when
' DegreesOfFreedom is 1, or a column section and side plot when it is 2. Every WriteSections call
' receives the SectionIndex and SectionLists fields, and BuildSectionNames reads those same fields
' once the loop has finished.
Option Strict Off
Option Explicit On

Namespace Charting
    Partial Friend NotInheritable Class ChartParameters

        Private Sub BuildReport()
            ' Starts each build from page index 0 before any note or chart is produced.
            ReportSettings.LayoutSettings.PageIndex = 0
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(33))
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(46))
            If DegreesOfFreedom = 2 Then
                If _chartParams.ShowXBARplot <> 0 Then
                    ' HistogramBins is set to 1 before each chart and again after both checks, so
                    ' it is 1 after this block whatever the flags are.
                    HistogramBins = 1
                    DrawXbarChart()
                End If
                If _chartParams.ShowRplot <> 0 Then
                    HistogramBins = 1
                    DrawRangeChart()
                End If
                HistogramBins = 1
                If Ranks(1) > 0 Then
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
                    ReferenceType.PictureSizeFlag = 1
                    If _chartParams.InputType = 1 Then
                        If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                            ' Row-range label; for example, with First 3 and Last 10 it reads
                            ' "Original Chart 3 - 10". The other branch appends Label to the same
                            ' text.
                            YAxisLabel = "Original Chart " & _chartParams.ChartRows.First & " - " & _chartParams.ChartRows.Last
                        Else
                            YAxisLabel = "Original Chart " & _chartParams.ChartRows.First & " - " & _chartParams.ChartRows.Last & Label
                        End If
                    Else
                        YAxisLabel = Label
                    End If
                    ReferenceType.FirstSectionTitle = 1
                    ' Passes Ranks(1) as the count of RowNames entries to write, with message 129
                    ' plus the label as the heading.
                    ReportPrinter.WriteSections(Ranks(1), _messages(129) & YAxisLabel, 129, 130, 7, RowNames, SectionIndex, _messages, _rulers, SectionLists, ReferenceType)
                End If
            End If
            ' SegmentIndex is a field, not a local, so the current range index stays visible to the
            ' methods called in the body and holds BinCount + 1 after the loop. If BinCount is
            ' below 1 the body never runs.
            For SegmentIndex = 1 To BinCount
                ' The DegreesOfFreedom 1 path builds the same kind of label per segment, taking
                ' the row range from rFirst and RLast at SegmentIndex.
                If DegreesOfFreedom = 1 Then
                    If _chartParams.InputType = 1 Then
                        If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                            XAxisLabel = "Original Chart " & _chartParams.CalcRows.rFirst(SegmentIndex) & " - " & _chartParams.CalcRows.RLast(SegmentIndex)
                        Else
                            XAxisLabel = "Original Chart " & _chartParams.CalcRows.rFirst(SegmentIndex) & " - " & _chartParams.CalcRows.RLast(SegmentIndex) & Label
                        End If
                    Else
                        If _chartParams.StageType = 1 Then
                            ' For example, Label "Run" on the second pass gives "Run Stage 2".
                            XAxisLabel = Label & " Stage " & SegmentIndex
                        Else
                            XAxisLabel = Label
                        End If
                    End If
                    If MaximumRows <> 0 Then
                        BuildRangeSection()
                    End If
                End If
                ' Set on every pass, whatever DegreesOfFreedom is, so HistogramBins stays 2 from
                ' the first pass onward.
                HistogramBins = 2
                If DegreesOfFreedom = 2 Then
                    If _chartParams.InputType = 1 Then
                        If (_chartParams.CalcRows.RowKeepMethod = 0) Then
                            XAxisLabel = "Original Chart " & _chartParams.CalcRows.rFirst(SegmentIndex) & " - " & _chartParams.CalcRows.RLast(SegmentIndex)
                        Else
                            XAxisLabel = "Original Chart " & _chartParams.CalcRows.rFirst(SegmentIndex) & " - " & _chartParams.CalcRows.RLast(SegmentIndex) & Label
                        End If
                    Else
                        If _chartParams.StageType = 1 Then
                            XAxisLabel = Label & " Stage " & SegmentIndex
                        Else
                            XAxisLabel = Label
                        End If
                    End If
                    If Ranks(2) > 0 Then
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
                        ReferenceType.PictureSizeFlag = 1
                        ' str(1) has indices 0 and 1; only index 1 is filled, and the count of 1
                        ' passed below tells WriteSections to write just that one entry.
                        Dim str(1) As String
                        ' Only segments up to Ranks(2) write a column section; with Ranks(2) 3 and
                        ' BinCount 5, passes 4 and 5 add the note but write no section.
                        If Ranks(2) >= SegmentIndex Then
                            str(1) = ColumnLabels(SegmentIndex)
                            ReferenceType.FirstSectionTitle = 1
                            ReportPrinter.WriteSections(1, _messages(131) & XAxisLabel,
                                            131, 132, 7, str, SectionIndex, _messages, _rulers, SectionLists, ReferenceType)
                        End If
                    End If
                    If ColumnSpan <> 0 Then
                        PrintRSidePlot()
                    End If
                End If
            Next SegmentIndex
            ' Runs once after all segments, turning the section data gathered through SectionIndex
            ' and SectionLists into section names.
            ReportPrinter.BuildSectionNames(TableRows, SectionIndex, SectionLists, _messages)
        End Sub

    End Class
End Namespace
