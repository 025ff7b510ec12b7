/*
 * Compares two observed proportions using a pooled-variance z statistic against the standard
 * normal distribution, two-tailed unless another hypothesis type is given. Sample sizes and
 * proportions come from the constructor or the properties, and Difference sets the hypothesized
 * gap between the two proportions.
 */
using System;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// The two-sample Z test tests whether two populations have the same proportion, based on
    /// the observed proportions in two samples.
    /// </summary>
    public sealed class TwoSampleZTest : HypothesisTest
    {
        int count1;
        double proportion1;
        int count2;
        double proportion2;
        double proportionDifference = 0;

        public TwoSampleZTest()
            : base(HypothesisType.TwoTailed)
        { }
        public TwoSampleZTest(int count1, double proportion1, int count2, double proportion2)
            : this(count1, proportion1, count2, proportion2, HypothesisType.TwoTailed)
        { }
        public TwoSampleZTest(int count1, double proportion1, int count2, double proportion2, HypothesisType hypothesisType)
            : base(hypothesisType)
        {
            // Each count must be at least 2 and each proportion must lie in [0, 1]; the property
            // setters enforce the same ranges.
            if(count1 < 2) { throw new ArgumentOutOfRangeException("count1"); }
            if(count2 < 2) { throw new ArgumentOutOfRangeException("count2"); }
            if(proportion1 < 0 || proportion1 > 1) { throw new ArgumentOutOfRangeException("proportion1"); }
            if(proportion2 < 0 || proportion2 > 1) { throw new ArgumentOutOfRangeException("proportion2"); }

            this.count1 = count1;
            this.proportion1 = proportion1;
            this.count2 = count2;
            this.proportion2 = proportion2;
        }

        public double Difference
        {
            get { return proportionDifference; }
            set
            {
                // Reset is called only when the value actually changes.
                if (proportionDifference != value)
                    Reset();
                proportionDifference = value;
            }
        }


        public int Count1
        {
            get { return count1; }
            set
            {
                if (!(value > 1)) { throw new ArgumentOutOfRangeException("value"); }
                count1 = value;
            }
        }
        public double Proportion1
        {
            get { return proportion1; }
            set
            {
                if (value < 0 || value > 1) { throw new ArgumentOutOfRangeException("value"); }
                proportion1 = value;
            }
        }
        public int Count2
        {
            get { return count2; }
            set
            {
                if (!(value > 1)) { throw new ArgumentOutOfRangeException("value"); }
                count2 = value;
            }
        }
        public double Proportion2
        {
            get { return proportion2; }
            set
            {
                if (value < 0 || value > 1) { throw new ArgumentOutOfRangeException("value"); }
                proportion2 = value;
            }
        }

        protected override double CalculateStatistic()
        {
            Distribution = NormalDistribution.Standard;
            // The pooled proportion weights each proportion by its count. With 100 at 0.6 and 100
            // at 0.5 it is 110 / 200 = 0.55.
            double pooledProportion = (count1 * proportion1 + count2 * proportion2) / (count1 + count2);
            // In that example v = 0.55 × 0.45 × (1/100 + 1/100) = 0.00495, whose square root is
            // about 0.0704.
            double v = pooledProportion * (1.0 - pooledProportion) * (1.0 / count1 + 1.0 / count2);
            // Subtracting the hypothesized difference centres the statistic; the example gives
            // (0.6 - 0.5 - 0) / 0.0704 ≈ 1.42.
            return (proportion1 - proportion2 - proportionDifference) / System.Math.Sqrt(v);
        }
    }
}
