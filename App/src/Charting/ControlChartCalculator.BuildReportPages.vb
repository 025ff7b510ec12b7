' Builds the report pages for an X-bar control chart, driven by the Level setting and the chart
' parameters. At Level 2 it first draws the overall X-bar and range plots and writes one combined
' section for the whole row range. It then walks the subgroups from 1 to SegmentCount, either
' adding a range section per subgroup (Level 1) or writing a per-subgroup alias section and box
' chart (Level 2). Notes go to the panel's notes box as it works, and the section names are built
' last from the collected section lists.
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports TXTextControl

Namespace Charting
Partial Friend NotInheritable Class ControlChartCalculator


#Region "Methods"

    Private Sub BuildReportPages()
        ' Page numbering restarts at zero for each build, so pages from an earlier run are not
        ' counted again.
        ReportSettings.LayoutSettings.PageIndex = 0

#Region "QCXbar Method body"

        Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(33))
        Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(46))

        If Level = 2 Then
            If _chartParams.ShowXBARplot Then
                Capacity = 1
                Call PlotXbarChart()
            End If
            If _chartParams.ShowRplot Then
                Capacity = 1
                Call PlotRangeChart()
            End If

            ' Capacity is set to 1 before each whole-range step, including the plots above, so
            ' each plot and the combined section start from the same value.
            Capacity = 1
            If Counts(1) > 0 Then
                Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(138))
                EstimatorKind.PictureSizeFlag = 1

                ' For row-based input the title shows the first and last chart rows; a non-zero
                ' RowKeepMethod also appends FormatString. Other input types use FormatString
                ' alone.
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        Unit = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last
                    Else
                        Unit = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last & FormatString
                    End If
                Else
                    Unit = FormatString
                End If

                EstimatorKind.FirstSectionTitle = 1

                ' Writes Counts(1) sections at once from Keys, titled with label 129 plus the row
                ' range.
                Call ReportPrinter.WriteSections(Counts(1), _labels(129) + Unit, 129, 130, 7, Keys, Generation, _labels, _rulers, _sectionLists, EstimatorKind)
            End If

        End If

        ' Subgroups are indexed from 1, so rFirst, RLast and Aliases are read from index 1 up to
        ' SegmentCount.
        For SegmentIndex = 1 To SegmentCount
            If Level = 1 Then

                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        Label = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(SegmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(SegmentIndex)
                    Else
                        Label = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(SegmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(SegmentIndex) & FormatString
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    Label = FormatString & StringTable2.GetText(820110) & SegmentIndex
                Else
                    Label = FormatString
                End If

                If Line Then
                    Call BuildRangeSection()
                End If
            End If

            ' This assignment runs on every pass, whatever the Level, so at Level 1
            ' BuildRangeSection sees the Capacity value from the previous pass.
            Capacity = 2
            If Level = 2 Then


                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        Label = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(SegmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(SegmentIndex)
                    Else
                        Label = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(SegmentIndex) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(SegmentIndex) & FormatString
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    Label = FormatString & StringTable2.GetText(820110) & SegmentIndex
                Else
                    Label = FormatString
                End If


                If Counts(2) > 0 Then
                    Call RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _labels(138))
                    EstimatorKind.PictureSizeFlag = 1
                    Dim Labels(1) As String

                    ' Only subgroups numbered up to Counts(2) get a section; with Counts(2) = 3
                    ' and SegmentCount = 5, subgroups 4 and 5 are skipped.
                    If Counts(2) >= SegmentIndex Then
                        ' Labels is dimensioned (1) so it can be filled from index 1, matching the
                        ' count of 1 passed to WriteSections.
                        Labels(1) = Aliases(SegmentIndex)
                        EstimatorKind.FirstSectionTitle = 1
                        Call ReportPrinter.WriteSections(1, _labels(131) + Label, 131, 132, 7, Labels, Generation, _labels, _rulers, _sectionLists, EstimatorKind)
                    End If
                End If

                If Palette Then
                    Call PlotBoxChart()
                End If
            End If
        Next SegmentIndex

        ' Runs after every section has been written, so the names cover all entries added to
        ' _sectionLists above.
        Call ReportPrinter.BuildSectionNames(Mark, Generation, _sectionLists, _labels)

#End Region 'QCXbar Method body

    End Sub


#End Region 'Methods

End Class 'ControlChartCalculator
End Namespace
