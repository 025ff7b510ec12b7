Namespace Charting
Partial Module ChartStructures
    ''' <summary>The fitted lines of a scatter plot: least squares of Y on X and of X on Y, orthogonal, robust M and quantile.</summary>
    Public Enum MultipleRegressionDataEnum
        LinearRegLineX_1 = 0
        LinearRegLineYX_1 = 1
        OrthoRegLine = 2
        RobustRegM = 3
        RobustRegQ = 4
    End Enum

    ''' <summary>The lines of a Bland-Altman plot (numbered after the fitted lines, which the same routine draws).</summary>
    Public Enum BlandAltmanDataEnum
        Difference = 5
        LogLimitAgreement = 6
        UpperLimitAgreement = 7
        CofDifference = 8
    End Enum
End Module
End Namespace
