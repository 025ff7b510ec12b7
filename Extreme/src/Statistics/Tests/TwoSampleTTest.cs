using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;
using Extreme.Statistics.TestArtifacts;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents a two-sample t-test.
    /// </summary>
    public sealed class TwoSampleTTest : TwoSampleTest
    {
        #region Fields
        /// <summary>
        /// Holds the hypothesized difference between the means, exposed as Difference.
        /// </summary>
        private double parameter;
        private VarianceAssumption varianceAssumption;
        private SamplePairing pairing;
        private int count1;
        private int count2;
        private double mean1;
        private double mean2;
        private double variance1;
        private double variance2;
        /// <summary>
        /// NaN until CalculateStatistic runs; afterwards it holds the degrees of freedom of the
        /// variant used.
        /// </summary>
        private double degreesOfFreedom = double.NaN;
        /// <summary>
        /// Set only as a side effect of CalculateStatistic.
        /// </summary>
        private Parameter differenceEstimate;
        #endregion // fields
        #region Constructors
        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class.
        /// </summary>
        public TwoSampleTTest()
            : base(HypothesisType.TwoTailed)
        {
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class from the sample statistics.
        /// </summary>
        /// <param name="count1">The number of observations in the first sample.</param>
        /// <param name="mean1">The mean of the first sample.</param>
        /// <param name="variance1">The variance of the first sample.</param>
        /// <param name="count2">The number of observations in the second sample.</param>
        /// <param name="mean2">The mean of the second sample.</param>
        /// <param name="variance2">The variance of the second sample.</param>
        public TwoSampleTTest(int count1, double mean1, double variance1, int count2,
            double mean2, double variance2)
            : base(HypothesisType.TwoTailed)
        {
            // Every sample needs at least two observations, because each variance and
            // degrees-of-freedom term divides by n - 1.
            if (count1 < 2)
                throw new ArgumentOutOfRangeException("count1");
            if (count2 < 2)
                throw new ArgumentOutOfRangeException("count2");
            if (variance1 <= 0)
                throw new ArgumentOutOfRangeException("variance1");
            if (variance2 <= 0)
                throw new ArgumentOutOfRangeException("variance2");
            this.count1 = count1;
            this.mean1 = mean1;
            this.variance1 = variance1;
            this.count2 = count2;
            this.mean2 = mean2;
            this.variance2 = variance2;
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class.
        /// </summary>
        /// <param name="sample1">The first of two samples.</param>
        /// <param name="sample2">The second of two samples.</param>
        /// <param name="difference">The hypothesized difference.</param>
        public TwoSampleTTest(NumericalVariable sample1, NumericalVariable sample2, double difference)
            : this(sample1, sample2, difference, SamplePairing.Unpaired, VarianceAssumption.None)
        {
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class.
        /// </summary>
        /// <param name="sample1">The first sample.</param>
        /// <param name="sample2">The second sample.</param>
        public TwoSampleTTest(NumericalVariable sample1, NumericalVariable sample2)
            : this(sample1, sample2, 0, SamplePairing.Unpaired, VarianceAssumption.None)
        {
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class.
        /// </summary>
        /// <param name="sample1">The first of two samples.</param>
        /// <param name="sample2">The second of two samples.</param>
        /// <param name="difference">The hypothesized difference.</param>
        /// <param name="pairing">Determines whether the samples are dependent or independent.</param>
        /// <param name="varianceAssumption">Determines whether the two populations are assumed
        /// to have equal variances.</param>
        /// <exception cref="DimensionMismatchException">
        /// The paired sample test was specified, but the samples have different number of observations.</exception>
        public TwoSampleTTest(NumericalVariable sample1, NumericalVariable sample2, double difference,
            SamplePairing pairing, VarianceAssumption varianceAssumption)
            : base(sample1, sample2, HypothesisType.TwoTailed, 0.05, null)
        {
            // For paired data the observations must match one-to-one, so the lengths must be
            // equal. Null samples are checked separately by the overload that requires them.
            if (sample1 is not null && sample2 is not null)
                if (pairing == SamplePairing.Paired && sample1.Length != sample2.Length)
                    throw new DimensionMismatchException(DimensionType.Length, "sample1",
                        DimensionType.Length, "sample2");
            this.pairing = pairing;
            this.parameter = difference;
            this.varianceAssumption = varianceAssumption;
        }

        /// <summary>
        /// Initializes a new instance of the TwoSampleTTest class.
        /// </summary>
        /// <param name="sample1">The first of two samples.</param>
        /// <param name="sample2">The second of two samples.</param>
        /// <param name="pairing">Determines whether the samples are dependent or independent.</param>
        /// <param name="varianceAssumption">Determines whether the two populations are assumed
        /// to have equal variances.</param>
        /// <exception cref="ArgumentNullException">
        /// Either <B>sample1</B> or <B>sample2</B> is null.</exception>
        /// <exception cref="DimensionMismatchException">
        /// The paired sample test was specified, but the samples have different number of observations.</exception>
        public TwoSampleTTest(NumericalVariable sample1, NumericalVariable sample2, 
            SamplePairing pairing, VarianceAssumption varianceAssumption)
            : this(sample1, sample2, 0, pairing, varianceAssumption)
        {
            // These checks run only after the chained constructor has already accepted the nulls.
            if (sample1 is null)
                throw new ArgumentNullException("sample1");
            if (sample2 is null)
                throw new ArgumentNullException("sample2");
        }
        #endregion // constructors
        #region Properties

        /// <summary>
        /// Gets or sets the hypothesized difference between the means of the two samples.
        /// </summary>
        public double Difference
        {
            get { return parameter; }
            set
            {
                if (parameter != value)
                    Reset();
                parameter = value;
            }
        }

        /// <summary>
        /// Gets or sets a value that specifies whether the two samples are paired (dependent) or unpaired
        /// (independent).
        /// </summary>
        public SamplePairing Pairing
        {
            get { return pairing; }
            set
            {
                if (!(value == SamplePairing.Paired || value == SamplePairing.Unpaired))
                    throw new ArgumentOutOfRangeException("value");
                if (pairing != value)
                    Reset();
                pairing = value;
            }
        }

        /// <summary>
        /// Gets or sets the variance assumption that determines whether the two populations
        /// are assumed to have equal variances.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        public VarianceAssumption VarianceAssumption
        {
            get { return varianceAssumption; }
            set
            {
                if (!(value == VarianceAssumption.AssumeEqual ||
                    value == VarianceAssumption.None))
                    throw new ArgumentOutOfRangeException("value");
                // A changed assumption alters both the degrees of freedom and the standard error,
                // so earlier results are discarded. Setting the same value keeps them.
                if (varianceAssumption != value)
                    Reset();
                varianceAssumption = value;
            }
        }

        /// <summary>
        /// Gets or sets the number of observations in the first sample.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the first sample has been provided.</exception>
        public int Count1
        {
            get { return count1; }
            set
            {
                if (Sample1 is not null)
                    throw NotSettableDueToSample("Count1");
                // Two or more observations are required, matching the constructor and the
                // InsufficientDataException check.
                if (value <= 1)
                    throw new ArgumentOutOfRangeException("value");
                count1 = value;
            }
        }
        /// <summary>
        /// Gets or sets the mean of the first sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the first sample has been provided.</exception>
        public double Mean1
        {
            get { return mean1; }
            set
            {
                if (Sample1 is not null)
                    throw NotSettableDueToSample("Mean1");
                mean1 = value;
            }
        }
        /// <summary>
        /// Gets or sets the variance of the first sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the first sample has been provided.</exception>
        public double Variance1
        {
            get { return variance1; }
            set
            {
                if (Sample1 is not null)
                    throw NotSettableDueToSample("Variance1");
                variance1 = value;
            }
        }
        /// <summary>
        /// Gets or sets the number of observations in the second sample.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The specified value is invalid.</exception>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the second sample has been provided.</exception>
        public int Count2
        {
            get { return count2; }
            set
            {
                if (Sample2 is not null)
                    throw NotSettableDueToSample("Count2");
                if (value <= 1)
                    throw new ArgumentOutOfRangeException("value");
                count2 = value;
            }
        }
        /// <summary>
        /// Gets or sets the mean of the second sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the second sample has been provided.</exception>
        public double Mean2
        {
            get { return mean2; }
            set
            {
                if (Sample2 is not null)
                    throw NotSettableDueToSample("Mean2");
                mean2 = value;
            }
        }
        /// <summary>
        /// Gets or sets the variance of the second sample.
        /// </summary>
        /// <exception cref="InvalidOperationException">
        /// The sample data for the second sample has been provided.</exception>
        public double Variance2
        {
            get { return variance2; }
            set
            {
                if (Sample2 is not null)
                    throw NotSettableDueToSample("Variance2");
                variance2 = value;
            }
        }
        /// <summary>
        /// Gets the degrees of freedom associated with this test.
        /// </summary>
        public double DegreesOfFreedom
        {
            get { return degreesOfFreedom; }
        }

        /// <summary>
        /// Gets a parameter approximating the difference of the population means.
        /// </summary>
        /// <returns>A parameter object that represents the difference of means of the two
        /// populations. Depending on whether the equal variances are assumed, this
        /// may be calculated using a t-distribution or a normal distribution.</returns>
        public Parameter GetDifferenceEstimate()
        {
            // Reading Statistic forces the calculation, which is what fills differenceEstimate;
            // the value itself is not used.
            double test = Statistic;
            return differenceEstimate;
        }
        #endregion // properties
        #region Methods
        /// <summary>
        /// In a derived class, calculates the value of the test statistic.
        /// </summary>
        /// <returns>A double-precision floating-point number that represents the value
        /// of the test statistic.</returns>
        /// <exception cref="InsufficientDataException">
        /// The sample contains fewer than two observations.</exception>
        protected override double CalculateStatistic()
        {
            double value;
            double t;
            NumericalVariable difference;
            double denominator;
            // Attached samples overwrite the summary fields, so after a run the getters report the
            // values computed from the data.
            if (Sample1 is not null)
            {
                count1 = Sample1.Length;
                mean1 = Sample1.Mean;
                variance1 = Sample1.Variance;
            }
            if (Sample2 is not null)
            {
                count2 = Sample2.Length;
                mean2 = Sample2.Mean;
                variance2 = Sample2.Variance;
            }
            if (count1 < 2)
                throw new InsufficientDataException(2, count1);
            if (count2 < 2)
                throw new InsufficientDataException(2, count2);
            // This is the default distribution; every branch below replaces it with one that has
            // the correct degrees of freedom.
            Distribution = new StudentTDistribution(count1 + count2 - 2);
            if (pairing == SamplePairing.Paired)
            {
                if (Sample1 is null || Sample2 is null)
                    ThrowHelper.ThrowInvalidOperation();
                if (count1 != count2)
                    throw new DimensionMismatchException(DimensionType.Length,
                          "Sample1", DimensionType.Length, "Sample2");
                // The paired test is a one-sample t-test on the differences Sample1 - Sample2,
                // with n - 1 degrees of freedom.
                degreesOfFreedom = count1 - 1;
                difference = Sample1 - Sample2;
                Distribution = new StudentTDistribution(degreesOfFreedom);
                t = difference.Mean;
                denominator = difference.StandardDeviation / Math.Sqrt(count1);
            }
            else
            {
                t = mean1 - mean2;
                if (varianceAssumption == VarianceAssumption.AssumeEqual)
                {
                    degreesOfFreedom = count1 + count2 - 2;
                    Distribution = new StudentTDistribution(degreesOfFreedom);
                    // The pooled variance weights each variance by its own degrees of freedom. For
                    // example, n1 = 5 with variance 4 and n2 = 7 with variance 9 give (16 + 54) /
                    // 10 = 7.
                    double pooledVariance = ((count1 - 1) * variance1 + (count2 - 1) * variance2) / degreesOfFreedom;
                    denominator = Math.Sqrt(pooledVariance * (1.0 / count1 + 1.0 / count2));
                }
                else
                {
                    // Satterthwaite's approximation of the degrees of freedom:
                    double var1DivN = (variance1 / count1);
                    double var2DivN = (variance2 / count2);
                    double varSum = var1DivN + var2DivN;
                    // Non-integer degrees of freedom are expected here. For example, variance1/n1
                    // = variance2/n2 = 1 with n1 = n2 = 11 give 4 / (0.1 + 0.1) = 20.
                    degreesOfFreedom = (varSum * varSum) /
                        ((var1DivN * var1DivN) / (count1 - 1) + (var2DivN * var2DivN) / (count2 - 1));
                    denominator = Math.Sqrt(var1DivN + var2DivN);
                    Distribution = new StudentTDistribution(degreesOfFreedom);
                }
            }
            // The estimate uses the difference, its standard error and the chosen distribution
            // before the hypothesized difference is subtracted.
            differenceEstimate = new Parameter("diff", null, t, denominator, Distribution);
            // The statistic is t = (d - Δ0) / SE, where d is mean1 - mean2 or the mean of the
            // pairwise differences.
            value = (t - parameter) / denominator;
            return value;
        }
        #endregion
        #region Formatting
        /// <summary>
        /// Gets a string representation of the test summary.
        /// </summary>
        /// <param name="options">A value that specifies which information to include in the summary.</param>
        /// <returns>A string representation of the summary.</returns>
        public override string Summarize(SummaryOptions options)
        {
            this.EnsureHasBeenRun();
            string s = string.Empty;
            // Sample1 is not null in paired mode, because CalculateStatistic rejects paired data
            // without samples and EnsureHasBeenRun ensures it has run.
            s += pairing == SamplePairing.Paired ?
                $"Number of samples: {Sample1.Length}" :
                $"Number of samples: {Count1}, {Count2}";
            s += $"Samples means: {Mean1}, {Mean2}";
            s += $"Degrees of freedom: {DegreesOfFreedom}";
            s += $"Expected difference: {Difference}";
            s += $"Actual difference: {Mean1 - Mean2}";
            s += GetSummaryBase("t", "difference", Difference, options);
            return s;
        }
        #endregion // formatting
    }
}
