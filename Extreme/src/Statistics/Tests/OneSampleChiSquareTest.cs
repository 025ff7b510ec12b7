using System;
using System.Linq;
using System.Text;
using Extreme.Statistics.Distributions;
using Extreme.Mathematics;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Tests whether a sample has a particular variance.
    /// </summary>
    /// <remarks>
    /// 	<para>The chi-square test calculates the test statistic using the formula
    /// <code>X2 = (n - 1)s / v</code>, where s is the sample variance and v is
    /// the test variance. Under the null hypothesis, the test statistic follows
    /// the chi-square distribution with n - 1 degrees of freedom.</para>
    /// 	<para>The two-tailed test rejects the null hypothesis if the
    /// sample variance is too large or too small, and the one-tailed tests
    /// only perform the corresponding one-sided test.</para>
    /// </remarks>
    public class OneSampleChiSquareTest : OneSampleTest
    {
        double variance;

        int sampleSize;
        double sampleVariance;

        int degreesOfFreedom;

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleChiSquareTest"/> class.
        /// </summary>
        public OneSampleChiSquareTest()
            :base(HypothesisType.TwoTailed)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleChiSquareTest"/> class.
        /// </summary>
        /// <overloads>
        /// Initializes a new instance of the <see cref="OneSampleChiSquareTest"/> class.
        /// </overloads>
        /// <param name="sample">The sample to compare variance to the value of.</param>
        /// <param name="variance">The variance.</param>
        public OneSampleChiSquareTest(NumericalVariable sample, double variance)
            : this(sample, variance, HypothesisType.TwoTailed)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleChiSquareTest"/> class.
        /// </summary>
        /// <param name="sample">The sample to compare variance to the value of.</param>
        /// <param name="variance">The variance to test for.</param>
        /// <param name="hypothesisType">The alternative hypothesis.</param>
        public OneSampleChiSquareTest(NumericalVariable sample, double variance, HypothesisType hypothesisType)
            : base(sample, hypothesisType, 0.05, null)
        {
            if (object.ReferenceEquals(sample, null)) { throw new ArgumentNullException("sample"); }
            this.variance = variance;
        }

        public OneSampleChiSquareTest(int sampleSize, double sampleVariance, double variance)
            : this(sampleSize, sampleVariance, variance, HypothesisType.TwoTailed)
        { }

        /// <summary>
        /// The summary-value constructors do no range checks, unlike the property setters.
        /// </summary>
        public OneSampleChiSquareTest(int sampleSize, double sampleVariance, double variance, HypothesisType hypothesisType)
            : base(hypothesisType)
        {
            this.sampleSize = sampleSize;
            this.sampleVariance = sampleVariance;
            this.variance = variance;
        }

        /// <summary>
        /// Gets the confidence interval for the variance.
        /// </summary>
        /// <param name="confidenceLevel">The confidence level.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        public override Extreme.Mathematics.Interval GetConfidenceInterval(double confidenceLevel)
        {
            if (confidenceLevel < 0 || confidenceLevel > 1) { throw new ArgumentOutOfRangeException("confidenceLevel"); }

            // The interval is (n-1)s^2 divided by the upper and lower chi-square quantiles. The
            // larger quantile gives the lower bound. It needs a sample, so it cannot be used with
            // the summary-value constructors.
            double temp = (Sample.Length - 1) * Sample.Variance;
            ChiSquareDistribution distribution = new ChiSquareDistribution(Sample.Length - 1);
            // At 95% confidence the quantiles used are 0.975 and 0.025.
            double low = temp / distribution.InverseDistributionFunction((1.0 + confidenceLevel) / 2.0);
            double high = temp / distribution.InverseDistributionFunction((1.0 - confidenceLevel) / 2.0);
            return new Interval(low, high);
        }

        /// <summary>
        /// Calculates the statistic for this test.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // A sample, when present, overrides the stored sample size and variance.
            if (!object.ReferenceEquals(Sample, null))
            {
                sampleSize = Sample.Length;
                sampleVariance = Sample.Variance;
            }
            // degreesOfFreedom is only set here, so DegreesOfFreedom reads 0 until the statistic
            // has been calculated.
            degreesOfFreedom = sampleSize - 1;
            Distribution = new ChiSquareDistribution(sampleSize - 1);
            // X2 = (n-1) s^2 / v. For n = 11, s^2 = 4 and v = 2 this gives 20, which is compared
            // with chi-square(10). A variance of 0 gives infinity.
            return (sampleSize - 1) * sampleVariance / variance;
        }

        /// <summary>
        /// Gets or sets the variance.
        /// </summary>
        /// <value>The variance.</value>
        public double Variance
        {
            get { return variance; }
            set
            {
                if (value < 0) { throw new ArgumentOutOfRangeException("value"); }
                variance = value;
            }
        }

        /// <summary>
        /// Gets the degrees of freedom.
        /// </summary>
        /// <value>The degrees of freedom.</value>
        public double DegreesOfFreedom
        {
            get { return degreesOfFreedom; }
        }

        /// <summary>
        /// Gets or sets the sampleVariance.
        /// </summary>
        /// <value>A <see cref="System.Double"/> value.</value>
        public double SampleVariance
        {
            // The getter reads the sample directly when one exists, so it can differ from the
            // value stored at the last calculation.
            get { return Sample == null ? sampleVariance : Sample.Variance; }
            set
            {
                if (!object.ReferenceEquals(Sample, null)) { throw NotSettableDueToSample("SampleVariance"); }
                if (value < 0) { throw new ArgumentOutOfRangeException("value"); }
                sampleVariance = value;
            }
        }

        /// <summary>
        /// Gets or sets the size of the sample.
        /// </summary>
        /// <value>The size of the sample.</value>
        public int SampleSize
        {
            get { return Sample == null ? sampleSize : Sample.Length; }
            set
            {
                // The sample size cannot be set while a sample defines it.
                if (!object.ReferenceEquals(Sample, null)) { throw NotSettableDueToSample("SampleSize"); }
                if (value < 1) { throw new ArgumentOutOfRangeException("value"); }
                sampleSize = value;
            }
        }

        public virtual string Summarize(Extreme.Mathematics.SummaryOptions options)
        {
            EnsureHasBeenRun();

            StringBuilder builder = new StringBuilder();
            builder.Append(string.Format(StringResources.GetString("statDegreesOfFreedomParameter"), this.DegreesOfFreedom));
            builder.Append(this.SummarizeSimpleTest("X2", options));

            return builder.ToString();
        }
    }
}
