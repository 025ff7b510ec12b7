' Writes one segment's chart section into the shared Report. It first chooses a file name and
' left/right padding from either the range-chart or the standard-deviation limits. It then writes
' a header with the group size and center values, followed by an underlined table of range,
' deviation and sigma figures. Each block follows the same pattern: apply a ruler's tabs, set the
' position, write cells, then commit. _segmentNumber picks the row read from every per-segment
' array and table.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder13


        Private Sub BuildChartSection()
            ' A RangeChart of 0 takes the range limits; any other value takes the standard
            ' deviation limits. Both are indexed by _segmentNumber.
            If _chartParams.RangeChart = 0 Then
                _fileName = StringTable2.GetText(179036)
                _leftPadding = _chartParams.rbarLow(_segmentNumber)
                _rightPadding = _chartParams.rbarUp(_segmentNumber)
            Else ' Standard Deviation Chart
                _fileName = StringTable2.GetText(413402)
                _leftPadding = _chartParams.sbarLow(_segmentNumber)
                _rightPadding = _chartParams.sbarUp(_segmentNumber)
            End If

            ' Only the lower padding is clamped. For example, -0.4 becomes 0, while the upper
            ' padding is kept as read.
            If _leftPadding < 0 Then _leftPadding = 0
            ReportSettings.LayoutSettings.ReportStyle = 18
            With _panel
                RichTextHelper.AppendNote(.RichTextBox_Notes, _columnLabels(20))
            End With
            ' The title ruler and report style are set before PrintReport runs, so that call
            ' already sees them.
            Report.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), Report)
            AppHelpers.Tick()
            ReportPrinter.SetPosition(Report, 1, 1)
            Report.FirstSectionTitle = 1
            ' The same text is passed as both label arguments: the prefix string joined with
            ' _segmentLabel.
            ReportPrinter.WriteLabel(StringTable2.GetText(820165) & _segmentLabel, StringTable2.GetText(820165) & _segmentLabel, 0, Report)
            ReportPrinter.AddSection(124, 20, _sectionIndex, _sections)
            ReportPrinter.ApplyTabsToSelection(_rulers(2), Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ReportPrinter.WriteCell(StringTable2.GetText(820212) & _errorText, 0, _groupSizes(_segmentNumber), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(10), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(820233), 0, StringTable2.GetText(725179), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)
            ReportPrinter.WriteCell(StringTable2.GetText(820264), 0, _centerTable(_segmentNumber, 1), _decimalPlaces2, Report)
            ' If Fixed Mean then Enter, Else Skip
            If _chartParams.FixedMeanInt <> 0 Then
                ' Center column 1 is always written. Column 0 is added as a second cell only when
                ' FixedMeanInt is nonzero.
                ReportPrinter.WriteCell(StringTable2.GetText(820311), 0, _centerTable(_segmentNumber, 0), _decimalPlaces2, Report)
            End If
            ReportPrinter.Commit(Report)
            ReportPrinter.ApplyTabsToSelection(_rulers(11), Report)
            ReportPrinter.SetPosition(Report, 1, 1)
            Report.FirstSectionTitle = 1
            ReportPrinter.WriteLabel(StringTable2.GetText(820368) & _segmentLabel, StringTable2.GetText(820368) & _segmentLabel, 0, Report)
            ' This call opens the second titled block, which holds the table. Like the earlier
            ' one, it is recorded through _sectionIndex and _sections.
            ReportPrinter.AddSection(125, 25, _sectionIndex, _sections)
            ' Start the Box

            ReportPrinter.Commit(Report)
            ' -1 is Visual Basic's True. It is set after the commit, so only the two heading rows
            ' below it are underlined.
            Report.Underline = -1 '(underline)
            ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, Report)
            ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, Report)
            ReportPrinter.SetPosition(Report, 0, 0)

            ' The mark goes only on the row whose column index equals _sigmaColumn (1, 2 or 3). Each
            ' row resets _rowMark to "" so a mark from an earlier row is not carried over.
            If _sigmaColumn = 2 Then
                _rowMark = StringTable2.GetText(181313)
            Else
                _rowMark = ""
            End If
            ReportPrinter.WriteCell(StringTable2.GetText(820417) & _rowMark, 0, _rangeTable(_segmentNumber, 2), _decimalPlaces2, _sigmaTable(_segmentNumber, 2), _decimalPlaces2, Report)

            ' When _sequenceNumber is 2, this row is skipped. A _sigmaColumn of 3 then marks no
            ' row, because the column-2 and column-1 rows both get "".
            If _sequenceNumber <> 2 Then
                If _sigmaColumn = 3 Then
                    _rowMark = StringTable2.GetText(181313)
                Else
                    _rowMark = ""
                End If
                ReportPrinter.WriteCell(StringTable2.GetText(820446) & _rowMark, 0, _sdTable(_segmentNumber, 3), _decimalPlaces2, _sigmaTable(_segmentNumber, 3), _decimalPlaces2, Report)
            End If
            If _sigmaColumn = 1 Then
                _rowMark = StringTable2.GetText(181313)
            Else
                _rowMark = ""
            End If

            ' Both branches write the same column-1 figures. Only the row label changes when
            ' _sequenceNumber is 2.
            If _sequenceNumber = 2 Then
                ReportPrinter.WriteCell(StringTable2.GetText(751054) & _rowMark, 0, _sdTable(_segmentNumber, 1), _decimalPlaces2, _sigmaTable(_segmentNumber, 1), _decimalPlaces2, Report)
            Else
                ReportPrinter.WriteCell(StringTable2.GetText(820501) & _rowMark, 0, _sdTable(_segmentNumber, 1), _decimalPlaces2, _sigmaTable(_segmentNumber, 1), _decimalPlaces2, Report)
            End If
            ' This row appears only in display modes 2 and 3. Its middle cell is blank and it
            ' shows sigma column 0.
            If _displayMode = 2 Or _displayMode = 3 Then ReportPrinter.WriteCell(StringTable2.GetText(820552), 0, "", 0, _sigmaTable(_segmentNumber, 0), _decimalPlaces2, Report)
            ReportPrinter.Commit(Report)
            ' A single-cell closing line is written and committed after the table.
            ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, Report)
            ReportPrinter.Commit(Report)
            ReportPrinter.Commit(Report)
        End Sub
    End Class
End Namespace
