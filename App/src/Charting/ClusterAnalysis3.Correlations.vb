' Builds a correlation matrix over MaxRows variables from the valid records and turns it into
' pairwise distances for clustering. Two passes over the records use pairwise deletion. A value of
' -1.7E+308 marks a missing value and drops only the pairs involving it, so each pair has its own
' count and means. The first pass sums values, and the second sums centred squares and cross
' products, after which Coordinates holds correlations. These become distances stored per pair
' number, and ComputeTotalVariance summarises them, relying on BlockSize holding the pair count.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Friend NotInheritable Class ClusterAnalysis3
#Region "Variables Locales"
#End Region
#Region "Rutinas"
	Private Sub ComputeCorrelations()
        MatrixPrinter.ComputeBlockPosition(MaxRows, (MaxRows), Anchor, Base)
        MatrixPrinter.ComputeBlockPosition(MaxRows, MaxRows, RangeStart, RangeEnd)
        ' The bounds are the block position returned for the pair (MaxRows, MaxRows). All six
        ' accumulators share these bounds and are indexed by the same (Group, PairColumn)
        ' positions, and ReDim leaves them zeroed.
        ReDim Grid(Anchor, Base)
        ReDim Coordinates(Anchor, Base)
        ReDim Coefficients(Anchor, Base)
        ReDim Projection(Anchor, Base)
        ReDim Matrix1(Anchor, Base)
        ReDim Matrix2(Anchor, Base)
        ReDim VariableValues(MaxRows)
        ' Media y S
        ' segunda pasada calcula covarianzas
        For BlockSize = 1 To RecordCount
            ' AppHelpers.Tick is called once every 100 records and again between the phases below.
            If BlockSize Mod 100 = 0 Then AppHelpers.Tick()
            If ConditionChecker.TryAdvance(BlockSize) Then 'Si la observacion es valida

                'Inicio de lectura de nueva observacion
                ExportHelpers.ApplyRowValues(BlockSize, MaxRows, VariableDescriptors, Data, LinkIndex)
                ' Redimensioning resets every flag for each record, so a missing value excludes
                ' pairs only within that record.
                ReDim Links(MaxRows)
                LinkIndex = 0
                For CurrentRow = 1 To MaxRows
                    VariableValues(CurrentRow) = Data(VariableDescriptors(CurrentRow).VarNo)
                    If VariableValues(CurrentRow) = -1.7E+308 Then Links(CurrentRow) = 1
                Next
                For ItemCount = 1 To MaxRows
                    For ColumnIndex = ItemCount To MaxRows
                        MatrixPrinter.ComputeBlockPosition(ColumnIndex, ItemCount, Group, PairColumn)
                        ' Only pairs with both variables present contribute. For example, if
                        ' variable 2 is missing, pairs (1,2), (2,2) and (2,3) skip this record
                        ' while (1,3) still counts it.
                        If (Links(ItemCount) + _
                              Links(ColumnIndex)) = 0 Then
                            ' Projection sums the first variable of the pair and Coefficients the
                            ' second, over just the records counted in Grid.
                            Projection(Group, PairColumn) = Projection(Group, PairColumn) + VariableValues(ItemCount)
                            Coefficients(Group, PairColumn) = Coefficients(Group, PairColumn) + VariableValues(ColumnIndex)
                            Grid(Group, PairColumn) = Grid(Group, PairColumn) + 1
                        End If
                    Next
                Next
            End If
        Next BlockSize
        Call AppHelpers.Tick()
        For ItemCount = 1 To MaxRows
            For ColumnIndex = ItemCount To MaxRows
                MatrixPrinter.ComputeBlockPosition(ColumnIndex, ItemCount, Group, PairColumn)
                ' Pairs never observed together keep zero sums, which avoids dividing by zero; the
                ' resulting means belong to that pair's records only.
                If Grid(Group, PairColumn) > 0 Then
                    Projection(Group, PairColumn) = Projection(Group, PairColumn) / Grid(Group, PairColumn)
                    Coefficients(Group, PairColumn) = Coefficients(Group, PairColumn) / Grid(Group, PairColumn)
                End If
            Next
        Next
        Call AppHelpers.Tick()
        For BlockSize = 1 To RecordCount
            If BlockSize Mod 100 = 0 Then AppHelpers.Tick()
            If ConditionChecker.TryAdvance(BlockSize) Then 'Si la observacion es valida

                'Inicio de lectura de nueva observacion
                ExportHelpers.ApplyRowValues(BlockSize, MaxRows, VariableDescriptors, Data, LinkIndex)
                ReDim Links(MaxRows)
                LinkIndex = 0
                For CurrentRow = 1 To MaxRows
                    VariableValues(CurrentRow) = Data(VariableDescriptors(CurrentRow).VarNo)
                    If VariableValues(CurrentRow) = -1.7E+308 Then Links(CurrentRow) = 1
                Next
                For ItemCount = 1 To MaxRows
                    For ColumnIndex = ItemCount To MaxRows
                        MatrixPrinter.ComputeBlockPosition(ColumnIndex, ItemCount, Group, PairColumn)
                        If (Links(ItemCount) + _
                              Links(ColumnIndex)) = 0 Then
                            ' Deviations are taken from the pair's own means, matching the records
                            ' used to compute them.
                            Bandwidth = VariableValues(ItemCount) - Projection(Group, PairColumn)
                            CenteredSecond = VariableValues(ColumnIndex) - Coefficients(Group, PairColumn)
                            Matrix1(Group, PairColumn) = Matrix1(Group, PairColumn) + Bandwidth * Bandwidth
                            Matrix2(Group, PairColumn) = Matrix2(Group, PairColumn) + CenteredSecond * CenteredSecond
                            Coordinates(Group, PairColumn) = Coordinates(Group, PairColumn) + Bandwidth * CenteredSecond
                        End If
                    Next
                Next
            End If
        Next BlockSize
        For ItemCount = 1 To MaxRows
            For ColumnIndex = ItemCount To MaxRows
                MatrixPrinter.ComputeBlockPosition(ColumnIndex, ItemCount, Group, PairColumn)
                FirstNorm = Matrix1(Group, PairColumn)
                Extent = Matrix2(Group, PairColumn)
                ' Dividing the cross products by the root of both sums of squares gives the
                ' correlation, so a diagonal pair becomes 1 when its variable varies. Pairs whose
                ' product does not exceed MaxDistance keep the raw sum.
                If (FirstNorm * Extent) > MaxDistance Then
                    Coordinates(Group, PairColumn) = Coordinates(Group, PairColumn) / System.Math.Sqrt(FirstNorm * Extent)
                End If
            Next
        Next
        Call AppHelpers.Tick()


        ' Only Coordinates is read from here on, so the other accumulators are zeroed.
        Array.Clear(Grid, 0, Grid.Length)
        Array.Clear(Coefficients, 0, Coefficients.Length)
        Array.Clear(Projection, 0, Projection.Length)
        Array.Clear(Matrix2, 0, Matrix2.Length)
        Array.Clear(Matrix1, 0, Matrix1.Length)


        ' Correlaciones
        BlockSize = 0
        Baseline = 0
        Sum = 0
        For CurrentRow = 1 To MaxRows - 1
            MatrixPrinter.ComputeBlockPosition(CurrentRow, CurrentRow, FirstVariable, Cursor)
            For CurrentColumn = CurrentRow + 1 To MaxRows
                MatrixPrinter.ComputeBlockPosition(CurrentRow, CurrentColumn, PairFirstIndex, PairSecondIndex)
                MatrixPrinter.ComputeBlockPosition(CurrentColumn, CurrentColumn, Height, OtherColumn)
                ' With unit diagonals this is 2 - 2r. Rounding can make it slightly negative, so
                ' it is clamped to 0 before the square root. For example, r = 0.5 gives 1, r = 1
                ' gives 0 and r = -1 gives 2.
                PairScore = Coordinates(FirstVariable, Cursor) + _
                Coordinates(Height, OtherColumn) - _
                2 * Coordinates(PairFirstIndex, PairSecondIndex)
                If PairScore < 0 Then PairScore = 0
                PairScore = System.Math.Sqrt(PairScore)
                ' BlockSize now numbers the pairs from 1 to MaxRows*(MaxRows-1)/2, for example 6
                ' for four variables. ClusterIndex maps both orderings to that number, and
                ' BlockStarts and BlockEnds map it back.
                BlockSize = BlockSize + 1
                ClusterIndex(CurrentRow, CurrentColumn) = BlockSize
                ClusterIndex(CurrentColumn, CurrentRow) = BlockSize
                PairValues(BlockSize) = PairScore
                BlockStarts(BlockSize) = CurrentRow
                BlockEnds(BlockSize) = CurrentColumn
                ' Sum and Baseline accumulate the running total and the sum of squares of the
                ' distances.
                Sum = Sum + PairScore
                Baseline = Baseline + PairScore * PairScore
            Next CurrentColumn
        Next CurrentRow
        Call AppHelpers.Tick()

        Array.Clear(Coordinates, 0, Coordinates.Length)
        ' This must follow the loop, since it reads BlockSize as the pair count and Sum as the
        ' running total.
        ComputeTotalVariance()
    End Sub
    ''' <summary>
    ''' Turns Sum into the mean pair distance and leaves in Intercept the sum of squared deviations
    ''' from that mean, undivided. With fewer than two variables BlockSize is 0, so Intercept stays
    ''' 0.
    ''' </summary>
    Private Sub ComputeTotalVariance()
        Intercept = 0
        If BlockSize > 0 Then
            Sum = Sum / BlockSize
            For CurrentRow = 1 To BlockSize
                Intercept = Intercept + (PairValues(CurrentRow) - Sum) * (PairValues(CurrentRow) - Sum)
            Next CurrentRow
            Call AppHelpers.Tick()
        End If
    End Sub
#End Region
End Class
End Namespace
