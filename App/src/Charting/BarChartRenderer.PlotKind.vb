Namespace Charting
Partial Module BarChartRenderer

    ''' <summary>
    ''' The kind of a bar or group chart: the bar layouts (standard, extended, triplicate, dots
    ''' only, multiple comparisons, inference bars), the box-plot family (box, density, dot, error
    ''' bar, high-density, percentile, density cross), their one-per-form kinds (...Pt) and the
    ''' box range variants (bpt...). Standard is the default (0).
    ''' </summary>
    Public Enum PlotKind
        Standard
        ExtendedBar
        Triplicate
        DotOnly
        MULT_SCT
        vbInferences
        BoxPlot
        Density
        DotPlot
        ErrorBar
        HiDensity
        Percentile
        DSCross
        ComboPt
        BoxPt
        ErrBarPt
        DensityPt
        DotPt
        HistPt
        PctlPt
        bptBox
        bptBoxOutliers
        bptBar
        ContGroupOther
    End Enum

End Module
End Namespace
