Imports Charting

Public Class RegressionEngineTests
    <Fact>
    Public Sub SweepGivesTheSlopeAndRSquaredOfASimpleRegression()
        ' x = 1, 2, 3 and y = 2, 4, 7: Sxx = 2, Sxy = 5, Syy = 38/3. Slope 5/2 = 2.5, regression SS
        ' 2.5 * 5 = 12.5, R² = 12.5 / (38/3) = 0.986842. IR/IC send (r, c) and (c, r) to one cell
        ' of the upper triangle, as the regression's index tables do.
        Dim regression As New Network.MRType
        regression.MC = 2
        ReDim regression.IR(2, 2) : ReDim regression.IC(2, 2)
        For r As Integer = 1 To 2
            For c As Integer = 1 To 2
                regression.IR(r, c) = Math.Min(r, c) : regression.IC(r, c) = Math.Max(r, c)
            Next
        Next
        regression.SST = 38.0 / 3.0
        Dim subModel As New Statistics.MRSubMDLType
        subModel.NumActiveXs = 1
        subModel.i = New Integer() {0, 1, 2}
        ReDim subModel.Mat.C(2, 2)
        ReDim subModel.Mat.AMatrix(2, 2)
        subModel.Mat.AMatrix(1, 1) = 2 : subModel.Mat.AMatrix(1, 2) = 5
        subModel.Mat.AMatrix(2, 2) = 38.0 / 3.0
        Dim r2 As Double = RegressionEngine.ComputeR2(regression, subModel, Nothing)
        Assert.Equal(2.5, subModel.Mat.Beta(1), 10)
        Assert.Equal(12.5 / (38.0 / 3.0), r2, 10)
    End Sub

    <Fact>
    Public Sub OnePassCovarianceSkipsMissingCells()
        ' Variable 1: 2, 4, 6; variable 2: 1, 3, 2 and a missing fourth value in variable 1.
        ' Sums of squares 8 and 2, cross-product (-2)(-1) + 0 + 2·0 = 2.
        Dim values(2, 4) As Double
        values(1, 1) = 2 : values(1, 2) = 4 : values(1, 3) = 6 : values(1, 4) = -1.7E+308
        values(2, 1) = 1 : values(2, 2) = 3 : values(2, 3) = 2 : values(2, 4) = 5
        Dim covariance(,) As Double = Nothing
        Dim means() As Double = Nothing
        Dim counts(2) As Integer
        SolverRoutines.ComputeCovariance(values, 3, 2, covariance, means, counts, Nothing)
        Assert.Equal(4.0, means(1), 12)
        Assert.Equal(8.0, covariance(1, 1), 12)
        Assert.Equal(2.0, covariance(1, 2), 12)
        Assert.Equal(2.0, covariance(2, 1), 12)
    End Sub
End Class
