' Builds the notes and printed sections of a control-chart report from fields shared across this
' partial class. It resets the page index, adds two fixed notes, and in mode 2 may plot the chart
' and write a summary section. It then loops over each chart index and builds a title suffix from
' that index's calculated row range or stage number. In mode 1 the loop only sets limits; in mode
' 2 it writes per-stage and exception sections. Section names are built once, after the loop.
Namespace Charting
    Partial Friend NotInheritable Class ControlChartBuilder2

        ' Pointers to the QC input parameters

        Private Sub BuildReport()
            ' Reset before any section below is written.
            ReportSettings.LayoutSettings.PageIndex = 0
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(33))
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(46))

            If _modeIndex = 2 Then
                If _barParams.ShowMA <> 0 Then
                    _currentLabelIndex = 1
                    PlotControlChart()
                End If
                ' Set to 1 whether or not the chart was plotted.
                _currentLabelIndex = 1
                If _dataIndices(1) > 0 Then
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(138))
                    _heParms.PictureSizeFlag = 1
                    ' With input type 1 the suffix joins two table strings with the first and last
                    ' chart rows, so First 5 and Last 40 give text1 & "5" & text2 & "40". A
                    ' nonzero RowKeepMethod appends _defaultText, and other input types use
                    ' _defaultText alone.
                    If _barParams.InputType = 1 Then
                        If _barParams.CalcRows.RowKeepMethod = 0 Then
                            _chartText = StringTable2.GetText(874177) & CStr(_barParams.ChartRows.First) & StringTable2.GetText(819697) & CStr(_barParams.ChartRows.Last)
                        Else
                            _chartText = StringTable2.GetText(874177) & CStr(_barParams.ChartRows.First) & StringTable2.GetText(819697) & CStr(_barParams.ChartRows.Last) & _defaultText
                        End If
                    Else
                        _chartText = _defaultText
                    End If
                    _heParms.FirstSectionTitle = 1
                    ' The count of sections comes from _dataIndices(1), and their title is message
                    ' 129 plus the suffix.
                    ReportPrinter.WriteSections(_dataIndices(1), _messages(129) & _chartText, 129, 130, 7, _labelTexts, _sectionCount, _messages, _rulers, _sections, _heParms)
                End If
            End If

            ' The loop variable is a field, so SetChartLimits and WriteExceptionSection, which
            ' take no arguments, can see the current index. If _pointCount2 is below 1 the body
            ' never runs.
            For _chartIndex = 1 To _pointCount2
                If _modeIndex = 1 Then
                    If _barParams.InputType = 1 Then
                        If _barParams.CalcRows.RowKeepMethod = 0 Then
                            _formatString = StringTable2.GetText(874177) & CStr(_barParams.CalcRows.rFirst(_chartIndex)) & StringTable2.GetText(819697) & CStr(_barParams.CalcRows.RLast(_chartIndex))
                        Else
                            _formatString = StringTable2.GetText(874177) & CStr(_barParams.CalcRows.rFirst(_chartIndex)) & StringTable2.GetText(819697) & CStr(_barParams.CalcRows.RLast(_chartIndex)) & _defaultText
                        End If
                    ElseIf _barParams.StageType = 1 Then
                        ' Stage type 1 labels each chart by its index number.
                        _formatString = _defaultText & StringTable2.GetText(820110) & CStr(_chartIndex)
                    Else
                        _formatString = _defaultText
                    End If
                    If _hasDetailRows <> 0 Then
                        SetChartLimits()
                    End If
                End If

                ' Set on every pass, in both modes.
                _currentLabelIndex = 2
                If _modeIndex = 2 Then
                    If _barParams.InputType = 1 Then
                        If _barParams.CalcRows.RowKeepMethod = 0 Then
                            _formatString = StringTable2.GetText(874177) & CStr(_barParams.CalcRows.rFirst(_chartIndex)) & StringTable2.GetText(819697) & CStr(_barParams.CalcRows.RLast(_chartIndex))
                        Else
                            _formatString = StringTable2.GetText(874177) & CStr(_barParams.CalcRows.rFirst(_chartIndex)) & StringTable2.GetText(819697) & CStr(_barParams.CalcRows.RLast(_chartIndex)) & _defaultText
                        End If
                    ElseIf _barParams.StageType = 1 Then
                        _formatString = _defaultText & StringTable2.GetText(820110) & CStr(_chartIndex)
                    Else
                        _formatString = _defaultText
                    End If
                    If _dataIndices(2) > 0 Then
                        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _messages(138))
                        _heParms.PictureSizeFlag = 1
                        ' Index 0 stays unused, which keeps names 1-based to match the count of 1
                        ' passed to WriteSections.
                        Dim stageNames(1) As String
                        ' Only indices up to _dataIndices(2) get a stage section. With 3 and
                        ' _pointCount2 = 5, charts 4 and 5 are skipped, but the exception section
                        ' below can still be written for them.
                        If _dataIndices(2) >= _chartIndex Then
                            stageNames(1) = _sectionNames(_chartIndex)
                            _heParms.FirstSectionTitle = 1
                            ReportPrinter.WriteSections(1, _messages(131) & _formatString, 131, 132, 7, stageNames, _sectionCount, _messages, _rulers, _sections, _heParms)
                        End If
                    End If
                    If _hasExtraRows <> 0 Then
                        WriteExceptionSection()
                    End If
                End If
            Next

            ' Runs after every section has been written.
            ReportPrinter.BuildSectionNames(_noteCount, _sectionCount, _sections, _messages)
        End Sub
    End Class
End Namespace
