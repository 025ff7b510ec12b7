' Builds a classical scaling of pairwise dissimilarities and refines the result iteratively.
' BuildMatrices turns PairValues into a double-centred matrix, decomposes it, and fills
' Corrections and Tolerances. ComputeColumnExtremes and AccumulateDistances then read those two
' arrays: AccumulateDistances rebuilds pair distances from the first RowCount columns and records
' their squared misfit in Norms. Solve repeats its step helpers until one of five stop tests sets
' Flag. It then sums squares over the scaled coordinates that ComputeColumnExtremes left in
' _dataMatrix.
Namespace Charting
    Partial Friend NotInheritable Class ClusterAnalysis3

        Private Sub Solve()
            ' Flag stays 0 until a stop test fires, so 0 never survives the loop; the codes 1 to 5
            ' tell callers which test ended it.
            Flag = 0
            PairCount = 1
            Code = 1
            CenterAndNormalize()
            Do
                AppHelpers.Tick()
                ComputeNorms()
                ' A zero or negative denominator gives 0 here rather than a division by zero or an
                ' infinite value.
                If Choice > 0 Then
                    Deviation = 100.0 * Degrees / Choice
                Else
                    Deviation = 0.0
                End If
                If Quality > 0.0 Then
                    InitialRadius = ResidualNorm / Quality
                Else
                    InitialRadius = 0.0
                End If
                AccumulateWeightedDifferences()
                Limit = 0.0
                ' Limit becomes the Frobenius norm of Pairs over the active RowCount by
                ' ColumnCount block; stop code 2 fires once it falls to SumSquares or below.
                For CurrentRow = 1 To RowCount
                    For CurrentColumn = 1 To ColumnCount
                        Limit += Pairs(CurrentRow, CurrentColumn) * Pairs(CurrentRow, CurrentColumn)
                    Next
                Next
                Limit = Math.Sqrt(Limit)
                Loadings(HighlightRow) = Deviation
                Code += 1
                Index = 0
                If Limit <= SumSquares Then
                    Flag = 2
                    Exit Do
                End If
                SearchRegularization()
                ' SearchRegularization reports failure by leaving Converged at 0, which ends the
                ' loop with code 1 before Gamma is used.
                If Converged = 0 Then
                    Flag = 1
                    Exit Do
                End If
                ' Variance is the change between the radius computed this pass and Gamma; when
                ' Gamma is at or below ScoreBase the loop ends with code 3, and when the change is
                ' at or below Cost it ends with code 4.
                Variance = Math.Abs(InitialRadius - Gamma)
                InitialRadius = Gamma
                If InitialRadius <= ScoreBase Then
                    Flag = 3
                    Exit Do
                End If
                If Variance <= Cost Then
                    Flag = 4
                    Exit Do
                End If
                PairCount += 1
                ' A progress note is added on passes 5, 10, 15 and so on; code 5 caps the loop
                ' once PairCount exceeds Generation.
                If PairCount Mod 5 = 0 Then
                    RichTextHelper.AppendNote(Panel.RichTextBox_Notes, StringTable2.GetText(1007978) & CStr(HighlightRow) & CStr(PairCount))
                End If
                If PairCount > Generation Then
                    Flag = 5
                    Exit Do
                End If
            Loop
            Epsilon = 0.0
            ' Only rows 1 to RowCount of _dataMatrix are summed, so Epsilon depends on the
            ' dimension count in force when the loop exits.
            For CurrentColumn = 1 To ColumnCount
                For CurrentRow = 1 To RowCount
                    Epsilon += _dataMatrix(CurrentRow, CurrentColumn) * _dataMatrix(CurrentRow, CurrentColumn)
                Next
            Next
            AppHelpers.Tick()
        End Sub

        Private Sub BuildMatrices()
            ReDim DataMatrix(ColumnCount, ColumnCount)
            ReDim Gains(ColumnCount)
            ReDim Corrections(ColumnCount)
            ReDim Tolerances(ColumnCount, ColumnCount)
            ReDim _dataMatrix(ColumnCount, ColumnCount)
            ScaleFactor = -0.5
            BlockSize = 0
            ' Squared distances, scaled, with row, column and grand sums in row and column 0
            For CurrentRow = 1 To ColumnCount - 1
                ' Pairs are visited in the same upper-triangle order as in AccumulateDistances, so
                ' BlockSize indexes PairValues alike in both; for 3 points the order is (1,2),
                ' (1,3), (2,3).
                For CurrentColumn = CurrentRow + 1 To ColumnCount
                    BlockSize += 1
                    ScaleFactor2 = ScaleFactor * PairValues(BlockSize) * PairValues(BlockSize)
                    DataMatrix(CurrentRow, CurrentColumn) = ScaleFactor2
                    DataMatrix(CurrentColumn, CurrentRow) = ScaleFactor2
                    DataMatrix(CurrentColumn, 0) = DataMatrix(CurrentColumn, 0) + ScaleFactor2
                    DataMatrix(CurrentRow, 0) = DataMatrix(CurrentRow, 0) + ScaleFactor2
                    DataMatrix(0, CurrentColumn) = DataMatrix(0, CurrentColumn) + ScaleFactor2
                    DataMatrix(0, CurrentRow) = DataMatrix(0, CurrentRow) + ScaleFactor2
                    ' Each pair sits twice in the full symmetric matrix, so it is added twice to
                    ' the grand sum. The diagonal stays 0 from the ReDim.
                    DataMatrix(0, 0) = DataMatrix(0, 0) + ScaleFactor2 + ScaleFactor2
                Next
            Next
            AppHelpers.Tick()
            DataMatrix(0, 0) = DataMatrix(0, 0) / ColumnCount / ColumnCount
            For CurrentRow = 1 To ColumnCount
                DataMatrix(CurrentRow, 0) = DataMatrix(CurrentRow, 0) / ColumnCount
                DataMatrix(0, CurrentRow) = DataMatrix(0, CurrentRow) / ColumnCount
            Next
            ' Double centering
            For CurrentRow = 1 To ColumnCount
                For CurrentColumn = 1 To ColumnCount
                    ' Subtracting the row and column means and adding back the grand mean centres
                    ' every row and column to a zero sum.
                    DataMatrix(CurrentRow, CurrentColumn) = DataMatrix(CurrentRow, CurrentColumn) - DataMatrix(CurrentRow, 0) - DataMatrix(0, CurrentColumn) + DataMatrix(0, 0)
                Next
            Next
            Dim size As Integer = ColumnCount
            Dim mode As Integer = 1
            MatrixPrinter.EigenDecompose(size, mode, DataMatrix, Corrections, Tolerances)
            AppHelpers.Tick()
            ' This step must follow the decomposition, because it reads Corrections and
            ' Tolerances.
            ComputeColumnExtremes()
            ReDim Norms(ColumnCount)
            Dimension = 1
            ' RowCount is the loop variable here, so Norms(k) is the misfit when only the first k
            ' columns of Tolerances are used.
            For RowCount = 1 To ColumnCount
                AccumulateDistances()
            Next
            AppHelpers.Tick()
            Dimension = 0
            RowCount = HighlightRow
            ' When HighlightRow is beyond ColumnCount, it is clamped, and Rank keeps the distances
            ' from the last pass, which used every column.
            If RowCount <= ColumnCount Then
                AccumulateDistances()
            Else
                HighlightRow = ColumnCount
            End If
        End Sub

        Private Sub ComputeColumnExtremes()
            ReDim ColumnMinima(ColumnCount)
            ReDim ColumnMaxima(ColumnCount)
            Weight = 1.7E+308
            Slope = 0.0
            For CurrentRow = 1 To ColumnCount
                Slope += Math.Abs(Corrections(CurrentRow))
                ColumnMinima(CurrentRow) = Weight
                ColumnMaxima(CurrentRow) = -1.7E+308
            Next
            AppHelpers.Tick()
            For CurrentRow = 1 To ColumnCount
                For CurrentColumn = 1 To ColumnCount
                    ' Row r of _dataMatrix is column r of Tolerances scaled by the square root of
                    ' the size of Corrections(r).
                    _dataMatrix(CurrentRow, CurrentColumn) = Tolerances(CurrentColumn, CurrentRow) * Math.Sqrt(Math.Abs(Corrections(CurrentRow)))
                    If Tolerances(CurrentRow, CurrentColumn) < ColumnMinima(CurrentColumn) Then
                        ColumnMinima(CurrentColumn) = Tolerances(CurrentRow, CurrentColumn)
                    End If
                    If Tolerances(CurrentRow, CurrentColumn) > ColumnMaxima(CurrentColumn) Then
                        ColumnMaxima(CurrentColumn) = Tolerances(CurrentRow, CurrentColumn)
                    End If
                Next
            Next
        End Sub

        Private Sub AccumulateDistances()
            ReDim Rank(Count)
            BlockSize = 0
            For CurrentRow = 1 To ColumnCount - 1
                For CurrentColumn = CurrentRow + 1 To ColumnCount
                    BlockSize += 1
                    Shift = 0.0
                    For Index2 = 1 To RowCount
                        Span = Tolerances(CurrentRow, Index2) - Tolerances(CurrentColumn, Index2)
                        Shift += Span * Span * Corrections(Index2)
                    Next
                    ' Abs guards against negative Corrections entries. Example: points (1,0) and
                    ' (0,2) with weights 4 and 1 give 1·4 + 4·1 = 8 and a distance of about 2.83;
                    ' a target of 3 adds about 0.029 to Norms.
                    Rank(BlockSize) = Math.Sqrt(Math.Abs(Shift))
                    If Dimension = 1 Then
                        Norms(RowCount) = Norms(RowCount) + (Rank(BlockSize) - PairValues(BlockSize)) * (Rank(BlockSize) - PairValues(BlockSize))
                    End If
                Next
            Next
            AppHelpers.Tick()
        End Sub

    End Class
End Namespace
