' Builds the chart report by resetting the page index, appending two caption notes, and then
' writing chart sections according to _iterationLimit. When the limit is 2, it first builds the
' Xbar and range charts that _chartParams selects and writes one block of sections, then writes
' one section per sample. When the limit is 1, the sample loop only builds row labels and calls
' WriteChartReport. _plotStage is set before each chart step, and _currentCell is set before each
' WriteSections call.
Namespace Charting
Partial Friend NotInheritable Class ChartBuilder

    Private Sub BuildReport()

        ' Starts the page index at zero before any notes or sections are written.
        ReportSettings.LayoutSettings.PageIndex = 0

        '  Get the report notes
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(33))
        RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(46))

        ' This whole block runs only when _iterationLimit is 2; with a limit of 1, only the first
        ' branch of the sample loop below does work.
        If _iterationLimit = 2 Then
            '   Process Xbar Chart if wanted
            If _chartParams.ShowXBARplot <> 0 Then
                _plotStage = 1
                BuildXbarChart()
            End If

            '   Process R Chart if wanted
            If _chartParams.ShowRplot <> 0 Then
                _plotStage = 1
                BuildRangeChart()
            End If

            '   Process S Chart if wanted
            _plotStage = 1
            If _labelIndices(1) > 0 Then
                RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(138))
                _currentCell.PictureSizeFlag = 1

                ' InputType 1 frames ChartRows.First and ChartRows.Last between two lookup texts,
                ' and any RowKeepMethod other than 0 also appends _chartSuffix; other input types
                ' use _chartSuffix alone.
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _xbarLabel = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last
                    Else
                        _xbarLabel = StringTable2.GetText(874177) & _chartParams.ChartRows.First & StringTable2.GetText(819697) & _chartParams.ChartRows.Last & _chartSuffix
                    End If
                Else
                    _xbarLabel = _chartSuffix
                End If

                _currentCell.FirstSectionTitle = 1
                ' Writes _labelIndices(1) sections taken from _footnotes, titled with caption 129
                ' followed by the label built above.
                ReportPrinter.WriteSections(_labelIndices(1), _captionTexts(129) & _xbarLabel, 129, 130, 7, _footnotes, _rulerCount, _captionTexts, _rulers, _sections, _currentCell)
            End If
        End If


        '   Now handle the RBar options
        For Index = 1 To SampleCount
            If _iterationLimit = 1 Then
                ' Uses the same label rules as the R-Bar branch below; the label is rebuilt for
                ' each sample from its own rFirst and RLast.
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _currentRowLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(Index) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(Index)
                    Else
                        _currentRowLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(Index) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(Index) & _chartSuffix
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    _currentRowLabel = _chartSuffix & StringTable2.GetText(820110) & Index

                Else
                    _currentRowLabel = _chartSuffix
                End If
                If _hasXbarSection <> 0 Then
                    WriteChartReport()
                End If
            End If

            ' _plotStage becomes 2 on every pass, after the limit-1 report and before the R-Bar
            ' work.
            _plotStage = 2

            '   If this loop is the R-Bar plots go do the plots
            If _iterationLimit = 2 Then
                If _chartParams.InputType = 1 Then
                    If _chartParams.CalcRows.RowKeepMethod = 0 Then
                        _currentRowLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(Index) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(Index)
                    Else
                        _currentRowLabel = StringTable2.GetText(874177) & _chartParams.CalcRows.rFirst(Index) & StringTable2.GetText(819697) & _chartParams.CalcRows.RLast(Index) & _chartSuffix
                    End If
                ElseIf _chartParams.StageType = 1 Then
                    _currentRowLabel = _chartSuffix & StringTable2.GetText(820110) & Index

                Else
                    _currentRowLabel = _chartSuffix
                End If

                If _labelIndices(2) > 0 Then
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, _captionTexts(138))
                    _currentCell.PictureSizeFlag = 1
                    ' Declared with upper bound 1 so that index 1 holds the single section name
                    ' passed with a count of 1.
                    Dim SectionList(1) As String
                    ' Only samples up to _labelIndices(2) get a section; with a value of 2 and
                    ' SampleCount 4, samples 3 and 4 are skipped.
                    If _labelIndices(2) >= Index Then
                        SectionList(1) = _sectionNames(Index)
                        _currentCell.FirstSectionTitle = 1
                        ReportPrinter.WriteSections(1, _captionTexts(131) & _currentRowLabel, 131, 132, 7, SectionList, _rulerCount, _captionTexts, _rulers, _sections, _currentCell)
                    End If
                End If

                If _hasRSection <> 0 Then
                    DoTrimLims()
                End If
            End If
        Next Index

        ' Section names are built once, after every sample has been processed.
        ReportPrinter.BuildSectionNames(_gridRows, _rulerCount, _sections, _captionTexts)

    End Sub


End Class
End Namespace
