' Assembles a chart report by writing notes, drawing charts and writing titled sections, with the
' path chosen by IterationCount. With a count of 2, it first draws optional X-bar and range charts
' and writes one group of sections. It then writes one section per part and runs the X-bar/R page
' routine for each. With a count of 1, it only renders each part's report. Each part gets a
' footnote built from its row range, its part number or Caption. Degrees, Footnote, Subtitle and
' _currentIndex are fields, so the routines called here share them.
Namespace Charting
Partial Friend NotInheritable Class ChartReportBuilder3

    Private Sub BuildReport()
        Tolerances.PageLayout.PageIndex = 0
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(33))
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(46))

        If IterationCount = 2 Then
            If _chartParams.ShowXBARplot Then
                Degrees = 1
                DrawXbarChart()
            End If
            If _chartParams.ShowRplot Then
                Degrees = 1
                DrawRangeChart()
            End If
            ' Degrees is set to 1 here whichever charts were drawn, so the section write below
            ' never sees a value left over from the chart calls.
            Degrees = 1
            If PointIndices(1) > 0 Then
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(138))
                HeKind.PictureSizeFlag = 1
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        ' The subtitle is the rows text plus the first and last chart row. Any
                        ' RowKeepMethod other than 0 also appends Caption.
                        Subtitle = StringTable2.GetText(874177) & _chartParams.ChartRows.First & " To " & _chartParams.ChartRows.Last
                    Else
                        Subtitle = StringTable2.GetText(874177) & _chartParams.ChartRows.First & " To " & _chartParams.ChartRows.Last & Caption
                    End If
                Else
                    Subtitle = Caption
                End If
                HeKind.FirstSectionTitle = 1

                ' PointIndices(1) gives the number of sections to write, and each takes its title
                ' from Aliases.
                ReportPrinter.WriteSections(PointIndices(1), AxisLabels(129) & Subtitle, 129, 130, 7, Aliases, ShapeIndex, AxisLabels, _rulers, Sections, HeKind)
            End If
        End If

        ' The loop counter is the _currentIndex field rather than a local, so RenderChartReport
        ' and XbarRPagePlotRoutine run with it set to the current part.
        For _currentIndex = 1 To Iterations  'loop over parts of plot
            If IterationCount = 1 Then
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        ' For example, rFirst = 5 and RLast = 20 give the rows text and "5 To 20".
                        Footnote = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_currentIndex) & " To " & _chartParams.CalcRows.RLast(_currentIndex)
                    Else
                        Footnote = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_currentIndex) & " To " & _chartParams.CalcRows.RLast(_currentIndex) & Caption
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    ' Each part is labelled by its index, so part 3 ends in its part text and "3".
                    Footnote = Caption & StringTable2.GetText(820110) & _currentIndex
                Else
                    Footnote = Caption
                End If
                If SectionIndex <> 0 Then
                    RenderChartReport()
                End If
            End If

            ' Degrees becomes 2 on every pass, for either IterationCount, before the per-part
            ' section write below.
            Degrees = 2
            If IterationCount = 2 Then
                ' This footnote is built by the same rules as the IterationCount 1 branch above.
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        Footnote = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_currentIndex) & " To " & _chartParams.CalcRows.RLast(_currentIndex)
                    Else
                        Footnote = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(_currentIndex) & " To " & _chartParams.CalcRows.RLast(_currentIndex) & Caption
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    Footnote = Caption & StringTable2.GetText(820110) & _currentIndex
                Else
                    Footnote = Caption
                End If
                If PointIndices(2) > 0 Then
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, AxisLabels(138))
                    HeKind.PictureSizeFlag = 1

                    ' The array has bounds 0 to 1, and only element 1 is filled, with the current
                    ' part's unit.
                    Dim tPtTitle(1) As String

                    ' Only parts up to PointIndices(2) get a section. With PointIndices(2) = 3 and
                    ' five parts, parts 4 and 5 still append the note and set the flag but write
                    ' no section.
                    If PointIndices(2) >= _currentIndex Then
                        tPtTitle(1) = Units(_currentIndex)
                        HeKind.FirstSectionTitle = 1
                        ReportPrinter.WriteSections(1, AxisLabels(131) & Footnote, 131, 132, 7, tPtTitle, ShapeIndex, AxisLabels, _rulers, Sections, HeKind)
                    End If

                End If

                If Spacer <> 0 Then
                    XbarRPagePlotRoutine()
                End If
            End If
        Next

        ' Runs once, after every part has been handled.
        ReportPrinter.BuildSectionNames(Multiplier, ShapeIndex, Sections, AxisLabels)
    End Sub

End Class
End Namespace
