Namespace Charting
Partial Module AxisRangeCalculator

    ''' <summary>
    ''' Makes a plot's extra lines from its lists of grid lines: each active list (its numbers typed in
    ''' Txt) gives one line per number, in the list's first line format and with its end additions;
    ''' the vertical lists (first the major, then the minor one) give lines across X (direction 3), the
    ''' horizontal lists lines across Y (direction 5). count ends as the number of lines made.
    ''' </summary>
    Public Sub InitExtraLines(ByRef count As Integer, ByRef lines() As ChartStructures.ExtraLineStructure, ByRef lineEnds() As ChartStructures.LineAddEndsType,
                              ByVal verticalMajor As ChartStructures.Line1Type, ByVal verticalMinor As ChartStructures.Line1Type,
                              ByVal horizontalMajor As ChartStructures.Line1Type, ByVal horizontalMinor As ChartStructures.Line1Type)
        count = 0
        AddGridListLines(3, verticalMajor, count, lines, lineEnds)
        AddGridListLines(3, verticalMinor, count, lines, lineEnds)
        AddGridListLines(5, horizontalMajor, count, lines, lineEnds)
        AddGridListLines(5, horizontalMinor, count, lines, lineEnds)
    End Sub

    Private Sub AddGridListLines(ByVal direction As Integer, ByVal grid As ChartStructures.Line1Type, ByRef count As Integer, ByRef lines() As ChartStructures.ExtraLineStructure, ByRef lineEnds() As ChartStructures.LineAddEndsType)
        Dim n As Integer
        Dim values() As Double = Nothing
        Dim i As Integer
        If grid.Active = 0 Or String.IsNullOrEmpty(grid.Txt) Then Exit Sub
        ListParser.ParseSortedNumbers(grid.Txt, n, values)
        For i = 1 To n
            count = count + 1
            If lines Is Nothing OrElse count > lines.GetUpperBound(0) Then ReDim Preserve lines(count)
            If lineEnds Is Nothing OrElse count > lineEnds.GetUpperBound(0) Then ReDim Preserve lineEnds(count)
            lines(count).Active = 1
            lines(count).LineDirection = direction
            lines(count).Value = values(i)
            lines(count).Line = CType(grid.Line.Group(0).Clone, ChartStructures.LineStructure)
            lineEnds(count) = CType(grid.LineAddEnds.Clone, ChartStructures.LineAddEndsType)
        Next i
    End Sub

End Module
End Namespace
