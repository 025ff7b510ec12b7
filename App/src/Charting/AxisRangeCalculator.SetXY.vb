Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>Starts the list of drawn points over: it holds count points (slots 0 to count).</summary>
    Public Sub SetXY(ByVal count As Integer, ByRef xyCount As Integer, ByRef xy() As Integer)
        xyCount = count
        ReDim xy(count)
    End Sub

End Module
End Namespace
