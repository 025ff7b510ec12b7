Namespace Charting
Partial Friend NotInheritable Class CombinatorialAnalyzer

    ''' <summary>
    ''' The convergence check of the proportional fitting of the model (IterativeProportionalFit): one row per
    ''' pass with the largest difference between observed and fitted margins (_passChanges, passes 1
    ''' to _passesUsed). A fit that failed (_fitErrorCode: 1 a bad margin, 2 a table too large, 3 no
    ''' convergence within _maxPasses passes, 4 bad counts) leaves an error with its code, which
    ''' stops the run. The message numbers of this section (3, 6, 7, 74) are not in the files: they
    ''' are numbers no other section uses.
    ''' </summary>
    Private Sub WriteCheckReport()
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(3))
        ReportSettings.LayoutSettings.ReportStyle = 20
        _document.TitleRuler = _rulers(1)
        ReportPrinter.AddSection(3, 3, _sectionCount, _sectionLists)
        _document.FirstSectionTitle = 1
        ReportPrinter.PrintReport(_document)
        ReportPrinter.ApplyTabsToSelection(_rulers(4), _document)
        ReportPrinter.SetPosition(_document, 1, 1)
        ReportPrinter.WriteTitle(_messages(3), 0, _document)
        ReportPrinter.SetPosition(_document, 0, 0)
        ReportPrinter.WriteCell(_messages(76) & StringTable2.GetText(50052) & StartWord, 0, _document)
        ReportPrinter.SetPosition(_document, 1, 1)
        ReportPrinter.Commit(_document)
        ReportPrinter.WriteCell(_messages(6), 0, _messages(7), 0, _document)
        ReportPrinter.SetPosition(_document, 0, 0)
        For _rowIndex2 = 1 To _passesUsed
            ReportPrinter.WriteCell(_rowIndex2, 0, FormatHelpers.FormatNumber(_passChanges(_rowIndex2), StringTable2.GetText(804256)), _cellSpacing, _document)
        Next _rowIndex2
        ReportPrinter.Commit(_document)
        If _fitErrorCode <> 0 Then _errorMessage = _messages(74) & CStr(_fitErrorCode)
    End Sub

    ''' <summary>
    ''' The cells of the table under the model: for each cell (in the order Calculate stores them,
    ''' the last factor fastest) its factor levels (_cellValues2), the observed count (_cellValues),
    ''' the fitted count (_baseValues2) and the Pearson residual (observed - fitted) / sqrt(fitted).
    ''' The message numbers of this section (4, 9, 11, 13, 16) are not in the files: they are
    ''' numbers no other section uses.
    ''' </summary>
    Private Sub WriteExtraReport()
        Dim cell() As Integer
        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(4))
        ReportSettings.LayoutSettings.ReportStyle = 20
        _document.TitleRuler = _rulers(1)
        ReportPrinter.AddSection(4, 4, _sectionCount, _sectionLists)
        _document.FirstSectionTitle = 1
        ReportPrinter.PrintReport(_document)
        ReportPrinter.ApplyTabsToSelection(_rulers(4), _document)
        ReportPrinter.SetPosition(_document, 1, 1)
        ReportPrinter.WriteTitle(_messages(4), 0, _document)
        ReportPrinter.SetPosition(_document, 0, 0)
        ReportPrinter.WriteCell(_messages(76) & StringTable2.GetText(50052) & StartWord, 0, _document)
        ReportPrinter.SetPosition(_document, 1, 1)
        ReportPrinter.Commit(_document)
        ReportPrinter.WriteCell(_messages(9), 0, _messages(11), 0, _messages(13), 0, _messages(16), 0, _document)
        ReportPrinter.SetPosition(_document, 0, 0)
        ReDim cell(InputSize)
        For _index = 1 To InputSize
            cell(_index) = 1
        Next _index
        For Index = 1 To _lowIndex
            If Index Mod 20 = 0 Then AppHelpers.Tick()
            _currentLabel = ""
            For _index = 1 To InputSize
                If _index > 1 Then _currentLabel = _currentLabel & StringTable2.GetText(50052)
                _currentLabel = _currentLabel & CStr(_cellValues2(_index, cell(_index)))
            Next _index
            ReDim _cachedObjects(4)
            _cachedObjects(1) = _currentLabel
            _cachedObjects(2) = FormatHelpers.FormatNumber(_cellValues(Index), StringTable2.GetText(804256))
            _cachedObjects(3) = FormatHelpers.FormatNumber(_baseValues2(Index), StringTable2.GetText(804256))
            If _baseValues2(Index) > 0 Then
                _cachedObjects(4) = FormatHelpers.FormatNumber((_cellValues(Index) - _baseValues2(Index)) / Math.Sqrt(_baseValues2(Index)), StringTable2.GetText(804256))
            Else
                _cachedObjects(4) = ""
            End If
            ReportPrinter.WriteCell(_cachedObjects(1), 0, _cachedObjects(2), _cellSpacing, _cachedObjects(3), _cellSpacing, _cachedObjects(4), _cellSpacing, _document)
            ' The next cell, the last factor fastest.
            For _index = InputSize To 1 Step -1
                If cell(_index) < _levels(_index) Then
                    cell(_index) += 1
                    Exit For
                End If
                cell(_index) = 1
            Next _index
        Next Index
        ReportPrinter.Commit(_document)
    End Sub

End Class
End Namespace
