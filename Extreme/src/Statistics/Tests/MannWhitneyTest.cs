using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Performs the Mann-Whitney statistical hypothesis test, which determines
    /// whether two <see cref="NumericalVariable"/> samples contain variates represented by
    /// the same probability distribution.
    /// </summary>
    public sealed class MannWhitneyTest : TwoSampleTest
    {
        /// <summary>
        /// Sizes of the two groups, filled in by CalculateStatistic. It is read only after
        /// EnsureHasBeenRun.
        /// </summary>
        private int[] groupSamples;

        /// <summary>
        /// Rank sums of the two groups over the pooled ranking, in the same order as groupSamples.
        /// </summary>
        private double[] rankSums;

        /// <summary>
        /// Read when the statistic is computed. Changing it afterwards does not call Reset.
        /// </summary>
        private Exactness exactness;

        /// <summary>
        /// Constructs a Mann-Whitney test.
        /// </summary>
        public MannWhitneyTest()
            : base(HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Constructs a Mann-Whitney test using the specified samples.
        /// </summary>
        /// <param name="sample1">The first data sample.</param>
        /// <param name="sample2">The second data sample.</param>
        public MannWhitneyTest(NumericalVariable sample1, NumericalVariable sample2)
            : base(sample1, sample2, HypothesisType.TwoTailed, 0.05, null)
        {
            // Nothing to add.
        }

        /// <summary>
        /// Test is performed on values, with groups defined by a categorical variable.
        /// </summary>
        /// <param name="values">The values to test.</param>
        /// <param name="groups">The groups for the variable.</param>
        public MannWhitneyTest(NumericalVariable values, CategoricalVariable groups)
            : base(HypothesisType.TwoTailed)
        {
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            if (object.ReferenceEquals(groups, null))
                throw new ArgumentNullException("groups");
            // Exactly two levels are required, because GroupBy must yield the two samples that are
            // indexed below.
            if (groups.Scale.Count != 2)
                throw new InvalidOperationException
                    ("There must be exactly two levels in the grouping variable's categorical scale.");
            // Element 0 becomes Sample1 and element 1 becomes Sample2, in the order of the scale's
            // levels.
            var samples = values.GroupBy(groups);
            Sample1 = samples[0];
            Sample2 = samples[1];
        }

        /// <summary>
        /// Gets or sets a value that determines whether the test should return an
        /// exact p value or an approximation, even if the sample is small enough that
        /// an exact p value can be calculated.
        /// </summary>
        public Exactness Exactness
        {
            get { return exactness; }
            set { exactness = value; }
        }


        /// <summary>
        /// Computes the binomial coefficients of a function that is related to
        /// the distribution function of the U statistic of the Mann-Whitney W test.
        /// </summary>
        private static int[] ExactBinomialCoefficients(int n1, int n2)
        {
            int nn, count;
            int[] f;

            nn = n1 * n2;
            // Only half the range of U is tabulated, because the null distribution is symmetric
            // about nn/2.
            count = nn / 2;

            // After the swap, n1 is the smaller size, so the outer loop runs min(n1, n2) times.
            if (n1 > n2)
            {
                int swapInt = n1;
                n1 = n2;
                n2 = swapInt;
            }

            f = new int[count + 1];

            // Seeds the count for the first group before the other factors are folded in.
            for (int i = 0; i <= Math.Min(n2, count); i++) f[i] = 1;

            for (int i = 2; i <= n1; i++)
            {
                int m = n2 + i;
                // Runs downward so that f[j - m] still holds the previous iteration's value when
                // it is read.
                for (int j = count; j >= m; j--) f[j] -= f[j - m];
                // Runs upward so that the prefix sum uses the values just updated.
                for (int j = i; j <= count; j++) f[j] += f[j - i];
            }

            return f;
        }

        private static long[] ExactLongBinomialCoefficients(int n1, int n2)
        {
            int nn, count;
            long[] f;

            nn = n1 * n2;
            count = nn / 2;

            if (n1 > n2)
            {
                int swapInt = n1;
                n1 = n2;
                n2 = swapInt;
            }

            f = new long[count + 1];

            for (int i = 0; i <= n2; i++) f[i] = 1;

            // Same recurrence as the int version; long is used when the total count might overflow
            // int.
            for (int i = 2; i <= n1; i++)
            {
                int m = n2 + i;
                for (int j = count; j >= m; j--) f[j] -= f[j - m];
                for (int j = i; j <= count; j++) f[j] += f[j - i];
            }

            return f;
        }

        private static double[] ExactDoubleBinomialCoefficients(int n1, int n2)
        {
            int nn, count;
            double[] f;

            nn = n1 * n2;
            count = nn / 2;

            if (n1 > n2)
            {
                int swapInt = n1;
                n1 = n2;
                n2 = swapInt;
            }

            f = new double[count + 1];

            for (int i = 0; i <= n2; i++) f[i] = 1;

            // Same recurrence again, in double precision, for counts beyond the range of long.
            for (int i = 2; i <= n1; i++)
            {
                int m = n2 + i;
                for (int j = count; j >= m; j--) f[j] -= f[j - m];
                for (int j = i; j <= count; j++) f[j] += f[j - i];
            }

            return f;
        }

        /// <summary>
        /// Gets the mean rank for the given group, which can be 0 or 1 if there are two
        /// samples.
        /// </summary>
        public double GetMeanRank(int groupIndex)
        {
            EnsureHasBeenRun();
            if (groupIndex < 0 || groupIndex >= groupSamples.Length)
                throw new ArgumentOutOfRangeException("groupIndex");
            // Example: ranks {1, 3, 4} in group 0 give a sum of 8 over 3 values, so the mean rank
            // is 2.667.
            return rankSums[groupIndex] / groupSamples[groupIndex];
        }

        /// <summary>
        /// Gets the sum of the ranks for the given group, which can be 0 or
        /// 1 if there are two samples.
        /// </summary>
        public double GetSumOfRanks(int groupIndex)
        {
            EnsureHasBeenRun();
            if (groupIndex < 0 || groupIndex >= groupSamples.Length)
                throw new ArgumentOutOfRangeException("groupIndex");
            return rankSums[groupIndex];
        }

        /// <summary>
        /// Gets the sample size of the specified group.
        /// </summary>
        /// <param name="groupIndex">The group.</param>
        /// <returns>The sample size of the specified group.</returns>
        public int GetCount(int groupIndex)
        {
            EnsureHasBeenRun();
            if (groupIndex < 0 || groupIndex >= groupSamples.Length)
                throw new ArgumentOutOfRangeException("groupIndex");
            return groupSamples[groupIndex];
        }

        /// <summary>
        /// Calculates and returns the test statistic for this test.
        /// </summary>
        /// <returns>A double-precision value containing the test statistic.</returns>
        protected override double CalculateStatistic()
        {
            if (object.ReferenceEquals(Sample1, null))
                ThrowHelper.ThrowNoSample();
            if (object.ReferenceEquals(Sample2, null))
                ThrowHelper.ThrowNoSample();

            // Must be set before the rank sums, because the accessors check groupIndex against its
            // length.
            groupSamples = new int[] { Sample1.Length, Sample2.Length };

            var n1 = (double)Sample1.Length;
            var allValues = new double[Sample1.Length + Sample2.Length];

            // Sample1 occupies the first slots of allValues, so ranks[0..n1) belong to it.
            Sample1.CopyTo(allValues, 0);
            Sample2.CopyTo(allValues, Sample1.Length);

            // Rank the data
            double tieCorrection;
            // Ties get their average rank; tieCorrection is nonzero only when the data contain
            // ties.
            var ranks = allValues.Rank(RankTiebreaker.Average, 0, out tieCorrection);

            var rankSum1 = 0.0;
            for (int i = 0; i < Sample1.Length; i++) rankSum1 += ranks[i];

            var rankSum2 = 0.0;
            for (int i = Sample1.Length; i < allValues.Length; i++) rankSum2 += ranks[i];
            rankSums = new double[] { rankSum1, rankSum2 };

            // U = R1 - n1(n1+1)/2. Example: n1 = 2 with ranks 1 and 2 gives U = 0.
            var u = rankSum1 - 0.5 * n1 * (n1 + 1);

            // The null distribution depends on the sizes and on the tie correction, so it is
            // rebuilt on every calculation.
            Distribution = new MannWhitneyDistribution(Sample1.Length, Sample2.Length, exactness, tieCorrection);

            return u;
        }

        /// <summary>
        /// Null distribution of U: exact tables for small samples without ties, and a normal
        /// approximation otherwise.
        /// </summary>
        private class MannWhitneyDistribution : ContinuousDistribution
        {
            private int n1, n2;
            private int nn;
            private NormalDistribution approxDistribution;
            private Exactness method;
            private double m, vx;

            private int[] iTable;
            private long[] lTable;
            private double[] pTable;
            private double totalCount;

            public MannWhitneyDistribution(int n1, int n2, Exactness method, double tieCorrection)
            {
                this.n1 = n1;
                this.n2 = n2;
                this.nn = n1 * n2;
                this.method = method;

                // Decide approx or exact
                if (method == Exactness.Default)
                {
                    // Exact p-values are used only when n1*n2 is at most 1600 and there are no
                    // ties. Ties make the exact tables invalid.
                    if (this.nn <= 1600 && tieCorrection <= 0.0) this.method = Exactness.Exact;
                    else this.method = Exactness.Approximate;
                }

                m = 0.5 * nn;
                // Variance without ties is n1*n2*(n1+n2+1)/12; m already holds half of n1*n2.
                if (tieCorrection == 0.0) vx = m * (n1 + n2 + 1) / 6;
                else
                {
                    var n = (double)(n1 + n2);
                    // Variance adjusted for ties, using the summed correction for the tied groups.
                    vx = m * 2 / (n * (n - 1)) * (n * (n * n - 1) - tieCorrection) / 12;
                }

                approxDistribution = new NormalDistribution(m, Math.Sqrt(vx));

                if (this.method == Exactness.Exact)
                {
                    // The total number of arrangements, C(n1+n2, n2), which every count is divided
                    // by.
                    totalCount = Special.Combinations(n1 + n2, n2);
                    if (!Elementary.IsFinite(totalCount))
                        throw new ArgumentException("The sample sizes are too large.");
                    // The width of the table is chosen so that the counts fit. Exactly one of
                    // iTable, lTable and pTable is set.
                    if (totalCount < 2147483647.0)
                        iTable = ExactBinomialCoefficients(n1, n2);
                    else if (totalCount < 9223372036854775808.0)
                        lTable = ExactLongBinomialCoefficients(n1, n2);
                    else pTable = ExactDoubleBinomialCoefficients(n1, n2);
                }
            }

            public override double Mean
            {
                get { return m; }
            }

            public override double Variance
            {
                get { return vx; }
            }

            public NormalDistribution ApproxDistribution
            {
                get { return approxDistribution; }
            }

            public override double DistributionFunction(double x)
            {
                int x0, minCount;
                double sum;

                if (method == Exactness.Approximate) return approxDistribution.DistributionFunction(x);

                if (x < 0) return 0;
                if (x >= nn) return 1;

                x0 = (int)Math.Ceiling(x);
                // Folds x into the lower half of the range by symmetry, because the tables hold
                // only indexes up to nn/2.
                minCount = Math.Min(x0, nn - x0);

                if (!object.ReferenceEquals(iTable, null))
                {
                    int saddle = 0;
                    for (int i = 0; i <= minCount; i++) saddle += iTable[i];
                    sum = saddle / totalCount;
                }
                else if (!object.ReferenceEquals(lTable, null))
                {
                    long saddle = 0;
                    for (int i = 0; i <= minCount; i++) saddle += lTable[i];
                    sum = saddle / totalCount;
                }
                else
                {
                    var saddle = 0.0;
                    for (int i = 0; i <= minCount; i++) saddle += pTable[i];
                    sum = saddle / totalCount;
                }

                // Values in the upper half take the complement of the mirrored lower tail.
                return x0 <= minCount ? sum : 1.0 - sum;
            }

            public override double ProbabilityDensityFunction(double x)
            {
                var x0 = (int)Math.Ceiling(x);
                // Mirrors the value into the tabulated half; above nn this gives a negative value
                // and so returns 0.
                x0 = Math.Min(x0, nn - x0);
                if (x0 < 0) return 0;

                if (method == Exactness.Approximate)
                    return approxDistribution.DistributionFunction(x0 + 0.5) -
                        approxDistribution.DistributionFunction(x0 - 0.5);

                if (!object.ReferenceEquals(iTable, null)) return iTable[x0] / totalCount;
                else if (!object.ReferenceEquals(lTable, null)) return lTable[x0] / totalCount;
                else return pTable[x0] / totalCount;
            }
        }
    }
}
