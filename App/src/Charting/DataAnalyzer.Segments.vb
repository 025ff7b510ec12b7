' Picks starting centres for splitting the records into NumClusters groups, then moves single
' records between their first and second cluster while that lowers the within-group scatter.
' BuildSegmentTable scores each row by its sum of squared transformed values. It orders rows by
' that score, or by random keys when SkippedCount exceeds 1, and copies evenly spaced usable rows
' into ClusterCentres. QuickTransfer reads the assignments, sizes, ColumnMap step stamps and add
' and remove factors it is given, and updates them in place on each move. Both set CurrentRow
' before calling TransformValues, then read that row's values from _values.
Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    ''' <summary>
    ''' Fills ClusterCentres with one seed row per group. If there are too few usable rows, it puts
    ''' _messages(44) in _errorMessage and returns without touching the centres.
    ''' </summary>
    Private Sub BuildSegmentTable()

        ' Sized to _recordCount + 1 so rows can be indexed 1 to _recordCount.
        Dim OrderMerged(0 To _recordCount) As Integer
        Dim DistMerged(0 To _recordCount) As Double

        For CurrentRow = 1 To _recordCount
            ' On every 1000th row it calls AppHelpers.Tick and appends a progress note with the
            ' row, SkippedCount and NumClusters.
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow) & StringTable2.GetText(975255) & CStr(SkippedCount) & StringTable2.GetText(975266) & CStr(NumClusters))
            End If

            TransformValues()
            Gap = 0

            ' One missing value, the -1.7E+308 marker, makes the row's whole score the marker,
            ' which flags the row as unusable.
            For _innerIndex = 1 To VariableTotal
                Average = _values(_innerIndex)
                If Average = -1.7E+308 Then
                    Gap = -1.7E+308
                    Exit For
                Else
                    Gap = Gap + Average * Average
                End If
            Next _innerIndex

            DistMerged(CurrentRow) = Gap

            ' When SkippedCount is above 1, usable rows get a random key instead, so the seeds are
            ' spread over a random order; marked rows keep the marker.
            If SkippedCount > 1 AndAlso Gap <> -1.7E+308 Then
                DistMerged(CurrentRow) = RandomSource.NextDouble()
            End If

        Next CurrentRow
        AppHelpers.Tick()

        RankUtilities.SortIndices2(_recordCount, DistMerged, OrderMerged)

        ClusterIndex = 1
        Level = 0

        ' Level becomes the first sorted position that holds a usable row; 0 means every row had a
        ' missing value.
        For VariableIndex = 1 To _recordCount
            If DistMerged(OrderMerged(VariableIndex)) <> -1.7E+308 Then
                Level = VariableIndex
                Exit For
            End If
        Next VariableIndex
        AppHelpers.Tick()

        ' Rejects Level when too few rows follow it: with 100 cases and MinCases 10, any Level
        ' above 90 fails.
        If Level = 0 OrElse Level > (_recordCount - MinCases) Then
            _errorMessage = _messages(44)
            Exit Sub
        End If

        For ClusterIndex = 1 To NumClusters

            AppHelpers.Tick()

            ' Spreads the NumClusters centres evenly from Level to the end: Level 1, 100 cases,
            ' 4 groups picks positions 1, 26, 51 and 100.
            TotalRows = CInt(Level + (ClusterIndex - 1) * (_recordCount - Level + 1) / NumClusters)

            ' With one group both tests match, and the later one leaves TotalRows at Level.
            If ClusterIndex = NumClusters Then
                TotalRows = _recordCount
            End If

            If ClusterIndex = 1 Then
                TotalRows = Level
            End If

            ' CurrentRow must be set before TransformValues, whose _values then become this
            ' group's centre.
            CurrentRow = OrderMerged(TotalRows)

            TransformValues()

            For _innerIndex = 1 To VariableTotal
                ClusterCentres(ClusterIndex, _innerIndex) = _values(_innerIndex)
            Next _innerIndex

        Next ClusterIndex
    End Sub

    ''' <summary>
    ''' Repeatedly sweeps the rows and moves a case to its second cluster when that costs less than
    ''' keeping it where it is.
    ''' </summary>
    Private Sub QuickTransfer()

        ' VariableCount counts steps since the last move, and FieldCount counts all steps;
        ' ColumnMap holds, for each cluster, the step up to which it counts as recently changed.
        VariableCount = 0
        FieldCount = 0

        ' Loops until the test at the bottom finds _recordCount steps in a row with no move.
        While VariableCount > -999

            For CurrentRow = 1 To _recordCount
                If CurrentRow Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow) & StringTable2.GetText(975255) & CStr(SkippedCount) & StringTable2.GetText(975266) & CStr(NumClusters))
                End If

                VariableCount = VariableCount + 1
                FieldCount = FieldCount + 1

                TransformValues()

                CurrentCluster = _records(CurrentRow).PrimaryCluster
                SecondCluster = _records(CurrentRow).SecondaryCluster

                ' A case that is the only member of its cluster is never moved.
                If ClusterSizes(CurrentCluster) <> 1 Then

                    ' Distance is recomputed only while the case's own cluster is stamped as
                    ' recently changed; otherwise the stored value is reused.
                    If FieldCount <= ColumnMap(CurrentCluster) Then

                        MeanSquare = 0
                        RecordCount = 0

                        For _innerIndex = 1 To VariableTotal
                            If _values(_innerIndex) <> -1.7E+308 Then
                                RecordCount = RecordCount + 1
                                Threshold = _values(_innerIndex) - ClusterCentres(CurrentCluster, _innerIndex)
                                MeanSquare = MeanSquare + Threshold * Threshold
                            End If
                        Next _innerIndex
                        ' Sums over the present values are scaled by VariableTotal / RecordCount:
                        ' with 2 of 4 values present, a sum of 3 becomes 6.
                        MeanSquare = MeanSquare / RecordCount * VariableTotal

                        ' RemoveFactors holds n/(n-1) for the current cluster, so Distance is the
                        ' drop in scatter if the case leaves it.
                        _records(CurrentRow).Distance = MeanSquare * RemoveFactors(CurrentCluster)

                    End If

                    ' A move is tested only if either cluster changed within the last _recordCount
                    ' steps.
                    If FieldCount < ColumnMap(CurrentCluster) Or FieldCount < ColumnMap(SecondCluster) Then

                        ' AddFactors holds m/(m+1) for the second cluster, so a move pays when
                        ' m/(m+1)*d² there is below Distance.
                        Statistic = _records(CurrentRow).Distance / AddFactors(SecondCluster)
                        Maximum = 0
                        RecordCount = 0

                        For _innerIndex = 1 To VariableTotal

                            If _values(_innerIndex) <> -1.7E+308 Then
                                Lambda = _values(_innerIndex) - ClusterCentres(SecondCluster, _innerIndex)
                                Maximum = Maximum + Lambda * Lambda
                                RecordCount = RecordCount + 1
                                ' Stops once the partial sum reaches Statistic. The scaling below
                                ' multiplies by at least 1, so the result still fails the move
                                ' test.
                                If Maximum >= Statistic Then
                                    Exit For
                                End If
                            End If
                        Next _innerIndex
                        Maximum = Maximum / RecordCount * VariableTotal

                        If Maximum < Statistic Then
                            ' Resetting VariableCount restarts the count of steps with no move.
                            VariableCount = 0
                            ItemCount = 0

                            RankPositions(CurrentCluster) = 1
                            RankPositions(SecondCluster) = 1

                            ' Stamps both clusters as changed for the next _recordCount steps.
                            ColumnMap(CurrentCluster) = FieldCount + _recordCount
                            ColumnMap(SecondCluster) = FieldCount + _recordCount

                            Scale = ClusterSizes(CurrentCluster)
                            Tolerance = Scale - 1
                            MaxOffset = ClusterSizes(SecondCluster)
                            Offset = MaxOffset + 1

                            For _innerIndex = 1 To VariableTotal

                                If _values(_innerIndex) <> -1.7E+308 Then

                                    ' Rebuilds each mean from its sum. With size 3, centre 4 and
                                    ' value 6, the old cluster gets (12 - 6) / 2 = 3. Only present
                                    ' values shift the centres.
                                    ClusterCentres(CurrentCluster, _innerIndex) = (ClusterCentres(CurrentCluster, _innerIndex) * Scale - _values(_innerIndex)) / Tolerance
                                    ClusterCentres(SecondCluster, _innerIndex) = (ClusterCentres(SecondCluster, _innerIndex) * MaxOffset + _values(_innerIndex)) / Offset

                                End If
                            Next _innerIndex

                            ClusterSizes(CurrentCluster) = ClusterSizes(CurrentCluster) - 1
                            ClusterSizes(SecondCluster) = ClusterSizes(SecondCluster) + 1

                            ' Recomputes the factors from the new sizes: the old cluster now has
                            ' Tolerance members and the new one has Offset.
                            AddFactors(CurrentCluster) = Tolerance / Scale
                            RemoveFactors(CurrentCluster) = BigValue
                            ' A cluster left with one case would make n/(n-1) divide by zero, so
                            ' BigValue is used instead.
                            If Tolerance > 1 Then
                                RemoveFactors(CurrentCluster) = Tolerance / (Tolerance - 1)
                            End If
                            RemoveFactors(SecondCluster) = Offset / MaxOffset
                            AddFactors(SecondCluster) = Offset / (Offset + 1)

                            ' Swapping the pair keeps the old cluster as this case's second
                            ' choice.
                            _records(CurrentRow).PrimaryCluster = SecondCluster
                            _records(CurrentRow).SecondaryCluster = CurrentCluster

                        End If
                    End If
                End If

                ' Checked after every step, so the method can return partway through a pass.
                If VariableCount = _recordCount Then
                    Exit Sub
                End If

            Next CurrentRow

        End While
    End Sub

End Class
End Namespace
