Namespace Charting
Partial Module AxisBuilder
    ''' <summary>
    ''' The lighting scheme of a 3-D chart, stored with the chart settings as its number; each
    ''' kind's value is the predefined light model ApplyLightModel gives it.
    ''' </summary>
    Public Enum LightModelKind
        Neutral = 0
        Cool = 1
        Soft = 2
        Sharp = 3
        Metallic = 4
        Glossy = 5
        Matte = 6
        Chrome = 7
        Pastel = 8
        Dark = 9
        [Dim] = 10
        Neon = 11
        Satin = 12
        Bright = 13
        Warm = 14
    End Enum
End Module
End Namespace
