' Splits the square matrix Basis into a leading block of OffsetRow rows and columns and a trailing
' block of SecondBlockSize, and multiplies them across blocks. One product and the trailing block
' go to MatrixKernels.ApplyScaledTransform. Its CrossMatrix and _eigenvalues outputs become
' loadings in SourceMatrix, per-column variance and redundancy arrays for both sets, and a running
' product in _fitted. All data moves through class fields, so Basis, OffsetRow, SecondBlockSize
' and Epsilon must be set before the call. Every array is used from index 1; slot 0 stays unused.
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class ReportBuilder3

    Private Sub DecomposeMatrix()

        ' ColumnOffset takes the smaller block size and _largerBlockSize the larger, e.g.
        ' OffsetRow 3 and SecondBlockSize 5 give 3 and 5; the per-column arrays are then sized to
        ' the larger so either block fits.
        If SecondBlockSize < OffsetRow Then
            ColumnOffset = SecondBlockSize
        Else
            ColumnOffset = OffsetRow
        End If
        If SecondBlockSize > OffsetRow Then
            _largerBlockSize = SecondBlockSize
        Else
            _largerBlockSize = OffsetRow
        End If


        'Reserve space for working variables
        _variableTotal = OffsetRow + SecondBlockSize
        ' ReDim also clears every result array, so an early exit below leaves them all zero rather
        ' than holding a previous run.
        ReDim _coefficientGrid(_variableTotal, _variableTotal)        'Working variables
        ReDim Coefficients(_largerBlockSize)
        ReDim _eigenvalues(_largerBlockSize)
        ReDim _dataValues(_largerBlockSize)                                'Square roots of eigenvalues
        ReDim _rotationMatrix(_largerBlockSize, _largerBlockSize)
        ReDim FirstMatrix(_largerBlockSize, _largerBlockSize)
        ReDim CrossMatrix(_largerBlockSize, _largerBlockSize)
        ReDim FirstVarianceExtracted(_largerBlockSize + 1)
        ReDim _fitted(_largerBlockSize + 1)
        ReDim FirstRedundancy(_largerBlockSize + 1)
        ReDim Values(_largerBlockSize + 1)
        ReDim SourceMatrix(_variableTotal, _variableTotal)
        ReDim SecondVarianceExtracted(_largerBlockSize + 1)

        ' Works on a copy so that Basis itself is untouched by the in-place call that follows.
        For ColumnCounter = 1 To _variableTotal
            For Index = 1 To _variableTotal
                _coefficientGrid(Index, ColumnCounter) = Basis(Index, ColumnCounter)
            Next Index
        Next ColumnCounter


        ' Only the leading OffsetRow block is passed; a PivotValue of zero afterwards is treated
        ' as failure, and the method stops with ErrorMessage set.
        MatrixPrinter.InvertGaussJordan(_coefficientGrid, OffsetRow, PivotValue, Epsilon)

        If PivotValue = 0.0# Then
            ErrorMessage = Messages(16) & StringTable2.GetText(50052) & ColumnLabelPrefix & StringTable2.GetText(50052) & Messages(17)
            Exit Sub
        End If

        AppHelpers.Tick()

        _residualGrid = New Double(_variableTotal, _variableTotal) {}
        For ColumnCounter = 1 To SecondBlockSize
            ' Ticks on every fourth column keep the calls spaced out in the longer loops.
            If ColumnCounter Mod 4 = 0 Then AppHelpers.Tick()

            ' _rotationMatrix becomes the trailing rows times the leading block, a SecondBlockSize
            ' by OffsetRow product.
            _shiftedRow = ColumnCounter + OffsetRow
            For ModelIndex = 1 To OffsetRow
                _rotationMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To OffsetRow
                    _rotationMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) + _coefficientGrid(_shiftedRow, _groupCount) * _coefficientGrid(_groupCount, ModelIndex)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter


        ' Completes the chain with the upper-right block, giving a SecondBlockSize square matrix
        ' in FirstMatrix.
        For ColumnCounter = 1 To SecondBlockSize
            If ColumnCounter Mod 4 = 0 Then AppHelpers.Tick()

            For ModelIndex = 1 To SecondBlockSize
                _markerStyle = ModelIndex + OffsetRow
                FirstMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To OffsetRow
                    FirstMatrix(ColumnCounter, ModelIndex) = FirstMatrix(ColumnCounter, ModelIndex) + _rotationMatrix(ColumnCounter, _groupCount) * _coefficientGrid(_groupCount, _markerStyle)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter


        ' _rotationMatrix is reused to hold a plain copy of the trailing square block, the second
        ' matrix passed to the kernel.
        For ColumnCounter = 1 To SecondBlockSize
            _shiftedRow = ColumnCounter + OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                _markerStyle = ModelIndex + OffsetRow
                _rotationMatrix(ColumnCounter, ModelIndex) = _coefficientGrid(_shiftedRow, _markerStyle)
            Next ModelIndex
        Next ColumnCounter


        ' Results are read back from CrossMatrix (columns) and _eigenvalues; both are indexed 1 to
        ' SecondBlockSize from here on.
        MatrixKernels.ApplyScaledTransform(FirstMatrix, SecondBlockSize, _rotationMatrix, CrossMatrix, _eigenvalues, SecondBlockSize, Epsilon, _seriesCount)


        ' Forms CrossMatrix transposed times the trailing block, then (next loop) times
        ' CrossMatrix again; only the diagonal of that product is used, as column scales.
        For ColumnCounter = 1 To SecondBlockSize
            For ModelIndex = 1 To SecondBlockSize
                _markerStyle = ModelIndex + OffsetRow
                _rotationMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To SecondBlockSize
                    _labelIndex = _groupCount + OffsetRow
                    _rotationMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) + CrossMatrix(_groupCount, ColumnCounter) * _coefficientGrid(_labelIndex, _markerStyle)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter

        AppHelpers.Tick()

        For ColumnCounter = 1 To SecondBlockSize
            For ModelIndex = 1 To SecondBlockSize
                FirstMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To SecondBlockSize
                    FirstMatrix(ColumnCounter, ModelIndex) = FirstMatrix(ColumnCounter, ModelIndex) + _rotationMatrix(ColumnCounter, _groupCount) * CrossMatrix(_groupCount, ModelIndex)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter


        AppHelpers.Tick()

        ' A negative eigenvalue gets a root of zero and only records a text in _separator;
        ' processing continues.
        For ColumnCounter = 1 To SecondBlockSize
            If _eigenvalues(ColumnCounter) >= 0.0# Then
                _dataValues(ColumnCounter) = Math.Sqrt(_eigenvalues(ColumnCounter))
            Else
                _separator = StringTable2.GetText(819546) 'Negative eigenvalue
                _dataValues(ColumnCounter) = 0.0#
            End If

            For ModelIndex = 1 To SecondBlockSize
                ' Divides column ModelIndex by the root of its diagonal entry, e.g. a diagonal of
                ' 4 halves that column. FirstMatrix is not changed in this loop, so the order of
                ' columns does not matter.
                CrossMatrix(ColumnCounter, ModelIndex) = CrossMatrix(ColumnCounter, ModelIndex) * (1.0# / Math.Sqrt(FirstMatrix(ModelIndex, ModelIndex)))
            Next ModelIndex
        Next ColumnCounter


        ' Leading block times upper-right block, OffsetRow by SecondBlockSize.
        For ColumnCounter = 1 To OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                _markerStyle = ModelIndex + OffsetRow
                _rotationMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To OffsetRow
                    _rotationMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) + _coefficientGrid(ColumnCounter, _groupCount) * _coefficientGrid(_groupCount, _markerStyle)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter

        AppHelpers.Tick()

        ' Multiplying by the scaled CrossMatrix gives first-set columns, one per eigenvalue.
        For ColumnCounter = 1 To OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                FirstMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To SecondBlockSize
                    FirstMatrix(ColumnCounter, ModelIndex) = FirstMatrix(ColumnCounter, ModelIndex) + _rotationMatrix(ColumnCounter, _groupCount) * CrossMatrix(_groupCount, ModelIndex)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter


        For ColumnCounter = 1 To OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                ' Columns with a zero root are set to zero instead of divided.
                If _dataValues(ModelIndex) <> 0.0# Then
                    FirstMatrix(ColumnCounter, ModelIndex) = FirstMatrix(ColumnCounter, ModelIndex) / _dataValues(ModelIndex)
                Else
                    FirstMatrix(ColumnCounter, ModelIndex) = 0.0#
                End If
            Next ModelIndex
        Next ColumnCounter

        ' The same call is made again on the leading block, so the product below uses what that
        ' block holds after a second pass.
        MatrixPrinter.InvertGaussJordan(_coefficientGrid, OffsetRow, PivotValue, Epsilon)

        For ColumnCounter = 1 To OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                _rotationMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To OffsetRow
                    _rotationMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) + _coefficientGrid(ColumnCounter, _groupCount) * FirstMatrix(_groupCount, ModelIndex)
                Next _groupCount
                ' Only the first ColumnOffset columns are kept. For the first set the plain value
                ' goes to columns 1..ColumnOffset and the root-scaled copy to the next
                ' ColumnOffset. With 3 and 2 rows, columns 1 to 2 are plain and 3 to 4 are scaled.
                If ModelIndex <= ColumnOffset Then
                    SourceMatrix(ColumnCounter, ModelIndex + ColumnOffset) = _rotationMatrix(ColumnCounter, ModelIndex) * _dataValues(ModelIndex)
                    SourceMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex)
                End If
            Next ModelIndex
        Next ColumnCounter

        AppHelpers.Tick()

        ' Column sum of squares over the OffsetRow rows of _rotationMatrix, still holding the
        ' first-set values from the loop above.
        For ColumnCounter = 1 To SecondBlockSize
            FirstVarianceExtracted(ColumnCounter) = 0.0#
            For ModelIndex = 1 To OffsetRow
                FirstVarianceExtracted(ColumnCounter) = FirstVarianceExtracted(ColumnCounter) + _rotationMatrix(ModelIndex, ColumnCounter) * _rotationMatrix(ModelIndex, ColumnCounter)
            Next ModelIndex
        Next ColumnCounter

        _firstSetSize = OffsetRow
        For ColumnCounter = 1 To SecondBlockSize
            ' Averaging over OffsetRow gives a per-column mean square, then weighting by the
            ' eigenvalue gives FirstRedundancy.
            FirstVarianceExtracted(ColumnCounter) = FirstVarianceExtracted(ColumnCounter) / _firstSetSize
            FirstRedundancy(ColumnCounter) = FirstVarianceExtracted(ColumnCounter) * _eigenvalues(ColumnCounter)
        Next ColumnCounter


        ' Trailing block times the scaled CrossMatrix gives the second-set values in
        ' _rotationMatrix.
        For ColumnCounter = 1 To SecondBlockSize
            _shiftedRow = ColumnCounter + OffsetRow
            For ModelIndex = 1 To SecondBlockSize
                _rotationMatrix(ColumnCounter, ModelIndex) = 0.0#
                For _groupCount = 1 To SecondBlockSize
                    _labelIndex = _groupCount + OffsetRow
                    _rotationMatrix(ColumnCounter, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) + _coefficientGrid(_shiftedRow, _labelIndex) * CrossMatrix(_groupCount, ModelIndex)
                Next _groupCount
            Next ModelIndex
        Next ColumnCounter

        AppHelpers.Tick()

        For ColumnCounter = 1 To SecondBlockSize
            _shiftedRow = ColumnCounter + OffsetRow
            ' The halves are reversed from the first set: second-set rows put the root-scaled
            ' value in columns 1..ColumnOffset and the plain value in the upper half.
            For ModelIndex = 1 To ColumnOffset
                _markerStyle = ModelIndex + ColumnOffset
                SourceMatrix(_shiftedRow, _markerStyle) = _rotationMatrix(ColumnCounter, ModelIndex)
                SourceMatrix(_shiftedRow, ModelIndex) = _rotationMatrix(ColumnCounter, ModelIndex) * _dataValues(ModelIndex)
            Next ModelIndex
        Next ColumnCounter

        ' Same mean-square and eigenvalue weighting as for the first set, divided by
        ' SecondBlockSize instead.
        _secondSetSize = SecondBlockSize
        For ColumnCounter = 1 To SecondBlockSize
            SecondVarianceExtracted(ColumnCounter) = 0.0#
            For ModelIndex = 1 To SecondBlockSize
                SecondVarianceExtracted(ColumnCounter) = SecondVarianceExtracted(ColumnCounter) + _rotationMatrix(ModelIndex, ColumnCounter) * _rotationMatrix(ModelIndex, ColumnCounter)
            Next ModelIndex
        Next ColumnCounter

        AppHelpers.Tick()

        For ColumnCounter = 1 To SecondBlockSize
            SecondVarianceExtracted(ColumnCounter) = SecondVarianceExtracted(ColumnCounter) / _secondSetSize
            _fitted(ColumnCounter) = SecondVarianceExtracted(ColumnCounter)
            Values(ColumnCounter) = SecondVarianceExtracted(ColumnCounter) * _eigenvalues(ColumnCounter)
        Next ColumnCounter

        ' Slot SecondBlockSize + 1 seeds the product, which is why these arrays are sized one past
        ' _largerBlockSize.
        _fitted(SecondBlockSize + 1) = 1.0#
        ' Each slot becomes the product of (1 - eigenvalue) from that slot to the last. With
        ' eigenvalues 0.5 and 0.2, slot 3 is 1, slot 2 is 0.8 and slot 1 is 0.4. This replaces the
        ' values copied in the loop above.
        For ColumnCounter = SecondBlockSize To 1 Step -1
            _fitted(ColumnCounter) = _fitted(ColumnCounter + 1) * (1.0# - _eigenvalues(ColumnCounter))
        Next ColumnCounter

        ' HalfColumnCount is capped at the smaller block size, the number of column pairs written
        ' to SourceMatrix.
        If ColumnOffset < HalfColumnCount Then
            HalfColumnCount = ColumnOffset
        End If
        InputCount = 1

    End Sub


End Class
End Namespace
