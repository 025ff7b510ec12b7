Namespace Charting
Partial Module ProbPlotConverter

    ''' <summary>The distribution of a probability plot and its shape parameter.</summary>
    <Serializable()> _
    Public Structure ProbPlotParmsType
        Implements ICloneable
        Public Distribution As Integer
        Public ShapeParm As String

        Friend Function Clone() As Object Implements ICloneable.Clone
            Return DirectCast(MemberwiseClone(), ProbPlotParmsType)
        End Function
    End Structure

End Module
End Namespace
