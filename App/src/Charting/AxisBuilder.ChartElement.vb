Namespace Charting
Partial Module AxisBuilder
    ''' <summary>What a data label of a 3-D chart shows: the value, its percentage or the category.</summary>
    Public Enum DataLabelDefaults
        Value2
        Percentage2
        Category
    End Enum

    ''' <summary>The part of a 3-D chart under the pointer (SetChartCursor gives axes and ticks the hand).</summary>
    Public Enum ChartElement
        CanvasWall
        CustomShape
        Label
        LabelBack
        LabelFrame
        Legend
        LegendFrame
        Axes
        MajorTickLines
        MajorTickUnits
        MinorTickLines
        MinorTickUnits
        Tick
    End Enum
End Module
End Namespace
