Imports App.Layout

Public Class TwoMeansPowerTests
    ' Means 1 and 0, SD 1, 10 per group, alpha 0.05, z test: SE = Sqrt(0.2), shift / SE = Sqrt(5).
    Private Shared Function RunPower(ByVal tail As Integer) As Double
        Dim data(8, 1) As Double
        data(1, 1) = 1 : data(2, 1) = 0 : data(3, 1) = 1 : data(4, 1) = 1
        data(5, 1) = 0.05 : data(6, 1) = 0.8 : data(7, 1) = 10 : data(8, 1) = 10
        Dim options As New SharedTypes.LargeOptionsType
        options.TailType = tail
        options.UseNormal = 1
        options.EqualVariances = 1
        Dim errorCode, warningCode As Integer, col As Integer = 1
        Dim s1, s2, m1, m2, sd1, sd2, alpha, target, n1, n2, se, beta, df, crit, lower, upper As Double
        Dim factor As Double = 1, z, power, lowerZ, upperZ, ncp As Double
        Dim testType As Integer = 1
        HypothesisMath.LoadRowWithoutDirection(errorCode, warningCode, col, s1, s2, m1, m2, sd1, sd2, alpha, target, n1, n2, data, factor, se, beta, df, crit, lower, upper, options)
        HypothesisMath.ComputePower(testType, m1, m2, df, n1, n2, ncp, sd1, sd2, z, crit, lower, upper, se, power, beta, lowerZ, upperZ, options)
        Assert.Equal(1.0, power + beta, 9)
        Return power
    End Function

    <Fact>
    Public Sub ZTestPowerIsTheRejectionProbability()
        ' Upper tail: Phi(Sqrt(5) - 1.6449); two-sided: Phi(Sqrt(5) - 1.96) + Phi(-Sqrt(5) - 1.96).
        Assert.Equal(0.722812, RunPower(1), 5)
        Assert.Equal(0.608779, RunPower(3), 5)
    End Sub
End Class
