' Writes the X-bar chart part of a report for the group selected by GroupIndex, sending every cell
' through ReportPrinter onto the shared Report object. It emits three titled sections in a fixed
' order: a summary of values from _centerTable and the factor tables, a table of low and up
' bounds, and a limit table with one marked row. Which cells appear depends on class state set
' elsewhere: Parameters.RangeChart, _chartKind, ColumnIndex and the per-group tables RangeFactors,
' AltMeanTable and SigmaTable. The fields _legendTitle, _axisScale, _axisOffset and
' _chartLabelSuffix are overwritten on each call.
Namespace Charting

    Partial Friend NotInheritable Class ChartReportBuilder

        '======================================================================================================
        '===================================== X-bar Chart Reports ============================================
        '======================================================================================================

        '
        '--------------------------------------------------------------------------
        '   PROCEDURE TO PRINT THE X-BAR CHART
        '--------------------------------------------------------------------------

        Private Sub WriteChartSection()

            ' SET UP SUBJECT LEVEL INFORMATION

            If Parameters.RangeChart = 0 Then
                ' When RangeChart is 0, the legend title and both bounds come from the rbar
                ' arrays; otherwise they come from the sbar arrays. _axisScale receives the low
                ' bound and _axisOffset the up bound, and both are printed later beside
                ' _legendTitle.
                _legendTitle = ResourceStrings.GetString(179036)
                _axisScale = Parameters.rbarLow(GroupIndex)
                _axisOffset = Parameters.rbarUp(GroupIndex)
            Else
                _legendTitle = ResourceStrings.GetString(413402)
                _axisScale = Parameters.sbarLow(GroupIndex)
                _axisOffset = Parameters.sbarUp(GroupIndex)
            End If
            ' A negative low bound is clamped to zero, so a low of -0.4 prints as 0. The up bound
            ' is never clamped.
            If _axisScale < 0 Then _axisScale = 0.0

            ' INITIALIZE
            Tolerances.PageLayout.ColumnCount = 25
            ' A note is added to the panel's notes box before any report text is written.
            RichTextHelper.AppendNote(Panel.RichTextBox_Notes, Messages(20))

            '------ HEADINGS -------------------------------
            Report.TitleRuler = _rulers(6)
            ' Headings are printed with the title ruler just assigned. Later blocks change column
            ' stops by applying other entries of _rulers to the selection.
            ReportPrinter.PrintReport(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), Report)
            AppHelpers.Tick()

            ' Each of the three sections opens the same way: position (1,1), FirstSectionTitle set
            ' to 1, a label built from a resource string plus _inputPath, then AddSection using
            ' the shared _bandCount and _sectionLists.
            ReportPrinter.SetPosition(Report, 1, 1)
            Report.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(ResourceStrings.GetString(972129) & _inputPath, ResourceStrings.GetString(972129) & _inputPath, 0, Report)

            ' The first two sections are added with the arguments 124 and 20.
            ReportPrinter.AddSection(124, 20, _bandCount, _sectionLists)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)

            ReportPrinter.SetPosition(Report, 0, 0)
            ' Throughout, each numeric value is passed with _groupCount as its companion argument,
            ' while text cells pass 0.
            ReportPrinter.WriteCell(ResourceStrings.GetString(874858), 0, _noiseIndexes(GroupIndex), _groupCount, Report)
            ReportPrinter.Commit(Report)

            ReportPrinter.ApplyTabsToSelection(_rulers(10), Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(ResourceStrings.GetString(972213), 0, ResourceStrings.GetString(725179), 0, Report)

            ReportPrinter.SetPosition(Report, 0, 0)
            ReportPrinter.WriteCell(ResourceStrings.GetString(1210728), 0, _centerTable(GroupIndex, 1), _groupCount, Report)
            ' Column 1 of _centerTable is always printed. Column 0 is added only when FixedMeanInt
            ' is nonzero.
            If Parameters.FixedMeanInt <> 0 Then
                ReportPrinter.WriteCell(ResourceStrings.GetString(820311), 0, _centerTable(GroupIndex, 0), _groupCount, Report)
            End If

            ' Kind 0 picks its row by ColumnIndex and kind 1 by RangeChart. Every other kind
            ' writes SigmaTable column 0 and then column 0 of RangeFactors or AltMeanTable,
            ' depending on RangeChart. Example: _chartKind 1 with RangeChart 1 prints
            ' AltMeanTable(GroupIndex, 1).
            Select Case _chartKind
                Case 0
                    If ColumnIndex = 2 Then
                        ReportPrinter.WriteCell(ResourceStrings.GetString(875185), 0, RangeFactors(GroupIndex, 1), _groupCount, Report)
                    Else
                        ReportPrinter.WriteCell(ResourceStrings.GetString(875196), 0, AltMeanTable(GroupIndex, 3), _groupCount, Report)
                    End If
                Case 1
                    If Parameters.RangeChart = 0 Then
                        ReportPrinter.WriteCell(ResourceStrings.GetString(875185), 0, RangeFactors(GroupIndex, 1), _groupCount, Report)
                    Else
                        ReportPrinter.WriteCell(ResourceStrings.GetString(972236), 0, AltMeanTable(GroupIndex, 1), _groupCount, Report)
                    End If
                Case Else
                    ReportPrinter.WriteCell(ResourceStrings.GetString(972283), 0, SigmaTable(GroupIndex, 0), _groupCount, Report)
                    If Parameters.RangeChart = 0 Then
                        ReportPrinter.WriteCell(ResourceStrings.GetString(972342), 0, RangeFactors(GroupIndex, 0), _groupCount, Report)
                    Else
                        ReportPrinter.WriteCell(ResourceStrings.GetString(972381), 0, AltMeanTable(GroupIndex, 0), _groupCount, Report)
                    End If
            End Select
            ReportPrinter.Commit(Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            Report.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(ResourceStrings.GetString(972420) & _inputPath, ResourceStrings.GetString(972420) & _inputPath, 0, Report)

            ReportPrinter.AddSection(124, 20, _bandCount, _sectionLists)
            ReportPrinter.ApplyTabsToSelection(_rulers(9), Report)

            ReportPrinter.SetPosition(Report, 0, 0)
            ' The heading text wraps the current group's identifier between two resource strings.
            ReportPrinter.WriteCell(ResourceStrings.GetString(1132165) & _groupIds(GroupIndex) & ResourceStrings.GetString(172067), 0, Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.Commit(Report)
            ' Underline is switched on after the commit, so it applies to the two heading rows
            ' that follow. Nothing in this method switches it off before the value rows.
            Report.Underline = True
            ReportPrinter.WriteCell("", 0, ResourceStrings.GetString(972479), 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(972530), 0, ResourceStrings.GetString(83975), 0, ResourceStrings.GetString(84038), 0, Report)

            ReportPrinter.SetPosition(Report, 0, 0)
            ' The xbar bounds row is written first, then the row with the legend title and the
            ' clamped bounds chosen at the top.
            ReportPrinter.WriteCell(ResourceStrings.GetString(433012), 0, Parameters.xbarLow(GroupIndex), _groupCount, Parameters.xbarUp(GroupIndex), _groupCount, Report)
            ReportPrinter.WriteCell(_legendTitle, 0, _axisScale, _groupCount, _axisOffset, _groupCount, Report)
            ReportPrinter.Commit(Report)

            AppHelpers.Tick()

            'LIMIT REPORT
            ReportPrinter.ApplyTabsToSelection(_rulers(11), Report)

            ReportPrinter.SetPosition(Report, 1, 1)
            Report.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(ResourceStrings.GetString(820368) & _inputPath, ResourceStrings.GetString(820368) & _inputPath, 0, Report)

            ' The third section is added with the arguments 125 and 25, unlike the first two.
            ReportPrinter.AddSection(125, 25, _bandCount, _sectionLists)
            ReportPrinter.Commit(Report)
            Report.Underline = True
            ReportPrinter.WriteCell(ResourceStrings.GetString(11506), 0, ResourceStrings.GetString(756746), 0, ResourceStrings.GetString(756746), 0, Report)
            ReportPrinter.WriteCell(ResourceStrings.GetString(290665), 0, ResourceStrings.GetString(318728), 0, ResourceStrings.GetString(755524), 0, Report)

            ReportPrinter.SetPosition(Report, 0, 0)

            ' Each of the next three rows gets the suffix only when ColumnIndex matches it: 2
            ' marks the first row, 3 the second and 1 the third. Example: ColumnIndex 3 appends
            ' the suffix to the second label only.
            If ColumnIndex = 2 Then
                _chartLabelSuffix = ResourceStrings.GetString(181313)
            Else
                _chartLabelSuffix = ""
            End If
            ReportPrinter.WriteCell(ResourceStrings.GetString(820417) & _chartLabelSuffix, 0, RangeFactors(GroupIndex, 2), _groupCount, SigmaTable(GroupIndex, 2), _groupCount, Report)

            If ColumnIndex = 3 Then
                _chartLabelSuffix = ResourceStrings.GetString(181313)
            Else
                _chartLabelSuffix = ""
            End If
            ReportPrinter.WriteCell(ResourceStrings.GetString(820446) & _chartLabelSuffix, 0, AltMeanTable(GroupIndex, 3), _groupCount, SigmaTable(GroupIndex, 3), _groupCount, Report)

            If ColumnIndex = 1 Then
                _chartLabelSuffix = ResourceStrings.GetString(181313)
            Else
                _chartLabelSuffix = ""
            End If
            ReportPrinter.WriteCell(ResourceStrings.GetString(820501) & _chartLabelSuffix, 0, AltMeanTable(GroupIndex, 1), _groupCount, SigmaTable(GroupIndex, 1), _groupCount, Report)
            ReportPrinter.Commit(Report)

            ' These extra rows appear only for _chartKind 2 or 3.
            If _chartKind = 2 Or _chartKind = 3 Then

                ReportPrinter.SetPosition(Report, 1, 1)
                ReportPrinter.WriteCell(ResourceStrings.GetString(823101), 0, ResourceStrings.GetString(820887), 0, ResourceStrings.GetString(820887), 0, Report)
                ' _chartLabelSuffix still holds the result of the ColumnIndex = 1 test, so these
                ' two headings carry the suffix only when ColumnIndex is 1.
                ReportPrinter.WriteCell(ResourceStrings.GetString(972594), 0, ResourceStrings.GetString(875185) & _chartLabelSuffix, 0, ResourceStrings.GetString(875196) & _chartLabelSuffix, 0, Report)

                ReportPrinter.SetPosition(Report, 0, 0)
                ' This value row has no label cell. It prints column 0 of SigmaTable, RangeFactors
                ' and AltMeanTable under the three headings above.
                ReportPrinter.WriteCell(SigmaTable(GroupIndex, 0), _groupCount, RangeFactors(GroupIndex, 0), _groupCount, AltMeanTable(GroupIndex, 0), _groupCount, Report)
                ReportPrinter.Commit(Report)

            End If

            ' One closing text cell is written and then committed twice, which ends the method's
            ' output.
            ReportPrinter.WriteCell(ResourceStrings.GetString(820583), 0, Report)
            ReportPrinter.Commit(Report)
            ReportPrinter.Commit(Report)

        End Sub

    End Class

End Namespace
