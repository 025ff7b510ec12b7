Namespace Charting
Partial Module ChartStructures

    ''' <summary>A point of a polygon drawn on a page, in page units.</summary>
    Public Structure PointApiType
        Public X As Integer
        Public Y As Integer
    End Structure

End Module
End Namespace
