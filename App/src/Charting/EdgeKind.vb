Namespace Charting
Partial Module ContourRenderer
    ''' <summary>
    ''' Which end of a contour line a point joins.
    ''' </summary>
    Friend Enum EdgeKind
        Head = 0
        Tail = 1
    End Enum
End Module
End Namespace
