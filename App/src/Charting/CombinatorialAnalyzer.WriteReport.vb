' Writes the analyzer's results into a rich-text report document through ReportPrinter.
' WriteReport adds a titled section, then writes one row for each index from 1 to _lastRow whose
' level index is positive. Header rows go before row 1 and before row _factorCount + 2, and
' closing notes go after row _factorCount + 1 and after _lastRow. WriteItemRow writes one
' ten-column record for CurrentStep and calls WriteSummary once the layout's CurrentCount reaches
' MaxCount; WriteSummary opens a new titled block with two header records. All three share
' _document, _messages, _cachedObjects and _cellSpacing, and header cells are always written
' between SetPosition(_document, 1, 1) and SetPosition(_document, 0, 0).
Namespace Charting
    Partial Friend NotInheritable Class CombinatorialAnalyzer

        ''' <summary>
        ''' Sets report style 20 and the title ruler before PrintReport, so the report is started
        ''' with them in place. Tab stops from _rulers(6) are then applied before any cell is
        ''' written.
        ''' </summary>
        Private Sub WriteReport()

            With _panel
                RichTextHelper.AppendNote(.RichTextBox_Notes, _messages(32))

                ReportSettings.LayoutSettings.ReportStyle = 20
                _document.TitleRuler = _rulers(1)
                ReportPrinter.PrintReport(_document)
                ReportPrinter.ApplyTabsToSelection(_rulers(6), _document)
                ReportPrinter.SetPosition(_document, 1, 1)
                _document.FirstSectionTitle = 1

                ReportPrinter.WriteTitle(_messages(2), 0, _document)
                ' Registers the section in _sectionCount and _sectionLists, so later sections
                ' added by WriteSummary extend the same lists.
                ReportPrinter.AddSection(2, 2, _sectionCount, _sectionLists)
                ReportPrinter.SetPosition(_document, 0, 0)

                'Output results for each sample
                For _rowIndex2 = 1 To _lastRow
                    ' Calls AppHelpers.Tick once every eight rows, at rows 8, 16, 24 and so on,
                    ' including rows that are skipped below.
                    If _rowIndex2 Mod 8 = 0 Then
                        AppHelpers.Tick()
                    End If

                    ' Rows with a level index of zero or less write nothing, not even the header
                    ' or closing note tied to their row number. If row 1 has level 0, the first
                    ' block gets no header.
                    If _levelIndices(_rowIndex2) > 0 Then
                        ' Row 1 opens the first block. With _layoutMode set to 1, its header is
                        ' two six-cell lines, with columns for both the primary and secondary
                        ' values.
                        If _rowIndex2 = 1 Then
                            _layoutMode = 1
                            If _layoutMode = 1 Then
                                ReportPrinter.SetPosition(_document, 1, 1)
                                ReportPrinter.WriteCell("", 0, "", 0, _messages(25), 0, _messages(27), 0, _messages(26), 0, _messages(27), 0, _document)
                                ReportPrinter.WriteCell(_messages(29), 0, _messages(30), 0, _messages(31), 0, _messages(28), 0, _messages(31), 0, _messages(28), 0, _document)
                                ReportPrinter.SetPosition(_document, 0, 0)
                            Else
                                ReportPrinter.SetPosition(_document, 1, 1)
                                ReportPrinter.WriteCell("", 0, "", 0, _messages(25), 0, _messages(27), 0, _document)
                                ReportPrinter.WriteCell(_messages(29), 0, _messages(30), 0, _messages(31), 0, _messages(28), 0, _document)
                                ReportPrinter.SetPosition(_document, 0, 0)
                            End If
                        ElseIf _rowIndex2 = _factorCount + 2 Then
                            _layoutMode = 2
                            If _layoutMode = 1 Then
                                ReportPrinter.SetPosition(_document, 1, 1)
                                ReportPrinter.WriteCell("", 0, "", 0, _messages(25), 0, _messages(27), 0, _messages(26), 0, _messages(27), 0, _document)
                                ReportPrinter.WriteCell(_messages(29), 0, _messages(30), 0, _messages(31), 0, _messages(28), 0, _messages(31), 0, _messages(28), 0, _document)
                                ReportPrinter.SetPosition(_document, 0, 0)
                            Else
                                ReportPrinter.SetPosition(_document, 1, 1)
                                ReportPrinter.WriteCell("", 0, "", 0, _messages(25), 0, _messages(27), 0, _document)
                                ReportPrinter.WriteCell(_messages(29), 0, _messages(30), 0, _messages(31), 0, _messages(28), 0, _document)
                                ReportPrinter.SetPosition(_document, 0, 0)
                            End If
                        End If

                        ' Resizing to 6 gives indices 0 to 6, and index 0 stays unused. Cell 3 is
                        ' the formatted row value, and cell 4 is 1 minus MathHelper2.Evaluate of
                        ' that value and the row's level index.
                        ReDim _cachedObjects(6)
                        _cachedObjects(1) = _labels(_rowIndex2)
                        _cachedObjects(2) = _levelIndices(_rowIndex2)
                        _cachedObjects(3) = FormatHelpers.FormatNumber(_rowValues(_rowIndex2), StringTable2.GetText(804256))
                        _cachedObjects(4) = FormatHelpers.FormatNumber(1 - MathHelper2.Evaluate(_rowValues(_rowIndex2), _levelIndices(_rowIndex2)), StringTable2.GetText(804723))
                        ' Only rows whose label contains _messages(75) get two more cells, built
                        ' the same way from _secondaryValues. Other rows write four cells. In both
                        ' cases the label cell has spacing 0 and the other cells use _cellSpacing.
                        If InStr(_labels(_rowIndex2), _messages(75)) <> 0 Then
                            _cachedObjects(5) = FormatHelpers.FormatNumber(_secondaryValues(_rowIndex2), StringTable2.GetText(804256))
                            _cachedObjects(6) = FormatHelpers.FormatNumber(1 - MathHelper2.Evaluate(_secondaryValues(_rowIndex2), _levelIndices(_rowIndex2)), StringTable2.GetText(804723))
                            ReportPrinter.WriteCell(_cachedObjects(1), 0, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _cachedObjects(4), _cellSpacing, _cachedObjects(5), _cellSpacing, _cachedObjects(6), _cellSpacing, _document)
                        Else
                            ReportPrinter.WriteCell(_cachedObjects(1), 0, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _cachedObjects(4), _cellSpacing, _document)
                        End If

                        ' After row _factorCount + 1, the first block closes with note
                        ' _messages(21). After _lastRow, mode 2 closes the second block with
                        ' _messages(23) and _messages(24). Each closing is committed at once.
                        If _rowIndex2 = _factorCount + 1 Then
                            _layoutMode = 1
                            If _layoutMode = 1 Then
                                ReportPrinter.WriteCell(_messages(21), 0, _document)
                                ReportPrinter.Commit(_document)
                            Else
                                ReportPrinter.SetPosition(_document, 0, 0)
                                ReportPrinter.WriteCell(_messages(23), 0, _document)
                                ReportPrinter.WriteCell(_messages(24), 0, _document)
                                ReportPrinter.Commit(_document)
                            End If
                        ElseIf _rowIndex2 = _lastRow Then
                            _layoutMode = 2
                            If _layoutMode = 1 Then
                                ReportPrinter.WriteCell(_messages(21), 0, _document)
                                ReportPrinter.Commit(_document)
                            Else
                                ReportPrinter.SetPosition(_document, 0, 0)
                                ReportPrinter.WriteCell(_messages(23), 0, _document)
                                ReportPrinter.WriteCell(_messages(24), 0, _document)
                                ReportPrinter.Commit(_document)
                            End If
                        End If

                    End If

                Next

                ' This final commit runs even when _lastRow was skipped, so content written since
                ' the last closing note is still committed.
                ReportPrinter.Commit(_document)
            End With

        End Sub

        ''' <summary>
        ''' Starts a new block: it prints the report, applies the _rulers(3) tabs, writes title
        ''' _messages(40), adds section 40, then writes two ten-cell header records.
        ''' </summary>
        Private Sub WriteSummary()
            ReportPrinter.PrintReport(_document)
            ReportPrinter.ApplyTabsToSelection(_rulers(3), _document)
            ReportPrinter.SetPosition(_document, 1, 1)
            ReportPrinter.WriteTitle(_messages(40), 0, _document)
            ReportPrinter.AddSection(40, 40, _sectionCount, _sectionLists)
            ReportPrinter.WriteRecord(_messages(41), 0, _messages(43), 0, StringTable2.GetText(529827), 0, _messages(44), 0, _messages(27), 0, _messages(46), 0, StringTable2.GetText(529827), 0, _messages(44), 0, _messages(27), 0, _messages(22), 0, _document)
            ReportPrinter.WriteRecord(_messages(42), 0, _messages(42), 0, _messages(30), 0, _messages(45), 0, _messages(28), 0, _messages(47), 0, _messages(30), 0, _messages(45), 0, _messages(28), 0, _messages(20), 0, _document)
            ' Each summary adds 4 to _bandCount, whatever number of records was written.
            _bandCount = _bandCount + 4
            ReportPrinter.SetPosition(_document, 0, 0)
        End Sub

        ''' <summary>
        ''' Reads the parallel arrays at CurrentStep, so CurrentStep must be a valid index in all of
        ''' them. Cells 1, 6 and 10 are written with spacing 0, and the rest use _cellSpacing.
        ''' </summary>
        Private Sub WriteItemRow()
            ReDim _cachedObjects(10)
            _cachedObjects(1) = CurrentStep
            _cachedObjects(2) = Levels(CurrentStep)
            _cachedObjects(3) = Offsets(CurrentStep)
            _cachedObjects(4) = FormatHelpers.FormatNumber(Gains(CurrentStep), StringTable2.GetText(806837))
            _cachedObjects(5) = FormatHelpers.FormatNumber(Values(CurrentStep), StringTable2.GetText(804723))
            _cachedObjects(6) = Sequence(CurrentStep)
            _cachedObjects(7) = Deltas(CurrentStep)
            _cachedObjects(8) = FormatHelpers.FormatNumber(Distances(CurrentStep), StringTable2.GetText(806837))
            _cachedObjects(9) = FormatHelpers.FormatNumber(Residuals(CurrentStep), StringTable2.GetText(804723))
            _cachedObjects(10) = Paths(CurrentStep)
            ReportPrinter.WriteRecord(_cachedObjects(1), 0, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _cachedObjects(4), _cellSpacing, _cachedObjects(5), _cellSpacing, _cachedObjects(6), 0, _cachedObjects(7), _cellSpacing, _cachedObjects(8), _cellSpacing, _cachedObjects(9), _cellSpacing, _cachedObjects(10), 0, _document)
            ' The check runs after the record is written, so the summary block comes right after
            ' the row that reached MaxCount.
            If ReportSettings.LayoutSettings.CurrentCount >= ReportSettings.LayoutSettings.MaxCount Then
                WriteSummary()
            End If
        End Sub

    End Class
End Namespace
