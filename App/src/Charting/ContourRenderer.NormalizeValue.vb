Namespace Charting
Partial Module ContourRenderer

    ''' <summary>
    ''' Where value lies between minValue (0) and maxValue (1), for the gradient colour of a cell;
    ''' -1.0E+308 (no colour) for a missing value or an empty range.
    ''' </summary>
    Private Function NormalizeValue(ByVal value As Double, ByVal minValue As Double, ByVal maxValue As Double) As Double
        If value = -1.7E+308 Or maxValue = minValue Then Return -1.0E+308
        Return (value - minValue) / (maxValue - minValue)
    End Function

End Module
End Namespace
