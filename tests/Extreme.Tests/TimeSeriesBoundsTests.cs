using System;
using Extreme.Statistics;
using Extreme.Statistics.TimeSeriesAnalysis;
using Xunit;

public class TimeSeriesBoundsTests
{
    [Fact]
    public void MonthBoundsKeepOrDropTheBoundaryIntervals()
    {
        DateTime from = new DateTime(2024, 1, 15), to = new DateTime(2024, 3, 10);
#pragma warning disable 618
        var included = new DateTimeScale(from, to, DateTimeUnit.Month).Bounds;
        Assert.Equal(new[] { new DateTime(2024, 1, 1), new DateTime(2024, 2, 1), new DateTime(2024, 3, 1), new DateTime(2024, 4, 1) }, included);
        var excluded = DateTimeScaleHelper.GetBounds(from, to, 1, DateTimeUnit.Month,
            BoundaryIntervalBehavior.Exclude, BoundaryIntervalBehavior.Exclude, 0, DateTimeUnit.None);
#pragma warning restore 618
        Assert.Equal(new[] { new DateTime(2024, 2, 1), new DateTime(2024, 3, 1) }, excluded);
    }
}
