Namespace Charting
Partial Module AxisBuilder
    ''' <summary>
    ''' Which chart text a layout is set for; SetJustifiedLayout picks the margins by it.
    ''' </summary>
    Public Enum LabelPosition
        Standard = 0
        Legend = 1
        XTitle = 2
        XAxisTitle = 3
        YAxisTitle = 4
        RadiusAxisTitle = 5
        XAxisTicLabels = 6
        YAxisTicLabels = 7
        RadiusAxisTicLabels = 8
        BaseAxisTicLabels = 9
        AngleAxisTicLabels = 10
        XAxisLabel = 11
        YAxisLabel = 12
        ZAxisLabel = 13
        XAxisNumbers = 14
        YAxisNumbers = 15
        ZAxisNumbers = 16
    End Enum

    ''' <summary>
    ''' The text rotation stored in a layout's Rotation entry; None and Horizontal leave the text
    ''' unturned.
    ''' </summary>
    Public Enum LabelRotation
        None = 0
        Horizontal = 0
        Small = 1
        Medium = 2
    End Enum
End Module
End Namespace
