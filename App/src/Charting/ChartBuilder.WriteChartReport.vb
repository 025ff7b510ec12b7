' Writes the report for the chart selected by Index. It first picks a lower and upper limit pair
' according to the chart kind, then prints a title page and several labelled sections through
' ReportPrinter. Each section follows the same pattern: a label is written, a section entry is
' added, tab rulers are applied, and then header and value rows are written into the shared
' _currentCell and committed. All output goes through _currentCell, _rulers and _sections, so the
' order of the calls sets the layout.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class ChartBuilder

    Private Sub WriteChartReport()

        ' A RangeChart of 0 takes the rbar limit pair for Index, and any other value takes the
        ' sbar pair.
        If _chartParams.RangeChart = 0 Then
            _chartTitle = StringTable2.GetText(179036)
            _exportScale = _chartParams.rbarLow(Index)
            _exportDpiFactor = _chartParams.rbarUp(Index)
        Else
            _chartTitle = StringTable2.GetText(413402)
            _exportScale = _chartParams.sbarLow(Index)
            _exportDpiFactor = _chartParams.sbarUp(Index)
        End If

        ' A negative lower limit is raised to zero, so -0.4 becomes 0, while 0.7 stays 0.7.
        If _exportScale < 0 Then
            _exportScale = 0
        End If

        'print title page and table of contents

        ReportSettings.LayoutSettings.ReportStyle = 25
        With _panelForm
            RichTextHelper.AppendNote(.RichTextBox_Notes, _captionTexts(20))
        End With
        ' The title ruler is set on the cell before PrintReport, so the title page uses ruler 6.
        _currentCell.TitleRuler = _rulers(6)
        ReportPrinter.PrintReport(_currentCell)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _currentCell)

        AppHelpers.Tick()
        ReportPrinter.SetPosition(_currentCell, 1, 1)
        _currentCell.FirstSectionTitle = 1

        ' Each section opens the same way: the first-title flag is set, the label text is passed
        ' twice, and AddSection registers the section in _sections.
        ReportPrinter.WriteLabel(StringTable2.GetText(972129) + _currentRowLabel, StringTable2.GetText(972129) + _currentRowLabel, 0, _currentCell)

        ReportPrinter.AddSection(124, 20, _rulerCount, _sections)

        ReportPrinter.ApplyTabsToSelection(_rulers(2), _currentCell)
        ReportPrinter.SetPosition(_currentCell, 0, 0)

        ' The edge weight for Index is written as a single label and value row.
        ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, _edgeWeights(Index), _cellAlignment, _currentCell)
        ReportPrinter.Commit(_currentCell)

        ReportPrinter.ApplyTabsToSelection(_rulers(10), _currentCell)

        ReportPrinter.SetPosition(_currentCell, 1, 1)

        ' The header row is written after SetPosition(1, 1), and the value rows that follow are
        ' written after SetPosition(0, 0).
        ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, _currentCell)

        ReportPrinter.SetPosition(_currentCell, 0, 0)

        ' Column 1 of ReferenceCenters is always reported.
        ReportPrinter.WriteCell(StringTable2.GetText(1210728), 0, ReferenceCenters(Index, 1), _cellAlignment, _currentCell)

        ' The second centre-line row is written only when FixedMeanInt is nonzero; otherwise only
        ' column 1 of ReferenceCenters is reported.
        If _chartParams.FixedMeanInt <> 0 Then
            ReportPrinter.WriteCell(StringTable2.GetText(820311), 0, ReferenceCenters(Index, 0), _cellAlignment, _currentCell)
        End If

        ReportPrinter.Commit(_currentCell)

        ReportPrinter.SetPosition(_currentCell, 1, 1)
        _currentCell.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(StringTable2.GetText(972420) + _currentRowLabel, StringTable2.GetText(972420) + _currentRowLabel, 0, _currentCell)

        ReportPrinter.AddSection(124, 20, _rulerCount, _sections)

        ReportPrinter.ApplyTabsToSelection(_rulers(9), _currentCell)
        ReportPrinter.SetPosition(_currentCell, 0, 0)


        ' The group size for Index is placed between two fixed texts in one cell.
        ReportPrinter.WriteCell(StringTable2.GetText(1132165) & _groupSizes(Index) & StringTable2.GetText(172067), 0, _currentCell)
        ReportPrinter.SetPosition(_currentCell, 1, 1)
        ReportPrinter.Commit(_currentCell)
        ' Underline is set to -1, which is True in Visual Basic, before the heading rows are
        ' written.
        _currentCell.Underline = -1
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, _currentCell)
        ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, _currentCell)
        ReportPrinter.SetPosition(_currentCell, 0, 0)

        ' The xbar lower and upper limits for Index share one row, in two value columns.
        ReportPrinter.WriteCell(StringTable2.GetText(433012), 0, _chartParams.xbarLow(Index), _cellAlignment, _chartParams.xbarUp(Index), _cellAlignment, _currentCell)
        ReportPrinter.Commit(_currentCell)

        AppHelpers.Tick()
        ReportPrinter.ApplyTabsToSelection(_rulers(11), _currentCell)
        ReportPrinter.SetPosition(_currentCell, 1, 1)

        _currentCell.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(StringTable2.GetText(820368) + _currentRowLabel, StringTable2.GetText(820368) + _currentRowLabel, 0, _currentCell)

        ' This section uses arguments 125 and 25 in AddSection, unlike the 124 and 20 used by the
        ' earlier sections.
        ReportPrinter.AddSection(125, 25, _rulerCount, _sections)

        ReportPrinter.Commit(_currentCell)
        _currentCell.Underline = -1
        ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, _currentCell)
        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, _currentCell)
        ReportPrinter.SetPosition(_currentCell, 0, 0)

        ' Each of the three rows below gets the suffix text only when ColumnIndex matches its
        ' column. For example, ColumnIndex = 3 marks only the second row, which shows Means(Index,
        ' 3).
        If ColumnIndex = 2 Then
            _titleText = StringTable2.GetText(181313)
        Else
            _titleText = ""
        End If

        ' The first row takes column 2 of Constants rather than of Means, paired with Sigmas
        ' column 2.
        ReportPrinter.WriteCell(StringTable2.GetText(820417) & _titleText, 0, Constants(Index, 2), _cellAlignment, Sigmas(Index, 2), _cellAlignment, _currentCell)

        If ColumnIndex = 3 Then
            _titleText = StringTable2.GetText(181313)
        Else
            _titleText = ""
        End If

        ReportPrinter.WriteCell(StringTable2.GetText(820446) & _titleText, 0, Means(Index, 3), _cellAlignment, Sigmas(Index, 3), _cellAlignment, _currentCell)

        If ColumnIndex = 1 Then
            _titleText = StringTable2.GetText(181313)
        Else
            _titleText = ""
        End If

        ReportPrinter.WriteCell(StringTable2.GetText(820501) & _titleText, 0, Means(Index, 1), _cellAlignment, Sigmas(Index, 1), _cellAlignment, _currentCell)
        ReportPrinter.Commit(_currentCell)

        'RSE (for Levey's estimate and BLUES estimate only)
        If _reportMode = 2 Or _reportMode = 3 Then

            ReportPrinter.SetPosition(_currentCell, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, StringTable2.GetText(820887), 0, _currentCell)
            ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & _titleText, 0, StringTable2.GetText(875196) & _titleText, 0, _currentCell)
            ReportPrinter.SetPosition(_currentCell, 0, 0)
            ' Column 0 of Sigmas, Constants and Means is written here, in that order.
            ReportPrinter.WriteCell(Sigmas(Index, 0), _cellAlignment, Constants(Index, 0), _cellAlignment, Means(Index, 0), _cellAlignment, _currentCell)
            ReportPrinter.Commit(_currentCell)

        End If

        ' A closing text row is written after the optional block, so it ends the report in every
        ' mode.
        ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, _currentCell)
        ReportPrinter.Commit(_currentCell)
        ReportPrinter.Commit(_currentCell)


    End Sub


End Class
End Namespace
