using System;
using System.Linq;
using System.Text;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// The F test tests whether two population variances are equal.
    /// </summary>
    /// <remarks>
    /// 	<para>The F test compares two variances by forming their ratio, which
    /// under the null hypothesis of equality of variances follows an F distribution. A two-sided or one-
    /// sided test is chosen by the user. Greater values of the test statistic lead to
    /// rejection of the null hypothesis of equality of variances.</para>
    /// 	<para>The assumptions made in the F-test are that the two populations have normal distributions
    /// with the same variances. In addition, the samples must be independent.</para>
    /// </remarks>
    public sealed class FTest : TwoSampleTest
    {
        double numeratorDegreesOfFreedom;
        double numeratorVariance;
        double denominatorDegreesOfFreedom;
        double denominatorVariance;

        /// <summary>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </summary>
        public FTest()
            :base(HypothesisType.OneTailedUpper)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </summary>
        /// <overloads>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </overloads>
        /// <param name="numeratorDegreesOfFreedom">The numerator degrees of freedom.</param>
        /// <param name="numeratorVariance">The numerator variance.</param>
        /// <param name="denominatorDegreesOfFreedom">The denominator degrees of freedom.</param>
        /// <param name="denominatorVariance">The denominator variance.</param>
        public FTest(double numeratorDegreesOfFreedom, double numeratorVariance,
            double denominatorDegreesOfFreedom, double denominatorVariance)
            : this(numeratorDegreesOfFreedom, numeratorVariance, denominatorDegreesOfFreedom, denominatorVariance, HypothesisType.OneTailedUpper)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </summary>
        /// <param name="numeratorDegreesOfFreedom">The numerator degrees of freedom.</param>
        /// <param name="numeratorVariance">The numerator variance.</param>
        /// <param name="denominatorDegreesOfFreedom">The denominator degrees of freedom.</param>
        /// <param name="denominatorVariance">The denominator variance.</param>
        /// <param name="hypothesisType">The alternative hypothesis.</param>
        public FTest(double numeratorDegreesOfFreedom, double numeratorVariance,
            double denominatorDegreesOfFreedom, double denominatorVariance,
            HypothesisType hypothesisType)
            : base(hypothesisType)
        {
            // Degrees of freedom must be at least 1 and variances non-negative; the property
            // setters enforce the same ranges.
            if (numeratorDegreesOfFreedom < 1) { throw new ArgumentOutOfRangeException("numeratorDegreesOfFreedom"); }
            if (numeratorVariance < 0) { throw new ArgumentOutOfRangeException("numeratorVariance"); }
            if (denominatorDegreesOfFreedom < 1) { throw new ArgumentOutOfRangeException("denominatorDegreesOfFreedom"); }
            if (denominatorVariance < 0) { throw new ArgumentOutOfRangeException("denominatorVariance"); }
            this.numeratorDegreesOfFreedom = numeratorDegreesOfFreedom;
            this.denominatorDegreesOfFreedom = denominatorDegreesOfFreedom;
            this.numeratorVariance = numeratorVariance;
            this.denominatorVariance = denominatorVariance;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </summary>
        public FTest(NumericalVariable sample1, NumericalVariable sample2)
            : this(sample1, sample2, HypothesisType.OneTailedUpper)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FTest"/> class.
        /// </summary>
        public FTest(NumericalVariable sample1, NumericalVariable sample2, HypothesisType hypothesisType)
            : base(sample1, sample2, hypothesisType, 0.05, null)
        { }

        /// <summary>
        /// Gets the upper tail probability for the specified ratio and degrees of freedom.
        /// </summary>
        /// <param name="ratio">The ratio.</param>
        /// <param name="numeratorDegreesOfFreedom">The numerator degrees of freedom.</param>
        /// <param name="denominatorDegreesOfFreedom">The denominator degrees of freedom.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        public static double GetUpperTailProbability(double ratio, double numeratorDegreesOfFreedom, double denominatorDegreesOfFreedom)
        {
            FDistribution distribution = new FDistribution(numeratorDegreesOfFreedom, denominatorDegreesOfFreedom);
            return distribution.SurvivorDistributionFunction(ratio);
        }

        protected override double CalculateStatistic()
        {
            // When samples are given, degrees of freedom and variances are always recomputed from
            // them, overriding any stored values. Without samples, the values from the constructor
            // or the setters are used.
            if (!object.ReferenceEquals(Sample1, null))
            {
                numeratorDegreesOfFreedom = Sample1.Length - 1;
                numeratorVariance = Sample1.Variance;
            }
            if (!object.ReferenceEquals(Sample2, null))
            {
                denominatorDegreesOfFreedom = Sample2.Length - 1;
                denominatorVariance = Sample2.Variance;
            }

            // The distribution depends on the current degrees of freedom, so it is rebuilt on
            // every calculation.
            Distribution = new FDistribution(numeratorDegreesOfFreedom, denominatorDegreesOfFreedom);
            // A zero denominator variance gives infinity, or NaN if both variances are zero.
            return numeratorVariance / denominatorVariance;
        }

        /// <summary>
        /// Gets or sets the numerator variance to be used for the test statistic.
        /// </summary>
        /// <value>The numerator variance.</value>
        public double NumeratorVariance
        {
            get { return numeratorVariance; }
            set
            {
                // Setting these values is refused while a sample supplies them, because
                // CalculateStatistic would overwrite them anyway.
                if (!object.ReferenceEquals(Sample1, null)) { throw NotSettableDueToSample("NumeratorVariance"); }
                if (value < 0) { throw new ArgumentOutOfRangeException("value"); }
                numeratorVariance = value;
            }
        }

        /// <summary>
        /// Gets or sets the denominator variance to be used for the test statistic.
        /// </summary>
        /// <value>The denominator variance.</value>
        public double DenominatorVariance
        {
            get { return denominatorVariance; }
            set
            {
                if (!object.ReferenceEquals(Sample2, null)) { throw NotSettableDueToSample("DenominatorVariance"); }
                if (value < 0) { throw new ArgumentOutOfRangeException("value"); }
                denominatorVariance = value;
            }
        }

        /// <summary>
        /// Gets or sets the numerator degrees of freedom to be used for the test statistic.
        /// </summary>
        /// <value>The numerator degrees of freedom.</value>
        public double NumeratorDegreesOfFreedom
        {
            get { return numeratorDegreesOfFreedom; }
            set
            {
                if (!object.ReferenceEquals(Sample1, null)) { throw NotSettableDueToSample("NumeratorDegreesOfFreedom"); }
                if (value < 1) { throw new ArgumentOutOfRangeException("value"); }
                numeratorDegreesOfFreedom = value;
            }
        }

        /// <summary>
        /// Gets or sets the denominator degrees of freedom to be used for the test statistic.
        /// </summary>
        /// <value>The denominator degrees of freedom.</value>
        public double DenominatorDegreesOfFreedom
        {
            get { return denominatorDegreesOfFreedom; }
            set
            {
                if (!object.ReferenceEquals(Sample2, null)) { throw NotSettableDueToSample("DenominatorDegreesOfFreedom"); }
                if (value < 1) { throw new ArgumentOutOfRangeException("value"); }
                denominatorDegreesOfFreedom = value;
            }
        }

        /// <summary>
        /// EnsureHasBeenRun runs first so that the degrees of freedom printed are those used by the
        /// last calculation.
        /// </summary>
        public override string Summarize(Extreme.Mathematics.SummaryOptions options)
        {
            EnsureHasBeenRun();

            StringBuilder builder = new StringBuilder();
            // Each parameter line is written ahead of the common F-test summary.
            builder.Append(string.Format(StringResources.GetString("statNumeratorDegreesOfFreedomParameter"), this.NumeratorDegreesOfFreedom));
            builder.Append(string.Format(StringResources.GetString("statDenominatorDegreesOfFreedomParameter"), this.DenominatorDegreesOfFreedom));
            builder.Append(this.SummarizeSimpleTest("F", options));

            return builder.ToString();
        }
    }
}
