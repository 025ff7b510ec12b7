Namespace Charting
Partial Module ChartStructures

    ''' <summary>Per-plot settings for preset labels of a scatter plot panel (as AXSubsType is per axis): Fmt, when set, is the number format used.</summary>
    Public Structure SPSubsType
        Public Fmt As String
    End Structure

End Module
End Namespace
