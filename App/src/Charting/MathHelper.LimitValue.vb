Namespace Charting
Partial Module MathHelper
    ''' <summary>
    ''' a capped at b (the smaller of the two): a search window's lower end, a legend's rows
    ''' capped at the most groups shown.
    ''' </summary>
    Public Function LimitValue(ByVal a As Double, ByVal b As Double) As Double
        Return Min(a, b)
    End Function
End Module
End Namespace
