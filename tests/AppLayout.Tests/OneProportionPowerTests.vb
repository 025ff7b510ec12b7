Imports App.Layout
Imports BRAVATRO.Enums

Public Class OneProportionPowerTests
    ' H0 p = 0.5 against p1 = 0.8 with n = 10 and alpha = 0.05, the values loaded from column 1
    ' of the panel's grid as the calculation reads them, all tests computed.
    Private Shared Function Run(ByVal alt As _AltHypo) As PassTypes.PASSProp1aType
        Dim grid(6, 1) As Double
        grid(1, 1) = 0.5 : grid(2, 1) = 0.8 : grid(3, 1) = 10 : grid(4, 1) = 0.05 : grid(5, 1) = 0.2
        Dim parms As New PassTypes.PASSProp1aType
        parms.NumTests = 5
        ReDim parms.T(5)
        Dim settings As New PassTypes.PassProp1Type
        settings.AltHypo = alt
        settings.ComputeAllTests = True
        settings.MaxNExactPower = 1000
        Dim col As Integer = 1
        PowerCalculator2.LoadTrialParameters(col, grid, parms, settings)
        PowerCalculator2.ComputeTrialPower(parms, settings)
        Return parms
    End Function

    <Fact>
    Public Sub UpperTailExactAndZTestPowerMatchBinomialSums()
        Dim r As PassTypes.PASSProp1aType = Run(_AltHypo.OneSidedRight)
        ' P(X >= 8 | 0.5) = 56/1024 > 0.05, P(X >= 9 | 0.5) = 11/1024: the exact test rejects 9 and 10.
        Assert.Equal(8.0, r.R0)
        Assert.Equal(11.0 / 1024, r.T(0).ActAlpha, 7)
        Dim p9 As Double = 10 * 0.8 ^ 9 * 0.2, p10 As Double = 0.8 ^ 10, p8 As Double = 45 * 0.8 ^ 8 * 0.2 ^ 2
        Assert.Equal(p9 + p10, r.T(0).Power, 7)
        Assert.Equal(p9 + p10, r.PowerTrial, 7)
        ' z = (8/10 - 0.5) / Sqrt(0.025) = 1.897 > 1.645 but 7 gives 1.265: the z test rejects 8 to 10.
        Assert.Equal(p8 + p9 + p10, r.T(1).Power, 7)
        Assert.Equal(56.0 / 1024, r.T(1).ActAlpha, 7)
    End Sub

    <Fact>
    Public Sub LowerAndTwoSidedExactTestsRejectTheirTails()
        Dim r As PassTypes.PASSProp1aType = Run(_AltHypo.TwoSided)
        ' P(X <= 1 | 0.5) = 11/1024 <= 0.025 < P(X <= 2 | 0.5): reject 0, 1 and 9, 10.
        Assert.Equal(1.0, r.R01)
        Assert.Equal(8.0, r.R02)
        Assert.Equal(22.0 / 1024, r.ActAlpha, 7)
        Dim lower As Double = 0.2 ^ 10 + 10 * 0.8 * 0.2 ^ 9
        Assert.Equal(lower + 10 * 0.8 ^ 9 * 0.2 + 0.8 ^ 10, r.PowerTrial, 7)
        ' Lower tail at alpha 0.05: reject 0 and 1 (P(X <= 2 | 0.5) = 56/1024 is too much).
        r = Run(_AltHypo.OneSidedLeft)
        Assert.Equal(1.0, r.R0)
        Assert.Equal(11.0 / 1024, r.ActAlpha, 7)
        Assert.Equal(lower, r.PowerTrial, 12)
    End Sub
End Class
