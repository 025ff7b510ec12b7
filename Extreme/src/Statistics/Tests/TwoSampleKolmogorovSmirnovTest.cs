using System;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.TestArtifacts;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents the two-sample Kolmogorov-Smirnov test.
    /// </summary>
    public sealed class TwoSampleKolmogorovSmirnovTest : TwoSampleTest
    {
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the TwoSampleKolmogorovSmirnovTest class.
        /// </summary>
        public TwoSampleKolmogorovSmirnovTest()
            : base(HypothesisType.OneTailedUpper)
        {
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleKolmogorovSmirnovTest class.
        /// </summary>
        /// <param name="sample1">The first sample.</param>
        /// <param name="sample2">The second sample.</param>
        public TwoSampleKolmogorovSmirnovTest(NumericalVariable sample1, NumericalVariable sample2)
            : base(sample1, sample2, HypothesisType.OneTailedUpper, 0.05, null)
        {
        }
        #endregion // constructors

        /// <summary>
        /// In a derived class, calculates the value of the test statistic.
        /// </summary>
        /// <returns>A double-precision floating-point number that represents the value
        /// of the test statistic.</returns>
        protected override double CalculateStatistic()
        {
            // Both samples are required; this test has no summary-statistics mode.
            if (Sample1 is null || Sample2 is null)
                ThrowHelper.ThrowInvalidOperation();
            Distribution = new TwoSampleKolmogorovSmirnovDistribution(Sample1.Length, Sample2.Length);
            double currentMax = 0.0;
            // Each observation moves its empirical CDF up by 1/n. For example, a sample of 4 steps
            // by 0.25.
            double sampleStep1 = 1.0 / Sample1.Length;
            double sampleStep2 = 1.0 / Sample2.Length;
            // The copies are sorted so that the original variables are not reordered.
            double[] s1 = Sample1.ToArray();
            Array.Sort(s1);
            double[] s2 = Sample2.ToArray();
            Array.Sort(s2);
            int j = 0;
            // d1 tracks F2(x) - F1(x) as the merge walks through both sorted samples; the
            // statistic is the largest absolute value reached.
            double x, d1 = 0.0;
            for (int i = 0; i < s1.Length; i++)
            {
                x = s1[i];
                // Values in s2 strictly below x raise F2 before F1 steps at x.
                while (j < s2.Length && s2[j] < x)
                {
                    j++;
                    d1 = d1 + sampleStep2;
                    if (d1 > currentMax)
                        currentMax = d1;
                }
                // A tie advances both CDFs together, so every s1 and s2 element equal to x is
                // consumed before the gap is measured.
                if (j < s2.Length && s2[j] == x)
                {
                    while (j < s2.Length && s2[j] == x)
                    {
                        j++;
                        d1 = d1 + sampleStep2;
                    }
                    d1 = d1 - sampleStep1;
                    while (i + 1 < s1.Length && s1[i + 1] == x)
                    {
                        i++;
                        d1 = d1 - sampleStep1;
                    }
                    if (d1 > currentMax)
                        currentMax = d1;
                    else if (-d1 > currentMax)
                        currentMax = -d1;
                }
                else
                {
                    d1 = d1 - sampleStep1;
                    if (-d1 > currentMax)
                        currentMax = -d1;
                }
                // Once s2 is exhausted F2 equals 1, and the remaining F1 steps only shrink the
                // gap, so the maximum is already final.
                if (j == s2.Length)
                    break;
            }
            return currentMax;
        }
    }
}
