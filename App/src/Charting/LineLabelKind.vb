Namespace Charting
Partial Module AxisLayoutModule
    ''' <summary>
    ''' The slots of a control chart's lines: raw data (0), subgroup values (1), centre (2),
    ''' trend (3), primary limits (4), secondary limits (5), zone lines from First (6 to 8) and
    ''' specs (9). Several names stand for one slot, as the charts that use them call it.
    ''' </summary>
    Public Enum LineLabelKind
        RawData = 0
        Mean = 1
        MeanLine = 1
        Center = 2
        SDAvgLine = 2
        CenterUnlabeled = 3
        Unlabeled1 = 3
        SD1Line = 3
        Lower = 4
        LowerLimit = 4
        SD2Line = 4
        Spread = 5
        UpperLimit = 5
        SD3Line = 5
        First = 6
        Second = 7
        LCLLine = 7
        SampleSizes = 7
        WarningLine = 8
        LimitCount = 8
        ExtraLine = 9
        Alpha = 9
        Unlabeled2 = 10
        Unlabeled3 = 11
    End Enum

    ''' <summary>
    ''' The kind of a control chart; the callers' chart names stand for the layout they get.
    ''' </summary>
    Public Enum QCPlotKind
        XbarLayout = 1
        Xbar = 1
        RangeLayout = 2
        Range = 2
        RBarChart = 2
        EwmaRChart = 2
        XbarSigmaLayout = 3
        EwmaLayout = 4
        Ewma = 4
        MovingAverageLayout = 5
        CusumLayout = 6
        Cusum = 6
        CusumChart = 6
        IndividualsVert = 7
        IndividualsVertMulti = 8
        IndividualsWithLabels = 9
        PChartLayout = 10
        NpChartLayout = 11
        CChartLayout = 12
        UChartLayout = 13
    End Enum
End Module
End Namespace
