Namespace Charting
Partial Module RangeDefinitions

    ''' <summary>One point of a density grid: its density U.</summary>
    <Serializable()> _
    Public Structure DensityPoint
        Public U As Double
    End Structure

End Module
End Namespace
