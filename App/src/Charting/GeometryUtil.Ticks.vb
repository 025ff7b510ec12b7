Namespace Charting
Partial Module GeometryUtil
    ''' <summary>
    ''' How far a tick mark reaches outside its axis line: nothing for an inactive tick or one drawn inside only
    ''' (Position 1), else its length (Position 0 draws outside, 2 across the line).
    ''' </summary>
    Public Function GetTic(ByVal tick As ChartStructures.TickmarkStructure) As Integer
        If tick.Active = 0 Or tick.Position = 1 Then Return 0
        Return tick.Length
    End Function
End Module
End Namespace
