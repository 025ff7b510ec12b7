Namespace Charting
Partial Module ChartAxisHelpers

    ''' <summary>
    ''' Puts an axis label on the side its PositionLabel names: 1, the opposite side, moves the text
    ''' to the opposite axis's label (when that one has none) and leaves this axis without; any other
    ''' position keeps it where it is.
    ''' </summary>
    Public Sub FixAxis(ByVal positionLabel As Integer, ByRef oppositeText As String, ByRef labelText As String)
        If positionLabel = 1 AndAlso Len(oppositeText) = 0 Then
            oppositeText = labelText
            labelText = ""
        End If
    End Sub

End Module
End Namespace
