Namespace Charting
Partial Module ChartStructures
    ''' <summary>
    ''' The gradient kinds a fill is set up with (FillStructure.GradientType): Pattern is the round
    ''' path gradient (type 7) that fills a circle from its centre point outwards.
    ''' </summary>
    Public Enum FillClassType
        Pattern = 7
    End Enum
End Module
End Namespace
