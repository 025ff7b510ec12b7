Namespace Charting
Partial Module KMPlotHelpers
    ''' <summary>
    ''' What a survival or series plot draws: one group or two, centred or bounded, and which
    ''' legend (numbers or percents, with lines, bands, fits, references or intervals).
    ''' </summary>
    Public Enum PlotKind
        SingleGroupPlain
        SingleGroupCentered
        SingleGroupBounded
        SingleGroupCentredBounded
        DualGroupPlain
        LegendNumberLine
        LegendNumberCensor
        LegendNumberFit
        LegendNumberFitBand
        LegendNumberFitCI
        LegendNumberFitRef
        LegendPercentLine
        LegendPercentBand
        LegendPercentRef
        LegendPercentFitBand
        LegendPercentFitCI
        LegendCensorPercent
        LegendFitCI
        LegendRefCI
    End Enum
End Module
End Namespace
