using System;
using Extreme.Mathematics;
using Extreme.Statistics;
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
}
