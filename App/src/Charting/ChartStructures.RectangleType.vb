Namespace Charting
Partial Module ChartStructures
    ''' <summary>Edges of a bar or slice in pixels, that its value label is placed against.</summary>
    Public Structure RectangleType
        Public Left As Integer
        Public Right As Integer
        Public Top As Integer
        Public Bottom As Integer
    End Structure
End Module
End Namespace
