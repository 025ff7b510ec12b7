Namespace Charting
    ''' <summary>
    ''' How a curve fit treats its transform (CurveFit FPT.FuncType): No (1) fits the transformed
    ''' values and shows the results in the raw units, so its plots take the raw x and y.
    ''' </summary>
    Public Enum FuncTransType
        No = 1
    End Enum
End Namespace
