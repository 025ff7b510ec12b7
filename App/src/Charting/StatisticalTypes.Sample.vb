Namespace Charting
Partial Module StatisticalTypes

    ''' <summary>
    ''' One subject of a repeated-measures analysis: its group and, per cell of the repeated
    ''' factors (up to three), the sum of its values and the number of valid observations.
    ''' </summary>
    <Serializable()> _
    Public Structure Sample
        Public GroupIndex As Integer
        Public ValueSum(,,) As Double
        Public validObsCount(,,) As Integer
    End Structure

End Module
End Namespace
