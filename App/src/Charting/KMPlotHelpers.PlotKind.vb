Namespace Charting
Partial Module KMPlotHelpers

    ''' <summary>
    ''' The layouts of the life-data line plot: one group (plain, filled, centred, bounded,
    ''' reference lines, quarter lines), two groups, the percent (probability paper) plots, and the
    ''' legend variants that name what the lines show (numbers or percents; fitted lines, bands,
    ''' confidence limits, reference lines, censoring).
    ''' </summary>
    Public Enum PlotKind
        SingleGroupPlain
        SingleGroupFilled
        SingleGroupCentered
        SingleGroupBounded
        SingleGroupCentredBounded
        SingleGroupReference
        SingleGroupReferenceZero
        SingleGroupQuarterLine
        DualGroupPlain
        DualGroupFilled
        PercentLines
        PercentRefLine
        PercentSymbols
        LegendNumberLine
        LegendNumberRef
        LegendNumberFit
        LegendNumberFitRef
        LegendNumberFitBand
        LegendNumberFitCI
        LegendNumberCensor
        LegendPercentLine
        LegendPercentRef
        LegendPercentBand
        LegendPercentDataSym
        LegendPercentFitBand
        LegendPercentFitCI
        LegendFitPercent
        LegendFitCI
        LegendRefCI
        LegendCensorPercent
        LegendTwoLine
    End Enum

End Module
End Namespace
