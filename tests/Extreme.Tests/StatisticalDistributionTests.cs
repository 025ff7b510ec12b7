using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.Tests;
using Xunit;

public class StatisticalDistributionTests
{
    [Fact]
    public void DistributionFunctionsMatchTableValues()
    {
        Assert.Equal(0.9750021048517795, NormalDistribution.Standard.DistributionFunction(1.96), 12);
        Assert.Equal(0.15865525393145707, new NormalDistribution(5, 2).DistributionFunction(3), 12);
        Assert.Equal(0.975, new StudentTDistribution(10).DistributionFunction(2.228138851986), 9);
        Assert.Equal(0.025, new StudentTDistribution(10).DistributionFunction(-2.228138851986), 9);
        Assert.Equal(0.95, new ChiSquareDistribution(3).DistributionFunction(7.814727903251), 9);
        Assert.Equal(0.95, new FDistribution(5, 10).DistributionFunction(3.325834530413), 9);
    }

    [Fact]
    public void InverseDistributionFunctionInvertsTheNormal()
    {
        Assert.Equal(1.959963984540054, NormalDistribution.Standard.InverseDistributionFunction(0.975), 9);
    }

    [Fact]
    public void GammaFamilyKnownValues()
    {
        Assert.Equal(24.0, Special.Gamma(5), 10);
        Assert.Equal(Math.Sqrt(Math.PI), Special.Gamma(0.5), 12);
        Assert.Equal(-2 * Math.Sqrt(Math.PI), Special.Gamma(-0.5), 12);
        Assert.Equal(-0.5772156649015329, Special.Digamma(1), 12);
        Assert.Equal(0.8427007929497149, Special.Erf(1), 12);
        // Gamma(-1, 1) = e^-1 - E1(1), through the recurrence down from Gamma(0, 1) = E1(1).
        Assert.Equal(0.36787944117144233 - 0.21938393439552062, Special.IncompleteGamma(-1, 1), 12);
        Assert.Equal(252.0, Special.Combinations(10, 5));
    }

    [Fact]
    public void KolmogorovLimitDistributionAtTheFivePercentPoint()
    {
        Assert.Equal(0.95, new Extreme.KolmogorovSmirnovLimitDistribution(1).DistributionFunction(1.3580986), 6);
    }

    [Fact]
    public void TwoSampleZTestOnProportions()
    {
        // Pooled p = (30 + 30) / 150 = 0.4, variance 0.4 * 0.6 * (1/100 + 1/50) = 0.0072,
        // z = -0.3 / sqrt(0.0072) = -3.5355; two-tailed p = erfc(2.5).
        var test = new TwoSampleZTest(100, 0.3, 50, 0.6);
        Assert.Equal(-0.3 / Math.Sqrt(0.0072), test.Statistic, 12);
        Assert.Equal(0.000406952017444959, test.PValue, 12);
        Assert.True(test.Reject());
        // The one-tailed lower alternative takes the lower tail only: half the two-tailed value.
        var lower = new TwoSampleZTest(100, 0.3, 50, 0.6, HypothesisType.OneTailedLower);
        Assert.Equal(0.000406952017444959 / 2, lower.PValue, 12);
    }

    [Fact]
    public void FarTailsAndIntegerParameters()
    {
        // e^(2λ/μ) overflows for λ = 1000, μ = 1, yet F(1) is finite.
        Assert.Equal(0.5063062555284667, new InverseGaussianDistribution(1, 1000).DistributionFunction(1.0), 9);
        // U(a, b, x) for integers by the logarithmic series, whose finite sum holds the powers of 1/x.
        Assert.Equal(0.346361709395337, Special.HypergeometricU(3, 2, 0.5), 10);
        Assert.Equal(0.371697868948843, Special.HypergeometricU(4, 3, 0.5), 10);
    }

    [Fact]
    public void TwoSampleZTestTakesAZeroFirstProportion()
    {
        // Pooled p = (0 + 10) / 150, variance p(1 - p)(1/100 + 1/50) = (1/15)(14/15)(0.03).
        var test = new TwoSampleZTest(100, 0.0, 50, 0.2);
        Assert.Equal(-0.2 / Math.Sqrt(14.0 / 225 * 0.03), test.Statistic, 12);
    }
}
