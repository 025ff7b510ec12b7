Imports Charting

' Ridge regression (ReportBuilder2), principal components regression (ReportBuilder15) and K-means
' clustering (DataAnalyzer) read their data from the data window; the tests give the fitting
' steps their sums directly and run them.
' Data of the regressions: x = 1, 2, 3 and y = 1, 3, 2: means 2 and 2, sums of squares 2 and 2,
' cross product 1, so r = 0.5; least squares gives y = 1 + 0.5 x with R-squared 0.25.
Public Class BiasedRegressionKMeansTests
    <Fact>
    Public Sub RidgeShrinksTheStandardizedSlopeByOnePlusK()
        ' One predictor (eigenvalue 1): with k = 1 the standardized slope is r / (1 + k) = 0.25, in
        ' the data's units also 0.25 (equal spreads), intercept 2 - 0.25 * 2 = 1.5, R-squared
        ' 0.25 * r = 0.125.
        Dim ridge As New ReportBuilder2()
        Dim fits(1) As StatTypes.ChartSeries
        fits(1).CellValue = 1
        fits(1).Gradient = New Double() {0, 0.5 / (1 + 1)}
        Dim design(2, 2) As Double
        design(1, 2) = 0.5
        Dim basis(1, 1) As Double
        basis(1, 1) = 1
        SetField(ridge, "Cells", fits)
        SetField(ridge, "GroupIndex", 1)
        SetField(ridge, "ColumnCount", 2)
        SetField(ridge, "ColumnCount2", 1)
        SetField(ridge, "Eigenvectors", basis)
        SetField(ridge, "Eigenvalues", New Double() {0, 1})
        SetField(ridge, "Correlations", design)
        SetField(ridge, "SampleCount", 3)
        SetField(ridge, "SumsOfSquares", New Double() {0, 2, 2})
        SetField(ridge, "Means", New Double() {0, 2, 2})
        RunStep(ridge, "UpdateGroupStatistics")
        Dim fit = CType(GetField(ridge, "Cells"), StatTypes.ChartSeries())(1)
        Assert.Equal(0.25, fit.Deviations(1), 9)
        Assert.Equal(0.25, fit.Coefficients(1), 9)
        Assert.Equal(1.5, fit.Coefficients(0), 9)
        Assert.Equal(0.125, fit.RSquared, 9)
    End Sub

    <Fact>
    Public Sub PrincipalComponentsWithEveryComponentIsLeastSquares()
        ' One predictor, its one component kept: slope 0.5, intercept 1, R-squared 0.25, residual
        ' standard deviation Sqrt(2 * 0.75 / 1).
        Dim pcr As New ReportBuilder15()
        Dim data(1, 2) As Double
        data(1, 2) = 0.5
        Dim loadings(1, 1) As Double
        loadings(1, 1) = 1
        Dim fits(1) As StatTypes.ChartSeries
        SetField(pcr, "_clusters", fits)
        SetField(pcr, "_dataCount", 1)
        SetField(pcr, "_column", 2)
        SetField(pcr, "_split", 1)
        SetField(pcr, "_dataMatrix", data)
        SetField(pcr, "_loadings", loadings)
        SetField(pcr, "_norms", New Double() {0, 1})
        SetField(pcr, "_values", New Double() {0, 2, 2})
        SetField(pcr, "_means", New Double() {0, 2, 2})
        SetField(pcr, "_observationCount", 3)
        SetField(pcr, "_labels2", New String(60) {})
        RunStep(pcr, "ComputeStatistics")
        Dim fit = CType(GetField(pcr, "_clusters"), StatTypes.ChartSeries())(1)
        Assert.Equal(0.5, fit.Coefficients(1), 9)
        Assert.Equal(1.0, fit.Coefficients(0), 9)
        Assert.Equal(0.25, fit.RSquared, 9)
        Assert.Equal(Math.Sqrt(1.5), fit.ResidualStdDev, 9)
    End Sub

    <Fact>
    Public Sub PrincipalComponentsLeaveANearZeroComponentOutOfTheStandardErrors()
        ' Two predictors on identity loadings, component norms 1 and 1E-12 (below the tolerance,
        ' so its coefficient is 0). Kept with both, the second adds nothing to the variance
        ' factors: the second standard error is 0, the first Sqrt(1 / 2) * Sqrt(2 * 0.75 / 2).
        Dim pcr As New ReportBuilder15()
        Dim data(2, 3) As Double
        data(1, 3) = 0.5
        Dim loadings(2, 2) As Double
        loadings(1, 1) = 1 : loadings(2, 2) = 1
        Dim fits(2) As StatTypes.ChartSeries
        SetField(pcr, "_clusters", fits)
        SetField(pcr, "_dataCount", 2)
        SetField(pcr, "_column", 3)
        SetField(pcr, "_split", 1)
        SetField(pcr, "_dataMatrix", data)
        SetField(pcr, "_loadings", loadings)
        SetField(pcr, "_norms", New Double() {0, 1, 0.000000000001})
        SetField(pcr, "_values", New Double() {0, 2, 2, 2})
        SetField(pcr, "_means", New Double() {0, 2, 2, 2})
        SetField(pcr, "_observationCount", 5)
        SetField(pcr, "_labels2", New String(60) {})
        RunStep(pcr, "ComputeStatistics")
        Dim fit = CType(GetField(pcr, "_clusters"), StatTypes.ChartSeries())(2)
        Assert.Equal(0.0, fit.Coefficients(2), 9)
        Assert.Equal(Math.Sqrt(0.5 * 0.75), fit.StdErrors(1), 9)
        Assert.Equal(0.0, fit.StdErrors(2), 9)
    End Sub

    <Fact>
    Public Sub KMeansTransferMovesTheCaseAndBothCentres()
        ' Cluster 1 = {0, 2, 4} (centre 2), cluster 2 = {10} (centre 10); moving the case 4 gives
        ' centres (6 - 4) / 2 = 1 and (10 + 4) / 2 = 7, and the case's clusters swap.
        Dim kmeans As New DataAnalyzer()
        Dim cases(3) As CrossTabModule.Segment
        cases(3).PrimaryCluster = 1
        cases(3).SecondaryCluster = 2
        Dim centres(2, 1) As Double
        centres(1, 1) = 2
        centres(2, 1) = 10
        SetField(kmeans, "_records", cases)
        SetField(kmeans, "_recordCount", 4)
        SetField(kmeans, "CurrentRow", 3)
        SetField(kmeans, "CurrentCluster", 1)
        SetField(kmeans, "SecondCluster", 2)
        SetField(kmeans, "VariableTotal", 1)
        SetField(kmeans, "_values", New Double() {0, 4})
        SetField(kmeans, "ClusterCentres", centres)
        SetField(kmeans, "ClusterSizes", New Integer() {0, 3, 1})
        SetField(kmeans, "Frequencies", New Integer(2) {})
        SetField(kmeans, "ColumnMap", New Integer(2) {})
        SetField(kmeans, "RemoveFactors", New Double(2) {})
        SetField(kmeans, "AddFactors", New Double(2) {})
        RunStep(kmeans, "SplitSegment")
        centres = CType(GetField(kmeans, "ClusterCentres"), Double(,))
        Assert.Equal(1.0, centres(1, 1), 9)
        Assert.Equal(7.0, centres(2, 1), 9)
        Dim moved = CType(GetField(kmeans, "_records"), CrossTabModule.Segment())(3)
        Assert.Equal(2, moved.PrimaryCluster)
        Assert.Equal(1, moved.SecondaryCluster)
    End Sub
End Class
