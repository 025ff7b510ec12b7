' Computes two sets of results over symmetric matrices that are stored by position pairs mapped
' through MatrixPrinter.ComputeBlockPosition. InitializeSolver whitens MatrixB/ScaleB with one
' eigendecomposition and then eigendecomposes the whitened (MatrixA − MatrixB)/ScaleA. From these
' it builds Factors, rescaled eigenvalues, their sum and a product of 1/(1+λ). ComputeFinalResults
' builds Weights from Values and _basisMatrix, with constant terms taken from GroupCounts, and
' builds MatrixC from Factors2 and LookupTable before calling TallyClassifications. Both methods
' share the loop index fields and the UpdateRow/UpdateColumn position fields, so they must not run
' concurrently.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder

    ''' <summary>
    ''' Row p holds a constant in column 0 and one coefficient for each visited column; row MaxIndex
    ''' is derived from rows 1 to _activeRowCount.
    ''' </summary>
    Private Weights As Double(,)
    Private MatrixA As Double(,)
    Private MatrixB As Double(,)
    Private _basisMatrix As Double(,)
    Private ScaleA As Double
    Private ScaleB As Double
    ''' <summary>
    ''' Rows 1 to EnteredCount hold eigenvector coefficients in InputOrder position, and row 0 holds
    ''' the matching constant term.
    ''' </summary>
    Private Factors As Double(,)
    Private Panel As BRAVATRO.PanelFrm
    '
    Private _sourceColumn As Integer
    Private _sourceRow As Integer
    Private UpdateColumn As Integer
    Private UpdateRow As Integer
    Private InnerStep As Integer
    Private _outerColIndex As Integer
    ''' <summary>
    ''' After InitializeSolver this holds the second-stage eigenvalues, rescaled by ScaleA / ScaleB,
    ''' with values under Tolerance set to zero.
    ''' </summary>
    Private _diagonalValues() As Double
    Private MatrixC As Double(,)
    Private _otherColumn As Integer
    Private _otherRow As Integer
    Private LookupTable As Double(,)
    Private _columnCount As Integer
    Private _rowCount As Integer
    Private WideColumns As Integer
    Private MaxIndex As Integer
    Private _cellAccumulator As Double
    Private Factors2 As Double(,)
    Private _totalSum As Double
    Private _scaledMatrix As Double(,)
    Private _inverseMatrix As Double(,)
    Private _workMatrix As Double(,)
    Private _productAccumulator As Double
    Private _rowAccumulator As Double
    '
    Private Sub InitializeSolver()
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, SectionTitles(88))
        ' The position of the (EnteredCount, EnteredCount) cell gives the extent the packed
        ' _workMatrix needs.
        Call MatrixPrinter.ComputeBlockPosition(EnteredCount, (EnteredCount), _rowCount, _columnCount)
        If _activeRowCount < EnteredCount Then
            WideColumns = _activeRowCount
        Else
            WideColumns = EnteredCount
        End If
        ReDim _diagonalValues(EnteredCount)
        ReDim Factors(EnteredCount, EnteredCount)
        ReDim _workMatrix(_rowCount, _columnCount)
        ReDim _scaledMatrix(EnteredCount, EnteredCount)
        '
        For _rowIndex = 1 To EnteredCount
            For InnerStep = _rowIndex To EnteredCount
                ' InputOrder maps each position to a source index, so B is copied in entry order
                ' and divided by ScaleB; only the triangle with InnerStep ≥ _rowIndex is written.
                Call MatrixPrinter.ComputeBlockPosition(InputOrder(_rowIndex), InputOrder(InnerStep), _sourceRow, _sourceColumn)
                Call MatrixPrinter.ComputeBlockPosition(_rowIndex, InnerStep, UpdateRow, UpdateColumn)
                _workMatrix(UpdateRow, UpdateColumn) = MatrixB(_sourceRow, _sourceColumn) / ScaleB
            Next InnerStep
        Next _rowIndex
        Call MatrixPrinter.EigenDecompose(EnteredCount, 0, _workMatrix, _diagonalValues, _scaledMatrix)
        ' ReDim clears the array to zero, which the accumulation with + further down depends on.
        ReDim _workMatrix(_rowCount, _columnCount)
        '
        For _rowIndex = 1 To EnteredCount
            For InnerStep = 1 To EnteredCount
                ' Dividing each eigenvector column by the square root of its eigenvalue whitens
                ' B/ScaleB; for example, an eigenvalue of 4 halves that column. Columns with
                ' eigenvalues at or below Tolerance are zeroed instead of being divided by a
                ' near-zero value.
                If _diagonalValues(InnerStep) > ReportSettings.Tolerance Then
                    _scaledMatrix(_rowIndex, InnerStep) = _scaledMatrix(_rowIndex, InnerStep) / System.Math.Sqrt(_diagonalValues(InnerStep))
                Else
                    _scaledMatrix(_rowIndex, InnerStep) = 0.0#
                End If
            Next InnerStep
        Next _rowIndex
        '
        For _rowIndex = 1 To EnteredCount
            For InnerStep = _rowIndex To EnteredCount
                Call MatrixPrinter.ComputeBlockPosition(_rowIndex, InnerStep, UpdateRow, UpdateColumn)
                For _outerColIndex = 1 To EnteredCount
                    _cellAccumulator = 0.0#
                    For PivotIndex = 1 To EnteredCount
                        Call MatrixPrinter.ComputeBlockPosition(InputOrder(_outerColIndex), InputOrder(PivotIndex), _otherRow, _otherColumn)
                        ' The inner sum is row _outerColIndex of M = (A − B)/ScaleA times column
                        ' InnerStep of W. Weighting it by W(_outerColIndex, _rowIndex) below makes
                        ' each cell end as (WᵀMW)(_rowIndex, InnerStep).
                        _cellAccumulator = _cellAccumulator + _scaledMatrix(PivotIndex, InnerStep) * ((MatrixA(_otherRow, _otherColumn) - MatrixB(_otherRow, _otherColumn)) / ScaleA)
                    Next PivotIndex
                    _workMatrix(UpdateRow, UpdateColumn) = _workMatrix(UpdateRow, UpdateColumn) + _scaledMatrix(_outerColIndex, _rowIndex) * _cellAccumulator
                Next _outerColIndex
            Next InnerStep
        Next _rowIndex
        ReDim _inverseMatrix(EnteredCount, EnteredCount)
        ' This overwrites _diagonalValues with the eigenvalues of the whitened matrix, and
        ' _inverseMatrix receives its eigenvectors.
        Call MatrixPrinter.EigenDecompose(EnteredCount, 0, _workMatrix, _diagonalValues, _inverseMatrix)
        ReDim _workMatrix(0, 0)
        '
        For _rowIndex = 1 To EnteredCount
            For InnerStep = 1 To EnteredCount
                For PivotIndex = 1 To EnteredCount
                    ' The product W·V maps the eigenvectors back to the original variables; it
                    ' accumulates onto the zeroed array from the earlier ReDim.
                    Factors(_rowIndex, InnerStep) = Factors(_rowIndex, InnerStep) + _scaledMatrix(_rowIndex, PivotIndex) * _inverseMatrix(PivotIndex, InnerStep)
                Next PivotIndex
            Next InnerStep
        Next _rowIndex
        '
        For _rowIndex = 1 To EnteredCount
            _rowAccumulator = 0.0#
            For PivotIndex = 1 To EnteredCount
                ' Row 0 becomes minus the dot product of LookupTable row 0, taken in InputOrder,
                ' with each factor column, so that row-0 vector scores zero on every factor.
                _rowAccumulator = _rowAccumulator + LookupTable(0, InputOrder(PivotIndex)) * Factors(PivotIndex, _rowIndex)
            Next PivotIndex
            Factors(0, _rowIndex) = -_rowAccumulator
        Next _rowIndex
        ReDim _scaledMatrix(0, 0)
        ReDim _inverseMatrix(0, 0)
        '
        _totalSum = 0.0#
        _productAccumulator = 1.0#
        For _rowIndex = 1 To EnteredCount
            If _diagonalValues(_rowIndex) < ReportSettings.Tolerance Then
                _diagonalValues(_rowIndex) = 0.0#
            Else
                ' The whitened eigenvalues equal λ·ScaleB/ScaleA, and this step undoes that
                ' scaling; for example, with ScaleA 10 and ScaleB 5, a value of 0.5 becomes 1.
                _diagonalValues(_rowIndex) = _diagonalValues(_rowIndex) * ScaleA / ScaleB
            End If
            _totalSum = _totalSum + _diagonalValues(_rowIndex)
            ' Since 1 − λ/(1+λ) equals 1/(1+λ), the product ends as ∏1/(1+λ); for example, λ = 3
            ' contributes 0.25 and a zeroed λ contributes 1.
            _productAccumulator = _productAccumulator * (1.0# - _diagonalValues(_rowIndex) / (1.0# + _diagonalValues(_rowIndex)))
        Next _rowIndex
    End Sub
    Private Sub ComputeFinalResults()
        RichTextHelper.AppendNote(Panel.RichTextBox_Notes, SectionTitles(89))
        ReDim Weights(MaxIndex, _columnTotal)
        For _rowIndex = 1 To _columnTotal
            If VisitState(_rowIndex) = 1 Then
                For PivotIndex = 1 To _activeRowCount
                    For InnerStep = 1 To _columnTotal
                        If VisitState(InnerStep) = 1 Then
                            Call MatrixPrinter.ComputeBlockPosition(_rowIndex, InnerStep, UpdateRow, UpdateColumn)
                            ' Weights(p, i) is the dot product of packed Values row i with
                            ' _basisMatrix row p, taken over visited columns only, accumulated
                            ' onto the array zeroed by ReDim.
                            Weights(PivotIndex, _rowIndex) = Weights(PivotIndex, _rowIndex) + Values(UpdateRow, UpdateColumn) * _basisMatrix(PivotIndex, InnerStep)
                        End If
                    Next InnerStep
                Next PivotIndex
            End If
        Next _rowIndex
        ' Guards the division by GroupCounts(0) below. On failure the method returns with Weights
        ' only partly filled.
        If GroupCounts(0) < 1 Then
            _errorMessage = SectionTitles(30)
            Return
        End If
        '
        For PivotIndex = 1 To _activeRowCount
            ' The constant starts as this group's share of GroupCounts(0), for example 30 of 120
            ' gives 0.25, and then subtracts each coefficient times LookupTable row 0.
            Weights(PivotIndex, 0) = GroupCounts(PivotIndex) / GroupCounts(0)
            For InnerStep = 1 To _columnTotal
                If VisitState(InnerStep) = 1 Then
                    Weights(PivotIndex, 0) = Weights(PivotIndex, 0) - Weights(PivotIndex, InnerStep) * LookupTable(0, InnerStep)
                End If
            Next InnerStep
        Next PivotIndex
        ' Row MaxIndex takes 1 in column 0 and 0 in each visited column, minus the sum of rows 1
        ' to _activeRowCount in that column.
        Weights(MaxIndex, 0) = 1.0#
        For _rowIndex = 0 To _columnTotal
            If _rowIndex = 0 Or VisitState(_rowIndex) = 1 Then
                For InnerStep = 1 To _activeRowCount
                    Weights(MaxIndex, _rowIndex) = Weights(MaxIndex, _rowIndex) - Weights(InnerStep, _rowIndex)
                Next InnerStep
            End If
        Next _rowIndex
        '
        ReDim MatrixC(MaxIndex, _columnTotal)
        For _rowIndex = 1 To _columnTotal
            If VisitState(_rowIndex) = 1 Then
                For PivotIndex = 1 To MaxIndex
                    For InnerStep = 1 To _columnTotal
                        If VisitState(InnerStep) = 1 Then
                            Call MatrixPrinter.ComputeBlockPosition(_rowIndex, InnerStep, UpdateRow, UpdateColumn)
                            ' MatrixC(p, i) sums packed Factors2 entries times LookupTable(p, j)
                            ' over visited j, for p from 1 to MaxIndex.
                            MatrixC(PivotIndex, _rowIndex) = MatrixC(PivotIndex, _rowIndex) + Factors2(UpdateRow, UpdateColumn) * LookupTable(PivotIndex, InnerStep)
                        End If
                    Next InnerStep
                Next PivotIndex
            End If
        Next _rowIndex
        If GroupCounts(0) < 1 Then
            _errorMessage = SectionTitles(30)
            Return
        End If
        '
        For PivotIndex = 1 To MaxIndex
            For InnerStep = 1 To _columnTotal
                If VisitState(InnerStep) = 1 Then
                    ' The constant is minus half the dot product of MatrixC row p with LookupTable
                    ' row p; for example, coefficients (2, 4) against (1, 3) give −7.
                    MatrixC(PivotIndex, 0) = MatrixC(PivotIndex, 0) - MatrixC(PivotIndex, InnerStep) * LookupTable(PivotIndex, InnerStep) / 2.0#
                End If
            Next InnerStep
        Next PivotIndex
        ' This is reached only when GroupCounts(0) ≥ 1; the error paths return before any
        ' tallying.
        Call TallyClassifications()
    End Sub

End Class
End Namespace
