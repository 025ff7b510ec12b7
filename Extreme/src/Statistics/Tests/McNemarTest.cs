/*
 * Counts the disagreeing pairs in two paired two-level categorical samples and turns them into
 * McNemar's statistic, which is compared with a chi-square distribution with one degree of freedom
 * in the upper tail. The constructor validates and stores the samples, and CalculateStatistic
 * reads them again on each run.
 */
using System;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// The McNemar test is used to for dichotomous variables in paired samples to determine whethe the marginal frequencies are equal.
    /// </summary>
    public sealed class McNemarTest : HypothesisTest
    {
        CategoricalVariable sample1;
        CategoricalVariable sample2;

        public McNemarTest(CategoricalVariable sample1, CategoricalVariable sample2)
            : base(HypothesisType.OneTailedUpper, 0.05, new ChiSquareDistribution(1))
        {
            if (object.ReferenceEquals(sample1, null)) { throw new ArgumentNullException("sample1"); }
            if (object.ReferenceEquals(sample2, null)) { throw new ArgumentNullException("sample2"); }
            if (sample1.Scale.Count != 2) { throw new ArgumentException(StringResources.GetString("statSampleMustHaveTwoLevels")); }
            if (sample2.Scale.Count != 2) { throw new ArgumentException(StringResources.GetString("statSampleMustHaveTwoLevels")); }
            if (sample1.Length != sample2.Length) { throw new Extreme.Mathematics.DimensionMismatchException(Mathematics.DimensionType.Length, "sample1", Mathematics.DimensionType.Length, "sample2"); }

            this.sample1 = sample1;
            this.sample2 = sample2;
        }

        protected override double CalculateStatistic()
        {
            // These checks run again at calculation time and throw the same exceptions if the
            // stored samples no longer have two levels each or equal lengths.
            if (sample1.Scale.Count != 2) { throw new ArgumentException(StringResources.GetString("statSampleMustHaveTwoLevels")); }
            if (sample2.Scale.Count != 2) { throw new ArgumentException(StringResources.GetString("statSampleMustHaveTwoLevels")); }
            if (sample1.Length != sample2.Length) { throw new Extreme.Mathematics.DimensionMismatchException(Mathematics.DimensionType.Length, "sample1", Mathematics.DimensionType.Length, "sample2"); }

            int n01 = 0;
            int n10 = 0;

            for (int i = 0; i < sample1.Length; i++)
            {
                // A pair is skipped if either observation is missing or if both are on the same
                // level, so only disagreeing pairs reach the counters.
                if (sample1.IsMissing(i)) { continue; }
                if (sample2.IsMissing(i)) { continue; }
                int x = sample1.GetLevelIndex(i);
                int y = sample2.GetLevelIndex(i);
                if (x == y) { continue; }

                if (x == 0)
                    n10++;
                else
                    n01++;
            }

            // Squares the difference of the two counts and divides it by the number of disagreeing
            // pairs. For example, 3 pairs with the first sample at level 0 and 1 pair the other
            // way give (1 - 3)^2 / 4 = 1.
            return (double)((n01 - n10) * (n01 - n10)) / (n01 + n10);
        }
    }
}
