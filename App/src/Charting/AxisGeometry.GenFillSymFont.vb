Namespace Charting
Partial Module AxisGeometry

    ''' <summary>A symbol's brush gets its number (brush.Brush), a solid brush of its color (ARGB).</summary>
    Public Sub GenFillSymFont(ByRef brush As ChartStructures.BrushType)
        brush.Brush = ChartAxisHelpers.GetBrush(brush.Color)
    End Sub

End Module
End Namespace
