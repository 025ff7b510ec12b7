' Builds the residual part of a linear fit report: one pass computes each row's predicted value
' and residual from the fitted coefficients, and two writers turn those results into printed
' tables. FillNoteStatistics must run before WriteDataTable, because the table reads the
' _plotXValues, _plotYValues and _observedValues arrays that FillNoteStatistics sizes and fills.
' WriteSummarySection does not use the row arrays; it works from SumsOfSquares, Means and the
' RSquared of Cells(GroupIndex). The value -1.7E+308 serves throughout as the missing marker, both
' when reading cells and when leaving report cells blank.
Namespace Charting

    Partial Friend NotInheritable Class ReportBuilder2

        ''' <summary>
        ''' For each plotted row, loads its cell values and skips rows with a missing predictor. For
        ''' the rest it records the predicted value as X, the residual as Y and the observed value
        ''' by row position. Residuals are also packed into _residuals, whose used length is
        ''' _residualCount.
        ''' </summary>
        Private Sub FillNoteStatistics()
            RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, Labels(141))
            ' Arrays are used from index 1 to _plotRowCount; index 0 stays unused.
            ReDim _plotYValues(_plotRowCount)
            ReDim _plotXValues(_plotRowCount)
            ReDim _observedValues(_plotRowCount)
            ReDim _residuals(_plotRowCount)
            _residualCount = 0

            For CellValue = 1 To _plotRowCount
                ' Calls Tick every 30 rows and adds a row-count note every 1000 rows, so for 2500
                ' rows the note appears at 1000 and 2000.
                If CellValue Mod 30 = 0 Then
                    AppHelpers.Tick()
                End If
                If CellValue Mod 1000 = 0 Then
                    RichTextHelper.AppendNote(_panelForm.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CellValue))
                End If
                ' _rowLabelIds maps the plot position to a data row; ApplyRowValues fills
                ' _cellValues2 for that row, indexed by variable number.
                _currentRow = _rowLabelIds(CellValue)
                ExportHelpers.ApplyRowValues(_currentRow, _dataColumnCount, _valueBuffer, _cellValues2, _segmentStatus)

                ' Check the row for missing values
                _hasMissingValue = 0
                ' The response sits in _factors at ColumnCount2 + 1, right after the predictors,
                ' and is read directly; the predictors are read through ColumnOrder.
                LastGroupIndex = ColumnCount2 + 1
                For LoopIndex = 1 To ColumnCount2
                    ' A DBNull or the -1.7E+308 marker in any predictor marks the whole row
                    ' missing; the response is not part of this check.
                    If IsDBNull(_cellValues2(_factors(ColumnOrder(LoopIndex)).Var.VarNo)) OrElse _cellValues2(_factors(ColumnOrder(LoopIndex)).Var.VarNo) = -1.7E+308 Then
                        _hasMissingValue = -1
                    End If
                Next

                _observedValues(CellValue) = _cellValues2(_factors(LastGroupIndex).Var.VarNo)
                ' Y starts as the missing marker, so rows without a residual stay blank in the
                ' table.
                _plotYValues(CellValue) = -1.7E+308

                If _hasMissingValue = 0 Then
                    ' Predicted value from the fitted coefficients
                    _predicted = Cells(GroupIndex).Coefficients(0)
                    For _innerIndex = 1 To ColumnCount2
                        _columnIndex = ColumnOrder(_innerIndex)
                        _predicted = _predicted + _cellValues2(_factors(_columnIndex).Var.VarNo) * Cells(GroupIndex).Coefficients(_innerIndex)
                    Next
                    _plotXValues(CellValue) = _predicted
                    ' A null observed value still yields a predicted X, but Y keeps the marker and
                    ' no residual is counted.
                    If Not IsDBNull(_observedValues(CellValue)) Then
                        _plotYValues(CellValue) = _observedValues(CellValue) - _predicted
                        _residualCount = _residualCount + 1
                        _residuals(_residualCount) = _plotYValues(CellValue)
                    End If
                    ' Stores the predicted value and the residual of the row in the data sheet when
                    ' storing is asked for.
                    If _needsExtra = -1 Then
                        ' Slot 1 receives the predicted value and slot 2 the Y value, which is
                        ' still the marker when the observed value was null.
                        ExportHelpers.StoreResultValue(_predicted, 1, _storeItem, _currentRow, _countsA, _indexTable)
                        ExportHelpers.StoreResultValue(_plotYValues(CellValue), 2, _storeItem, _currentRow, _countsA, _indexTable)
                    End If
                End If
            Next
            AppHelpers.Tick()
        End Sub

        ''' <summary>
        ''' Prints one line per row with label, observed, predicted and residual values; nothing is
        ''' printed when the row count exceeds ReportSettings.MaxRows.
        ''' </summary>
        Private Sub WriteDataTable()
            If _plotRowCount > ReportSettings.MaxRows Then
                Exit Sub
            End If
            ReportSettings.LayoutSettings.ReportStyle = 4 + _plotRowCount
            _linesOnPage = 0
            ReportPrinter.AddSection(50, 50, RowLimit, SectionLists)
            Header.FirstSectionTitle = 1

            For CellValue = 1 To _plotRowCount
                If CellValue Mod 1000 = 0 Then
                    AppHelpers.Tick()
                End If
                ' Print the table heading at the top of each page
                If _linesOnPage = 0 Then
                    Header.TitleRuler = _rulers(9)
                    AppHelpers.Tick()
                    ReportPrinter.PrintReport(Header)
                    ReportPrinter.ApplyTabsToSelection(_rulers(9), Header)
                    ReportPrinter.SetPosition(Header, 1, 1)
                    ReportPrinter.WriteTitle(Labels(50) & Summary, 0, Header)
                    ReportPrinter.WriteCell(Labels(101), 0, Labels(97), 0, Labels(98), 0, Labels(105), 0, Header)
                    ReportPrinter.SetPosition(Header, 0, 0)
                End If
                _linesOnPage = _linesOnPage + 1
                ' Printed order is label, observed, predicted, residual, even though the predicted
                ' value is assigned first.
                ReDim _cellValues(4)
                _cellValues(1) = _rowLabelIds(CellValue)
                _cellValues(3) = _plotXValues(CellValue)
                _cellValues(2) = _observedValues(CellValue)
                _cellValues(4) = _plotYValues(CellValue)
                ReportPrinter.WriteCell(_cellValues(1), IsDouble, _cellValues(2), IsDouble, _cellValues(3), IsDouble, _cellValues(4), IsDouble, Header)
                If _linesOnPage = ReportSettings.LayoutSettings.MaxCount Or CellValue = _plotRowCount Then
                    _linesOnPage = 0
                End If
            Next
            ReportPrinter.Commit(Header)
        End Sub

        ''' <summary>
        ''' Writes a variance table with intercept, model, error and total rows, then the mean, root
        ''' mean square error, RSquared, coefficient of variation and any notes.
        ''' </summary>
        Private Sub WriteSummarySection()
            ReportSettings.LayoutSettings.ReportStyle = 12
            Header.TitleRuler = _rulers(6)
            ReportPrinter.PrintReport(Header)
            ReportPrinter.ApplyTabsToSelection(_rulers(1), Header)
            ReportPrinter.SetPosition(Header, 1, 1)
            Header.FirstSectionTitle = 1
            ReportPrinter.WriteTitle(Labels(2) & Summary, 0, Header)
            ReportPrinter.AddSection(152, 2, RowLimit, SectionLists)
            ReportPrinter.ApplyTabsToSelection(_rulers(4), Header)
            ReportPrinter.SetPosition(Header, 1, 0)
            ReportPrinter.WriteCell("", 0, "", 0, Labels(163), 0, Labels(18), 0, "", 0, Labels(161), 0, Header)
            ReportPrinter.SetPosition(Header, 1, 1)
            ReportPrinter.WriteCell(Labels(10), 0, Labels(17), 0, Labels(164), 0, Labels(165), 0, Labels(33), 0, Labels(28), 0, Header)
            ReportPrinter.SetPosition(Header, 0, 0)

            ' Sum of squares of the mean
            _interceptSumSquares = Means(ColumnCount) * Means(ColumnCount) * _totalWeight
            ReportPrinter.WriteCell(Labels(32), 0, 1, IsDouble, _interceptSumSquares, IsDouble, _interceptSumSquares, IsDouble, Header)

            ' Model and error sums of squares
            Projection = SumsOfSquares(ColumnCount) * Cells(GroupIndex).RSquared
            ResidualSpread = SumsOfSquares(ColumnCount) - Projection
            _modelDf = ColumnCount2
            _errorDf = SampleCount - ColumnCount
            _meanSquareModel = Projection / _modelDf
            If _errorDf > 0 Then
                _meanSquareError = ResidualSpread / _errorDf
                _fRatio = _meanSquareModel / _meanSquareError
                ' The printed probability is the upper tail, one minus the value FProbability
                ' returns.
                _probability = 1 - MathHelper2.FProbability(_fRatio, _modelDf, _errorDf)
                ' The coefficient of variation divides root MSE by the mean, so a mean within
                ' Tolerance of zero gives 0 instead.
                If Math.Abs(Means(ColumnCount)) > ReportSettings.Tolerance Then
                    _coefficientOfVariation = Math.Sqrt(_meanSquareError) / Means(ColumnCount)
                Else
                    _coefficientOfVariation = 0
                End If
            Else
                ' No error degrees of freedom: the error-based cells are left blank.
                _meanSquareError = -1.7E+308 : _fRatio = -1.7E+308 : _probability = -1.7E+308 : _coefficientOfVariation = -1.7E+308
            End If

            ' F and probability go through FormatNumber with their own format strings; the marker
            ' values from the branch without error degrees of freedom pass through the same call.
            ReportPrinter.WriteCell(Labels(19), 0, ColumnCount2, IsDouble, Projection, IsDouble, _meanSquareModel, IsDouble, FormatHelpers.FormatNumber(_fRatio, StringTable2.GetText(804723)), IsDouble, FormatHelpers.FormatNumber(_probability, StringTable2.GetText(802534)), IsDouble, Header)
            ReportPrinter.WriteCell(Labels(24), 0, _errorDf, IsDouble, ResidualSpread, IsDouble, _meanSquareError, IsDouble, Header)
            ' Total row uses SampleCount - 1 degrees of freedom and the total sum of squares
            ' divided by them.
            ReportPrinter.WriteCell(Labels(37), 0, SampleCount - 1, IsDouble, SumsOfSquares(ColumnCount), IsDouble, SumsOfSquares(ColumnCount) / (SampleCount - 1), IsDouble, Header)
            ReportPrinter.Commit(Header)

            ReportPrinter.ApplyTabsToSelection(_rulers(5), Header)
            ReportPrinter.WriteCell(Labels(39), 0, Means(ColumnCount), IsDouble, Header)
            ' Root MSE is printed only when error degrees of freedom exist, otherwise the marker.
            ReportPrinter.WriteCell(Labels(38), 0, If(_errorDf > 0, Math.Sqrt(_meanSquareError), -1.7E+308), IsDouble, Header)
            ReportPrinter.WriteCell(Labels(30), 0, FormatHelpers.FormatNumber(Cells(GroupIndex).RSquared, ColumnFormats(3)), IsDouble, Header)
            ReportPrinter.WriteCell(Labels(40), 0, _coefficientOfVariation, IsDouble, Header)
            ' Each note line is printed only when its text is non-empty.
            If _primaryNote <> "" Then
                ReportPrinter.WriteCell(_primaryNote, 0, Header)
            End If
            If _secondaryNote <> "" Then
                ReportPrinter.WriteCell(_secondaryNote, 0, Header)
            End If
            ReportPrinter.Commit(Header)
        End Sub

    End Class

End Namespace
