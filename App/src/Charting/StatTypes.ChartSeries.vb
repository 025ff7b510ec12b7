Namespace Charting
Partial Module StatTypes

    ''' <summary>
    ''' One fit of a biased regression over standardized predictors. Ridge regression
    ''' (ReportBuilder2) keeps the ridge constant (CellValue), the shrunk component coefficients
    ''' (Gradient), the standardized coefficients (Deviations), the explained and error sums of
    ''' squares (Projection, ErrorSum) and the residual standard deviation (ResidualSpread).
    ''' Principal components regression (ReportBuilder15) keeps the count of components kept
    ''' (ComponentCount), their coefficients (ComponentCoefficients), the standardized coefficients
    ''' (StandardizedBetas), the explained sum of squares (RegressionSS), the root mean square
    ''' error of the standardized fit (RootMse), the residual standard deviation (ResidualStdDev)
    ''' and the standard errors (StdErrors). Both keep the variance inflation factors, R-squared
    ''' and the coefficients in the data's units (index 0 is the intercept).
    ''' </summary>
    Public Structure ChartSeries
        Dim CellValue As Double
        Dim Gradient() As Double
        Dim Deviations() As Double
        Dim Projection As Double
        Dim ErrorSum As Double
        Dim ResidualSpread As Double
        Dim StandardErrors() As Double
        Dim ComponentCount As Integer
        Dim ComponentCoefficients() As Double
        Dim StandardizedBetas() As Double
        Dim RegressionSS As Double
        Dim RootMse As Double
        Dim ResidualStdDev As Double
        Dim StdErrors() As Double
        Dim VarianceFactors() As Double
        Dim RSquared As Double
        Dim Coefficients() As Double
    End Structure

End Module
End Namespace
