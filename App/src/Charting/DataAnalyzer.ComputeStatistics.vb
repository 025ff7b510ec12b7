' Summarises each column variable by cluster. ComputeStatistics restores each record's cluster
' from SavedGroup into PrimaryCluster, counts and sums values per cluster and overall, turns the
' sums into means, then makes a second pass adding squared deviations from those means. CommitSlot
' records three values for slot NumClusters. When NumClusters equals PageNumber, it also saves
' PrimaryCluster into SavedGroup, which is what ComputeStatistics reads back, and copies
' ClusterCentres into ResultMatrix.
Namespace Charting
    Partial Friend NotInheritable Class DataAnalyzer

        ''' <summary>
        ''' Holds the current record's values after each ApplyRowValues call, picked out by
        ''' ValueItems(i).VarNo.
        ''' </summary>
        Private DataRows As Object()

        Private Sub ComputeStatistics()
            '
            ' Find the group means and the sums of squared deviations
            ' for the variables in the columns.

            InputPosition = PageNumber
            For CurrentRow = 1 To _recordCount
                ' Every 1000th record calls Tick and appends a progress note ending with the
                ' record number.
                If CurrentRow Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow))
                End If

                _records(CurrentRow).PrimaryCluster = _records(CurrentRow).SavedGroup
            Next CurrentRow
            ' ReDim zeroes the tables on each call. Each record's PrimaryCluster must not exceed
            ' InputPosition.
            ReDim Contingency(InputPosition, VariableTotal)
            ReDim CovarianceMatrix(InputPosition, VariableTotal)
            ReDim InverseMatrix(InputPosition, VariableTotal)
            For CurrentRow = 1 To _recordCount
                If CurrentRow Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow))
                End If

                ClusterIndex = _records(CurrentRow).PrimaryCluster
                Call ExportHelpers.ApplyRowValues(_records(CurrentRow).CurrentRow, VariableTotal, ValueItems, DataRows, RecordFlag)
                For _innerIndex = 1 To VariableTotal
                    Bias = CDbl(DataRows(ValueItems(_innerIndex).VarNo))
                    ' A value equal to -1.7E+308 adds to no count or sum, so a variable's count
                    ' can be below the record count.
                    If Bias = -1.7E+308 Then
                    Else
                        ' Row 0 collects every counted value regardless of cluster, beside the row
                        ' for the record's own cluster.
                        Contingency(ClusterIndex, _innerIndex) = Contingency(ClusterIndex, _innerIndex) + 1
                        Contingency(0, _innerIndex) = Contingency(0, _innerIndex) + 1
                        CovarianceMatrix(ClusterIndex, _innerIndex) = CovarianceMatrix(ClusterIndex, _innerIndex) + Bias
                        CovarianceMatrix(0, _innerIndex) = CovarianceMatrix(0, _innerIndex) + Bias
                    End If
                Next _innerIndex
            Next CurrentRow
            For _innerIndex = 1 To VariableTotal
                For ClusterIndex = 0 To InputPosition
                    ' A cell with zero count still holds the zero from ReDim, so its mean stays 0
                    ' and no division by zero occurs. For example, values 2 and 4 in cluster 1
                    ' give count 2, sum 6 and mean 3.
                    If Contingency(ClusterIndex, _innerIndex) > 0 Then
                        CovarianceMatrix(ClusterIndex, _innerIndex) = CovarianceMatrix(ClusterIndex, _innerIndex) / Contingency(ClusterIndex, _innerIndex)
                    End If
                Next ClusterIndex
            Next _innerIndex
            ReDim XValues(VariableTotal)
            ReDim YValues(VariableTotal)
            For CurrentRow = 1 To _recordCount
                If CurrentRow Mod 1000 = 0 Then
                    AppHelpers.Tick()
                    RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow))
                End If
                ClusterIndex = _records(CurrentRow).PrimaryCluster
                Call ExportHelpers.ApplyRowValues(_records(CurrentRow).CurrentRow, VariableTotal, ValueItems, DataRows, RecordFlag)
                For _innerIndex = 1 To VariableTotal
                    Bias = CDbl(DataRows(ValueItems(_innerIndex).VarNo))
                    If Bias = -1.7E+308 Then
                    Else
                        ' Kurtosis is the deviation from the cluster mean and Skewness the
                        ' deviation from the overall mean. With mean 3, values 2 and 4 each add 1,
                        ' so XValues and InverseMatrix grow by 2.
                        Kurtosis = Bias - CovarianceMatrix(ClusterIndex, _innerIndex)
                        Skewness = Bias - CovarianceMatrix(0, _innerIndex)
                        ' XValues pools within-cluster squares across all clusters, while YValues
                        ' sums squares about the overall mean.
                        XValues(_innerIndex) = XValues(_innerIndex) + Kurtosis * Kurtosis
                        YValues(_innerIndex) = YValues(_innerIndex) + Skewness * Skewness

                        InverseMatrix(ClusterIndex, _innerIndex) = InverseMatrix(ClusterIndex, _innerIndex) + Kurtosis * Kurtosis
                    End If
                Next _innerIndex
            Next CurrentRow
        End Sub

        Private Sub CommitSlot()
            '
            SortedIndices(NumClusters) = BinCount
            Centroids(NumClusters) = Total
            Weights(NumClusters) = MaxDistance
            If NumClusters = PageNumber Then
                For CurrentRow = 1 To _recordCount
                    If CurrentRow Mod 1000 = 0 Then
                        AppHelpers.Tick()
                        RichTextHelper.AppendNote(_panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(CurrentRow))
                    End If
                    ' The saved assignment is what a later ComputeStatistics call copies back into
                    ' PrimaryCluster.
                    _records(CurrentRow).SavedGroup = _records(CurrentRow).PrimaryCluster
                Next CurrentRow
                AppHelpers.Tick()
                For _innerIndex = 1 To VariableTotal
                    For EndIndex = 1 To InputPosition
                        ' Only cluster rows 1 to InputPosition are copied, and row 0 is left out.
                        ResultMatrix(EndIndex, _innerIndex) = ClusterCentres(EndIndex, _innerIndex)
                    Next EndIndex
                Next _innerIndex
                AppHelpers.Tick()
            End If
        End Sub

    End Class
End Namespace
