' Writes two report sections for the chart picked by _chartIndex2: a summary of its limits and
' center line, and a table of the subgroups that broke a run rule. Both methods draw on fields
' shared across the partial class (_heType, _rulers, _parameters, _subgroups, the matrices) and
' write through ReportPrinter in the same order. They set the title ruler and call PrintReport,
' then apply a tab ruler, position the cursor, write a label or cells, and Commit. Each method
' also appends one of _messages to the notes box and sets
' ReportSettings.LayoutSettings.ReportStyle before it prints.
Namespace Charting

    Partial Friend NotInheritable Class ChartData


        ''' <summary>
        ''' Holds one table row for the exception report. It is rebuilt for every flagged subgroup,
        ''' and slot 0 is never filled.
        ''' </summary>
        Dim _extraValues As Object()


#Region "Section 1"


        ''' <summary>
        ''' Writes the limits page for the current chart. It picks range or standard-deviation
        ''' limits, writes the center line, then writes the cross-tabulation or the chart-type value
        ''' under a second section.
        ''' </summary>
        Private Sub LoadChartLimits()

            ' RangeChart 0 takes the caption and limits from the rbar arrays, and any other value
            ' takes them from the sbar arrays. The same choice labels the range column in
            ' WriteExceptionReport.
            If _parameters.RangeChart = 0 Then
                _chartCaption = StringTable2.GetText(179036)
                _lowerLimit = _parameters.rbarLow(_chartIndex2)
                _scaleY = _parameters.rbarUp(_chartIndex2)
            Else
                _chartCaption = StringTable2.GetText(413402)
                _lowerLimit = _parameters.sbarLow(_chartIndex2)
                _scaleY = _parameters.sbarUp(_chartIndex2)
            End If

            ' A spread statistic can't go below zero, so a negative lower limit such as -0.4 is
            ' stored as 0.
            If _lowerLimit < 0 Then
                _lowerLimit = 0
            End If

            ReportSettings.LayoutSettings.ReportStyle = 25
            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(20))

            ' TitleRuler has to be set before PrintReport, because the page print reads it.
            _heType.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(_heType)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
            AppHelpers.Tick()
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ' The same caption-plus-label text is passed for both label arguments.
            ReportPrinter.WriteLabel(StringTable2.GetText(957435) + _currentLabel, StringTable2.GetText(957435) + _currentLabel, 0, _heType)
            ReportPrinter.AddSection(124, 20, _pointSize, _sectionList)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)

            ' The group order for this chart goes into the first cell row, with _subgroupSize as
            ' its numeric argument.
            ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, _groupOrder(_chartIndex2), _subgroupSize, _heType)
            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(10), _heType)
            ReportPrinter.SetPosition(_heType, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(874897), 0, StringTable2.GetText(318728), 0, _heType)
            ReportPrinter.SetPosition(_heType, 0, 0)
            ' A nonzero FixedMeanInt takes the center from column 0 of _centerMatrix, as the limits
            ' do; 0 takes it from column 1.
            If _parameters.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(StringTable2.GetText(874950), 0, _centerMatrix(_chartIndex2, 0), _subgroupSize, _heType)
            Else
                ReportPrinter.WriteCell(StringTable2.GetText(875005), 0, _centerMatrix(_chartIndex2, 1), _subgroupSize, _heType)
            End If

            ReportPrinter.Commit(_heType)

            ReportPrinter.ApplyTabsToSelection(_rulers(11), _heType)
            ReportPrinter.SetPosition(_heType, 1, 1)
            _heType.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(820368) + _currentLabel, StringTable2.GetText(820368) + _currentLabel, 0, _heType)

            ReportPrinter.AddSection(125, 25, _pointSize, _sectionList)

            ReportPrinter.Commit(_heType)

            _heType.Underline = -1

            ' When _groupTotal is 2 or 3, only the cross-tabulation column 0 value is written,
            ' under a two-cell header.
            If _groupTotal = 2 Or _groupTotal = 3 Then
                ReportPrinter.SetPosition(_heType, 1, 1)

                ReportPrinter.WriteCell(StringTable2.GetText(755524), 0, StringTable2.GetText(823101), 0, _heType)
                ReportPrinter.WriteCell(StringTable2.GetText(820914), 0, StringTable2.GetText(875129), 0, _heType)

                ReportPrinter.SetPosition(_heType, 0, 0)
                ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, _crossTabulation(_chartIndex2, 0), _subgroupSize, _heType)


            Else

                ' Other group totals get a three-column header line first, and _chartType then
                ' picks the value pair. Type 2 reads _controlLimits column 2, while types 1 and 3
                ' read _altCenterMatrix columns 1 and 3. Each is paired with the matching
                ' _crossTabulation column. Any other type writes the header line alone.
                ReportPrinter.WriteCell(StringTable2.GetText(875152), 0, "", 0, StringTable2.GetText(756746), 0, _heType)
                Select Case _chartType
                    Case 2
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875185), 0, StringTable2.GetText(755524), 0, _heType)
                        ReportPrinter.SetPosition(_heType, 0, 0)
                        ReportPrinter.WriteCell(StringTable2.GetText(820417), 0, _controlLimits(_chartIndex2, 2), _subgroupSize, _crossTabulation(_chartIndex2, 2), _subgroupSize, _heType)
                    Case 3
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, _heType)
                        ReportPrinter.SetPosition(_heType, 0, 0)
                        ReportPrinter.WriteCell(StringTable2.GetText(820446), 0, _altCenterMatrix(_chartIndex2, 3), _subgroupSize, _crossTabulation(_chartIndex2, 3), _subgroupSize, _heType)
                    Case 1
                        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(875196), 0, StringTable2.GetText(755524), 0, _heType)
                        ReportPrinter.SetPosition(_heType, 0, 0)
                        ReportPrinter.WriteCell(StringTable2.GetText(820501), 0, _altCenterMatrix(_chartIndex2, 1), _subgroupSize, _crossTabulation(_chartIndex2, 1), _subgroupSize, _heType)
                End Select

            End If

            ' Two commits close both the value row and the section opened at AddSection(125, ...).
            ReportPrinter.Commit(_heType)
            ReportPrinter.Commit(_heType)
        End Sub

#End Region


#Region "Exceptions"

        ''' <summary>
        ''' Lists every subgroup of the current chart whose X or R run counter is nonzero, paging by
        ''' LayoutSettings.MaxCount. If no exceptions are recorded, it prints a one-line page
        ''' instead.
        ''' </summary>
        Private Sub WriteExceptionReport()

            ReportPrinter.AddSection(128, 28, _pointSize, _sectionList)

            RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(28))
            ' The style number grows with the exception count, so zero exceptions gives style 3
            ' and five gives style 8.
            ReportSettings.LayoutSettings.ReportStyle = 3 + _parameters.NumExceptions
            ' A count of zero here tells the loop below that the next flagged row must first print
            ' a page header.
            _linesOnPage = 0

            ' With no exceptions, a heading and a single message cell are printed and the method
            ' leaves early.
            If _parameters.NumExceptions = 0 Then
                If _linesOnPage = 0 Then

                    _heType.TitleRuler = _rulers(6)
                    ReportPrinter.PrintReport(_heType)
                    AppHelpers.Tick()
                    ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
                    ReportPrinter.SetPosition(_heType, 1, 1)

                    _heType.FirstSectionTitle = 1
                    ReportPrinter.WriteLabel(StringTable2.GetText(823436), StringTable2.GetText(823436), 0, _heType)
                    ReportPrinter.ApplyTabsToSelection(_rulers(4), _heType)
                    ReportPrinter.Commit(_heType)
                    ReportPrinter.SetPosition(_heType, 0, 0)

                    ReportPrinter.WriteCell(StringTable2.GetText(875690), 0, _heType)
                    ReportPrinter.Commit(_heType)


                    ' The early exit skips the Commit after the loop, because this branch has
                    ' already committed its own cells.
                    Exit Sub
                End If
            Else

                ' _pointIndex is a class field, not a local, so its value stays at obscount + 1
                ' after the loop.
                For _pointIndex = 1 To _parameters.obscount
                    ' Abs makes a subgroup with Segment -3 or 3 count for chart 3, whatever the
                    ' sign.
                    If _chartIndex2 = System.Math.Abs(_subgroups(_pointIndex).Segment) Then
                        If (_subgroups(_pointIndex).Xruns <> 0 Or _subgroups(_pointIndex).Rruns <> 0) Then
                            ' The header prints before the first flagged row of each page. A count
                            ' of zero means either the loop has just started or EndTable has just
                            ' run for a full page.
                            If _linesOnPage = 0 Then

                                'Print Page#1 if this is the first output here

                                _heType.TitleRuler = _rulers(6)
                                ReportPrinter.PrintReport(_heType)
                                AppHelpers.Tick()
                                ReportPrinter.ApplyTabsToSelection(_rulers(1), _heType)
                                ReportPrinter.SetPosition(_heType, 1, 1)
                                ' The heading shows this chart's rule-violation and outlier-index
                                ' entries between fixed text pieces.
                                _exceptionText = StringTable2.GetText(874177) & _ruleViolations(_chartIndex2) & StringTable2.GetText(819697) & _outlierIndices(_chartIndex2)

                                _heType.FirstSectionTitle = 1

                                ReportPrinter.WriteLabel(_messages(28) & _exceptionText, _messages(28) & _exceptionText, 0, _heType)

                                ReportPrinter.ApplyTabsToSelection(_rulers(4), _heType)

                                If _parameters.RangeChart = 0 Then
                                    _rangeLabel = StringTable2.GetText(179036)
                                Else
                                    _rangeLabel = StringTable2.GetText(413402)
                                End If


                                ' Two header rows are written: a sparse one with a single caption
                                ' in column 4, then the full five column titles, with the range
                                ' label chosen above.
                                ReportPrinter.WriteCell("", 0, "", 0, "", 0, StringTable2.GetText(83544), 0, "", 0, _heType)

                                ReportPrinter.WriteCell(StringTable2.GetText(83544), 0, StringTable2.GetText(339307), 0, _rangeLabel, 0, StringTable2.GetText(260853), 0, StringTable2.GetText(789419), 0, _heType)
                                ReportPrinter.SetPosition(_heType, 0, 0)
                            End If

                            _linesOnPage = _linesOnPage + 1
                            ' ReDim without Preserve gives a fresh array of seven empty slots.
                            ' Slot 5 therefore stays Nothing when only Rruns is nonzero, so no
                            ' stale text from an earlier row is carried over.
                            ReDim _extraValues(6)
                            _extraValues(1) = _subgroups(_pointIndex).Row
                            _extraValues(2) = _subgroups(_pointIndex).xbar
                            If _parameters.RangeChart = 0 Then
                                _extraValues(3) = _subgroups(_pointIndex).Range
                            Else
                                _extraValues(3) = _subgroups(_pointIndex).StandardDeviation
                            End If

                            _extraValues(4) = _pointCodes(_pointIndex)
                            If _subgroups(_pointIndex).Xruns <> 0 Then
                                ' The run code picks its message by absolute value, so Xruns of -2
                                ' or 2 both append _messages(12).
                                _extraValues(5) = StringTable2.GetText(875811) & _messages(10 + Math.Abs(_subgroups(_pointIndex).Xruns))
                            End If

                            ' The five row cells follow the header order: row, mean, range or
                            ' deviation, point code and run message.
                            ReportPrinter.WriteCell(_extraValues(1), 0, _extraValues(2), _subgroupSize, _extraValues(3), _subgroupSize, _extraValues(4), 0, _extraValues(5), 0, _heType)
                        End If
                    End If

                    ' This test runs for every subgroup, not only for flagged ones, so the last
                    ' one ends the table whatever its segment. The equality holds because
                    ' _linesOnPage rises by one from zero.
                    If (_linesOnPage = ReportSettings.LayoutSettings.MaxCount Or _pointIndex = _parameters.obscount) Then
                        ' Resetting to zero makes the next flagged row print a fresh page header.
                        ' For example, with MaxCount 40, the header prints before flagged rows 1
                        ' and 41.
                        _linesOnPage = 0
                        ReportPrinter.EndTable(_heType)
                    End If
                Next _pointIndex

                ' One final commit closes whatever the last EndTable left open.
                ReportPrinter.Commit(_heType)

            End If

        End Sub


#End Region


    End Class
End Namespace
