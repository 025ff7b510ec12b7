Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>
    ''' The figures for entered variable _rowIndex (VisitState 1), the counterpart of the loop over
    ''' variables not entered in RunDesignCheck. After the sweep its diagonal cells hold reciprocals,
    ''' so the step ratio is Values / Weights2. Sets _remainingFraction, _fRatio (the F ratio
    ''' to remove, with one more residual degree of freedom than the ratio to enter),
    ''' _fProbability (its tail probability) and _explainedShare, and keeps the variable with the
    ''' smallest ratio in _minRemoveF / _removeVarNo, its figures in _removeFraction, _removeF and
    ''' _removeFProbability (printed on the next summary line when it is removed).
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

        _fNumerator = _remainingFraction * (GroupCounts(0) - _activeRowCount - EnteredCount)
        If _fNumerator < 0.0# Then _fNumerator = 0.0#
        _fDenominator = _stepRatio * _activeRowCount

        ' The swept cell is the reciprocal of the variable's remaining part, so the share of the
        ' total explained by the other entered variables is 1 - 1 / (limit * cell).
        _explainedShare = 0.0#
        If _limitValues(_rowIndex) > ReportSettings.Tolerance AndAlso Values(_rowIndex2, _columnIndex) > ReportSettings.Tolerance Then
            _explainedShare = 1.0# - 1.0# / (_limitValues(_rowIndex) * Values(_rowIndex2, _columnIndex))
            If _explainedShare < 0.0# Then _explainedShare = 0.0#
        End If

        If _fDenominator >= ReportSettings.Tolerance Then
            _fRatio = _fNumerator / _fDenominator
            _fProbability = 1 - MathHelper2.FProbability(_fRatio, _activeRowCount, GroupCounts(0) - _activeRowCount - EnteredCount)
        Else
            _fRatio = 999.0#
            _fProbability = 0.0#
        End If

        If _fRatio < _minRemoveF Then
            _minRemoveF = _fRatio
            _removeVarNo = _factors(_rowIndex).Var.VarNo
            _removeFraction = _remainingFraction
            _removeF = _fRatio
            _removeFProbability = _fProbability
        End If

    End Sub

End Class
End Namespace
