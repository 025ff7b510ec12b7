using System;
using Extreme.Mathematics;
using Extreme.Statistics.Distributions;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents a one-sample Anderson-Darling test.
    /// </summary>
    public sealed class AndersonDarlingTest : OneSampleTest
    {
        /// <summary>
        /// NaN marks "not given"; the test then takes the parameter from the sample when the
        /// statistic is calculated.
        /// </summary>
        private double mean = double.NaN;
        private double standardDeviation = Double.NaN;

        #region Internal class

        /// <summary>
        /// Approximate null distribution of the statistic for a sample of the given length, used
        /// only for p-values.
        /// </summary>
        class AndersonDarlingDistribution : ContinuousDistribution
        {
            private int length;

            public AndersonDarlingDistribution(int length)
            {
                this.length = length;
            }

            /// <summary>
            /// Four piecewise exponential fits. Each branch is chosen on the adjusted x, so the
            /// adjustment must come before the range checks.
            /// </summary>
            public override double DistributionFunction(double x)
            {
                // An actual approximation is used, since the statistic does not
                // follow a particular distribution.

                // If the mean and the variance are not known, they also have to be
                // approximated from the data. This changes the distribution of the
                // statistic slightly. The variable is thus amended accordingly for
                // p-value calculation.
                x *= 1.0 + 0.75 / length + 2.25 / length / length;

                // Note, that there are errors in all approximations, and the formulas
                // from different sources for the ranges up to 0.6 do not agree among
                // themselves.

                if (x < 0.2)
                {
                    return Math.Exp(-13.436 + 101.14 * x - 223.73 * x * x);
                }
                else if (x < 0.34)
                {
                    return Math.Exp(-8.318 + 42.796 * x - 59.938 * x * x);
                }
                else if (x < 0.6)
                {
                    return 1 - Math.Exp(0.9177 - 4.279 * x - 1.38 * x * x);
                }
                else
                {
                    return 1 - Math.Exp(1.2937 - 5.709 * x + 0.0186 * x * x);
                }
            }

            /// <summary>
            /// Derivative of DistributionFunction branch by branch, so both must change together if
            /// a coefficient is edited. Example: for x &lt; 0.2 the factor 101.14 - 447.46x is the
            /// derivative of the exponent.
            /// </summary>
            public override double ProbabilityDensityFunction(double x)
            {
                // An actual approximation is used, since the statistic does not
                // follow a particular distribution.

                // If the mean and the variance are not known, they also have to be
                // approximated from the data. This changes the distribution of the
                // statistic slightly. The variable is thus amended accordingly for
                // p-value calculation.
                x *= 1.0 + 0.75 / length + 2.25 / length / length;

                // Note, that there are errors in all approximations, and the formulas
                // from different sources for the ranges up to 0.6 do not agree among
                // themselves.

                if (x < 0.2)
                {
                    return Math.Exp(-13.436 + 101.14 * x - 223.73 * x * x) * (
                        101.14 - 447.46 * x);
                }
                else if (x < 0.34)
                {
                    return Math.Exp(-8.318 + 42.796 * x - 59.938 * x * x) * (
                        42.796 - 119.876 * x);
                }
                else if (x < 0.6)
                {
                    return -Math.Exp(0.9177 - 4.279 * x - 1.38 * x * x) * (
                        -4.279 - 2.76 * x);
                }
                else
                {
                    return -Math.Exp(1.2937 - 5.709 * x + 0.0186 * x * x) * (
                        -5.709 + 2 * 0.0186 * x);
                }
            }

            /// <summary>
            /// Always throws an exception, since the mean is not defined.
            /// </summary>
            public override double Mean
            {
                get { throw new NotSupportedException(); }
            }

            /// <summary>
            /// Always throws an exception, since the variance is not defined.
            /// </summary>
            public override double Variance
            {
                get { throw new NotSupportedException(); }
            }
        }

        #endregion Internal class

        #region Constructors

        /// <summary>
        /// Initializes a new instance of <see cref="AndersonDarlingTest"/> with no
        /// underlying data.
        /// </summary>
        public AndersonDarlingTest()
            : base(null, HypothesisType.OneTailedUpper, 0.05, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of <see cref="AndersonDarlingTest"/> based
        /// on a given sample.
        /// </summary>
        /// <param name="sample">
        /// The sample on which the test is to be performed.
        /// </param>
        public AndersonDarlingTest(NumericalVariable sample)
            : base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
            // A null sample leaves both parameters NaN so they can be filled in later.
            if (!Object.ReferenceEquals(sample, null))
            {
                mean = sample.Mean;
                standardDeviation = sample.StandardDeviation;
            }
        }

        /// <summary>
        /// Initializes a new instance of <see cref="AndersonDarlingTest"/> based
        /// on a given sample.
        /// </summary>
        /// <param name="sample">
        /// The sample on which the test is to be performed.
        /// </param>
        /// <param name="mean">
        /// The <see cref="Mean"/>.
        /// </param>
        /// <param name="standardDeviation">
        /// The <see cref="StandardDeviation"/>.
        /// </param>
        public AndersonDarlingTest(NumericalVariable sample,
            double mean, double standardDeviation)
            : base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
            // A zero or negative standard deviation would make the reference normal distribution
            // meaningless.
            if (standardDeviation <= 0)
                throw new ArgumentOutOfRangeException("standardDeviation");
            this.mean = mean;
            this.standardDeviation = standardDeviation;
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Performs the actual test calculation.
        /// </summary>
        protected override double CalculateStatistic()
        {
            // The sample must be checked before its mean and standard deviation are read.
            if (Object.ReferenceEquals(Sample, null)) ThrowHelper.ThrowNoSample();
            if (Double.IsNaN(mean)) mean = Sample.Mean;
            if (Double.IsNaN(standardDeviation))
                standardDeviation = Sample.StandardDeviation;

            int sampleLength = Sample.Length;
            // The reference distribution depends on the sample length, so it is rebuilt on every
            // calculation.
            Distribution = new AndersonDarlingDistribution(sampleLength);

            double result = 0;

            NormalDistribution theoreticalDistribution =
                new NormalDistribution(mean, standardDeviation);

            // Transforms each observation in place to its normal CDF value; sorting the storage
            // array afterwards orders these probabilities.
            DenseVector x = (DenseVector)Sample.ToVector().MapInPlace(
                theoreticalDistribution.DistributionFunction);
            Array.Sort<double>(x.StorageArray);

            for (int i = 0; i < sampleLength; i++)
            {
                // Pairs the i-th smallest with the i-th largest probability. A probability of
                // exactly 0 or 1 makes the log infinite.
                double product = x[i] * (1 - x[sampleLength - 1 - i]);
                result -= (2 * i + 1) * Math.Log(product);
            }

            // A² = -n - (1/n) Σ (2i+1) ln(F(x_i)(1-F(x_{n-1-i}))), with i counted from zero.
            return -sampleLength + result / sampleLength;
        }

        /// <summary>
        /// Gets or sets the mean of the proposed normal distribution.
        /// </summary>
        public double Mean
        {
            get
            {
                // Reports the value that the calculation would use without storing it.
                if (Double.IsNaN(mean) && (Sample != null))
                    return Sample.Mean;

                return mean;
            }
            set
            {
                mean = value;
            }
        }

        /// <summary>
        /// Gets or sets the standard deviation of the proposed normal distribution.
        /// </summary>
        public double StandardDeviation
        {
            get
            {
                if (Double.IsNaN(standardDeviation) && (Sample != null))
                    return Sample.StandardDeviation;

                return standardDeviation;
            }
            set
            {
                standardDeviation = value;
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

            return String.Format("Number of observations: {0}", Sample.Length) +
                base.Summarize("A²", options);
        }

        #endregion
    }
}
