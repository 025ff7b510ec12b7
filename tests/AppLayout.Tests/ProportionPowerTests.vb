Imports App.Layout

Public Class ProportionPowerTests
    <Fact>
    Public Sub ExactPowerOfTheUpperOneSidedBinomialTest()
        Dim run As PassTypes.PASSProp1aType
        Dim settings As PassTypes.PassProp1Type
        settings.AltHypo = PASS_15.Enums._AltHypo.OneSidedRight
        run.P0 = 0.5 : run.P1 = 0.7 : run.N = 20 : run.Alpha = 0.05
        ReDim run.T(0)
        PowerCalculator2.ComputeCriticalValues(run, settings)
        PowerCalculator2.ComputeTrialPower(run, settings)
        ' Reject above 14 successes: P(X > 14 | 0.5) = 0.0207, P(X > 14 | 0.7) = 0.4164.
        Assert.Equal(14.0, run.R0)
        Assert.Equal(0.0207, run.ActAlpha, 4)
        Assert.Equal(0.4164, run.PowerTrial, 4)
    End Sub
End Class
