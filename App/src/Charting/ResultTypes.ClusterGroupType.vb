Namespace Charting
Partial Module ResultTypes

    ''' <summary>The partition of one unit (row) in a cluster analysis: its cluster, the nearest
    ''' other cluster and its silhouette figures.</summary>
    <Serializable()> _
    Public Structure ClusterGroupType
        Public SelectedCluster As Integer
        Public SelectedCluster2 As Integer
        Public NearestClusterNo As Double
        Public silhuavg As Double
        Public silhumax As Double
    End Structure

End Module
End Namespace
