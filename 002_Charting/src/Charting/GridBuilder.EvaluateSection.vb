Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>
    ''' The figures for entered variable _rowIndex (VisitState 1), the counterpart of the loop over
    ''' variables not entered in RunDesignCheck. After the sweep its diagonal cells hold reciprocals,
    ''' so the step ratio is Values / Weights2. Sets _remainingFraction, _utilization (the F ratio
    ''' to remove, with one more residual degree of freedom than the ratio to enter),
    ''' _momentResult (its tail probability) and _overloadRatio, and keeps the variable with the
    ''' smallest ratio in _minCost / _bestIndex, its figures in _shearResult, _momentRatio and
    ''' _axialResult (printed on the next summary line when it is removed).
    ''' </summary>
    Private Sub EvaluateSection()

        MatrixPrinter.ComputeBlockPosition(_rowIndex, (_rowIndex), _rowIndex2, _columnIndex)

        _stepRatio = 1.0#
        If Weights2(_rowIndex2, _columnIndex) >= ReportSettings.Tolerance Then

            _stepRatio = Values(_rowIndex2, _columnIndex) / Weights2(_rowIndex2, _columnIndex)

            ' The variable just entered multiplies its ratio into _finalRatio once, as a removed
            ' one divides it out in the loop over variables not entered.
            If IsFactored = 1 Then
                If _rowIndex = PivotIndex Then
                    _finalRatio = _finalRatio * _stepRatio
                    IsFactored = 0
                End If
            End If
        End If

        _remainingFraction = 1.0# - _stepRatio

        _momentDemand = _remainingFraction * (Defaults(0) - _activeRowCount - ExtraRows)
        If _momentDemand < 0.0# Then _momentDemand = 0.0#
        _sectionCapacity = _stepRatio * _activeRowCount

        ' The swept cell is the reciprocal of the variable's remaining part, so the share of the
        ' total explained by the other entered variables is 1 - 1 / (limit * cell).
        _overloadRatio = 0.0#
        If _limitValues(_rowIndex) > ReportSettings.Tolerance AndAlso Values(_rowIndex2, _columnIndex) > ReportSettings.Tolerance Then
            _overloadRatio = 1.0# - 1.0# / (_limitValues(_rowIndex) * Values(_rowIndex2, _columnIndex))
            If _overloadRatio < 0.0# Then _overloadRatio = 0.0#
        End If

        If _sectionCapacity >= ReportSettings.Tolerance Then
            _utilization = _momentDemand / _sectionCapacity
            _momentResult = 1 - MathHelper2.FProbability(_utilization, _activeRowCount, Defaults(0) - _activeRowCount - ExtraRows)
        Else
            _utilization = 999.0#
            _momentResult = 0.0#
        End If

        If _utilization < _minCost Then
            _minCost = _utilization
            _bestIndex = _factors(_rowIndex).Var.VarNo
            _shearResult = _remainingFraction
            _momentRatio = _utilization
            _axialResult = _momentResult
        End If

    End Sub

End Class
End Namespace
