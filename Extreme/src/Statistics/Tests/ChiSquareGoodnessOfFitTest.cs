using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents a one-sample chi-square goodness of fit test.
    /// </summary>
    public sealed class ChiSquareGoodnessOfFitTest : OneSampleTest
    {

        int numberOfEstimatedParameters;
        Histogram actualHistogram, expectedHistogram;
        Distribution distribution;
        /// <summary>
        /// Bins with fewer expected counts than this are left out, since the chi-square
        /// approximation is poor for small counts.
        /// </summary>
        double inclusionThreshold = 5.0;

        /// <summary>
        /// Set only by CalculateStatistic, which is why the getter runs the test first.
        /// </summary>
        int degreesOfFreedom;

        #region Constructors

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a given sample and distribution.
        /// </summary>
        /// <param name="sample">
        /// The actual observations.
        /// </param>
        /// <param name="distribution">
        /// The distribution to test against.
        /// </param>
        public ChiSquareGoodnessOfFitTest(NumericalVariable sample,
            Distribution distribution)
            : this(sample, distribution, 0)
        {
        }

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a given sample and distribution.
        /// </summary>
        /// <param name="sample">The actual observations.</param>
        /// <param name="distribution">The distribution to test against.</param>
        /// <param name="numberOfEstimatedParameters">The number of distribution parameters estimated from the data.</param>
        public ChiSquareGoodnessOfFitTest(NumericalVariable sample,
            Distribution distribution, int numberOfEstimatedParameters)
             : base(sample, HypothesisType.OneTailedUpper, 0.05,
                new ChiSquareDistribution(1.0))
        {
            this.numberOfEstimatedParameters = numberOfEstimatedParameters;
            this.distribution = distribution;
        }

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a sample given by a histogram.
        /// </summary>
        /// <param name="histogram">The histogram of the actual observations.</param>
        /// <param name="distribution">The distribution to test against.</param>
        /// <param name="numberOfEstimatedParameters">The number of distribution parameters estimated from the data.</param>
        public ChiSquareGoodnessOfFitTest(Histogram histogram,
            Distribution distribution, int numberOfEstimatedParameters)
             : base(null, HypothesisType.OneTailedUpper, 0.05,
                new ChiSquareDistribution(1.0))
        {
            this.numberOfEstimatedParameters = numberOfEstimatedParameters;
            actualHistogram = histogram;
            this.distribution = distribution;
        }

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a given sample and distribution.
        /// </summary>
        /// <param name="histogram">The histogram of the actual observations.</param>
        /// <param name="distribution">The distribution to test against.</param>
        public ChiSquareGoodnessOfFitTest(Histogram histogram,
            Distribution distribution)
            : this(histogram, distribution, 0)
        {
            // Repeats what the chained constructor already assigned.
            this.actualHistogram = histogram;
            this.distribution = distribution;
        }

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a given sample and expected counts.
        /// </summary>
        /// <param name="actual">The histogram of the actual observations.</param>
        /// <param name="expected">The histogram of the expected counts.</param>
        public ChiSquareGoodnessOfFitTest(Histogram actual, Histogram expected)
            : base(HypothesisType.OneTailedUpper)
        {
            expectedHistogram = expected;
            actualHistogram = actual;
        }

        /// <summary>
        /// Initializes a new instance of <see cref="ChiSquareGoodnessOfFitTest"/>
        /// with a given sample and expected counts.
        /// </summary>
        /// <param name="sample">The actual observations.</param>
        /// <param name="expected">The histogram of the expected counts.</param>
        public ChiSquareGoodnessOfFitTest(NumericalVariable sample, Histogram expected)
            : base(HypothesisType.OneTailedUpper)
        {
            Sample = sample;
            this.expectedHistogram = expected;
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Performs the actual test calculation.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // A histogram given by the caller is used as it stands; otherwise one is built from
            // the sample.
            if (null == actualHistogram)
            {
                if (Object.ReferenceEquals(Sample, null)) ThrowHelper.ThrowNoSample();

                if (null == expectedHistogram)
                {
                    // Uses 40 equal bins over mean ± 6 standard deviations. Observations outside
                    // this range fall outside every bin.
                    double lowerBound = Sample.Mean - 6 * Sample.StandardDeviation;
                    double upperBound = Sample.Mean + 6 * Sample.StandardDeviation;
                    actualHistogram = new Histogram(lowerBound, upperBound, 40);
                }
                else
                {
                    // The actual histogram reuses the expected bounds so the bins can be matched
                    // by index below.
                    actualHistogram = new Histogram(expectedHistogram.GetBounds());
                }
                actualHistogram.Tabulate(Sample);
            }

            if (null == expectedHistogram)
            {
                if (distribution == null)
                    throw HypothesisTest.GetNoDistributionException();

                // Expected counts are scaled to the observed total, so both histograms share the
                // same sum.
                double totalCount = actualHistogram.TotalValue;

                expectedHistogram =
                    new Histogram(actualHistogram.GetBounds());

                DiscreteDistribution discreteDistribution =
                    distribution as DiscreteDistribution;
                ContinuousDistribution continuousDistribution =
                    distribution as ContinuousDistribution;

                if (!Object.ReferenceEquals(discreteDistribution, null))
                {
                    foreach (HistogramBin bin in actualHistogram.Bins)
                    {
                        int lowerBound;
                        // Clamping keeps an infinite or very large bound from overflowing the int
                        // conversion.
                        if (bin.LowerBound < Int32.MinValue)
                            lowerBound = Int32.MinValue;
                        else
                            lowerBound = (int)Math.Floor(bin.LowerBound);
                        int upperBound;
                        if (bin.UpperBound > Int32.MaxValue)
                            upperBound = Int32.MaxValue;
                        else
                            upperBound = (int)Math.Ceiling(bin.UpperBound);
                        // The expected count is the total times the probability of the integer
                        // range that covers the bin.
                        expectedHistogram.Increment(bin.LowerBound,
                            totalCount * discreteDistribution.Probability(
                            lowerBound, upperBound));
                    }
                }
                else
                {
                    // A distribution that is neither discrete nor continuous leaves the expected
                    // histogram empty, with all counts zero.
                    if (!Object.ReferenceEquals(continuousDistribution, null))
                    {
                        expectedHistogram = continuousDistribution.GetExpectedHistogram(
                            actualHistogram.GetBounds(), actualHistogram.TotalValue);
                    }
                }
            }
            int index = 0;
            int usedSegments = 0;

            double chiSquareValue = 0;

            foreach (HistogramBin actualBin in actualHistogram.Bins)
            {
                // Bins are paired by position, so both histograms must have the same number of
                // bins in the same order.
                HistogramBin expectedBin = expectedHistogram.Bins[index++];

                // Disregard infinite bins.
                if (Double.IsInfinity(actualBin.UpperBound - actualBin.LowerBound))
                {
                    continue;
                }

                double actualCount = actualBin.Value;
                double expectedCount = expectedBin.Value;

                // Disregard bins that are too small, because the chi-square
                // approximation will not work.
                if (expectedCount < inclusionThreshold)
                {
                    continue;
                }

                usedSegments++;
                double result = (actualCount - expectedCount) *
                    (actualCount - expectedCount) / expectedCount;
                chiSquareValue += result;
            }

            // Needs at least two more used bins than estimated parameters, so the degrees of
            // freedom stay at least 1.
            if (usedSegments <= numberOfEstimatedParameters + 1)
                throw new InsufficientDataException("There are not enough " +
                    "non-empty bins to perform a Chi-square test. Either add more " +
                    "observations or lower the inclusion threshold.");
            degreesOfFreedom = usedSegments
                - numberOfEstimatedParameters - 1;

            Distribution = new ChiSquareDistribution(degreesOfFreedom);
            return chiSquareValue;
        }

        /// <summary>
        /// Gets the remaining number of degrees of freedom.
        /// </summary>
        public int DegreesOfFreedom
        {
            get
            {
                EnsureHasBeenRun();
                return degreesOfFreedom;
            }
        }

        /// <summary>
        /// Gets or sets the threshold value for considering bins for inclusion in
        /// the test.
        /// </summary>
        public double InclusionThreshold
        {
            get { return inclusionThreshold; }
            set
            {
                // Zero is allowed, meaning every finite bin is included.
                if ((value < 0) || Double.IsNaN(value) || (Double.IsInfinity(value)))
                    throw new ArgumentOutOfRangeException("value");

                inclusionThreshold = value;
            }
        }

        /// <summary>
        /// Returns a <see cref="String"/> containing a textual summary of
        /// the findings of the test.
        /// </summary>
        /// <param name="options">
        /// A <see cref="SummaryOptions"/> value describing what is to be included
        /// in the summary.
        /// </param>
        /// <returns>
        /// A <see cref="String"/> that summarizes the test results.
        /// </returns>
        public override string Summarize(SummaryOptions options)
        {
            EnsureHasBeenRun();

            return String.Format("Degrees of freedom: {0}", degreesOfFreedom) +
                base.Summarize("χ²", options);
        }

        #endregion
    }
}
