Imports Charting

Public Class BootstrapRegressionFitTests
    <Fact>
    Public Sub QuadraticFitRecoversTheCoefficientsOfAnExactQuadratic()
        ' y = 1 + 2x + 3x^2 at x = 1 to 5, all weights 1.
        Dim x() As Double = {0, 1, 2, 3, 4, 5}
        Dim y() As Double = {0, 6, 17, 34, 57, 86}
        Dim w() As Double = {0, 1, 1, 1, 1, 1}
        Dim rows() As Integer = {0, 1, 2, 3, 4, 5}
        Dim c, slope, quad As Double
        BootstrapRegression.FitRegressionCoefficients(5, 2, x, y, w, rows, c, slope, quad)
        Assert.Equal(3.0, quad, 9)
        Assert.Equal(2.0, slope, 9)
        Assert.Equal(1.0, c, 9)
    End Sub
End Class
