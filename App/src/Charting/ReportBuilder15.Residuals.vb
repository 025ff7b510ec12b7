' Builds a regression residual report in three stages that share the class's fields.
' ComputeStatistics2 scans the data rows and keeps those the condition checker accepts, recording
' their row numbers in _indices. It also accumulates weighted means, minimums, maximums and a
' packed upper-triangle cross-product matrix. ComputeResiduals revisits the recorded rows and
' evaluates the linear model in _clusters(_current) to get predicted values, then subtracts them
' from the observed column. WriteReport prints row number, observed, predicted and residual, and
' each stage reads arrays filled by the stage before it.
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder15
    Private Sub ComputeStatistics2()
        _bound = 0
        _headerNote = ""
        ' ComputeBlockPosition maps the (_variable, _variable) corner to the packed matrix's
        ' dimensions, so the ReDim below covers every cell written later through the same mapping.
        MatrixPrinter.ComputeBlockPosition(_variable, (_variable), _pass, _group)
        ReDim _covarianceMatrix(_pass, _group)
        ReDim _means(_variable)
        ReDim _groups(_variable)
        ReDim _minValues(_variable)
        ReDim _maxValues(_variable)
        _observationCount = 0
        _totalWeight = 0
        ReDim _outcomes(_pivot)
        ReDim _indices(_lastRow)
        _code = 0
        _kind = 0
        ' Min and max start at opposite extremes so the first accepted value replaces both;
        ' -1.7E+308 also serves below as the missing-value marker.
        For _loopIndex = 1 To _variable
            _minValues(_loopIndex) = 1.7E+308
            _maxValues(_loopIndex) = -1.7E+308
        Next _loopIndex
        For _dataRow = 1 To _lastRow

            If _dataRow Mod 100 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_dataRow))
            End If

            ' Only rows accepted by TryAdvance are counted; _code numbers them and _indices maps
            ' each number back to its data row.
            If ConditionChecker.TryAdvance(_dataRow) = True Then
                _code = _code + 1
                _indices(_code) = _dataRow
                ExportHelpers.ApplyRowValues(_dataRow, _increment, _valueRows, _outcomes, _mode)
                ' When ApplyRowValues leaves _mode at 0 the row feeds the running statistics;
                ' otherwise it is only checked for missing predictors.
                If _mode = 0 Then
                    _kind = _code
                    ' The weight comes from the column at _weightColumn when one is set. Otherwise each
                    ' row counts as 1.
                    If _weightColumn > 0 Then
                        _rowWeight = _outcomes(_weightColumn)
                    Else
                        _rowWeight = 1
                    End If
                    _observationCount = _observationCount + 1
                    _totalWeight = _totalWeight + _rowWeight
                    For _loopIndex = 1 To _variable
                        _currentValue = _outcomes(_factors(_loopIndex).Var.VarNo)
                        If _currentValue < _minValues(_loopIndex) Then _minValues(_loopIndex) = _currentValue
                        If _currentValue > _maxValues(_loopIndex) Then _maxValues(_loopIndex) = _currentValue
                        ' Every mean read here is still the value from before this row, so each
                        ' cell gains w·(W−w)/W·(x−mx)(y−my). Example with weights 1: values 4 then
                        ' 6 give mean 4, then factor (6−4)/2 = 1 and coefficient 1, so the
                        ' diagonal gains 1·(6−4) = 2 and the mean becomes 5.
                        If _observationCount > 1 Then
                            _factor = _rowWeight * (_currentValue - _means(_loopIndex)) / _totalWeight
                            _coefficient = (_totalWeight - _rowWeight) * _factor
                            For _section = _loopIndex To _variable
                                MatrixPrinter.ComputeBlockPosition(_section, _loopIndex, _depth, _height)
                                _covarianceMatrix(_depth, _height) = _covarianceMatrix(_depth, _height) + _coefficient * (_outcomes(_factors(_section).Var.VarNo) - _means(_section))
                            Next _section
                        Else
                            ' On the first observation W equals w and the mean is still 0, so
                            ' factor is x and the mean becomes exactly x.
                            _factor = _rowWeight * (_currentValue - _means(_loopIndex)) / _totalWeight
                        End If
                        _means(_loopIndex) = _means(_loopIndex) + _factor
                    Next _loopIndex
                Else
                    _level = 0
                    For _loopIndex = 1 To _dataCount
                        ' A predictor that is DBNull or equals the sentinel marks the row as
                        ' incomplete.
                        If IsDBNull(_outcomes(_factors(_loopIndex).Var.VarNo)) OrElse _outcomes(_factors(_loopIndex).Var.VarNo) = -1.7E+308 Then _level = -1
                    Next _loopIndex
                    If _level = 0 Then
                        _kind = _kind + 1
                    End If
                End If
            End If
        Next _dataRow
        AppHelpers.Tick()
        _step = _observationCount
        ' With no observations or zero total weight, the header takes a message and the sub exits
        ' with _bound still 0; otherwise _bound = -1 and _indices is trimmed to _kind entries.
        If (_step > 0) And (_totalWeight > 0) Then
            _bound = -1
            _code = _kind
            ReDim Preserve _indices(_code)
        Else
            _header = _labels2(34)

            Exit Sub

        End If

    End Sub

    Private Sub ComputeResiduals()

        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _labels2(141))
        ReDim _centers(_code)
        ReDim _labels(_code)
        ReDim _comments(_code)
        ReDim _residuals(_code)
        _order = 0
        For _clusterId = 1 To _code
            If _clusterId Mod 30 = 0 Then
                AppHelpers.Tick()
            End If
            If _clusterId Mod 1000 = 0 Then
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(_clusterId))
            End If
            _sampleSize = _indices(_clusterId)

            ExportHelpers.ApplyRowValues(_sampleSize, _increment, _valueRows, _outcomes, _mode)
            _level = 0
            ' _variable is reset to the factor just past the predictors, which supplies the
            ' observed value; this overwrites the count ComputeStatistics2 sized its arrays with.
            _variable = _dataCount + 1
            For _loopIndex = 1 To _dataCount
                If IsDBNull(_outcomes(_factors(_ranks(_loopIndex)).Var.VarNo)) OrElse _outcomes(_factors(_ranks(_loopIndex)).Var.VarNo) = -1.7E+308 Then _level = -1
            Next _loopIndex
            _comments(_clusterId) = _outcomes(_factors(_variable).Var.VarNo)
            ' Rows with missing predictors or no observed value keep this sentinel as their
            ' residual.
            _centers(_clusterId) = -1.7E+308
            If _level = 0 Then
                ' Prediction is intercept plus each predictor times its coefficient, with _ranks
                ' choosing the factor: intercept 2, coefficient 3, x = 4 gives 14, and an observed
                ' 15 leaves residual 1.
                _ratio = _clusters(_current).Coefficients(0)
                For _section = 1 To _dataCount
                    _index = _ranks(_section)
                    _ratio = _ratio + _outcomes(_factors(_index).Var.VarNo) * _clusters(_current).Coefficients(_section)
                Next _section
                _labels(_clusterId) = _ratio
                ' _residuals is packed densely, so _order ends as the count of valid residuals
                ' while _centers stays indexed by record number.
                If IsDBNull(_comments(_clusterId)) = False Then
                    _centers(_clusterId) = _comments(_clusterId) - _ratio
                    _order = _order + 1
                    _residuals(_order) = _centers(_clusterId)
                End If
                ' When _sector is -1, the predicted value and the residual are also stored in
                ' result slots 1 and 2 for the source row.
                If _sector = -1 Then
                    ExportHelpers.StoreResultValue(_ratio, 1, _right, _sampleSize, _counts, _table)
                    ExportHelpers.StoreResultValue(_centers(_clusterId), 2, _right, _sampleSize, _counts, _table)
                End If
            End If
        Next _clusterId
        AppHelpers.Tick()
    End Sub

    Private Sub WriteReport()
        ' Above the row limit nothing is printed.
        If _code > ReportSettings.MaxRows Then Exit Sub
        With ReportSettings.LayoutSettings
            .ReportStyle = 4 + _code
        End With
        _itemCount = 0
        ReportPrinter.AddSection(64, 64, _end, _sectionLists)
        _report.FirstSectionTitle = 1
        For _clusterId = 1 To _code
            If _clusterId Mod 1000 = 0 Then

                AppHelpers.Tick()

            End If

            ' An _itemCount of 0 starts a new block: print, apply tabs, then write the title and
            ' column headings.
            If _itemCount = 0 Then
                _report.TitleRuler = _rulers(9)

                AppHelpers.Tick()
                ReportPrinter.PrintReport(_report)
                ReportPrinter.ApplyTabsToSelection(_rulers(9), _report)
                ReportPrinter.SetPosition(_report, 1, 1)
                ReportPrinter.WriteTitle(_labels2(64) & _message, 0, _report)
                ReportPrinter.WriteCell(_labels2(101), 0, _labels2(97), 0, _labels2(98), 0, _labels2(105), 0, _report)
                ReportPrinter.SetPosition(_report, 0, 0)
            End If
            _itemCount = _itemCount + 1
            ReDim _rowValues(4)
            ' Slot 2 holds the observed value and slot 3 the prediction, matching the heading
            ' order.
            _rowValues(1) = _indices(_clusterId)
            _rowValues(3) = _labels(_clusterId)
            _rowValues(2) = _comments(_clusterId)
            _rowValues(4) = _centers(_clusterId)

            ReportPrinter.WriteCell(_rowValues(1), _alignment, _rowValues(2), _alignment, _rowValues(3), _alignment, _rowValues(4), _alignment, _report)
            ' Resetting after MaxCount rows makes the header block repeat on the next row.
            If _itemCount = ReportSettings.LayoutSettings.MaxCount Or _clusterId = _code Then _itemCount = 0
        Next _clusterId

        ReportPrinter.Commit(_report)
    End Sub

End Class
End Namespace
