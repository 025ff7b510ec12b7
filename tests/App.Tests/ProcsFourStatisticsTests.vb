Imports Charting

Public Class ProcsFourStatisticsTests
    <Fact>
    Public Sub XbarLimitsAreCentreAndMultiplesOfTheStandardDeviation()
        ' Centre 10, sd 2: primary (3) limits 10 +- 6 = 16 and 4, secondary (2) 10 +- 4 = 14 and 6.
        ' Centre 1: 1 - 6 = -5 is floored to 0.
        Dim p As New ChartDataModule.QCXbarParmsType
        p.PrimaryMult = 3 : p.SecondaryMult = 2
        ReDim p.pBarLow(1) : ReDim p.pBarUp(1)
        Dim x(2) As ChartDataModule.Xbartype
        Dim lo As Double = 10, hi As Double = 10
        ControlLimitCalculator.UpdateXbarLimits(10, 2, 1, 1, p, x, lo, hi)
        Assert.Equal(16.0, x(1).XPriLimits.Upper)
        Assert.Equal(4.0, x(1).XPriLimits.Lower)
        Assert.Equal(14.0, x(1).XSecLimits.Upper)
        Assert.Equal(6.0, x(1).XSecLimits.Lower)
        ControlLimitCalculator.UpdateXbarLimits(1, 2, 2, 1, p, x, lo, hi)
        Assert.Equal(0.0, x(2).XPriLimits.Lower)
    End Sub

    Private Shared Function StraightLineFit(ByVal startB As Double, ByVal flagB As Integer) As CurveFit.CFGroupType
        Dim ft As New CurveFit.CFitType
        Dim fg As New CurveFit.CFGroupType
        ft.MaxBetas = 10
        ReDim ft.Bound(10)
        ft.Bound(1).Parm = "A" : ft.Bound(2).Parm = "B"
        ft.Bound(2).Start = startB : ft.Bound(2).StartFlag = flagB
        ft.FPT.ModelType = 1
        ft.FPT.XTranMin = 0 : ft.FPT.XTranMax = 10
        ft.FPT.YTranMin = 2 : ft.FPT.YTranMax = 22
        CurveModelSetup.SetInitialEstimates(ft, fg)
        Return fg
    End Function

    <Fact>
    Public Sub StraightLineStartsThroughTheDataBoxCorner()
        ' X 0..10, Y 2..22: slope 20 / 10 = 2, intercept 22 - 2 * 10 = 2.
        Dim fg = StraightLineFit(0, 0)
        Assert.Equal(2.0, fg.Beta(2))
        Assert.Equal(2.0, fg.Beta(1))
    End Sub

    <Fact>
    Public Sub AUserStartValueReplacesTheComputedStart()
        Dim fg = StraightLineFit(5, 1)
        Assert.Equal(5.0, fg.Beta(2))
        Assert.Equal(2.0, fg.Beta(1))
    End Sub
End Class

Public Class ProcsFourHotellingTests
    <Fact>
    Public Sub OneVariableT2IsNTimesMeanSquaredOverVariance()
        ' N 10, mean 2, variance 4: T2 = 10 * 2 * 2 / 4 = 10, on 1 and 9 degrees of freedom.
        Dim g As New StatTypes.T2GroupType
        g.N = 10
        g.Mean = New Double() {0, 2}
        g.Vc = New Double(1, 1) {}
        g.Vc(1, 1) = 4
        Dim r As New StatTypes.ItemRecord
        HotellingT2Analysis.ComputeGroupT2(1, g, r)
        Assert.Equal(10.0, r.T2Value, 9)
        Assert.Equal(9.0, r.Df2)
        ' One variable: T2 is t squared, so p is the two-sided t test's for t = sqrt(10) on 9 df, 0.0115.
        Assert.Equal(0.0115, r.PValue, 4)
    End Sub
End Class

Public Class ProcsFourSphericityTests
    <Fact>
    Public Sub MauchlyTestOfTwoContrastsWithVariancesFourAndOne()
        ' W = det / (trace / p)^p = 4 / 2.5^2 = 0.64. N 20, 2 groups: correction 1 - 12 / 216, so
        ' (N - g) * correction = 17 and chi-square = -17 ln 0.64 = 7.5869 on 2 df, whose upper tail
        ' is exp(-7.5869 / 2) = 0.02252.
        Dim m(0, 2, 2) As Double
        m(0, 1, 1) = 4 : m(0, 2, 2) = 1
        Dim w, chi, df, p As Double
        Statistics2.ComputeMauchlyTest(20, 2, 2, 2, m, w, chi, df, p)
        Assert.Equal(0.64, w, 9)
        Assert.Equal(2.0, df)
        Assert.Equal(7.5869, chi, 3)
        Assert.Equal(0.02252, p, 4)
    End Sub
End Class
