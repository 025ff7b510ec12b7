Namespace Charting
Partial Module ChartStructures

    ''' <summary>The data limits of a dendrogram: how many rows are shown, the cluster cutoff and the linkage type.</summary>
    <Serializable()>
    Public Structure DataLimitsDendroType
        Implements ICloneable

        Public Version As Integer
        Public NumRows As Integer
        Public Cutoff As Double
        Public LinkType As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Structure

End Module
End Namespace
