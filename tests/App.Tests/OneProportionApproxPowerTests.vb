Imports BRAVATRO.Enums

Public Class OneProportionApproxPowerTests
    ' The power step that the one-proportion solver calls for each trial (PowerSolver's CalcPower):
    ' H0 p = 0.5 against p1 = 0.7, n = 50, alpha = 0.05, upper tail, tests 0 to 2.
    Private Shared Function Run(ByVal approx As Integer, ByVal maxExact As Integer, ByRef settings As PassTypes.PassProp1Type) As PassTypes.PASSProp1aType
        Dim parms As New PassTypes.PASSProp1aType
        parms.P0 = 0.5 : parms.P1 = 0.7 : parms.N = 50 : parms.Alpha = 0.05
        parms.NumTests = 2
        ReDim parms.T(2)
        settings.AltHypo = _AltHypo.OneSidedRight
        settings.CalcApproxPower = approx
        settings.MaxNExactPower = maxExact
        PowerCalculator2.ComputeApproxPower(parms, settings)
        Return parms
    End Function

    <Fact>
    Public Sub NormalApproximationPowerWithAndWithoutContinuityCorrection()
        Dim settings As New PassTypes.PassProp1Type
        Dim r As PassTypes.PASSProp1aType = Run(1, 1000, settings)
        ' Beta = Phi((Sqrt(50)(0.5 - 0.7) + 1.6449 * 0.5) / Sqrt(0.21)) = Phi(-1.29138) = 0.09829.
        Assert.Equal(0.901715, r.T(0).Power, 6)
        Assert.Equal(0.901715, r.PowerTrial, 6)
        ' Test 2 adds 0.5 / Sqrt(50) to the numerator: Phi(-1.13707) = 0.12775.
        Assert.Equal(0.872248, r.T(2).Power, 6)
        Assert.Equal(-1.7E+308, r.ActAlpha)
        Assert.Equal(0, settings.ApproxUsedForExact)
    End Sub

    <Fact>
    Public Sub ExactRequestedAboveTheLargestExactNUsesTheApproximation()
        Dim settings As New PassTypes.PassProp1Type
        Dim r As PassTypes.PASSProp1aType = Run(0, 40, settings)
        Assert.Equal(1, settings.ApproxUsedForExact)
        Assert.Equal(0.901715, r.PowerTrial, 6)
    End Sub
End Class
