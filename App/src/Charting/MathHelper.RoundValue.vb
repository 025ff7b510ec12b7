Namespace Charting
Partial Module MathHelper
    ''' <summary>
    ''' x rounded to two significant digits: a step of 25 stays 25, 33.33 becomes 33 and 0.0517
    ''' becomes 0.052; a whole count (a legend's rows) keeps its nearest whole value.
    ''' </summary>
    Public Function RoundValue(ByVal x As Double) As Double
        Return RoundSignificant(x, 2)
    End Function
End Module
End Namespace
