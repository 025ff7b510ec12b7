' Moves single rows between clusters to lower the within-cluster sum of squares, using cluster
' centres, sizes and weighting factors held as class state. OptimalTransfer scans every row and
' compares the weighted cost of removing it from its primary cluster with the cheapest weighted
' cost of adding it to another cluster. When adding is cheaper it calls SplitSegment, which
' updates both centres, sizes and factors and swaps the row's primary and secondary clusters.
' InitializeMatrix seeds row assignments from saved groups and centres from ResultMatrix, and the
' transfer pass reads both.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Friend NotInheritable Class DataAnalyzer

    ''' <summary>
    ''' Frequencies holds each cluster's live window: a cluster counts as recently changed while
    ''' CurrentRow is below its entry. ItemCount counts rows checked since the last move.
    ''' </summary>
    Private Sub OptimalTransfer()
        For Me.ClusterIndex = 1 To Me.NumClusters
            If Me.RankPositions(Me.ClusterIndex) = 1 Then
                ' No row index reaches recordCount + 1, so clusters flagged in RankPositions stay
                ' live for this whole pass.
                Me.Frequencies(Me.ClusterIndex) = Me._recordCount + 1
            End If

        Next
        For Me.CurrentRow = 1 To Me._recordCount
            If Me.CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Me._panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Me.CurrentRow) & StringTable2.GetText(975255) & CStr(Me.SkippedCount) & StringTable2.GetText(975266) & CStr(Me.NumClusters))
            End If
            Me.ItemCount += 1
            Me.TransformValues()
            Me.CurrentCluster = Me._records(Me.CurrentRow).PrimaryCluster
            Me.SecondCluster = Me._records(Me.CurrentRow).SecondaryCluster
            Me.ClassCount = Me.SecondCluster
            ' A row that is alone in its cluster is never moved.
            If Me.ClusterSizes(Me.CurrentCluster) <> 1 Then
                ' The removal cost is recomputed only when ColumnMap is nonzero for the primary
                ' cluster; otherwise the Distance stored earlier is reused.
                If Me.ColumnMap(Me.CurrentCluster) <> 0 Then
                    Me.Lambda = 0.0#
                    Me.RecordCount = 0
                    For Me._innerIndex = 1 To Me.VariableTotal
                        If Me._values(Me._innerIndex) <> -1.7E+308 Then
                            Me.Sigma = Me._values(Me._innerIndex) - Me.ClusterCentres(Me.CurrentCluster, Me._innerIndex)
                            Me.Lambda += Me.Sigma * Me.Sigma
                            Me.RecordCount += 1
                        End If
                    Next
                    ' Entries equal to -1.7E+308 are skipped, and the sum is rescaled by
                    ' VariableTotal / RecordCount and weighted by n/(n-1). For example, a sum of 6
                    ' over 3 of 4 values in a cluster of 5 gives 6 * 5/4 / 3 * 4 = 10.
                    Me._records(Me.CurrentRow).Distance = Me.Lambda * Me.RemoveFactors(Me.CurrentCluster) / Me.RecordCount * Me.VariableTotal
                End If
                Me.MeanSquare = 0.0#
                Me.RecordCount = 0
                For Me._innerIndex = 1 To Me.VariableTotal
                    If Me._values(Me._innerIndex) <> -1.7E+308 Then
                        Me.Threshold = Me._values(Me._innerIndex) - Me.ClusterCentres(Me.SecondCluster, Me._innerIndex)
                        Me.MeanSquare += Me.Threshold * Me.Threshold
                        Me.RecordCount += 1
                    End If
                Next
                ' The starting best is the cost of adding the row to its stored secondary cluster,
                ' weighted by n/(n+1).
                Me.Statistic = Me.MeanSquare * Me.AddFactors(Me.SecondCluster) / Me.RecordCount * Me.VariableTotal
                For Me.ClusterIndex = 1 To Me.NumClusters
                    ' A candidate is tried only if the primary cluster or the candidate is live.
                    ' The primary and the original secondary are excluded, because Statistic
                    ' already covers them.
                    If (Me.CurrentRow < Me.Frequencies(Me.CurrentCluster) Or Me.CurrentRow < Me.Frequencies(Me.ClusterIndex)) AndAlso (Not (Me.ClusterIndex = Me.CurrentCluster) And Not (Me.ClusterIndex = Me.ClassCount)) Then
                        ' Dividing by the candidate's factor turns the best weighted cost into a
                        ' bound on its raw distance, so Minimum < CenterValue means the candidate
                        ' is cheaper.
                        Me.CenterValue = Me.Statistic / Me.AddFactors(Me.ClusterIndex)
                        Me.Minimum = 0.0#
                        Me.RecordCount = 0
                        For Me._innerIndex = 1 To Me.VariableTotal
                            If Me._values(Me._innerIndex) <> -1.7E+308 Then
                                Me.Maximum = Me._values(Me._innerIndex) - Me.ClusterCentres(Me.ClusterIndex, Me._innerIndex)
                                Me.Minimum += Me.Maximum * Me.Maximum
                                Me.RecordCount += 1
                                ' Summing stops once the running sum reaches the bound.
                                If Me.Minimum >= Me.CenterValue Then
                                    Exit For
                                End If
                            End If
                        Next
                        Me.Minimum = Me.Minimum / Me.RecordCount * Me.VariableTotal
                        If Me.Minimum < Me.CenterValue Then
                            Me.Statistic = Me.Minimum * Me.AddFactors(Me.ClusterIndex)
                            Me.SecondCluster = Me.ClusterIndex
                        End If

                    End If

                Next
                ' The row moves when the cheapest addition costs less than its removal; otherwise
                ' only the best alternative is recorded.
                If Me.Statistic < Me._records(Me.CurrentRow).Distance Then
                    Me.SplitSegment()
                Else
                    Me._records(Me.CurrentRow).SecondaryCluster = Me.SecondCluster
                End If
            End If
            ' A full cycle of rows with no move ends the stage here, which also skips the window
            ' adjustment below.
            If Me.ItemCount = Me._recordCount Then Exit Sub
        Next
        For Me.ClusterIndex = 1 To Me.NumClusters
            Me.RankPositions(Me.ClusterIndex) = 0
            ' Shifts the live windows back by recordCount, so entries set in this pass compare
            ' against the row indices of the next pass.
            Me.Frequencies(Me.ClusterIndex) = Me.Frequencies(Me.ClusterIndex) - Me._recordCount
        Next

    End Sub
    ''' <summary>
    ''' Resetting ItemCount means another full cycle without a move is needed to finish. Both
    ''' clusters stay live for the next recordCount rows.
    ''' </summary>
    Private Sub SplitSegment()
        Me.ItemCount = 0
        Me.Frequencies(Me.CurrentCluster) = Me._recordCount + Me.CurrentRow
        Me.Frequencies(Me.SecondCluster) = Me._recordCount + Me.CurrentRow
        Me.ColumnMap(Me.CurrentCluster) = Me.CurrentRow
        Me.ColumnMap(Me.SecondCluster) = Me.CurrentRow
        Me.Scale = Me.ClusterSizes(Me.CurrentCluster)
        Me.Tolerance = Me.Scale - 1.0#
        Me.MaxOffset = Me.ClusterSizes(Me.SecondCluster)
        Me.Offset = Me.MaxOffset + 1.0#
        For Me._innerIndex = 1 To Me.VariableTotal
            If Me._values(Me._innerIndex) <> -1.7E+308 Then
                ' The centres are updated incrementally. Removing value 2 from a centre of 10 in a
                ' cluster of 5 gives (10*5 - 2)/4 = 12, and adding it to a centre of 6 in a
                ' cluster of 3 gives (6*3 + 2)/4 = 5.
                Me.ClusterCentres(Me.CurrentCluster, Me._innerIndex) = (Me.ClusterCentres(Me.CurrentCluster, Me._innerIndex) * Me.Scale - Me._values(Me._innerIndex)) / Me.Tolerance
                Me.ClusterCentres(Me.SecondCluster, Me._innerIndex) = (Me.ClusterCentres(Me.SecondCluster, Me._innerIndex) * Me.MaxOffset + Me._values(Me._innerIndex)) / Me.Offset
            End If
        Next
        Me.ClusterSizes(Me.CurrentCluster) = Me.ClusterSizes(Me.CurrentCluster) - 1
        Me.ClusterSizes(Me.SecondCluster) = Me.ClusterSizes(Me.SecondCluster) + 1
        Me.AddFactors(Me.CurrentCluster) = Me.Tolerance / Me.Scale
        ' A cluster left with one member gets BigValue as its removal factor; otherwise the factor
        ' is n/(n-1), so 4 members give 4/3.
        Me.RemoveFactors(Me.CurrentCluster) = Me.BigValue
        If Me.Tolerance > 1.0# Then
            Me.RemoveFactors(Me.CurrentCluster) = Me.Tolerance / (Me.Tolerance - 1.0#)
        End If
        ' The receiving cluster, now of size n, gets n/(n-1) for removal and n/(n+1) for addition,
        ' so size 4 gives 4/3 and 4/5.
        Me.RemoveFactors(Me.SecondCluster) = Me.Offset / Me.MaxOffset
        Me.AddFactors(Me.SecondCluster) = Me.Offset / (Me.Offset + 1.0#)
        ' The row's previous cluster becomes its first alternative.
        Me._records(Me.CurrentRow).PrimaryCluster = Me.SecondCluster
        Me._records(Me.CurrentRow).SecondaryCluster = Me.CurrentCluster
    End Sub
    Private Sub InitializeMatrix()

        Me.InputPosition = Me.PageNumber
        For Me.CurrentRow = 1 To Me._recordCount
            If Me.CurrentRow Mod 1000 = 0 Then
                AppHelpers.Tick()
                RichTextHelper.AppendNote(Me._panel.RichTextBox_Notes, StringTable2.GetText(268331) & CStr(Me.CurrentRow) & StringTable2.GetText(975255) & CStr(Me.SkippedCount) & StringTable2.GetText(975266) & CStr(Me.NumClusters))
            End If
            ' Each row starts in its saved group.
            Me._records(Me.CurrentRow).PrimaryCluster = Me._records(Me.CurrentRow).SavedGroup
        Next
        AppHelpers.Tick()
        ' ReDim without Preserve drops the old centres, and PageNumber rows are then copied in
        ' from ResultMatrix; the loops never touch index 0.
        ReDim Me.ClusterCentres(Me.InputPosition, Me.VariableTotal)
        For Me._innerIndex = 1 To Me.VariableTotal
            For Me.Precision = 1 To Me.InputPosition
                Me.ClusterCentres(Me.Precision, Me._innerIndex) = Me.ResultMatrix(Me.Precision, Me._innerIndex)
            Next
        Next
        AppHelpers.Tick()
    End Sub
End Class
End Namespace
