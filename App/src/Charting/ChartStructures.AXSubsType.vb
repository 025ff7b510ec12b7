Namespace Charting
Partial Module ChartStructures

    ''' <summary>Per-axis settings for preset axis labels: Fmt, when set, is the number format used.</summary>
    Public Structure AXSubsType
        Public Fmt As String
    End Structure

End Module
End Namespace
