Namespace Charting
Partial Module KMPlotHelpers
    ''' <summary>
    ''' What a survival plot's legend shows beside each group: its line, its data symbols (Sym and
    ''' DataMark) or its censor symbols. The value is stored with the plot settings.
    ''' </summary>
    Public Enum LegendSymbolSource
        Line = 0
        Sym = 1
        DataMark = 1
        CensorMark = 2
    End Enum
End Module
End Namespace
