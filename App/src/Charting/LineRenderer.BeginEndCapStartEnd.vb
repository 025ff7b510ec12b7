Namespace Charting
Partial Module LineRenderer
    ''' <summary>Which end of a line a cap goes on (the first argument of ChartHelpers.ApplyArrowCap).</summary>
    Friend Enum BeginEndCapStartEnd
        Start = 0
        ende = 1
    End Enum
End Module
End Namespace
