using System;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents the Kolmogorov-Smirnov one-sample test of goodness of fit to a distribution.
    /// </summary>
    public sealed class OneSampleKolmogorovSmirnovTest : OneSampleTest
    {
        Func<double, double> distributionFunction;

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleKolmogorovSmirnovTest"/> class.
        /// </summary>
        public OneSampleKolmogorovSmirnovTest()
            : base(HypothesisType.OneTailedUpper)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleKolmogorovSmirnovTest"/> class.
        /// </summary>
        /// <param name="sample">The sample to test.</param>
        /// <param name="distributionFunction">The distribution function.</param>
        public OneSampleKolmogorovSmirnovTest(NumericalVariable sample, Func<double, double> distributionFunction)
            : base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
            if (object.ReferenceEquals(distributionFunction, null)) { throw new ArgumentNullException("distributionFunction"); }
            this.distributionFunction = distributionFunction;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="OneSampleKolmogorovSmirnovTest"/> class.
        /// </summary>
        /// <param name="sample">The sample to test.</param>
        /// <param name="distribution">The distribution.</param>
        public OneSampleKolmogorovSmirnovTest(NumericalVariable sample, ContinuousDistribution distribution)
            : base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
            if (object.ReferenceEquals(distribution, null)) { throw new ArgumentNullException("distribution"); }
            // Only the distribution's DistributionFunction delegate is kept, not the distribution
            // object.
            this.distributionFunction = distribution.DistributionFunction;
        }

        /// <summary>
        /// Calculates the statistic for this test.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // The parameterless constructor leaves both the sample and the function unset, so both
            // are checked here.
            if (object.ReferenceEquals(distributionFunction, null)) { throw NullException(); }
            if (object.ReferenceEquals(Sample, null)) { ThrowHelper.ThrowNoSample(); }

            // The limiting distribution is scaled by the square root of the sample size, so the
            // raw maximum difference serves as the statistic.
            Distribution = new KolmogorovSmirnovLimitDistribution(Sample.Length);

            // The D+ and D- tests combined
            double maxDifference = 0;
            // The sample is cloned before sorting so that the caller's variable keeps its order.
            NumericalVariable sample = (NumericalVariable)Sample.Clone();
            sample.Sort();
            double fDelta = 1.0 / sample.Length;
            double cumulative = 0;
            for (int i = 0; i < sample.Length; i++)
            {
                double cumulativeDistributionValue = distributionFunction(sample[i]);
                // The empirical CDF jumps at each point, so the model CDF is compared with both
                // the value just below the jump, i/n, and the value at it, (i+1)/n. This covers D-
                // and D+.
                double difference = System.Math.Abs(cumulativeDistributionValue - cumulative);
                if (difference > maxDifference) { maxDifference = difference; }
                // Adding the step repeatedly can build up rounding error. With n = 4 the steps are
                // 0, 0.25, 0.5, 0.75, 1.
                cumulative += fDelta;

                difference = System.Math.Abs(cumulativeDistributionValue - cumulative);
                if (difference > maxDifference) { maxDifference = difference; }
            }

            return maxDifference;
        }

        /// <summary>
        /// Gets or sets the cumulative distribution function.
        /// </summary>
        /// <value>The cumulative distribution function.</value>
        public Func<double, double> DistributionFunction
        {
            get { return distributionFunction; }
            set
            {
                if (object.ReferenceEquals(value, null)) { throw new ArgumentNullException("value"); }
                distributionFunction = value;
            }
        }

        /// <summary>
        /// Sets the distribution.
        /// </summary>
        /// <param name="distribution">The distribution.</param>
        public void SetDistribution(ContinuousDistribution distribution)
        {
            if (object.ReferenceEquals(distribution, null)) { throw new ArgumentNullException("distribution"); }
            this.distributionFunction = distribution.DistributionFunction;
        }
    }
}
