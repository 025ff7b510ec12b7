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

    <Fact>
    Public Sub BootstrapRedrawsASampleWithoutSpreadAndComputesTheLimits()
        ' y = 1 + 2x at x = 1, 1, 2. A draw of one x value has no spread and cannot be fitted,
        ' so it must be drawn again; every fitted draw lies on the line and has slope 2.
        Dim x() As Double = {0, 1, 1, 2}
        Dim y() As Double = {0, 3, 3, 5}
        Dim w() As Double = {0, 1, 1, 1}
        Dim lr As New DemingModel.LinRegType
        lr.N = 3
        lr.Beta = New Double() {1, 2}
        lr.BYX = New Double() {1, 2}
        lr.XXI = New Double(1, 1) {}
        lr.BT.Nb = 50
        lr.BT.Redos = 50
        lr.BT.Azero = 0.0000000001
        lr.BT.Beta = New Double(1) {}
        Rnd(-1)
        Randomize(7)
        BootstrapRegression.RunBootstrap(x, y, w, lr, Nothing)
        Assert.Equal(2.0, lr.BT.LRB.B1.Mean, 9)
    End Sub
End Class
