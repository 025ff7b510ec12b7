Namespace Charting
Partial Module ChartStructures

    ''' <summary>Format settings of a multi-plot panel (as SPSubsType is per scatter plot): Fmt, when set, is the number format used.</summary>
    Public Structure MDPlotFtype
        Public Fmt As String
    End Structure

End Module
End Namespace
