Namespace Charting
Partial Module ChartStructures
    ''' <summary>
    ''' Legend positions that take a band above or below the plot: 0 to 2 along the top, 3 to 5 along the bottom
    ''' and the corner positions 13 to 16 (see the layout of BoxPlotModule and ContourRenderer).
    ''' </summary>
    Public Enum ePosition
        Top_Left_Legend = 0
        Top_Center_Legend = 1
        Top_Right_Legend = 2
        Bottom_Left_Legend = 3
        Bottom_Center_Legend = 4
        Bottom_Right_Legend = 5
        Upper_Right_A_Legend = 13
        Upper_Right_B_Legend = 14
        Upper_Right_C_Legend = 15
        Upper_Right_D_Legend = 16
    End Enum

    ''' <summary>The order of a legend's entries (LegendType.EntryDirection; 0, automatic, is the default).</summary>
    Public Enum eEntryDirection
        Automatic = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    ''' <summary>How a legend's entries run (LegendType.Orientation).</summary>
    Public Enum eOrientation
        Horizontal = 0
        Vertical = 1
    End Enum

    ''' <summary>Whether a legend sits inside the plot (LegendType.Inside; 0 is outside).</summary>
    Public Enum eInside
        Automatic_Inside = 2
    End Enum

    ''' <summary>The sections of a scatter plot's legend, in their default order (EntryOrder(i) = i).</summary>
    Public Enum eScatterEntryOrder
        Observations = 0
        Lines = 1
        ExtraLines = 2
        ExtraSymbols = 3
    End Enum

    ''' <summary>Which set of fitted lines a scatter plot's legend lists (ScatterPlotType.CurveFitFlag).</summary>
    Public Enum eCurveFitFlag
        CurveFit_No_Space = 0
        CurveFit_Space = 1
    End Enum

    ''' <summary>Where a group's fill comes from: its own solid fill, group 0's fill, or its line's.</summary>
    Public Enum FillTypeEnum
        Solid = 0
        use1st = 1
        MatchLine = 2
    End Enum
End Module
End Namespace
