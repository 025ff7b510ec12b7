Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Legend positions (LegendType.Position), numbered as the bar chart's layout reads them: along
    ''' the top 0-2, the bottom 3-5, the left 6-8 (top, centre, bottom), the right 9-11, centred on
    ''' the data area 12, and the outside corners 13 (top left), 14 (top right), 15 (bottom left),
    ''' 16 (bottom right).
    ''' </summary>
    Friend Enum eLGLOC
        TPL = 0
        TPC = 1
        TPR = 2
        BTML = 3
        BTMC = 4
        BTMR = 5
        ITLL = 6
        ILC = 7
        IBLL = 8
        ITRR = 9
        IRC = 10
        IBRR = 11
        OTRL = 12
        OTLC = 13
        OTRC = 14
        OBLC = 15
        OBRC = 16
    End Enum

    ''' <summary>Whether the legend is shown (LegendType.ShowLegend).</summary>
    Friend Enum eLGON
        Off = 0
        [On] = 1
    End Enum

    ''' <summary>Whether the legend sits outside (0) or inside (1) the axes (LegendType.Inside).</summary>
    Friend Enum eLGINS
        Out = 0
        Inside = 1
    End Enum

    ''' <summary>Label rotation codes: normal (0) and turned counter-clockwise to read upwards (3).</summary>
    Friend Enum eRT
        Norm = 0
        CCW270 = 3
    End Enum

    ''' <summary>Where a label sits along its axis (HortAlign): at the start, the middle or the far end.</summary>
    Friend Enum eALN
        TopL = 0
        Mid = 1
        Far = 2
    End Enum

    ''' <summary>The default (first) group of a line's style groups.</summary>
    Friend Enum eLDL
        Def = 0
    End Enum

    ''' <summary>Where a QC point's data label stands around the point, as LineRenderer.DrawTickLabel places it.</summary>
    Friend Enum LabelPosition
        Center = 0
        Top = 1
        Bottom = 2
        Right = 3
        Left = 4
    End Enum

End Module
End Namespace
