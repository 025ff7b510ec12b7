Imports Charting

Public Class StatisticsModulesTests
    <Fact>
    Public Sub BurgEstimateOfAnAR1Coefficient()
        ' Series 1, 2, 3: k = 2·(2·1 + 3·2) / (2² + 3² + 1² + 2²) = 16/18, stored with the sign of
        ' x(t) + a·x(t-1); the variance 14/3 shrinks by 1 - k².
        Dim series() As Double = {0, 1, 2, 3}
        Dim coefficients(1) As Double
        Dim variance As Double
        Dim errorFlag As Integer
        LinearPredictor.LevinsonDurbinRecursion(3, 1, series, variance, coefficients, errorFlag)
        Assert.Equal(0, errorFlag)
        Assert.Equal(-16.0 / 18.0, coefficients(1), 12)
        Assert.Equal(14.0 / 3.0 * (1 - (16.0 / 18.0) ^ 2), variance, 12)
    End Sub

    <Fact>
    Public Sub BurgOrderThreeStepsUpTheOrderTwoCoefficients()
        ' Going from order 2 to order 3 keeps the reflections and updates each pair once:
        ' a3(1) = a2(1) + k3·a2(2) and a3(2) = a2(2) + k3·a2(1), with k3 = a3(3).
        Dim series() As Double = {0, 1, 3, 2, 5, 4, 6, 3, 7}
        Dim a2(2) As Double, a3(3) As Double
        Dim variance As Double
        Dim errorFlag As Integer
        LinearPredictor.LevinsonDurbinRecursion(8, 2, series, variance, a2, errorFlag)
        Assert.Equal(0, errorFlag)
        LinearPredictor.LevinsonDurbinRecursion(8, 3, series, variance, a3, errorFlag)
        Assert.Equal(0, errorFlag)
        Assert.Equal(a2(1) + a3(3) * a2(2), a3(1), 12)
        Assert.Equal(a2(2) + a3(3) * a2(1), a3(2), 12)
    End Sub

    <Fact>
    Public Sub LoessQuadraticFitsAParabolaExactly()
        ' y = x² at x = 0..4 with equal weights: intercept 0, slope 0 and quadratic 1.
        Dim x() As Double = {0, 0, 1, 2, 3, 4}
        Dim y() As Double = {0, 0, 1, 4, 9, 16}
        Dim weights() As Double = {0, 1, 1, 1, 1, 1}
        Dim order() As Integer = {0, 1, 2, 3, 4, 5}
        Dim intercept, slope, quadratic As Double
        PlotCalculations.FitWeightedLine(5, 2, x, y, weights, order, intercept, slope, quadratic)
        Assert.Equal(0.0, intercept, 9)
        Assert.Equal(0.0, slope, 9)
        Assert.Equal(1.0, quadratic, 9)
    End Sub

    <Fact>
    Public Sub PackedMatrixOfManyVariablesGivesEachCellItsOwnSlot()
        ' 260 variables give 33930 cells, more than 32000: every cell must fall inside the size
        ' taken from (260, 260), and no two cells may share a slot.
        Dim n As Integer = 260
        Dim rows, cols, block, position As Integer
        MatrixPrinter.ComputeBlockPosition(n, n, rows, cols)
        Dim used(rows, cols) As Boolean
        For r As Integer = 1 To n
            For c As Integer = 1 To r
                MatrixPrinter.ComputeBlockPosition(r, c, block, position)
                Assert.InRange(block, 1, rows)
                Assert.InRange(position, 1, cols)
                Assert.False(used(block, position))
                used(block, position) = True
            Next
        Next
    End Sub

    <Fact>
    Public Sub CholeskyFactorOfATwoByTwoMatrix()
        ' [[4, 2], [2, 5]] = U'U with U = [[2, 1], [0, 2]].
        Dim m(2, 2) As Double
        m(1, 1) = 4 : m(1, 2) = 2 : m(2, 1) = 2 : m(2, 2) = 5
        Dim singular As Integer
        MatrixAlgorithms.Cholesky(m, 2, singular)
        Assert.Equal(0, singular)
        Assert.Equal(2.0, m(1, 1), 12)
        Assert.Equal(1.0, m(1, 2), 12)
        Assert.Equal(2.0, m(2, 2), 12)
    End Sub

    <Fact>
    Public Sub SurvivalVarianceTermsAtOneEventTime()
        ' 2 events among 10 at risk: 2/10² (Poisson), 2·8/10³ (binomial), 2·8/(9·10²) (Greenwood form).
        Dim e As Double = 0
        KaplanMeierAnalysis.AccumulateSeriesTerm(0, e, 2, 10)
        Assert.Equal(0.02, e, 12)
        e = 0
        KaplanMeierAnalysis.AccumulateSeriesTerm(1, e, 2, 10)
        Assert.Equal(0.016, e, 12)
        e = 0
        KaplanMeierAnalysis.AccumulateSeriesTerm(2, e, 2, 10)
        Assert.Equal(16.0 / 900.0, e, 12)
    End Sub

    <Fact>
    Public Sub ConstantSampleAgainstASpreadSampleFailsTheEqualVarianceTest()
        ' Five equal values (SD 0) against five with sum of squares 16 (SD 2): the variances
        ' plainly differ, so the F test rejects equal variances (Faccept 3).
        Dim first As New TestResultTypes.MeanType
        first.N = 5 : first.Mean = 3 : first.SumSquares = 0 : first.Alpha = 0.05
        Dim second As New TestResultTypes.MeanType
        second.N = 5 : second.Mean = 4 : second.SumSquares = 16 : second.Alpha = 0.05
        Dim result As New TestResultTypes.Ttest2TwoMeansType
        result.Equal.Alpha = 0.05
        BootstrapLimits.ComputeTwoSampleTest(first, second, result, 0, 0.05, 0, 0)
        Assert.Equal(3, result.Faccept)
    End Sub
End Class
