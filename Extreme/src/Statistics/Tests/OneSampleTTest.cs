using System;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.TestArtifacts;
using Extreme.Mathematics;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents the one-sample t-test.
    /// </summary>
    public sealed class OneSampleTTest : OneSampleTest
    {

        #region Fields
        /// <summary>
        /// Hypothesized population mean; zero unless a constructor or the Mean setter supplies
        /// another value.
        /// </summary>
        double mean = 0;
        /// <summary>
        /// NaN marks summary statistics that have not been supplied yet; they are used only when no
        /// sample is attached.
        /// </summary>
        double sampleMean = double.NaN, sampleStandardDeviation = double.NaN;
        int sampleSize;
        #endregion // fields
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the OneSampleTTest class.
        /// </summary>
        public OneSampleTTest()
            : base(HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleTTest class from summary statistics.
        /// </summary>
        /// <param name="sampleMean">The mean of the sample.</param>
        /// <param name="sampleStandardDeviation">The standard deviation of the sample.</param>
        /// <param name="sampleSize">The number of observations in the sample.</param>
        /// <param name="mean">The true mean of the underlying distribution.</param>
        public OneSampleTTest(double sampleMean, double sampleStandardDeviation, int sampleSize, double mean)
            : this(sampleMean, sampleStandardDeviation, sampleSize, mean,
            Tests.HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleTTest class from summary statistics.
        /// </summary>
        /// <param name="sampleMean">The mean of the sample.</param>
        /// <param name="sampleStandardDeviation">The standard deviation of the sample.</param>
        /// <param name="sampleSize">The number of observations in the sample.</param>
        /// <param name="mean">The true mean of the underlying distribution.</param>
        /// <param name="hypothesisType">One of the enumeration members that specifies the direction 
        /// of the alternative hypothesis.</param>
        public OneSampleTTest(double sampleMean, double sampleStandardDeviation, int sampleSize,
            double mean, HypothesisType hypothesisType)
            : base(null, hypothesisType, 0.05, null)
        {
            // Summary statistics are stored without range checks here, unlike the property
            // setters, so a negative deviation or a zero size is only caught by the arithmetic in
            // CalculateStatistic.
            this.sampleMean = sampleMean;
            this.sampleSize = sampleSize;
            this.sampleStandardDeviation = sampleStandardDeviation;
            this.mean = mean;
            
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleTTest class.
        /// </summary>
        /// <param name="data">The sample observations.</param>
        /// <param name="mean">The true mean of the underlying distribution.</param>
        public OneSampleTTest(NumericalVariable data, double mean)
            : this(data, mean, Tests.HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleTTest class.
        /// </summary>
        /// <param name="data">The sample observations.</param>
        /// <param name="mean">The true mean of the underlying distribution.</param>
        /// <param name="hypothesisType">One of the enumeration members that specifies the direction 
        /// of the alternative hypothesis.</param>
        public OneSampleTTest(NumericalVariable data, double mean, HypothesisType hypothesisType)
            : base(data, hypothesisType, 0.05, null)
        {
            this.mean = mean;
            
        }
        #endregion // constructors
        #region Properties

        /// <summary>
        /// Gets the confidence interval for the specified confidence level under the 
        /// assumption that this test has been performed on the corresponding sample.
        /// </summary>
        /// <param name="confidenceLevel">The asymptotic probability that the calculated interval 
        /// will include the true value.</param>
        /// <returns>A two-sided confidence interval with the property that the value 
        /// of the true mean parameter will lie within the interval with the probability specified.</returns>
        public override Interval GetConfidenceInterval(double confidenceLevel)
        {
            // The level is a probability, so it must lie in [0, 1]; for example 0.95 gives a 95%
            // interval.
            if (confidenceLevel < 0 || confidenceLevel > 1)
                throw new ArgumentOutOfRangeException("confidenceLevel");
            // Without a sample, the interval is built from the stored summary figures with n - 1
            // degrees of freedom. For example, mean 10, standard deviation 2 and n = 16 give a
            // standard error of 2/4 = 0.5 with 15 degrees of freedom.
            if (Sample is null)
                return StudentTDistribution.GetConfidenceInterval(sampleMean, sampleStandardDeviation / Math.Sqrt(sampleSize), confidenceLevel, sampleSize - 1);
            else
                return StudentTDistribution.GetConfidenceInterval(Sample.Mean,
                    Sample.StandardDeviation / Math.Sqrt(Sample.Length), confidenceLevel, Sample.Length - 1);
        }
        #endregion
        #region Methods
        /// <summary>
        /// In a derived class, calculates the value of the test statistic.
        /// </summary>
        /// <returns>A double-precision floating-point number that represents the value
        /// of the test statistic.</returns>
        protected override double CalculateStatistic()
        {
            // Raw data takes precedence, and the fields are refreshed from it so that the summary
            // getters and later intervals agree with the sample.
            if (Sample is not null)
            {
                sampleSize = Sample.Length;
                sampleMean = Sample.Mean;
                sampleStandardDeviation = Sample.StandardDeviation;
            }
            // The distribution must be set before the statistic is returned, because the base
            // class uses it to turn the statistic into a probability.
            Distribution = new StudentTDistribution(sampleSize - 1);
            double sqrtSampleLength = Math.Sqrt(sampleSize);
            // The statistic is t = (x̄ - μ0) / (s / √n). For example, x̄ = 10.5, μ0 = 10, s = 2
            // and n = 16 give t = 0.5 / 0.5 = 1. A zero deviation gives an infinite or NaN
            // statistic.
            return (sampleMean - mean) / (sampleStandardDeviation / sqrtSampleLength);
        }

        /// <summary>
        /// Gets or sets the hypothesized value of the mean parameter.
        /// </summary>
        public double Mean
        {
            get { return mean; }
            set
            {
                // Unfortunately, we must assume that the user is changing the
                // hypothesized mean and hence we must recalculate everything.
                Reset();
                // The value is assigned after Reset, so the cleared state cannot discard the
                // new hypothesized mean.
                mean = value;
            }
        }
        /// <summary>
        /// Gets or sets the mean of the sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data has been provided.</exception>
        public double SampleMean
        {
            // An attached sample always wins over the stored field, so this getter never returns
            // stale summary values.
            get { return Sample is null ? sampleMean : Sample.Mean; }
            set
            {
                if (Sample is not null)
                    throw NotSettableDueToSample("SampleMean");
                Reset();
                sampleMean = value;
            }
        }
        /// <summary>
        /// Gets or sets the standard deviation of the sample.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        /// <exception cref="InvalidOperationException">
        /// The sample data has been provided.</exception>
        public double SampleStandardDeviation
        {
            get { return Sample is null ? sampleStandardDeviation : Sample.StandardDeviation; }
            set
            {
                if (Sample is not null)
                    throw NotSettableDueToSample("SampleStandardDeviation");
                // Zero is accepted even though it makes the statistic divide by zero; only
                // negative values are rejected.
                if (value < 0)
                    throw new ArgumentOutOfRangeException("value");
                Reset();
                sampleStandardDeviation = value;
            }
        }
        /// <summary>
        /// Gets or sets the number of observations corresponding to the specified sample.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        /// <exception cref="InvalidOperationException">
        /// The sample data has been provided.</exception>
        public int SampleSize
        {
            get { return Sample is null ? sampleSize : Sample.Length; }
            set
            {
                if (Sample is not null)
                    throw NotSettableDueToSample("SampleSize");
                // At least one observation is required, but n = 1 gives zero degrees of freedom.
                if (value < 1)
                    throw new ArgumentOutOfRangeException("value");
                Reset();
                sampleSize = value;
            }
        }
        #endregion // methods

        /// <summary>
        /// Gets a string representation of the test summary.
        /// </summary>
        /// <param name="options">A value that specifies which information to include in the summary.</param>
        /// <returns>A string representation of the summary.</returns>
        public override string Summarize(SummaryOptions options)
        {
            this.EnsureHasBeenRun();
            // The symbol depends only on whether the hypothesized mean is zero.
            string muSymbol = mean == 0 ? "t" : "μ";
            string s = $"Mean value: {SampleMean}";
            // The cast holds because CalculateStatistic always assigns a StudentTDistribution, and
            // EnsureHasBeenRun guarantees that it has run.
            s += $"Degrees of freedom: {((StudentTDistribution)Distribution).DegreesOfFreedom}";
            s += GetSummaryBase("t", muSymbol, mean, options);
            return s;
        }
    }
}
