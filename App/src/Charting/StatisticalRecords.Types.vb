Namespace Charting
Partial Module StatisticalRecords

    ''' <summary>The best likelihood found in a search and its parameter values B.</summary>
    <Serializable()> _
    Public Structure LikeSearchType
        Implements ICloneable
        Public Likelihood As Double
        Public B() As Double

        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Copy As LikeSearchType = Me
            If B IsNot Nothing Then Copy.B = DirectCast(B.Clone(), Double())
            Return Copy
        End Function
    End Structure

End Module
End Namespace
