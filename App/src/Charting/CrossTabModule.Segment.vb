Namespace Charting
Partial Module CrossTabModule

    ''' <summary>
    ''' One case of the K-means clustering (DataAnalyzer): its data row, its missing-value count
    ''' and label, the cluster it is in (PrimaryCluster) and the second-closest cluster
    ''' (SecondaryCluster), the distance kept for the transfer steps, and the cluster it had in
    ''' the best run (SavedGroup).
    ''' </summary>
    Public Structure Segment
        Dim CurrentRow As Integer
        Dim RecordFlag As Integer
        Dim Label As String
        Dim PrimaryCluster As Integer
        Dim SecondaryCluster As Integer
        Dim SavedGroup As Integer
        Dim Distance As Double
    End Structure

End Module
End Namespace
