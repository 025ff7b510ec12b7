using System;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.TestArtifacts;
using Extreme.Mathematics;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Performs a hypothesis test based on the standard normal distribution.
    /// </summary>
    public sealed class OneSampleZTest : OneSampleTest
    {
        #region Private Fields
        /// <summary>
        /// The population standard deviation defaults to 1, which is the standard normal scale.
        /// </summary>
        double populationMean, populationStandardDeviation = 1;
        int sampleSize;
        /// <summary>
        /// NaN marks a sample mean that has not been supplied; CalculateStatistic checks for it
        /// when no sample is attached.
        /// </summary>
        double sampleMean = double.NaN;
        #endregion // fields
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the OneSampleZTest class from summary data.
        /// </summary>
        /// <param name="sampleMean">The mean of the sample.</param>
        /// <param name="sampleSize">The number of observations.</param>
        /// <param name="populationMean">The mean of the population.</param>
        /// <param name="populationStandardDeviation">The standard deviation of the population.</param>
        public OneSampleZTest(double sampleMean, int sampleSize, double populationMean,
            double populationStandardDeviation)
            : this(sampleMean, sampleSize, populationMean, populationStandardDeviation,
            Tests.HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleZTest class from summary data.
        /// </summary>
        /// <param name="sampleMean">The mean of the sample.</param>
        /// <param name="sampleSize">The number of observations.</param>
        /// <param name="populationMean">The mean of the population.</param>
        /// <param name="populationStandardDeviation">The standard deviation of the population.</param>
        /// <param name="hypothesisType">One of the enumeration members that specifies the direction 
        /// of the alternative hypothesis.</param>
        public OneSampleZTest(double sampleMean, int sampleSize, double populationMean,
            double populationStandardDeviation, HypothesisType hypothesisType)
            : base(null, hypothesisType, 0.05, null)
        {
            // The arguments are stored without validation; the sample size is checked only when
            // the statistic is calculated.
            this.populationMean = populationMean;
            this.populationStandardDeviation = populationStandardDeviation;
            this.sampleMean = sampleMean;
            this.sampleSize = sampleSize;
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleZTest class.
        /// </summary>
        public OneSampleZTest()
            : base(Tests.HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleZTest class.
        /// </summary>
        /// <param name="data">The sample observations.</param>
        /// <param name="populationMean">The mean of the population.</param>
        /// <param name="populationStandardDeviation">The standard deviation of the population.</param>
        public OneSampleZTest(NumericalVariable data, double populationMean,
            double populationStandardDeviation)
            : this(data, populationMean, populationStandardDeviation, HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the OneSampleZTest class.
        /// </summary>
        /// <param name="data">The sample observations.</param>
        /// <param name="populationMean">The mean of the population.</param>
        /// <param name="populationStandardDeviation">The standard deviation of the population.</param>
        /// <param name="hypothesisType">One of the enumeration members that specifies the direction 
        /// of the alternative hypothesis.</param>
        public OneSampleZTest(NumericalVariable data, double populationMean,
            double populationStandardDeviation, HypothesisType hypothesisType)
            : base(data, hypothesisType, 0.05, null)
        {
            this.populationMean = populationMean;
            this.populationStandardDeviation = populationStandardDeviation;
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
            if (confidenceLevel < 0 || confidenceLevel > 1)
                throw new ArgumentOutOfRangeException("confidenceLevel");
            // The interval uses the known population deviation, not the sample's own, so no
            // degrees of freedom are involved. For example, σ = 3 and n = 9 give a standard error
            // of 1.
            if (Sample is null)
                return NormalDistribution.GetConfidenceInterval(sampleMean, populationStandardDeviation /
                    Math.Sqrt(sampleSize), confidenceLevel);
            else
                return NormalDistribution.GetConfidenceInterval(Sample.Mean,
                    populationStandardDeviation / Math.Sqrt(Sample.Length), confidenceLevel);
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
            // Summary mode needs both a mean and a positive count before dividing by √n.
            if (Sample is null)
            {
                if (Double.IsNaN(sampleMean))
                    ThrowHelper.ThrowInvalidOperation();
                if (sampleSize < 1)
                    throw InvalidDataException();
            }
            else
            {
                sampleSize = Sample.Length;
                sampleMean = Sample.Mean;
            }
            // Because σ is treated as known, the reference distribution is always the standard
            // normal, whatever the sample size.
            Distribution = NormalDistribution.Standard;
            double sqrtSampleLength = Math.Sqrt(sampleSize);
            // The statistic is z = (x̄ - μ0) / (σ / √n). For example, x̄ = 52, μ0 = 50, σ = 6 and
            // n = 36 give z = 2 / 1 = 2.
            return (sampleMean - populationMean) / (populationStandardDeviation / sqrtSampleLength);
        }

        /// <summary>
        /// Gets or sets the hypothesized value of the population mean.
        /// </summary>
        public double PopulationMean
        {
            get { return populationMean; }
            set
            {
                Reset();
                populationMean = value;
            }
        }

        /// <summary>
        /// Gets or sets the value of the population standard deviation.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        public double PopulationStandardDeviation
        {
            get { return populationStandardDeviation; }
            set
            {
                // Zero passes this check and then produces a zero denominator in the statistic.
                if (value < 0)
                    throw new ArgumentOutOfRangeException("value");
                Reset();
                populationStandardDeviation = value;
            }
        }
        /// <summary>
        /// Gets or sets the mean of the sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data has been provided.</exception>
        public double SampleMean
        {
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
        /// Gets or sets the number of observations corresponding to the sample on which the 
        /// test is performed.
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
            string s = $"Number of observations: {SampleSize}";
            s += $"Sample mean = {SampleMean}";
            s += GetSummaryBase("z", "μ", populationMean, options);
            return s;
        }
    }
}
