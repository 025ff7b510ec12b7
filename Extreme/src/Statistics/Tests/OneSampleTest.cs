using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Serves as a base for all one-sample statistical hypothesis tests.
    /// </summary>
    /// <typeparam name="T">The type of sample that the test uses.</typeparam>
    public abstract class OneSampleTest<T> : HypothesisTest where T : Variable
    {
        /// <summary>
        /// Null until a sample is supplied, either through the full constructor or through the
        /// Sample property; the short constructor leaves it unset.
        /// </summary>
        private T sample;

        /// <summary>
        /// Constructs a new test with the specified type.
        /// </summary>
        /// <param name="hypothesisType">The type of test to perform.</param>
        protected OneSampleTest(HypothesisType hypothesisType) :
            base(hypothesisType, 0.05, null)
        {
            // Nothing to add.
        }

        /// <summary>
        /// Constructs a one-sample hypothesis test with the specified
        /// characteristics.
        /// </summary>
        /// <param name="sample">The sample to use in the hypothesis test.</param>
        /// <param name="hypothesisType">A value indicating whether the test is
        /// upper- or lower-tailed, or two-tailed.</param>
        /// <param name="significanceLevel">The maximum desired probability that
        /// the distribution is the source distribution.</param>
        /// <param name="distribution">The distribution to use for the test.</param>
        protected OneSampleTest(T sample, HypothesisType hypothesisType,
            double significanceLevel, ContinuousDistribution distribution) :
            base(hypothesisType, significanceLevel, distribution)
        {
            // Stored as given, with no null check here, so a derived test has to check for a
            // missing sample before it computes anything.
            this.sample = sample;
        }

        /// <summary>
        /// Gets or sets the data sample for the test.
        /// </summary>
        /// <value>A <see cref="NumericalVariable"/> or <see
        /// cref="CategoricalVariable"/> containing the variate
        /// values used by the statistical hypothesis test.</value>
        public T Sample
        {
            get { return sample; }
            set
            {
                // Comparison is by reference, because Variable is a class constraint. Assigning
                // the same instance again keeps any cached result.
                if (sample != value)
                {
                    // Reset is called before the field changes, so a result computed from the old
                    // sample is never reported against the new one.
                    Reset();
                    sample = value;
                }
            }
        }

    }

    /// <summary>
    /// Serves as a base for all one-sample statistical hypothesis tests on
    /// numerical data sets.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This type of statistical hypothesis test determines whether the variate
    /// values represented by a numerical variable sample are likely to be
    /// described by a given probability distribution.
    /// </para>
    /// </remarks>
    public abstract class OneSampleTest : OneSampleTest<NumericalVariable>
    {
        /// <summary>
        /// Constructs a new one-sample hypothesis test with the specified type.
        /// </summary>
        /// <param name="hypothesisType">The type of test to perform.</param>
        protected OneSampleTest(HypothesisType hypothesisType)
            : base(hypothesisType)
        {
            // Nothing to add.
        }

        /// <summary>
        /// Constructs a one-sample hypothesis test with the specified
        /// characteristics.
        /// </summary>
        /// <param name="sample">The sample to use in the hypothesis test.</param>
        /// <param name="hypothesisType">A value indicating whether the test is
        /// upper- or lower-tailed, or two-tailed.</param>
        /// <param name="significanceLevel">The maximum desired probability that
        /// the distribution is the source distribution.</param>
        /// <param name="distribution">The distribution to use for the test.</param>
        protected OneSampleTest(NumericalVariable sample, HypothesisType hypothesisType,
            double significanceLevel, ContinuousDistribution distribution) :
            base(sample, hypothesisType, significanceLevel, distribution)
        {
            // Nothing to add.
        }
    }
}
