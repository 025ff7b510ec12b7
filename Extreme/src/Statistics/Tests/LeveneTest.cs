using Extreme.Statistics.Distributions;
using System;
using System.Linq;
using System.Text;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents the Levene test of equality of variances.
    /// </summary>
    public sealed class LeveneTest : MultiSampleTest
    {
        /// <summary>
        /// The field default is Median, but the VariableCollection constructor passes Mean, so the
        /// default depends on which constructor is used.
        /// </summary>
        LeveneTestLocationMeasure meanType = LeveneTestLocationMeasure.Median;


        /// <summary>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </summary>
        public LeveneTest()
            : this((VariableCollection)null, LeveneTestLocationMeasure.Median)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </summary>
        /// <overloads>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </overloads>
        /// <param name="samples">The array of samples to compare variances between.</param>
        public LeveneTest(NumericalVariable[] samples)
            : this(samples, LeveneTestLocationMeasure.Median)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </summary>
        /// <overloads>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </overloads>
        /// <param name="samples">The array of samples to compare variances between.</param>
        /// <param name="meanType">The type of average to use for subgroups.</param>
        public LeveneTest(NumericalVariable[] samples, LeveneTestLocationMeasure meanType)
            : base(samples, HypothesisType.OneTailedUpper, 0.05, null)
        {
            this.meanType = meanType;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </summary>
        /// <param name="samples">The collection of samples to compare variances between.</param>
        public LeveneTest(Extreme.Statistics.VariableCollection samples)
            : this(samples, LeveneTestLocationMeasure.Mean)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </summary>
        /// <overloads>
        /// Initializes a new instance of the <see cref="LeveneTest"/> class.
        /// </overloads>
        /// <param name="samples">The collection of samples to compare variances between.</param>
        /// <param name="meanType">The type of average to use for subgroups.</param>
        public LeveneTest(Extreme.Statistics.VariableCollection samples, LeveneTestLocationMeasure meanType)
            : base(samples, HypothesisType.OneTailedUpper, 0.05, null)
        {
            this.meanType = meanType;
        }

        /// <summary>
        /// Gets or sets the type of average to use for sample subgroups.
        /// </summary>
        /// <value>The type of average to use for sample subgroups.</value>
        /// <remarks>
        /// 	<para>The Levene test statistic depends on the average used to compute the
        /// deviation of sample elements from the sample center.</para>
        /// </remarks>
        /// <seealso cref="LeveneTestLocationMeasure"/>
        public LeveneTestLocationMeasure LocationMeasure
        {
            get { return meanType; }
            set { meanType = value; }
        }

        /// <summary>
        /// The numerator degrees of freedom (k - 1, where k is the number of samples).
        /// </summary>
        /// <value>A <see cref="System.Double"/> value.</value>
        public double NumeratorDegreesOfFreedom
        {
            // These values are read from the current Samples, not from the last calculation.
            get { return Samples.Count - 1; }
        }

        /// <summary>
        /// The denominator degrees of freedom (N - k, where N is the total number of observations).
        /// </summary>
        /// <value>A <see cref="System.Double"/> value.</value>
        public double DenominatorDegreesOfFreedom
        {
            get
            {
                int N = 0;
                foreach (NumericalVariable sample in Samples)
                {
                    N += sample.Length;
                }
                return N - Samples.Count;
            }
        }

        /// <summary>
        /// Calculates the statistic for this test.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // Calculate values to be used in linear model.
            double[] means = new double[Samples.Count];
            double[] errorMeans = new double[Samples.Count];
            double sum = 0.0;
            int N = 0;
            int iFactor = 0;
            foreach (NumericalVariable sample in Samples)
            {
                switch (meanType)
                {
                    case LeveneTestLocationMeasure.Mean:
                        means[iFactor] = sample.Mean;
                        break;
                    case LeveneTestLocationMeasure.Median:
                        means[iFactor] = sample.Median;
                        break;
                    case LeveneTestLocationMeasure.TrimmedMean:
                        // The trimmed-mean option always trims with a fixed fraction of 0.1.
                        means[iFactor] = sample.GetTrimmedMean(0.1);
                        break;
                    default:
                        // Any enum value not listed here throws, so a new location measure must be
                        // added to this switch.
                        ThrowHelper.ThrowInvalidOperation();
                        break;
                }
                double subSum = 0.0;
                for (int i = 0; i < sample.Length; i++)
                {
                    // The test is a one-way ANOVA on the absolute deviations from each group's
                    // center.
                    double d = System.Math.Abs(sample[i] - means[iFactor]);
                    subSum += d;
                }
                sum += subSum;
                N += sample.Length;
                // This is the mean absolute deviation of each group. An empty sample divides by
                // zero and gives NaN.
                errorMeans[iFactor] = subSum / sample.Length;
                iFactor++;
            }

            // The grand mean of all deviations is weighted by sample size, not the average of the
            // group means.
            double meanMean = sum / N;

            // Calculate linear model terms
            double ssbw = 0.0;
            double sswi = 0.0;
            iFactor = 0;
            foreach (NumericalVariable sample in Samples)
            {
                // The between-group sum of squares weights each group by its length.
                ssbw += sample.Length * (errorMeans[iFactor] - meanMean) * (errorMeans[iFactor] - meanMean);
                for (int i = 0; i < sample.Length; i++)
                {
                    // Deviations are recomputed rather than stored, trading time for memory; they
                    // must match the first pass exactly.
                    double d = System.Math.Abs(sample[i] - means[iFactor]);
                    sswi += ((d - errorMeans[iFactor]) * (d - errorMeans[iFactor]));
                }
                iFactor++;
            }

            // Calculate statistic and return result.
            Distribution = new FDistribution(Samples.Count - 1, N - Samples.Count);
            // W = ((N-k) SSB) / ((k-1) SSW). For 3 groups of 10 the result is compared with F(2,
            // 27). If all deviations equal their group means, SSW is zero and W is infinite or
            // NaN.
            return ((N - Samples.Count) * ssbw) / ((Samples.Count - 1) * sswi);
        }

        /// <summary>
        /// Summarizes the results of the test in a string format that can be used when
        /// presenting results in Help and Web pages etc.
        /// </summary>
        /// <param name="options">Summarization options.</param>
        /// <returns>A <see cref="System.String"/> value.</returns>
        public override string Summarize(Extreme.Mathematics.SummaryOptions options)
        {
            EnsureHasBeenRun();

            StringBuilder builder = new StringBuilder();
            builder.Append(string.Format(StringResources.GetString("statNumeratorDegreesOfFreedomParameter"), this.NumeratorDegreesOfFreedom));
            builder.Append(string.Format(StringResources.GetString("statDenominatorDegreesOfFreedomParameter"), this.DenominatorDegreesOfFreedom));
            builder.Append(this.SummarizeSimpleTest("F", options));

            return builder.ToString();
        }
    }
}
