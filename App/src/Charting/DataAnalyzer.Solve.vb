' Clusters the records by an iterative k-means style method, where a value of -1.7E+308 marks a
' missing entry and is skipped throughout. Solve first puts each record in its nearest of the
' starting centres and records its second nearest as well. It then rebuilds the centres from those
' assignments and sets the per-cluster factors. OptimalTransfer and QuickTransfer refine the
' assignments through shared fields such as ItemCount, ColumnMap and the factor arrays. At the end
' Solve recomputes the centres and the fit statistics, and leaves a code in FactorCount.
Imports System.Math
Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    Private Sub Solve()
        ' FactorCount starts at 3 and keeps that value when the cluster count check below returns
        ' early. Index 1 of NearestDistances holds the nearest squared distance and index 2 the
        ' second nearest.
        ReDim NearestDistances(2)
        BigValue = 1.0E+10
        FactorCount = 3
        ' Clustering needs at least two clusters and fewer clusters than records; otherwise
        ' nothing is assigned.
        If NumClusters <= 1 Or NumClusters >= _recordCount Then Return
        For CurrentRow = 1 To _recordCount
            '   some diagnostic information for the user
            If CurrentRow Mod 1000 = 0 Then
                ' Progress is reported once every 1000 records so that long runs stay responsive.
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow) & StringTable2.GetText(975255) & CStr(SkippedCount) & StringTable2.GetText(975266) & CStr(NumClusters))
            End If
            ' TransformValues refreshes _values for the record at CurrentRow before any distance
            ' is taken.
            TransformValues()
            _records(CurrentRow).PrimaryCluster = 1 'PrimaryCluster is the cluster to which the case is to be assigned
            _records(CurrentRow).SecondaryCluster = 2
            For PlotIndex = 1 To 2
                NearestDistances(PlotIndex) = 0.0
                RecordCount = 0
                For _innerIndex = 1 To VariableTotal
                    If _values(_innerIndex) <> -1.7E+308 Then
                        MeanSquare = _values(_innerIndex) - ClusterCentres(PlotIndex, _innerIndex)
                        NearestDistances(PlotIndex) = NearestDistances(PlotIndex) + MeanSquare * MeanSquare
                        RecordCount += 1
                    End If
                Next
                ' The distance is scaled as if every variable were present. For example, with 4
                ' variables, one of them missing, and squared differences summing to 6 over the 3
                ' present ones, the result is 6 / 3 * 4 = 8.
                NearestDistances(PlotIndex) = NearestDistances(PlotIndex) / RecordCount * VariableTotal
            Next
            ' From here on, NearestDistances(1) holds the nearest distance and NearestDistances(2) the
            ' second nearest.
            If NearestDistances(1) > NearestDistances(2) Then
                _records(CurrentRow).PrimaryCluster = 2
                _records(CurrentRow).SecondaryCluster = 1
                MathHelper.Swap(NearestDistances(1), NearestDistances(2))
            End If
            If NumClusters <> 2 Then
                ' Clusters 3 and up can only displace the current nearest or second nearest, so
                ' each one is compared against both.
                For ClusterIndex = 3 To NumClusters
                    Threshold = 0.0
                    RecordCount = 0
                    For _innerIndex = 1 To VariableTotal
                        If _values(_innerIndex) <> -1.7E+308 Then
                            Minimum = _values(_innerIndex) - ClusterCentres(ClusterIndex, _innerIndex)
                            RecordCount += 1
                            Threshold += Minimum * Minimum
                            ' Once the partial sum reaches the second nearest distance, this
                            ' cluster cannot rank among the two nearest, so the remaining
                            ' variables are not summed.
                            If Threshold >= NearestDistances(2) Then Exit For
                        End If
                    Next
                    Threshold = Threshold / RecordCount * VariableTotal
                    If Threshold < NearestDistances(2) Then
                        If Threshold >= NearestDistances(1) Then
                            NearestDistances(2) = Threshold
                            _records(CurrentRow).SecondaryCluster = ClusterIndex
                        Else
                            ' A new nearest cluster pushes the old nearest down to second place,
                            ' which keeps index 1 no greater than index 2.
                            NearestDistances(2) = NearestDistances(1)
                            _records(CurrentRow).SecondaryCluster = _records(CurrentRow).PrimaryCluster
                            NearestDistances(1) = Threshold
                            _records(CurrentRow).PrimaryCluster = ClusterIndex
                        End If
                    End If
                Next
            End If
        Next
        ' Per cluster, the centres are rebuilt as sums of present values, and Contingency counts
        ' the present values for each variable.
        ReDim ClusterSizes(NumClusters)
        ReDim Contingency(NumClusters, VariableTotal)
        ReDim ClusterCentres(MinCases, VariableTotal)
        For CurrentRow = 1 To _recordCount
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow) & StringTable2.GetText(975255) & CStr(SkippedCount) & StringTable2.GetText(975266) & CStr(NumClusters))
            End If
            TransformValues()
            ClusterIndex = _records(CurrentRow).PrimaryCluster
            ClusterSizes(ClusterIndex) += 1
            For _innerIndex = 1 To VariableTotal
                If _values(_innerIndex) <> -1.7E+308 Then
                    ClusterCentres(ClusterIndex, _innerIndex) = ClusterCentres(ClusterIndex, _innerIndex) + _values(_innerIndex)
                    Contingency(ClusterIndex, _innerIndex) += 1
                End If
            Next
        Next
        FactorCount = 1
        For ClusterIndex = 1 To NumClusters
            For _innerIndex = 1 To VariableTotal
                ' A cluster with no present value for some variable would divide by zero. Setting
                ' both loop variables to their limits ends both loops, and FactorCount is set to
                ' 5.
                If Contingency(ClusterIndex, _innerIndex) = 0 Then
                    _innerIndex = VariableTotal
                    ClusterIndex = NumClusters
                    FactorCount = 5
                End If
            Next
        Next
        If FactorCount = 5 Then Return
        ' FactorCount is 0 when the refinement below finishes before the pass limit.
        FactorCount = 0
        For ClusterIndex = 1 To NumClusters
            MinOffset = ClusterSizes(ClusterIndex)
            For _innerIndex = 1 To VariableTotal
                ClusterCentres(ClusterIndex, _innerIndex) = ClusterCentres(ClusterIndex, _innerIndex) / Contingency(ClusterIndex, _innerIndex)
            Next
            ' These factors weight the change in squared error when a record moves in or out of a
            ' cluster. For a size of 4, AddFactors is 4 / 5 = 0.8 and RemoveFactors is 4 / 3,
            ' about 1.33. A cluster of size 1 gets BigValue, since removing its only record would
            ' empty it.
            AddFactors(ClusterIndex) = MinOffset / (MinOffset + 1.0)
            RemoveFactors(ClusterIndex) = BigValue
            If MinOffset > 1.0 Then RemoveFactors(ClusterIndex) = MinOffset / (MinOffset - 1.0)
            ' ColumnMap starts at -1 here and is reset to 0 after each pass that continues.
            RankPositions(ClusterIndex) = 1
            ColumnMap(ClusterIndex) = -1
        Next
        AppHelpers.Tick()
        ItemCount = 0
        ' StartRow caps the number of refinement passes. Each pass runs OptimalTransfer and then
        ' QuickTransfer.
        For Degrees = 1 To StartRow
            AppHelpers.Tick()
            OptimalTransfer()
            ' The passes end early once ItemCount reaches the record count after OptimalTransfer.
            If ItemCount = _recordCount Then Exit For
            QuickTransfer()
            ' With two clusters, one round of both transfer steps ends the refinement.
            If NumClusters = 2 Then Exit For
            For ClusterIndex = 1 To NumClusters
                ColumnMap(ClusterIndex) = 0
            Next
            ' Reaching the final pass without the early exit leaves FactorCount at 2.
            If Degrees = StartRow Then FactorCount = 2
        Next
        WithinSumSquares = 0.0
        ObservedCount = 0.0
        ' The centres are rebuilt from scratch from the final PrimaryCluster assignments, because
        ' the transfer steps changed the assignments.
        ReDim ClusterCentres(MinCases, VariableTotal)
        ReDim Contingency(NumClusters, VariableTotal)
        For CurrentRow = 1 To _recordCount
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow) & StringTable2.GetText(975255) & CStr(SkippedCount) & StringTable2.GetText(975266) & CStr(NumClusters))
            End If
            TransformValues()
            CurrentItem = _records(CurrentRow).PrimaryCluster
            For _innerIndex = 1 To VariableTotal
                If _values(_innerIndex) <> -1.7E+308 Then
                    ClusterCentres(CurrentItem, _innerIndex) = ClusterCentres(CurrentItem, _innerIndex) + _values(_innerIndex)
                    Contingency(CurrentItem, _innerIndex) += 1
                End If
            Next
        Next
        AppHelpers.Tick()
        For _innerIndex = 1 To VariableTotal
            For ClusterIndex = 1 To NumClusters
                ' Divisions happen only where a cluster has present values. Entries with no
                ' present values stay at zero.
                If Contingency(ClusterIndex, _innerIndex) > 0 Then
                    ClusterCentres(ClusterIndex, _innerIndex) = ClusterCentres(ClusterIndex, _innerIndex) / Contingency(ClusterIndex, _innerIndex)
                End If
            Next
        Next
        MaxDistance = 0.0
        For CurrentRow = 1 To _recordCount
            If CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow))
            End If
            TransformValues()
            StartIndex = _records(CurrentRow).PrimaryCluster
            ' Each record is measured against the first InputPosition centres. Only distances to
            ' the record's own cluster add to WithinSumSquares and ObservedCount.
            For TargetCluster = 1 To InputPosition
                Epsilon = 0.0
                PresentCount = 0
                For _innerIndex = 1 To VariableTotal
                    If _values(_innerIndex) <> -1.7E+308 Then
                        MeanSquare = _values(_innerIndex) - ClusterCentres(TargetCluster, _innerIndex)
                        MeanSquare *= MeanSquare
                        If StartIndex = TargetCluster Then
                            WithinSumSquares += MeanSquare
                            ObservedCount += 1
                        End If
                        Epsilon += MeanSquare
                        PresentCount += 1
                    End If
                Next
                If PresentCount > 0 Then
                    ' MaxDistance ends as the largest scaled distance from any record to any of
                    ' the first InputPosition centers.
                    Epsilon = Sqrt(Epsilon / PresentCount * VariableTotal)
                    If MaxDistance < Epsilon Then MaxDistance = Epsilon
                End If
            Next
        Next
        ' The mean squared deviation per present value within the record's own cluster is scaled
        ' up to every record and every variable.
        WithinSumSquares = WithinSumSquares / ObservedCount * _recordCount * VariableTotal
    End Sub

End Class
End Namespace
