using System;
using Extreme.Statistics;
using Extreme.Statistics.Tests;
using Xunit;

public class SampleHypothesisTestTests
{
    [Fact]
    public void OneSampleTTestFromFiveNumbers()
    {
        // {2, 4, 4, 5, 10}: mean 5, squared deviations 36, variance 9, standard deviation 3;
        // against a mean of 3: t = 2 / (3 / sqrt(5)).
        var test = new OneSampleTTest(5, 3, 5, 3);
        Assert.Equal(2 * Math.Sqrt(5) / 3, test.Statistic, 12);
    }

    [Fact]
    public void TwoSampleTTestWelchAndPooled()
    {
        // n = 5 each, means 5 and 8, variances 9 and 4: SE = sqrt(9/5 + 4/5) = sqrt(2.6) either
        // way; Welch's df = 2.6^2 / (1.8^2/4 + 0.8^2/4) = 6.76 / 0.97, pooled df = 8.
        var welch = new TwoSampleTTest(5, 5, 9, 5, 8, 4);
        Assert.Equal(-3 / Math.Sqrt(2.6), welch.Statistic, 12);
        Assert.Equal(6.76 / 0.97, welch.DegreesOfFreedom, 10);
        var pooled = new TwoSampleTTest(5, 5, 9, 5, 8, 4);
        pooled.VarianceAssumption = VarianceAssumption.AssumeEqual;
        Assert.Equal(-3 / Math.Sqrt(2.6), pooled.Statistic, 12);
        Assert.Equal(8.0, pooled.DegreesOfFreedom);
    }

    [Fact]
    public void ChiSquareGoodnessOfFitOnDieCounts()
    {
        // 60 throws of a die counted {5, 8, 9, 8, 10, 20} against 10 expected per face:
        // chi-square = (25 + 4 + 1 + 4 + 0 + 100) / 10 = 13.4 with 5 degrees of freedom.
        int[] counts = { 5, 8, 9, 8, 10, 20 };
        var actual = new Histogram(0.5, 6.5, 6);
        var expected = new Histogram(actual.GetBounds());
        for (int face = 1; face <= 6; face++)
        {
            actual.Increment(face, counts[face - 1]);
            expected.Increment(face, 10);
        }
        // A value outside every bin is left out.
        actual.Increment(7, 1);
        Assert.Equal(60.0, actual.TotalValue);
        Assert.Equal(20.0, actual.Bins[5].Value);
        var test = new ChiSquareGoodnessOfFitTest(actual, expected);
        Assert.Equal(13.4, test.Statistic, 12);
        Assert.Equal(5, test.DegreesOfFreedom);
    }

    [Fact]
    public void ExpectedHistogramOfTheNormalDistribution()
    {
        // Of 1000 standard normal values, 1000 * (Phi(1) - Phi(0)) = 341.34 fall in [0, 1).
        var histogram = Extreme.Statistics.Distributions.NormalDistribution.Standard.GetExpectedHistogram(new double[] { -1, 0, 1 }, 1000);
        Assert.Equal(341.3447460685429, histogram.Bins[1].Value, 9);
    }

    [Fact]
    public void RanksAverageTiesAndCountTheTieCorrection()
    {
        double tieCorrection;
        double[] ranks = Extreme.Ranking.O(new double[] { 3, 1, 4, 1, 5 }, RankTiebreaker.Average, 0, out tieCorrection);
        Assert.Equal(new double[] { 3, 1.5, 4, 1.5, 5 }, ranks);
        Assert.Equal(6.0, tieCorrection);
    }

    [Fact]
    public void ChangingTheHypothesizedValueRecomputesTheStatistic()
    {
        var t = new TwoSampleTTest(5, 5, 9, 5, 8, 4);
        Assert.Equal(-3 / Math.Sqrt(2.6), t.Statistic, 12);
        t.Difference = 1;
        Assert.Equal(-4 / Math.Sqrt(2.6), t.Statistic, 12);
        // Pooled p = 0.4 as in TwoSampleZTestOnProportions: z = (-0.3 - 0.1) / sqrt(0.0072).
        var z = new TwoSampleZTest(100, 0.3, 50, 0.6);
        Assert.Equal(-0.3 / Math.Sqrt(0.0072), z.Statistic, 12);
        z.Difference = 0.1;
        Assert.Equal(-0.4 / Math.Sqrt(0.0072), z.Statistic, 12);
    }

    [Fact]
    public void ExponentiatedDifferenceHasTheExponentiatedInterval()
    {
        // The interval of exp(d) is exp of the interval of d, whatever the transformed error.
        var estimate = new TwoSampleTTest(5, 5, 9, 5, 8, 4).GetDifferenceEstimate();
        var interval = estimate.GetConfidenceInterval(0.95);
        var transformed = Parameter.Exp(estimate).GetConfidenceInterval(0.95);
        Assert.Equal(Math.Exp(interval.LowerBound), transformed.LowerBound, 12);
        Assert.Equal(Math.Exp(interval.UpperBound), transformed.UpperBound, 12);
    }

    [Fact]
    public void FTestFromVariancesIsUpperTailed()
    {
        Assert.Equal(FTest.GetUpperTailProbability(2, 4, 9), new FTest(4, 2, 9, 1).PValue, 12);
    }

    [Fact]
    public void OneSampleTestsRecomputeWhenTheirValuesChange()
    {
        // z = (x̄ - μ0) / (σ / √n): 52, 50, 6, 36 give 2 / 1 = 2.
        var z = new OneSampleZTest(52, 36, 50, 6);
        Assert.Equal(2.0, z.Statistic, 12);
        z.PopulationMean = 51;
        Assert.Equal(1.0, z.Statistic, 12);
        z.PopulationStandardDeviation = 3;
        Assert.Equal(2.0, z.Statistic, 12);
        z.SampleMean = 53;
        Assert.Equal(4.0, z.Statistic, 12);
        z.SampleSize = 4;
        Assert.Equal(4.0 / 3, z.Statistic, 12);
        // t = (x̄ - μ0) / (s / √n): 5, 3, 3, 5 give 2 √5 / 3 as in OneSampleTTestFromFiveNumbers.
        var t = new OneSampleTTest(5, 3, 5, 3);
        Assert.Equal(2 * Math.Sqrt(5) / 3, t.Statistic, 12);
        t.SampleMean = 6;
        Assert.Equal(Math.Sqrt(5), t.Statistic, 12);
        t.SampleStandardDeviation = 1;
        Assert.Equal(3 * Math.Sqrt(5), t.Statistic, 12);
        t.SampleSize = 4;
        Assert.Equal(6.0, t.Statistic, 12);
    }
}
