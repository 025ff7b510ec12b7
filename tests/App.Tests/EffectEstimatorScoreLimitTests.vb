Imports Charting

Public Class EffectEstimatorScoreLimitTests
    <Fact>
    Public Sub MiettinenNurminenLimitsForADifferenceOfProportions()
        ' 56/70 against 48/80: the score interval for p1 - p2 = 0.2 is 0.0528 to 0.3382.
        Dim result As EquivalenceTests.ConLimType
        EffectEstimator.ComputeLimits(103, 56, 14, 48, 32, 1.959964, result)
        Assert.Equal(0.2, result.Value, 10)
        Assert.Equal(0.0528, result.Lower, 4)
        Assert.Equal(0.3382, result.Upper, 4)
    End Sub

    <Fact>
    Public Sub ExactConditionalOddsRatioLimitsBracketTheEstimate()
        ' 6/10 against 2/10: the exact conditional 95% limits are 0.6027 and 79.95.
        Dim result As EquivalenceTests.ConLimType
        EffectEstimator.ComputeLimits(20, 6, 4, 2, 8, 1.959964, result)
        Assert.Equal(6.0, result.Value, 10)
        Assert.Equal(0.6027, result.Lower, 3)
        Assert.Equal(79.949, result.Upper, 2)
    End Sub
End Class
