' Builds the second report pass from the current parameters. It resets the page index and appends
' title notes. In mode 2 it optionally plots the X-bar and range charts and writes a group-1
' section. It then visits each sample and builds a label from row bounds or the export file name.
' Mode 1 calls BuildReport per sample, while mode 2 writes a group-2 subsection and calls
' BuildRowReport. The shared _groupIndex is set to 1 or 2 before each plotting or writing step,
' and section names are built last.
Namespace Charting
    Partial Friend NotInheritable Class ChartDataBuilder

        Private Sub BuildReport2()
            ReportSettings.LayoutSettings.PageIndex = 0

            ' Enter the title
            With _panel
                Call RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(33))
                Call RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(46))
            End With

            ' The chart and group-1 summary steps run once, before the per-sample loop, and only
            ' in mode 2.
            If (_reportMode = 2) Then

                If ((_parameters.ShowXBARplot <> 0)) Then
                    _groupIndex = 1
                    PlotXbarChart()
                End If

                If ((_parameters.ShowRplot <> 0)) Then
                    _groupIndex = 1
                    PlotRangeChart()
                End If

                _groupIndex = 1
                ' _groupIndices(1) also serves as the section count passed to WriteSections below,
                ' so zero skips the note and the section.
                If (_groupIndices(1) > 0) Then
                    Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
                    _entryType.PictureSizeFlag = 1

                    If (_parameters.InputType = 1) Then
                        If ((_parameters.CalcRows.RowKeepMethod = 0)) Then
                            ' With first row 1 and last row 50, the label is messages(114) + "1" +
                            ' messages(115) + "50"; any RowKeepMethod other than 0 also appends
                            ' the export file name.
                            _chartLabel = _messages(114) + CStr((_parameters.ChartRows.First)) + _messages(115) + CStr((_parameters.ChartRows.Last))
                        Else
                            _chartLabel = _messages(114) + CStr((_parameters.ChartRows.First)) + _messages(115) + CStr(_parameters.ChartRows.Last) + _exportFileName
                        End If
                    Else
                        _chartLabel = _exportFileName
                    End If

                    _entryType.FirstSectionTitle = 1

                    Call ReportPrinter.WriteSections(_groupIndices(1), _messages(129) + _chartLabel, 129, 130, 7, _columnNames, _rulerCount, _messages, _rulers, _sectionLists, _entryType)
                End If

            End If

            ' If SampleCount is zero or less, the loop body never runs and only the section names
            ' are built.
            For Index = 1 To SampleCount

                If (_reportMode = 1) Then

                    If (_parameters.InputType = 1) Then
                        If ((_parameters.CalcRows.RowKeepMethod = 0)) Then
                            _leftLabel = _messages(114) + CStr((_parameters.CalcRows.rFirst(Index))) + _messages(115) + CStr((_parameters.CalcRows.RLast(Index)))
                        Else
                            _leftLabel = _messages(114) + CStr((_parameters.CalcRows.rFirst(Index))) + _messages(115) + CStr((_parameters.CalcRows.RLast(Index))) + _exportFileName
                        End If
                    ElseIf (_parameters.StageType = 1) Then
                        ' For stage input, sample 3 gets _exportFileName + messages(206) + "3", so
                        ' each sample's label stays distinct.
                        _leftLabel = _exportFileName + _messages(206) + CStr(Index)
                    Else
                        _leftLabel = _exportFileName
                    End If

                    If ((_layoutColumns <> 0)) Then
                        Call BuildReport()
                    End If

                End If

                ' This is set to 2 on every pass, whichever mode is active.
                _groupIndex = 2
                If (_reportMode = 2) Then
                    If (_parameters.InputType = 1) Then
                        If ((_parameters.CalcRows.RowKeepMethod = 0)) Then
                            _leftLabel = _messages(114) + CStr((_parameters.CalcRows.rFirst(Index))) + _messages(115) + CStr((_parameters.CalcRows.RLast(Index)))
                        Else
                            _leftLabel = _messages(114) + CStr((_parameters.CalcRows.rFirst(Index))) + _messages(115) + CStr((_parameters.CalcRows.RLast(Index))) + _exportFileName
                        End If

                    ElseIf (_parameters.StageType = 1) Then
                        _leftLabel = _exportFileName + _messages(206) + CStr(Index)
                    Else
                        _leftLabel = _exportFileName
                    End If

                    ' The note at 86 is appended on every sample while _groupIndices(2) is
                    ' positive, even for samples past that count.
                    If ((_groupIndices(2) > 0)) Then
                        Call RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
                        _entryType.PictureSizeFlag = 1
                        Dim SubTitles As String()
                        ' The bounds 0 to 1 leave index 0 unused and fill only index 1, matching
                        ' the single section passed to WriteSections.
                        ReDim SubTitles(1)
                        ' With _groupIndices(2) = 3, samples 1 to 3 get a subsection titled from
                        ' _sectionNames, while later samples get none.
                        If (_groupIndices(2) >= Index) Then
                            SubTitles(1) = _sectionNames(Index)
                            _entryType.FirstSectionTitle = 1
                            Call ReportPrinter.WriteSections(1, _messages(131) + _leftLabel, 131, 132, 7, SubTitles, _rulerCount, _messages, _rulers, _sectionLists, _entryType)
                        End If
                    End If

                    If ((_layoutRows <> 0)) Then
                        Call BuildRowReport()
                    End If
                End If

            Next Index
            ' This runs after every sample has been processed, so it sees all sections collected
            ' by the calls above.
            Call ReportPrinter.BuildSectionNames(_cellTotal, _rulerCount, _sectionLists, _messages)

        End Sub

    End Class
End Namespace
