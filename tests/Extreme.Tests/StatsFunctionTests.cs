using System;
using Extreme.Mathematics;
using Extreme.Statistics;
using Extreme.Statistics.Multivariate;
using Xunit;

public class StatsFunctionTests
{
    [Fact]
    public void SummaryStatisticsOfSmallArrays()
    {
        // {1, 3, 5}: variance 4; {1, 2, 3, 4}: median 2.5; {1, 2, 3} vs {2, 4, 7}: covariance
        // ((-1)(-2.333) + 0 + (1)(2.667)) / 2 = 2.5.
        Assert.Equal(4.0, Stats.Variance(new double[] { 1, 3, 5 }), 12);
        Assert.Equal(2.5, Stats.Median(new double[] { 1, 2, 3, 4 }), 12);
        Assert.Equal(2.5, Stats.Covariance(new double[] { 1, 2, 3 }, new double[] { 2, 4, 7 }), 12);
    }

    [Fact]
    public void PrincipalComponentFactorsOfAnEquicorrelatedMatrix()
    {
        // Three variables with every correlation 1/2: eigenvalues 2, 1/2, 1/2, so one factor
        // with eigenvector (1, 1, 1) / sqrt(3). Communalities are 2 / 3, and the score weights
        // (1 / sqrt(3)) / sqrt(2) = 1 / sqrt(6).
        var correlation = Matrix.CreateSymmetric(3);
        var covariance = Matrix.CreateSymmetric(3);
        for (int i = 0; i < 3; i++)
            for (int j = 0; j <= i; j++)
            {
                correlation[i, j] = i == j ? 1.0 : 0.5;
                covariance[i, j] = 4 * correlation[i, j];
            }
        var components = new FactorAnalysis(correlation, FactorMethod.Correlation);
        components.ExtractionMethod = FactorExtractionMethod.PrincipalComponents;
        components.RotationMethod = FactorRotationMethod.None;
        components.FactorScoreMethod = FactorScoreMethod.Regression;
        components.Compute();
        for (int i = 0; i < 3; i++)
        {
            Assert.Equal(2.0 / 3, components.Communalities[i], 12);
            Assert.Equal(1 / Math.Sqrt(6), Math.Abs(components.FactorScoreCoefficientMatrix[i, 0]), 12);
        }
        // The covariance 4R gives the same factor on the correlation scale.
        var scaled = new FactorAnalysis(covariance, FactorMethod.Covariance);
        scaled.ExtractionMethod = FactorExtractionMethod.PrincipalComponents;
        scaled.RotationMethod = FactorRotationMethod.None;
        scaled.NumberOfFactors = 1;
        scaled.Compute();
        for (int i = 0; i < 3; i++)
            Assert.Equal(2.0 / 3, scaled.Communalities[i], 12);
    }
}
