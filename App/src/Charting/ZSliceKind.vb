Namespace Charting
Partial Module ContourRenderer
    ''' <summary>
    ''' How a contour plot's levels are chosen; the value is stored with the plot settings.
    ''' </summary>
    Public Enum ZSliceKind
        Automatic = 0
        Percent = 1
        ExactValues = 2
    End Enum
End Module
End Namespace
