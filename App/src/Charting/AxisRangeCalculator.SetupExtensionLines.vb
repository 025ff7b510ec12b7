Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' The extension lines of a bar chart: one line across the value axis (direction 5) for each
    ''' number in the extend line's list (Txt), in its format; count ends as the number made. They are the
    ''' bars' base lines, made whether or not they are drawn (the renderer draws them when Active is set).
    ''' </summary>
    Public Sub SetupExtensionLines(ByRef count As Integer, ByRef lines() As ChartStructures.ExtraLineStructure, ByRef lineEnds() As ChartStructures.LineAddEndsType, ByVal extendLine As ChartStructures.Line1Type)
        count = 0
        extendLine.Active = 1
        AddGridListLines(5, extendLine, count, lines, lineEnds)
    End Sub

End Module
End Namespace
