' Writes a control-chart summary report for the item at Index through ReportPrinter, using the
' shared _entryType cell state in three titled sections and an optional extra row block. Each
' section follows the same order: SetPosition(…, 1, 1), FirstSectionTitle = 1, WriteLabel with
' _leftLabel appended, and AddSection with the shared _sectionLists. Its data rows are then
' written after SetPosition(…, 0, 0) and closed by Commit. Values come from CenterTable,
' SubgroupTable, AltCenterTable and SigmaTable at row Index, with the column picked by _chartKind,
' ColumnIndex and _parameters.RangeChart. The limits chosen at the start are carried in _fontName,
' _fontSize and _marginLeft until the limits row writes them.
Namespace Charting
Partial Friend NotInheritable Class ChartDataBuilder

    ''' <summary>
    ''' Reads _parameters, _panel, _messages, the rulers and the tables, so they must be filled
    ''' before the call; Index selects the row in every per-item array and table.
    ''' </summary>
    Private Sub BuildReport()
        ' RangeChart = 0 takes the rbar limits and any other value takes the sbar limits. The
        ' label text, low limit and up limit are stored in _fontName, _fontSize and _marginLeft
        ' for the limits row further down.
        If _parameters.RangeChart = 0 Then
            _fontName = StringTable2.GetText(179036)
            _fontSize = _parameters.rbarLow(Index)
            _marginLeft = _parameters.rbarUp(Index)
        Else
            _fontName = StringTable2.GetText(413402)
            _fontSize = _parameters.sbarLow(Index)
            _marginLeft = _parameters.sbarUp(Index)
        End If
        ' A negative low limit is clamped, so an rbarLow of -0.4 is written as 0; the up limit is
        ' never clamped.
        If _fontSize < 0 Then _fontSize = 0
        ReportSettings.LayoutSettings.ReportStyle = 25
        With _panel
            ' Adds _messages(20) to the notes box before any report output is produced.
            RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(20))
        End With

        'Open Report Definition
        _entryType.TitleRuler = _rulers(6)
        ' TitleRuler is set on _entryType first, so PrintReport receives it with the entry.
        ReportPrinter.PrintReport(_entryType)
        ReportPrinter.ApplyTabsToSelection(_rulers(1), _entryType)

        'Page Title
        AppHelpers.Tick()
        ReportPrinter.SetPosition(_entryType, 1, 1)
        _entryType.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(StringTable2.GetText(972129) & _leftLabel, StringTable2.GetText(972129) & _leftLabel, 0, _entryType)
        ReportPrinter.AddSection(124, 20, _rulerCount, _sectionLists)
        ReportPrinter.ApplyTabsToSelection(_rulers(2), _entryType)

        ReportPrinter.SetPosition(_entryType, 0, 0)
        ReportPrinter.WriteCell(StringTable2.GetText(874858), 0, _rankIndexes(Index), _decimalPlaces, _entryType)

        ReportPrinter.Commit(_entryType)
        ReportPrinter.ApplyTabsToSelection(_rulers(10), _entryType)

        ReportPrinter.SetPosition(_entryType, 1, 1)
        ReportPrinter.WriteCell(StringTable2.GetText(972213), 0, StringTable2.GetText(725179), 0, _entryType)

        ReportPrinter.SetPosition(_entryType, 0, 0)
        ReportPrinter.WriteCell(StringTable2.GetText(1210728), 0, CenterTable(Index, 1), _decimalPlaces, _entryType)
        ' The fixed centre row appears only when FixedMeanInt is nonzero, beside the estimated
        ' centre from column 1.
        If _parameters.FixedMeanInt <> 0 Then ReportPrinter.WriteCell(StringTable2.GetText(820311), 0, CenterTable(Index, 0), _decimalPlaces, _entryType)

        ' Adds a second value row. For kind 0, ColumnIndex 2 shows SubgroupTable column 1 and any
        ' other ColumnIndex shows AltCenterTable column 3. For kind 1, RangeChart 0 picks
        ' SubgroupTable column 1, otherwise AltCenterTable column 1. Any other kind writes
        ' SigmaTable column 0, then the column-0 subgroup or alternate centre value.
        Select Case _chartKind
            Case 0
                If ColumnIndex = 2 Then ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, SubgroupTable(Index, 1), _decimalPlaces, _entryType) _
                    Else ReportPrinter.WriteCell(StringTable2.GetText(875196), 0, AltCenterTable(Index, 3), _decimalPlaces, _entryType)
            Case 1
                If _parameters.RangeChart = 0 Then ReportPrinter.WriteCell(StringTable2.GetText(875185), 0, SubgroupTable(Index, 1), _decimalPlaces, _entryType) _
                    Else ReportPrinter.WriteCell(StringTable2.GetText(972236), 0, AltCenterTable(Index, 1), _decimalPlaces, _entryType)
            Case Else
                ReportPrinter.WriteCell(StringTable2.GetText(972283), 0, SigmaTable(Index, 0), _decimalPlaces, _entryType)
                If _parameters.RangeChart = 0 Then ReportPrinter.WriteCell(StringTable2.GetText(972342), 0, SubgroupTable(Index, 0), _decimalPlaces, _entryType) _
                    Else ReportPrinter.WriteCell(StringTable2.GetText(972381), 0, AltCenterTable(Index, 0), _decimalPlaces, _entryType)
        End Select
        ReportPrinter.Commit(_entryType)

        ReportPrinter.SetPosition(_entryType, 1, 1)
        _entryType.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(StringTable2.GetText(972420) & _leftLabel, StringTable2.GetText(972420) & _leftLabel, 0, _entryType)
        ReportPrinter.AddSection(124, 20, _rulerCount, _sectionLists)
        ReportPrinter.ApplyTabsToSelection(_rulers(9), _entryType)

        ReportPrinter.SetPosition(_entryType, 0, 0)
        ' Heading text is built around the group id at Index.
        ReportPrinter.WriteCell(StringTable2.GetText(1132165) & _groupIds(Index) & StringTable2.GetText(172067), 0, _entryType)

        ReportPrinter.SetPosition(_entryType, 1, 1)
        ReportPrinter.Commit(_entryType)
        _entryType.Underline = -1
        ReportPrinter.WriteCell("", 0, StringTable2.GetText(972479), 0, _entryType)

        ReportPrinter.WriteCell(StringTable2.GetText(972530), 0, StringTable2.GetText(83975), 0, StringTable2.GetText(84038), 0, _entryType)

        ReportPrinter.SetPosition(_entryType, 0, 0)
        ' Limit rows: the xbar low and up limits from _parameters come first, then the range or s
        ' limits chosen at the start, using the clamped low value.
        ReportPrinter.WriteCell(StringTable2.GetText(433012), 0, _parameters.xbarLow(Index), _decimalPlaces, _parameters.xbarUp(Index), _decimalPlaces, _entryType)
        ReportPrinter.WriteCell(_fontName, 0, _fontSize, _decimalPlaces, _marginLeft, _decimalPlaces, _entryType)
        ReportPrinter.Commit(_entryType)

        AppHelpers.Tick()
        ReportPrinter.ApplyTabsToSelection(_rulers(11), _entryType)

        ReportPrinter.SetPosition(_entryType, 1, 1)
        _entryType.FirstSectionTitle = 1
        ReportPrinter.WriteLabel(StringTable2.GetText(820368) & _leftLabel, StringTable2.GetText(820368) & _leftLabel, 0, _entryType)
        ReportPrinter.AddSection(125, 25, _rulerCount, _sectionLists)
        ReportPrinter.Commit(_entryType)
        _entryType.Underline = -1
        ReportPrinter.WriteCell(StringTable2.GetText(11506), 0, StringTable2.GetText(756746), 0, StringTable2.GetText(756746), 0, _entryType)
        ReportPrinter.WriteCell(StringTable2.GetText(290665), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(755524), 0, _entryType)

        ReportPrinter.SetPosition(_entryType, 0, 0)
        ' Each of the three rows appends the marker text only when it matches ColumnIndex (2, 3,
        ' then 1). Each row pairs a centre value with the SigmaTable value from the same column.
        If ColumnIndex = 2 Then _titleText = StringTable2.GetText(181313) Else _titleText = ""
        ReportPrinter.WriteCell(StringTable2.GetText(820417) & _titleText, 0, SubgroupTable(Index, 2), _decimalPlaces, SigmaTable(Index, 2), _decimalPlaces, _entryType)

        If ColumnIndex = 3 Then _titleText = StringTable2.GetText(181313) Else _titleText = ""
        ReportPrinter.WriteCell(StringTable2.GetText(820446) & _titleText, 0, AltCenterTable(Index, 3), _decimalPlaces, SigmaTable(Index, 3), _decimalPlaces, _entryType)

        If ColumnIndex = 1 Then _titleText = StringTable2.GetText(181313) Else _titleText = ""
        ReportPrinter.WriteCell(StringTable2.GetText(820501) & _titleText, 0, AltCenterTable(Index, 1), _decimalPlaces, SigmaTable(Index, 1), _decimalPlaces, _entryType)
        ReportPrinter.Commit(_entryType)

        ' Kinds 2 and 3 add a column-0 block with sigma, subgroup and alternate centre values.
        If _chartKind = 2 Or _chartKind = 3 Then
            ReportPrinter.SetPosition(_entryType, 1, 1)
            ReportPrinter.WriteCell(StringTable2.GetText(823101), 0, StringTable2.GetText(820887), 0, StringTable2.GetText(820887), 0, _entryType)

            ' _titleText still holds the result of the ColumnIndex = 1 test, so both headings
            ' carry the marker only when ColumnIndex is 1.
            ReportPrinter.WriteCell(StringTable2.GetText(972594), 0, StringTable2.GetText(875185) & _titleText, 0, StringTable2.GetText(875196) & _titleText, 0, _entryType)

            ReportPrinter.SetPosition(_entryType, 0, 0)
            ReportPrinter.WriteCell(SigmaTable(Index, 0), _decimalPlaces, SubgroupTable(Index, 0), _decimalPlaces, AltCenterTable(Index, 0), _decimalPlaces, _entryType)
            ReportPrinter.Commit(_entryType)
        End If

        ' This closing cell is outside the chart-kind block, so it is written for every kind.
        ReportPrinter.WriteCell(StringTable2.GetText(820583), 0, _entryType)
        ReportPrinter.Commit(_entryType)
        ReportPrinter.Commit(_entryType)

    End Sub
End Class
End Namespace
