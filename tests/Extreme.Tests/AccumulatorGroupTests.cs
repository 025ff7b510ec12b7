using Xunit;

namespace Extreme.Tests
{
    public class AccumulatorGroupTests
    {
        [Fact]
        public void VarianceOfIntegerGroupFollowsAddAndRemove()
        {
            // {1, 3, 5}: mean 3, squared deviations 4 + 0 + 4 = 8, variance 8 / 2 = 4.
            var acc = new Int32ToDoubleAccumulator<double, Accumulators.Variance>();
            acc.Reset();
            acc.Add(1); acc.Add(3); acc.Add(5);
            Assert.True(acc.HasValue);
            Assert.Equal(4.0, acc.CurrentValue, 12);
            // {1, 3}: variance 2.
            acc.Remove(5);
            Assert.Equal(2.0, acc.CurrentValue, 12);
        }

        [Fact]
        public void MomentAccumulatorKeepsSumsOfPowersOfDeviations()
        {
            // {1, 2, 3, 10}: mean 4, deviations -3, -2, -1, 6.
            var acc = new Accumulators.Moments();
            acc.Reset();
            foreach (var x in new double[] { 1, 2, 3, 10 }) acc.Add(x);
            Assert.Equal(4, acc.CurrentValue.n);
            Assert.Equal(50.0, acc.CurrentValue.M2, 9);
            Assert.Equal(180.0, acc.CurrentValue.M3, 9);
            Assert.Equal(1394.0, acc.CurrentValue.M4, 9);
            // {1, 2, 3}: deviations -1, 0, 1.
            acc.Remove(10);
            Assert.Equal(2.0, acc.CurrentValue.M2, 9);
            Assert.Equal(0.0, acc.CurrentValue.M3, 9);
            Assert.Equal(2.0, acc.CurrentValue.M4, 9);
        }

        [Fact]
        public void CovarianceAndCorrelationNeedTwoPairs()
        {
            // One pair gives 0 / 0; (1, 10) and (3, 30) give covariance 20 and correlation 1.
            var covariance = new Accumulators.Covariance();
            var correlation = new Accumulators.Correlation();
            covariance.Add(1, 10);
            correlation.Add(1, 10);
            Assert.False(covariance.HasValue);
            Assert.False(correlation.HasValue);
            covariance.Add(3, 30);
            correlation.Add(3, 30);
            Assert.True(covariance.HasValue);
            Assert.True(correlation.HasValue);
            Assert.Equal(20.0, covariance.CurrentValue, 12);
            Assert.Equal(1.0, correlation.CurrentValue, 12);
        }

        [Fact]
        public void WeightedMeanOfDecimalsIsTheMeanItself()
        {
            // 2 with weight 1 and 4 with weight 3: (2 + 12) / 4 = 3.5.
            var values = Extreme.Mathematics.Generic.Vector<decimal>.Create(2m, 4m);
            var weights = Extreme.Mathematics.Generic.Vector<decimal>.Create(1m, 3m);
            double mean;
            Assert.True(Extreme.Collections.Aggregators.WeightedMean.TryAggregate<decimal>(values, weights, out mean));
            Assert.Equal(3.5, mean, 12);
        }
    }
}
