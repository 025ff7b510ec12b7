Namespace Charting

    ''' <summary>
    ''' The kinds of AxisParmsType.Scale: 0 a group axis with one tick per group name, 1 linear,
    ''' 2 logarithmic (values kept as exponents of the axis base).
    ''' </summary>
    Friend Enum AxesScaleType
        ScaleTLinear = 0
        ScaleTLinLin = 1
        ScaleTLinLog = 2
    End Enum

End Namespace
