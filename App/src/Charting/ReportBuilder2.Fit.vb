' Fits a damped, ridge-style regression on standardized data using the eigenvalues and
' eigenvectors of the predictor correlations. Fit first builds the undamped solution in Cells(0).
' It then iterates a damping value, appends it to Values, sorts them, and copies the positive ones
' into Cells(1) onward. UpdateGroupStatistics turns a cell's Gradient into fit statistics,
' raw-scale coefficients and standard errors. It works on whichever cell the shared GroupIndex
' names, so GroupIndex and that cell's Gradient must be set before each call.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ReportBuilder2

    Private Sub Fit()

        ReDim Cells(0).Deviations(ColumnCount2)
        ReDim Cells(0).Gradient(ColumnCount2)
        ReDim Leverage(ColumnCount2)

        ' Leverage holds each predictor's correlation with the response, which is column
        ' ColumnCount of Correlations.
        For LoopIndex = 1 To ColumnCount2
            Leverage(LoopIndex) = Correlations(LoopIndex, ColumnCount)
        Next LoopIndex

        ReDim Product(ColumnCount2)
        MatrixRoutines.MultiplyByMode(1, ColumnCount2, ColumnCount2, Eigenvectors, Leverage, Product)

        ' Components whose eigenvalue is at or below Tolerance keep the zero left by ReDim, so
        ' they drop out of the fit.
        For LoopIndex = 1 To ColumnCount2
            If Eigenvalues(LoopIndex) > ReportSettings.Tolerance Then
                Cells(0).Gradient(LoopIndex) = Product(LoopIndex) / Eigenvalues(LoopIndex)
            End If
        Next

        GroupIndex = 0
        UpdateGroupStatistics()

        If GroupCount > 0 Then

            Iteration = 0
            Damping = 0

            ' This is the residual variance of the undamped fit; with 50 samples and 4 predictors
            ' the divisor is 45.
            Scale = Cells(0).ErrorSum / (SampleCount - ColumnCount2 - 1)
            MeanInverseWeight = 0

            ReDim Gradient(ColumnCount2)
            ReDim Deviations(ColumnCount2)

            For LoopIndex = 1 To ColumnCount2
                Gradient(LoopIndex) = Cells(0).Gradient(LoopIndex)
                If Eigenvalues(LoopIndex) > 0 Then MeanInverseWeight = MeanInverseWeight + (1 / Eigenvalues(LoopIndex))
            Next LoopIndex

            ' Zero eigenvalues are left out of the sum but still counted in the divisor. For
            ' eigenvalues 2, 1, 0.5 and 0.5 the mean is 1.375, and 20 × 1.375^-1.3 gives a
            ' stopping threshold of about 13.2.
            MeanInverseWeight = MeanInverseWeight / ColumnCount2
            If MeanInverseWeight > 0 Then
                MeanInverseWeight = 20 * (MeanInverseWeight ^ -1.3)
            End If

            Do
                Iteration = Iteration + 1

                ' Each pass shrinks the undamped gradient by λ/(λ+Damping), never the previous
                ' pass's result.
                For LoopIndex = 1 To ColumnCount2
                    If Eigenvalues(LoopIndex) + Damping > ReportSettings.Tolerance Then
                        Gradient(LoopIndex) = Cells(0).Gradient(LoopIndex) * _
                        Eigenvalues(LoopIndex) / (Eigenvalues(LoopIndex) + Damping)
                    End If
                Next LoopIndex

                MatrixRoutines.MultiplyByMode(0, ColumnCount2, ColumnCount2, Eigenvectors, Gradient, Deviations)

                NormSquared = 0
                For LoopIndex = 1 To ColumnCount2
                    NormSquared = NormSquared + (Deviations(LoopIndex) * Deviations(LoopIndex))
                Next LoopIndex

                ' The new damping is predictors × residual variance over the squared coefficient
                ' length. Above 1 it becomes half the previous damping, which is 0 on the first
                ' pass.
                StepScale = (ColumnCount2 * Scale) / NormSquared
                If StepScale > 1 Then StepScale = Damping / 2

                ' With no previous damping no ratio exists, so the sentinel forces another pass
                ' unless MaxIterations is reached.
                If Damping > 0 Then
                    RelativeChange = Math.Abs(StepScale - Damping) / Damping
                Else
                    RelativeChange = 10000
                End If

                Damping = StepScale
            Loop Until (Iteration >= MaxIterations) Or (RelativeChange < MeanInverseWeight)

            ItemCount = ItemCount + 1

            If ItemCount > Capacity Then
                Capacity = Capacity + 100
                ReDim Preserve Values(Capacity)
            End If

            ' BestScore is later matched against each cell's damping to choose the reported cell.
            If TrackBest <> 0 Then BestScore = StepScale
            Values(ItemCount) = StepScale
            RankUtilities.SortValues2(ItemCount, Values)

            MaxValue2 = 0

            ' Only positive values are kept, so zeros drop out and ItemCount shrinks to the number
            ' kept. MaxValue2 ends as the last one kept.
            PositiveCount = 0
            For CellValue = 1 To ItemCount
                If Values(CellValue) > 0 Then
                    PositiveCount = PositiveCount + 1
                    Cells(PositiveCount).CellValue = Values(CellValue)
                    MaxValue2 = Values(CellValue)
                End If
            Next CellValue

            ItemCount = PositiveCount
            ReDim Preserve Cells(ItemCount)

        End If

        System.Array.Clear(Values, 0, Values.Length)

        ' If no cell matches BestScore, the last cell is reported.
        BestIndex = ItemCount

        For GroupIndex = 1 To ItemCount

            If Cells(GroupIndex).CellValue = BestScore Then BestIndex = GroupIndex
            ReDim Cells(GroupIndex).Gradient(ColumnCount2)

            For LoopIndex = 1 To ColumnCount2
                If Eigenvalues(LoopIndex) + Cells(GroupIndex).CellValue > ReportSettings.Tolerance Then
                    Cells(GroupIndex).Gradient(LoopIndex) = Cells(0).Gradient(LoopIndex) * _
                  Eigenvalues(LoopIndex) / (Eigenvalues(LoopIndex) + Cells(GroupIndex).CellValue)
                End If
            Next LoopIndex

            UpdateGroupStatistics()

        Next GroupIndex

        GroupIndex = BestIndex

        Summary = StringTable2.GetText(1137097) &
                                            FormatHelpers.FormatNumber(Cells(GroupIndex).CellValue, ColumnFormats(2))

    End Sub

    Private Sub UpdateGroupStatistics()
        ' Deviations receives the cell's standardized coefficients.
        MatrixRoutines.MultiplyByMode(0, ColumnCount2, ColumnCount2, Eigenvectors, Cells(GroupIndex).Gradient, Cells(GroupIndex).Deviations)

        ReDim Cells(GroupIndex).VarianceFactors(ColumnCount2)

        ' VarianceFactors(r) sums V(r,l)² · λ/(λ+k)² over the components. Where λ+k is 0 the
        ' weight stays 0.
        For LoopIndex = 1 To ColumnCount2
            Weight = (Eigenvalues(LoopIndex) + Cells(GroupIndex).CellValue) ^ 2
            If Weight > 0 Then Weight = Eigenvalues(LoopIndex) / Weight
            For RowIndex = 1 To ColumnCount2
                Cells(GroupIndex).VarianceFactors(RowIndex) = Cells(GroupIndex).VarianceFactors(RowIndex) + Eigenvectors(RowIndex, LoopIndex) ^ 2 * Weight
            Next RowIndex
        Next LoopIndex

        Cells(GroupIndex).Projection = 0
        For LoopIndex = 1 To ColumnCount2
            Cells(GroupIndex).Projection = Cells(GroupIndex).Projection + Cells(GroupIndex).Deviations(LoopIndex) * Correlations(LoopIndex, ColumnCount)
        Next LoopIndex

        ' With 51 samples and a summed projection of 0.8, Projection becomes 40, ErrorSum 10 and
        ' RSquared 0.8.
        DegreesOfFreedom = SampleCount - 1
        Cells(GroupIndex).Projection = (Cells(GroupIndex).Projection * DegreesOfFreedom)
        Cells(GroupIndex).ErrorSum = DegreesOfFreedom - Cells(GroupIndex).Projection
        Cells(GroupIndex).RSquared = Cells(GroupIndex).Projection / DegreesOfFreedom
        Cells(GroupIndex).ResidualSpread = Math.Sqrt(Math.Abs(SumsOfSquares(ColumnCount) * (1 - Cells(GroupIndex).RSquared) / (SampleCount - ColumnCount)))

        ReDim Cells(GroupIndex).Coefficients(ColumnCount2)
        ReDim Cells(GroupIndex).StandardErrors(ColumnCount2)

        ' A standardized 0.5, a response sum of squares of 400 and a predictor sum of squares of
        ' 100 give a slope of 1.0. A predictor mean of 3 then takes 3 off the intercept, which
        ' starts at the response mean.
        For LoopIndex = 0 To ColumnCount2
            If LoopIndex = 0 Then
                Cells(GroupIndex).Coefficients(0) = Means(ColumnCount)
            Else
                Cells(GroupIndex).Coefficients(LoopIndex) = Cells(GroupIndex).Deviations(LoopIndex) _
                    * Math.Sqrt(Math.Abs(SumsOfSquares(ColumnCount) / SumsOfSquares(LoopIndex)))

                Cells(GroupIndex).Coefficients(0) = Cells(GroupIndex).Coefficients(0) - Cells(GroupIndex).Coefficients(LoopIndex) * Means(LoopIndex)

                Cells(GroupIndex).StandardErrors(LoopIndex) = Math.Sqrt(Cells(GroupIndex).VarianceFactors(LoopIndex) / SumsOfSquares(LoopIndex)) * Cells(GroupIndex).ResidualSpread
            End If
        Next LoopIndex

    End Sub

End Class
End Namespace
