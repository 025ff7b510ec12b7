Namespace Charting
Partial Module ChartStructures
    ''' <summary>The kinds of fill (FillStructure.BrushType): none, one solid color, a color gradient.</summary>
    Public Enum BrushTypeEnum
        None = 0
        SolidBrush = 1
        LinearGradientBrush = 2
    End Enum
End Module
End Namespace
