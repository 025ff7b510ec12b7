using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Serves as a base for all two-sample statistical hypothesis tests.
    /// </summary>
    /// <typeparam name="TSample">The sample type (numerical or categorical)
    /// of the variates being compared.</typeparam>
    /// <remarks>
    /// <para>
    /// This type of statistical hypothesis test determines whether variate values
    /// in one data sample (<see cref="TwoSampleTest{TSample}.Sample1"/>)
    /// are likely to originate from a source distribution that is different from
    /// another variate sample (<see cref="TwoSampleTest{TSample}.Sample2"/>).
    /// </para>
    /// </remarks>
    public abstract class TwoSampleTest<TSample> : HypothesisTest
        where TSample : Variable
    {
        /// <summary>
        /// Both samples stay null until they are set, either through the full constructor or
        /// through Sample1 and Sample2.
        /// </summary>
        private TSample sample1, sample2;

        /// <summary>
        /// Constructs a new two-sample hypothesis test with the specified <paramref name="hypothesisType"/>.
        /// </summary>
        /// <param name="hypothesisType">The type of hypothesis test.</param>
        protected TwoSampleTest(HypothesisType hypothesisType) :
            base(hypothesisType)
        {
            // Nothing to add.
        }

        /// <summary>
        /// Constructs a two-sample hypothesis test with the specified
        /// characteristics.
        /// </summary>
        /// <param name="sample1">The first sample to use in the hypothesis test.</param>
        /// <param name="sample2">The second sample to use in the hypothesis test.</param>
        /// <param name="hypothesisType">A value indicating whether the test is
        /// upper- or lower-tailed, or two-tailed.</param>
        /// <param name="significanceLevel">The maximum desired probability that
        /// the distribution is not the source distribution.</param>
        /// <param name="distribution">The distribution to use for the test.</param>
        protected TwoSampleTest(TSample sample1, TSample sample2, HypothesisType hypothesisType,
            double significanceLevel, ContinuousDistribution distribution) :
            base(hypothesisType, significanceLevel, distribution)
        {
            // Stored without null checks; each derived test has to verify both samples before it
            // uses them.
            this.sample1 = sample1;
            this.sample2 = sample2;
        }

        /// <summary>
        /// Gets or sets the first data sample for the test.
        /// </summary>
        /// <value>The variate values used by the statistical hypothesis test.</value>
        public TSample Sample1
        {
            get { return sample1; }
            set
            {
                // Equality is by reference. Only a different instance discards an earlier result,
                // through Reset.
                if (sample1 != value)
                {
                    // The reset comes first, so no cached statistic or p-value outlives the sample
                    // it was computed from.
                    Reset();
                    sample1 = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the second data sample for the test.
        /// </summary>
        /// <value>The variate values used by the statistical hypothesis test.</value>
        public TSample Sample2
        {
            get { return sample2; }
            set
            {
                // This mirrors Sample1. Changing either sample invalidates the whole test, because
                // the statistic depends on both.
                if (sample2 != value)
                {
                    Reset();
                    sample2 = value;
                }
            }
        }
    }

    /// <summary>
    /// Serves as a base for all two-sample statistical hypothesis tests on numerical data sets.
    /// </summary>
    public abstract class TwoSampleTest : TwoSampleTest<NumericalVariable>
    {
        /// <summary>
        /// Constructs a new two-sample hypothesis test with the specified hypothesis type.
        /// </summary>
        /// <param name="hypothesisType">The type of hypothesis test.</param>
        protected TwoSampleTest(HypothesisType hypothesisType) :
            base(hypothesisType)
        {
            // Nothing to add
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TwoSampleTest"/> class
        /// with the specified characteristics.
        /// </summary>
        /// <param name="sample1">The first data sample to use in the test.</param>
        /// <param name="sample2">The second data sample to use in the test.</param>
        /// <param name="hypothesisType">The type of hypothesis test to perform.</param>
        /// <param name="significanceLevel">The desired maximum probability of making a
        /// type I error (false rejection of the null hypothesis).</param>
        /// <param name="distribution">The probability distribution of the test
        /// statistic's random variable.</param>
        protected TwoSampleTest(NumericalVariable sample1, NumericalVariable sample2,
            HypothesisType hypothesisType, double significanceLevel,
            ContinuousDistribution distribution) :
            base(sample1, sample2, hypothesisType, significanceLevel, distribution)
        {
            // Nothing to add.
        }
    }
}
