using System;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Serves as a base for all multi-sample statistical hypothesis tests.
    /// </summary>
    /// <remarks>
    /// <para>
    /// This type of statistical hypothesis test determines whether numerical
    /// variate values represented by a collection of <see cref="NumericalVariable"/>
    /// objects are probably sampled from the same data source.
    /// </para>
    /// </remarks>
    public abstract class MultiSampleTest : HypothesisTest
	{
        /// <summary>
        /// The capacity is set to Int32.MaxValue, so the number of samples is not limited here.
        /// </summary>
        private VariableCollection samples = new VariableCollection (Int32.MaxValue);

        /// <summary>
        /// Constructs a new multi-sample hypothesis test with the specified
        /// hypothesis type.
        /// </summary>
        /// <param name="hypothesisType">The type of hypothesis test.</param>
        protected MultiSampleTest (HypothesisType hypothesisType) :
            base (hypothesisType)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="MultiSampleTest"/> class.
        /// </summary>
        /// <param name="samples">The data samples to use in the test.</param>
        /// <param name="hypothesisType">The hypothesis type.</param>
        /// <param name="significanceLevel">The significance level of the test.</param>
        /// <param name="distribution">The probability distribution to use for the
        /// test statistic.</param>
        protected MultiSampleTest (NumericalVariable [] samples, HypothesisType hypothesisType,
            double significanceLevel, ContinuousDistribution distribution) :
            base (hypothesisType, significanceLevel, distribution)
        {
            // A null array leaves the collection empty rather than throwing an exception.
            if (samples != null) this.samples.AddRange(samples);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MultiSampleTest"/> class.
        /// </summary>
        /// <param name="samples">The data samples to use in the test.</param>
        /// <param name="hypothesisType">The hypothesis type.</param>
        /// <param name="significanceLevel">The significance level of the test.</param>
        /// <param name="distribution">The probability distribution to use for the
        /// test statistic.</param>
        protected MultiSampleTest (VariableCollection samples, HypothesisType hypothesisType,
            double significanceLevel, ContinuousDistribution distribution) :
            base (hypothesisType, significanceLevel, distribution)
        {
            if (samples != null)
            {
                foreach (var item in samples)
                {
                    // Every item is checked before any is added, so a mixed collection is rejected
                    // without adding anything partially.
                    if (!(item is NumericalVariable))
                        throw new ArgumentException(StringResources.GetString("testNotNumerical"));
                }
                this.samples.AddRange(samples);
            }
        }

        /// <summary>
        /// Gets the collection of numerical samples used in the test.
        /// </summary>
        /// <value>The samples used in the test.</value>
        public VariableCollection Samples
        {
            // The collection itself is returned, so callers can add or remove samples in place
            // without going through a setter.
            get { return samples; }
        }
	}
}
