' Rebuilds column orderings and performs one pivot step on three parallel matrices, Values,
' Weights2 and Factors2, whose cells are located through MatrixPrinter.ComputeBlockPosition.
' EliminatePivot works at StartIndex on all three matrices together, reports failure through
' Status, toggles VisitState for that index and sets IsFactored. The ordering routines fill
' ColumnMap and Buffer from InputOrder. LoadOrdering and ResizeAndInitialize set ColumnCount and
' ColumnCount2 first, while InitializeOrdering and InitializeShiftedOrdering need them set by an
' earlier call.
Namespace Charting
Partial Friend NotInheritable Class GridBuilder
    Dim TailFactor As Double
    Dim RowFactor As Double
    Dim RowWeight As Double
    Dim ColumnIndex As Integer
    Dim ColumnMap() As Integer
    Dim PivotFactor As Double
    Dim ColumnCount2 As Integer
    Dim ColumnCount As Integer
    Dim PivotValue As Double
    Dim PivotEntry As Double
    Dim PivotWeight As Double
    Dim PivotWeightScale As Double
    Dim LastIndex As Integer
    Dim RowIndex As Integer
    Dim InnerColumn As Integer
    Dim InnerRow As Integer
    Dim PivotColumn As Integer
    Dim PivotRow As Integer
    Dim ColumnCursor As Integer
    Dim Buffer() As Integer
    Dim PivotFactorEntry As Double
    ''' <summary>
    ''' 0 after a completed pivot, -1 when the pivot entry or its weight is below
    ''' ReportSettings.Tolerance.
    ''' </summary>
    Dim Status As Integer
    Private Sub EliminatePivot()
        Status = 0
        PivotIndex = StartIndex
        MatrixPrinter.ComputeBlockPosition(PivotIndex, PivotIndex, PivotRow, PivotColumn)
        PivotEntry = Values(PivotRow, PivotColumn)
        ' Both checks come before any cell is written, so an early exit leaves all three matrices
        ' unchanged.
        If PivotEntry < ReportSettings.Tolerance Then Status = -1 : Exit Sub
        PivotWeight = Weights2(PivotRow, PivotColumn)
        PivotFactorEntry = Factors2(PivotRow, PivotColumn)
        If PivotWeight < ReportSettings.Tolerance Then Status = -1 : Exit Sub

        For _rowIndex = 1 To _columnTotal
            MatrixPrinter.ComputeBlockPosition(_rowIndex, PivotIndex, RowIndex, LastIndex)
            Values(RowIndex, LastIndex) = Values(RowIndex, LastIndex) / PivotEntry
            Weights2(RowIndex, LastIndex) = Weights2(RowIndex, LastIndex) / PivotWeight
            ' When the Factors2 pivot is zero, both this division and the final reciprocal are
            ' skipped, so that matrix stays unscaled while the other two are scaled.
            If PivotFactorEntry <> 0.0# Then Factors2(RowIndex, LastIndex) = Factors2(RowIndex, LastIndex) / PivotFactorEntry
        Next _rowIndex
        For _rowIndex = 1 To _columnTotal
            If _rowIndex <> PivotIndex Then
                MatrixPrinter.ComputeBlockPosition(_rowIndex, PivotIndex, RowIndex, LastIndex)
                PivotValue = Values(RowIndex, LastIndex)
                PivotWeightScale = Weights2(RowIndex, LastIndex)
                PivotFactor = Factors2(RowIndex, LastIndex)
                ' The sign flips only when the pivot and this row differ in VisitState and the
                ' pivot has the smaller index.
                If Not (VisitState(PivotIndex) = VisitState(_rowIndex)) And PivotIndex < _rowIndex Then
                    PivotValue = -PivotValue
                    PivotWeightScale = -PivotWeightScale
                    PivotFactor = -PivotFactor
                End If
                ' The update covers only columns from _rowIndex upward, so only one triangle of
                ' the index pairs is written.
                For InnerStep = _rowIndex To _columnTotal
                    MatrixPrinter.ComputeBlockPosition(_rowIndex, InnerStep, UpdateRow, UpdateColumn)

                    If InnerStep <> PivotIndex Then
                        MatrixPrinter.ComputeBlockPosition(InnerStep, PivotIndex, InnerRow, InnerColumn)
                        RowFactor = Values(InnerRow, InnerColumn)
                        RowWeight = Weights2(InnerRow, InnerColumn)
                        TailFactor = Factors2(InnerRow, InnerColumn)
                        If VisitState(PivotIndex) <> VisitState(InnerStep) AndAlso InnerStep < PivotIndex Then
                            RowFactor = -RowFactor
                            RowWeight = -RowWeight
                            TailFactor = -TailFactor
                        End If
                        ' The pivot column was already divided by PivotEntry, so multiplying by it
                        ' again gives original product over pivot. With pivot 4, row entry 2 and
                        ' other entry 6, the scaled values are 0.5 and 1.5, and 0.5*1.5*4 = 3 =
                        ' 2*6/4.
                        Values(UpdateRow, UpdateColumn) = Values(UpdateRow, UpdateColumn) - PivotValue * RowFactor * PivotEntry
                        Weights2(UpdateRow, UpdateColumn) = Weights2(UpdateRow, UpdateColumn) - PivotWeightScale * RowWeight * PivotWeight
                        Factors2(UpdateRow, UpdateColumn) = Factors2(UpdateRow, UpdateColumn) - PivotFactor * TailFactor * PivotFactorEntry
                    End If
                Next InnerStep
                ' RowIndex and LastIndex still hold the cell for (_rowIndex, PivotIndex), because
                ' the inner loop writes other fields. Entries before the pivot are negated only
                ' after they have been used in the update.
                If _rowIndex < PivotIndex Then
                    Values(RowIndex, LastIndex) = -Values(RowIndex, LastIndex)
                    Weights2(RowIndex, LastIndex) = -Weights2(RowIndex, LastIndex)
                    Factors2(RowIndex, LastIndex) = -Factors2(RowIndex, LastIndex)
                End If
            End If
        Next _rowIndex
        Values(PivotRow, PivotColumn) = 1.0 / PivotEntry
        Weights2(PivotRow, PivotColumn) = 1.0 / PivotWeight
        If PivotFactorEntry <> 0.0# Then Factors2(PivotRow, PivotColumn) = 1.0 / PivotFactorEntry
        ' Each pivot on the same index moves its VisitState 0 to 1 or 1 to 0, and that state
        ' drives the sign rules above.
        VisitState(PivotIndex) = VisitState(PivotIndex) + 1
        If VisitState(PivotIndex) = 2 Then VisitState(PivotIndex) = 0
        IsFactored = 1
    End Sub
    Private Sub LoadOrdering()
        ColumnCount2 = EnteredCount
        ColumnCount = EnteredCount
        ' Slot 0 is unused, and InputOrder must have at least EnteredCount+1 elements.
        ReDim ColumnMap(ColumnCount2), Buffer(ColumnCount)

        For ColumnIndex = 1 To ColumnCount2
            ColumnMap(ColumnIndex) = InputOrder(ColumnIndex)
            Buffer(ColumnIndex) = InputOrder(ColumnIndex)
        Next ColumnIndex
    End Sub
    ''' <summary>
    ''' ReDim without Preserve clears both arrays. ColumnMap becomes the identity, and Buffer copies
    ''' InputOrder except its last slot, which is zeroed.
    ''' </summary>
    Private Sub InitializeShiftedOrdering()
        ReDim Buffer(ColumnCount), ColumnMap(ColumnCount2)

        For ColumnIndex = 1 To ColumnCount2
            ColumnMap(ColumnIndex) = ColumnIndex
        Next ColumnIndex
        For ColumnCursor = 1 To ColumnCount
            If ColumnCursor < ColumnCount Then
                Buffer(ColumnCursor) = InputOrder(ColumnCursor)
            Else
                Buffer(ColumnCursor) = 0
            End If
        Next ColumnCursor
    End Sub
    ''' <summary>
    ''' Unlike the shifted variant, this copies all ColumnCount entries, so InputOrder needs at
    ''' least ColumnCount+1 elements.
    ''' </summary>
    Private Sub InitializeOrdering()
        ReDim Buffer(ColumnCount), ColumnMap(ColumnCount2)

        For ColumnIndex = 1 To ColumnCount2
            ColumnMap(ColumnIndex) = ColumnIndex
        Next ColumnIndex
        For ColumnCursor = 1 To ColumnCount
            Buffer(ColumnCursor) = InputOrder(ColumnCursor)
        Next ColumnCursor
    End Sub
    ''' <summary>
    ''' Each array gets one extra slot. With EnteredCount 3, Buffer(1..3) takes InputOrder(1..3) and
    ''' Buffer(4) is 0.
    ''' </summary>
    Private Sub ResizeAndInitialize()
        ColumnCount2 = MaxIndex + 1
        ColumnCount = EnteredCount + 1
        ReDim ColumnMap(ColumnCount2), Buffer(ColumnCount)

        For ColumnIndex = 1 To ColumnCount2
            ColumnMap(ColumnIndex) = ColumnIndex
        Next ColumnIndex
        For ColumnCursor = 1 To ColumnCount
            If ColumnCursor < ColumnCount Then
                Buffer(ColumnCursor) = InputOrder(ColumnCursor)
            Else
                Buffer(ColumnCursor) = 0
            End If
        Next ColumnCursor
    End Sub
End Class
End Namespace
