' Builds a chart report by writing notes to the panel's notes box and then chart and histogram
' sections, in one of two batch modes. When the batch number is 2, it first draws the enabled
' X-Bar and range charts and writes the group 1 histograms. It then loops over every group,
' building a title into _inputPath and writing that group's sections. Shared fields such as
' CurrentGroup, _inputPath and the Report flags are set before the draw or write call that follows
' them. Section names are built last, after all sections are written.
Namespace Charting

    Partial Friend NotInheritable Class ChartReportBuilder

        Private Sub BuildReport()

            ReportSettings.LayoutSettings.PageIndex = 0

            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(33))
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(46))

            ' Only batch 2 draws the summary charts and group 1 histograms; batch 1 goes straight
            ' to the per-group loop.
            If _batchNumber = 2 Then

                'X-Bar and R/R-Bar charts
                If Parameters.ShowXBARplot <> 0 Then
                    CurrentGroup = 1
                    DrawXbarChart()
                End If
                If Parameters.ShowRplot <> 0 Then
                    CurrentGroup = 1
                    DrawRangeChart()
                End If

                CurrentGroup = 1
                If GroupCounts(1) > 0 Then 'show histograms

                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(138))
                    Report.PictureSizeFlag = 1

                    ' For input type 1 the title is a row range built from the first and last
                    ' chart rows, with _currentLabel appended only when RowKeepMethod is nonzero;
                    ' otherwise the title is the label alone.
                    If Parameters.InputType = 1 Then
                        If Parameters.CalcRows.RowKeepMethod = 0 Then
                            _chartText = StringTable2.GetText(874177) & CStr(Parameters.ChartRows.First) & StringTable2.GetText(819697) & CStr(Parameters.ChartRows.Last)
                        Else
                            _chartText = StringTable2.GetText(874177) & CStr(Parameters.ChartRows.First) & StringTable2.GetText(819697) & CStr(Parameters.ChartRows.Last) & _currentLabel
                        End If
                    Else
                        _chartText = _currentLabel
                    End If

                    Report.FirstSectionTitle = 1
                    ' A single call writes all GroupCounts(1) histogram sections, labelled from
                    ' SegmentLabels.
                    ReportPrinter.WriteSections(GroupCounts(1), Messages(129) & _chartText, 129, 130, 7, SegmentLabels, _bandCount, Messages, _rulers, _sectionLists, Report)
                End If
            End If

            ' Each group's title follows the same rules, except that stage type 1 appends the
            ' group index after the label, so group 3 ends in "3".
            For GroupIndex = 1 To GroupCount2

                If _batchNumber = 1 Then
                    'find plot title
                    If Parameters.InputType = 1 Then
                        If Parameters.CalcRows.RowKeepMethod = 0 Then
                            _inputPath = StringTable2.GetText(874177) & CStr(Parameters.CalcRows.rFirst(GroupIndex)) & StringTable2.GetText(819697) & CStr(Parameters.CalcRows.RLast(GroupIndex))
                        Else
                            _inputPath = StringTable2.GetText(874177) & CStr(Parameters.CalcRows.rFirst(GroupIndex)) & StringTable2.GetText(819697) & CStr(Parameters.CalcRows.RLast(GroupIndex)) & _currentLabel
                        End If
                    ElseIf Parameters.StageType = 1 Then
                        _inputPath = _currentLabel & StringTable2.GetText(820110) & CStr(GroupIndex)
                    Else
                        _inputPath = _currentLabel
                    End If
                    ' In batch 1 a chart section is written only when _sectionEnd is nonzero.
                    If _sectionEnd <> 0 Then WriteChartSection()
                End If

                CurrentGroup = 2
                If _batchNumber = 2 Then
                    If Parameters.InputType = 1 Then
                        If Parameters.CalcRows.RowKeepMethod = 0 Then
                            _inputPath = StringTable2.GetText(874177) & CStr(Parameters.CalcRows.rFirst(GroupIndex)) & StringTable2.GetText(819697) & CStr(Parameters.CalcRows.RLast(GroupIndex))
                        Else
                            _inputPath = StringTable2.GetText(874177) & CStr(Parameters.CalcRows.rFirst(GroupIndex)) & StringTable2.GetText(819697) & CStr(Parameters.CalcRows.RLast(GroupIndex)) & _currentLabel
                        End If
                    ElseIf (Parameters.StageType = 1) Then
                        _inputPath = _currentLabel & StringTable2.GetText(820110) & CStr(GroupIndex)
                    Else
                        _inputPath = _currentLabel
                    End If
                    If GroupCounts(2) > 0 Then 'show histograms
                        ' The note and picture flag are set on every pass while GroupCounts(2) is
                        ' positive, even for groups that get no histogram below.
                        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(138))
                        Report.PictureSizeFlag = 1
                        Dim sectionLabels(1) As String
                        ' Only groups whose index is at most GroupCounts(2) get a histogram. For
                        ' example, with GroupCounts(2) = 2 and GroupCount2 = 4, groups 3 and 4
                        ' write none. The array's index 0 is left empty.
                        If GroupCounts(2) >= GroupIndex Then
                            sectionLabels(1) = _labelsSecondary(GroupIndex)
                            Report.FirstSectionTitle = 1
                            ReportPrinter.WriteSections(1, Messages(131) & _inputPath, 131, 132, 7, sectionLabels, _bandCount, Messages, _rulers, _sectionLists, Report)
                        End If
                    End If
                    ' The second chart section depends only on _sectionStep, not on whether a
                    ' histogram was written.
                    If _sectionStep <> 0 Then WriteSecondChartSection()
                End If

            Next GroupIndex

            ' Names are built once, from the section lists accumulated across all groups.
            ReportPrinter.BuildSectionNames(NotesEnabled, _bandCount, _sectionLists, Messages)

        End Sub

    End Class

End Namespace
