Namespace Charting
Partial Module RunTester

    ''' <summary>
    ''' The one-sample test of data's mean against the hypothesized value test.Tolerance, as
    ''' BootstrapLimits.ComputeTwoSampleTest does for two means: the mean's statistics first
    ''' (ComputeMeanStatistics), then in test.T the t value on N - 1 degrees of freedom, its lower,
    ''' upper and two-sided probabilities and the limits of the mean (tailType 0 splits alpha over
    ''' two tails, any other value uses it whole); with a known standard deviation knownStdDev
    ''' above zero the same in test.Z from the normal distribution. otherStdDev is not read by the
    ''' one-sample test.
    ''' </summary>
    Public Sub ComputeConfidenceLimits(ByRef data As TestResultTypes.MeanType, ByRef test As TestResultTypes.ConfidenceSettings, ByRef tailType As Integer, ByRef alpha As Double, ByRef knownStdDev As Double, ByRef otherStdDev As Double)
        Dim a As Double
        If data.N < 1.0 Then Exit Sub
        BootstrapLimits.ComputeMeanStatistics(data)
        a = If(tailType = 0, alpha / 2.0, alpha)

        With test.T
            .HypoValue = test.Tolerance
            .Alpha = alpha
            .Diff = data.Mean - .HypoValue
            .df = data.N - 1.0
            .StdDev = data.StdDev
            .SE = data.SE
            If .df >= 1.0 And .SE > 0.0 Then
                .TValue = .Diff / .SE
                .TprobBoth = MathHelper2.tprob(-Math.Abs(.TValue), .df) * 2.0
                .TprobLower = MathHelper2.tprob(.TValue, .df)
                .TprobUpper = 1.0 - .TprobLower
                .TAlpha = Math.Abs(MathHelper2.tinv(a, .df))
                .LCL = data.Mean - .TAlpha * .SE
                .UCL = data.Mean + .TAlpha * .SE
            End If
        End With

        If knownStdDev > 0.0 Then
            With test.Z
                .HypoValue = test.Tolerance
                .Alpha = alpha
                .Diff = data.Mean - .HypoValue
                .StdDev = knownStdDev
                .SE = knownStdDev / Math.Sqrt(data.N)
                .TValue = .Diff / .SE
                .TprobBoth = MathHelper2.zprob(-Math.Abs(.TValue)) * 2.0
                .TprobLower = MathHelper2.zprob(.TValue)
                .TprobUpper = 1.0 - .TprobLower
                .TAlpha = Math.Abs(MathHelper2.InverseNormal(a))
                .LCL = data.Mean - .TAlpha * .SE
                .UCL = data.Mean + .TAlpha * .SE
            End With
        End If
    End Sub

    ''' <summary>Same as ComputeConfidenceLimits (the one-sample analysis calls it by this name).</summary>
    Public Sub ComputeMedianTest(ByRef data As TestResultTypes.MeanType, ByRef test As TestResultTypes.ConfidenceSettings, ByRef tailType As Integer, ByRef alpha As Double, ByRef knownStdDev As Double, ByRef otherStdDev As Double)
        ComputeConfidenceLimits(data, test, tailType, alpha, knownStdDev, otherStdDev)
    End Sub

End Module
End Namespace
