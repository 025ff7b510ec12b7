' Fits a non-decreasing sequence to Targets by pooling adjacent blocks, measures how far Targets
' lie from that fit, and uses the measure to move the columns of _dataMatrix through a step-length
' search. ComputeNorms refreshes Targets through ComputeDistances, runs FitIsotonicBlocks to fill
' Centroids, and reduces both to ResidualNorm and Quality, whose ratio is the value being lowered.
' AccumulateWeightedDifferences turns Targets, Centroids and the norms into the direction Pairs.
' SearchRegularization subtracts scaled copies of Pairs from the snapshot it keeps in Cache,
' calling ComputeNorms for each trial, and falls back to RestoreCoefficients when no step settles.
Namespace Charting
    Partial Friend NotInheritable Class ClusterAnalysis3

        Private Sub FitIsotonicBlocks()

            ' Every block stores its size at both its first and last index, its target sum at its
            ' first index and, when longer than one row, its row count at its last index; a single
            ' row's weight of 1 is implied wherever a weight is read.
            Position = 1
            Do
                BlockSize = InputBlockSizes(Position)
                EndIndex = Position + BlockSize - 1

                BlockSizes(Position) = BlockSize
                BlockSizes(EndIndex) = BlockSize

                Accumulator = 0.0
                For CurrentRow = Position To EndIndex
                    Accumulator += Targets(CurrentRow)
                Next

                Centroids(Position) = Accumulator
                If BlockSize <> 1 Then
                    Centroids(EndIndex) = EndIndex - Position + 1
                End If

                Position += BlockSize
            Loop While Position - Count < 1

            Position = 1

            ' Pools blocks until block means rise strictly left to right; ties merge. For Targets
            ' 3,1,2 as single rows, 3 and 1 merge into sum 4 over 2 rows, then mean 2 meets the
            ' next 2 and merges, giving one block of sum 6 over 3 rows.
            Do While True
                ' Bound alternates between checking the next block (2) and the previous block (3).
                ' UnmergedChecks counts checks in a row that merged nothing, and two such checks end the
                ' scan of this block.
                Bound = 2
                UnmergedChecks = 0
                Do
                    BlockSize = BlockSizes(Position)
                    EndIndex = Position + BlockSize - 1
                    If BlockSize > 1 Then
                        LeftWeight = Centroids(EndIndex)
                    Else
                        LeftWeight = 1.0
                    End If
                    ' CurrentRatio is the block mean, sum at the start divided by weight at the
                    ' end.
                    CurrentRatio = Centroids(Position) / LeftWeight
                    If Bound = 2 Then
                        If EndIndex = Count Then
                            UnmergedChecks += 1
                        Else
                            Label = EndIndex + 1
                            Repeat = BlockSizes(Label)
                            Bit = Label + Repeat - 1
                            If Repeat > 1 Then
                                LowerBound = Centroids(Bit)
                            Else
                                LowerBound = 1.0
                            End If
                            PreviousRatio = Centroids(Label) / LowerBound
                            If CurrentRatio < PreviousRatio Then
                                UnmergedChecks += 1
                            Else
                                MergedSize = BlockSize + Repeat
                                BlockSizes(Position) = MergedSize
                                BlockSizes(Bit) = MergedSize
                                Centroids(Position) += Centroids(Label)
                                ' The merged weight goes to the new last index Bit, while Position
                                ' keeps its place so the bigger block is checked again.
                                Centroids(Bit) = LeftWeight + LowerBound
                                UnmergedChecks = 0
                            End If
                        End If
                    Else
                        If Not (Position = 1) Then
                            Delta = Position - 1
                            LeftBlockSize = BlockSizes(Delta)
                            Pair = Delta - LeftBlockSize + 1
                            If LeftBlockSize > 1 Then
                                Gap = Centroids(Delta)
                            Else
                                Gap = 1.0
                            End If
                            CandidateRatio = Centroids(Pair) / Gap
                            ' After a backward merge the scan moves to the merged block's start.
                            ' UnmergedChecks goes to 0, then down and up again, so this block gets both
                            ' checks again.
                            If CandidateRatio >= CurrentRatio Then
                                MergedSize = BlockSize + LeftBlockSize
                                BlockSizes(Pair) = MergedSize
                                BlockSizes(EndIndex) = MergedSize
                                Centroids(Pair) += Centroids(Position)
                                Centroids(EndIndex) = LeftWeight + Gap
                                UnmergedChecks = 0
                                Position = Pair
                                UnmergedChecks -= 1
                            End If
                        End If
                        UnmergedChecks += 1
                    End If
                    Bound = 3 - Bound
                Loop While UnmergedChecks <= 1
                ' Two checks in a row without a merge leave this block ordered against both
                ' neighbours, so the scan moves on to the block that follows it.
                If EndIndex = Count Then Exit Do
                Position = EndIndex + 1
            Loop

            Position = 1

            AppHelpers.Tick()
            ' Spreads each block's mean over all its rows, so Centroids ends as the fitted value
            ' per row rather than the packed sums and weights.
            Do
                BlockSize = BlockSizes(Position)
                EndIndex = Position + BlockSize - 1
                If BlockSize = 1 Then
                    Centroids(Position) = Targets(Position)
                Else
                    Accumulator = Centroids(Position) / Centroids(EndIndex)
                    For CurrentRow = Position To EndIndex
                        Centroids(CurrentRow) = Accumulator
                    Next
                End If
                Position = EndIndex + 1
            Loop While Position - Count < 1
        End Sub


        ''' <summary>
        ''' Builds Pairs as the gradient of ResidualNorm / Quality with respect to the columns of
        ''' _dataMatrix, holding Centroids fixed.
        ''' </summary>
        Private Sub AccumulateWeightedDifferences()

            Pairs = New Double(RowCount, ColumnCount) {}
            Accumulator = Quality * Quality
            Regularization = 1.0 / (ResidualNorm * Quality)
            RidgeFactor = ResidualNorm / (Accumulator * Quality)
            For Index2 = 1 To Count
                If Not (Targets(Index2) = 0.0) Then
                    ' Before the sign flip and the division by the target, Ratio equals
                    ' d(ResidualNorm/Quality)/dTarget: (t - c)/(ResidualNorm*Quality) -
                    ' ResidualNorm*t/Quality³. Zero targets are skipped, so they add nothing.
                    Ratio = RidgeFactor * Targets(Index2) - Regularization * (Targets(Index2) - Centroids(Index2))
                    Ratio = -Ratio / Targets(Index2)
                    CurrentRow = BlockStarts(Offsets(Index2))
                    CurrentColumn = BlockEnds(Offsets(Index2))
                    For BlockSize = 1 To RowCount
                        ' Ratio times the coordinate difference is added to one column of the pair
                        ' and subtracted from the other, keeping each row of Pairs summed to zero.
                        Accumulator = Ratio * (_dataMatrix(BlockSize, CurrentRow) - _dataMatrix(BlockSize, CurrentColumn))
                        Pairs(BlockSize, CurrentRow) += Accumulator
                        Pairs(BlockSize, CurrentColumn) -= Accumulator
                    Next
                End If
            Next

        End Sub


        ''' <summary>
        ''' Searches for a step along Pairs that lowers ResidualNorm / Quality, always rebuilding
        ''' _dataMatrix from Cache so each trial starts from the same point.
        ''' </summary>
        Private Sub SearchRegularization()

            StepLength = 1.0
            ' Alpha starts at twice InitialRadius, so the first trial cannot exit the halving loop
            ' at once when InitialRadius is positive.
            Alpha = 2.0 * InitialRadius
            Iteration2 = 1

            For CurrentRow = 1 To RowCount
                For CurrentColumn = 1 To ColumnCount
                    Cache(CurrentRow, CurrentColumn) = _dataMatrix(CurrentRow, CurrentColumn)
                Next
            Next

            Do
                For CurrentRow = 1 To RowCount
                    For CurrentColumn = 1 To ColumnCount
                        _dataMatrix(CurrentRow, CurrentColumn) = Cache(CurrentRow, CurrentColumn) - StepLength * Pairs(CurrentRow, CurrentColumn) / Limit
                    Next
                Next
                AppHelpers.Tick()
                CenterAndNormalize()
                AppHelpers.Tick()
                ComputeNorms()

                Beta = ResidualNorm / Quality

                ' Alpha holds the ratio at twice the current step, so halving stops once the
                ' previous, longer step reached InitialRadius or below.
                If Alpha <= InitialRadius Then Exit Do
                Iteration2 += 1
                If Iteration2 > MaxIterations Then
                    Flag = 7
                    RestoreCoefficients()
                    Return
                End If
                StepLength /= 2.0
                Alpha = Beta
            Loop

            ' Picks the direction in which the ratio fell; on doubling, the swap and the larger
            ' step keep Beta at StepLength and Alpha at the other neighbour, so Alpha >= Beta on
            ' entry.
            If Beta <= Alpha Then
                ScaleFactor2 = 0.5
            Else
                ScaleFactor2 = 2.0
                MathHelper.Swap(Alpha, Beta)
                StepLength *= ScaleFactor2
            End If

            Do
                For CurrentRow = 1 To RowCount
                    For CurrentColumn = 1 To ColumnCount
                        _dataMatrix(CurrentRow, CurrentColumn) = Cache(CurrentRow, CurrentColumn) - ScaleFactor2 * StepLength * Pairs(CurrentRow, CurrentColumn) / Limit
                    Next
                Next
                CenterAndNormalize()
                AppHelpers.Tick()
                ComputeNorms()

                Gamma = ResidualNorm / Quality
                ' A product of zero or less means the ratio stopped falling, e.g. Alpha 0.30, Beta
                ' 0.25, Gamma 0.27 gives 0.05 × -0.02 < 0, so Beta's step is taken.
                CurvatureProduct = (Alpha - Beta) * (Beta - Gamma)

                If CurvatureProduct <= 0.0 Then

                    For CurrentRow = 1 To RowCount
                        For CurrentColumn = 1 To ColumnCount
                            _dataMatrix(CurrentRow, CurrentColumn) = Cache(CurrentRow, CurrentColumn) - StepLength * Pairs(CurrentRow, CurrentColumn) / Limit
                        Next
                    Next
                    ' Gamma is set to the accepted step's ratio, and _dataMatrix is rebuilt at
                    ' StepLength before normalizing again.
                    Gamma = Beta
                    Converged = 1
                    CenterAndNormalize()
                    Return
                End If
                StepLength *= ScaleFactor2
                Alpha = Beta
                Beta = Gamma
                Iteration2 += 1
            Loop While Iteration2 - MaxIterations < 0

            ' Iteration2 carries over from the halving loop, so both loops share one MaxIterations
            ' budget.
            RestoreCoefficients()
            Flag = 6
        End Sub


        ''' <summary>
        ''' Needs Cache filled by SearchRegularization; it returns _dataMatrix to the snapshot taken
        ''' before the search and clears Converged.
        ''' </summary>
        Private Sub RestoreCoefficients()

            For CurrentRow = 1 To RowCount
                For CurrentColumn = 1 To ColumnCount
                    _dataMatrix(CurrentRow, CurrentColumn) = Cache(CurrentRow, CurrentColumn)
                Next
            Next
            Converged = 0
        End Sub


        Private Sub ComputeNorms()
            ' Targets must be refreshed before the fit, since FitIsotonicBlocks reads them to
            ' build Centroids.
            ComputeDistances()
            FitIsotonicBlocks()

            ResidualNorm = 0.0
            Quality = 0.0
            For CurrentRow = 1 To Count
                ResidualNorm += (Targets(CurrentRow) - Centroids(CurrentRow)) * (Targets(CurrentRow) - Centroids(CurrentRow))
                Quality += Targets(CurrentRow) * Targets(CurrentRow)
            Next
            ResidualNorm = Math.Sqrt(ResidualNorm)
            Quality = Math.Sqrt(Quality)
        End Sub

    End Class
End Namespace
