Namespace Charting
Partial Module DendrogramTypes

    ''' <summary>One joining step of a dendrogram: the two clusters joined and the distance at which they join.</summary>
    <Serializable()>
    Public Structure DendroRowStructure
        Implements ICloneable

        Public Cluster1 As Integer
        Public Cluster2 As Integer
        Public Distance As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Structure

End Module
End Namespace
