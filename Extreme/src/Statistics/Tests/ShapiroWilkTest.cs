/*
 * Computes the Shapiro-Wilk W statistic for one sample and attaches an approximate null
 * distribution for its p-value. CalculateStatistic sorts the data, builds half a set of
 * coefficients from standard normal quantiles with polynomial corrections to the extreme ones, and
 * takes W as the squared correlation between the scaled sorted data and the signed coefficients.
 * It then stores a ShapiroWilkDistribution for the same sample size in Distribution. The
 * coefficients from the last run stay in a field, and Summarize needs a completed run.
 */
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Curves;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics.Tests
{
    /// <summary>
    /// Represents a Shapiro-Wilk test.
    /// </summary>
    public sealed class ShapiroWilkTest : OneSampleTest
    {
        /// <summary>
        /// Holds length / 2 coefficients from the last run; the loops below mirror them with a sign
        /// change for the upper half of the sorted data.
        /// </summary>
        private double[] regressionCoefficients;

        #region Internal class

        /// <summary>
        /// Maps W to a standard normal value: an arcsine form when there are 3 observations,
        /// otherwise a log transform of 1 - W shifted by correctionConst and scaled by
        /// normalizingConst.
        /// </summary>
        class ShapiroWilkDistribution : ContinuousDistribution
        {
            int length;
            double normalizingConst = 1;
            double correctionConst = 0;

            public ShapiroWilkDistribution(int length)
            {
                this.length = length;

                // For 3 observations the constants keep their defaults of 1 and 0, which are never
                // read because DistributionFunction returns early.
                if (length == 3)
                {
                    // Parameters in this special case are handled separately.
                }
                else if (length <= 11)
                {
                    // Sizes 4 to 11 use cubics in the sample size itself.
                    correctionConst = 0.544 + length * (-0.39978 + length *
                        (0.025054 - length * 0.0006714));
                    normalizingConst = Math.Exp(1.3822 + length * (-0.77857 +
                        length * (0.062767 - length * 0.0020322)));
                }
                else
                {
                    // Sizes of 12 and up use polynomials in the logarithm of the size instead.
                    double ln = Math.Log(length);
                    correctionConst = -1.5861 +
                        ln* (-0.31082 - ln * (0.083751 - ln * 0.0038915));
                    normalizingConst = Math.Exp(-0.4803 -
                        ln * (0.082676 - ln * 0.0030302));
                }
            }

            public override double DistributionFunction(double x)
            {
                if (this.length == 3)
                    return 1 - 6 / Math.PI * (Math.Asin(Math.Sqrt(x)) - 1.047198);
                // Log1PlusX(-x) gives log(1 - x).
                double ln = Extreme.Mathematics.Elementary.Log1PlusX(-x);
                if (length <= 11)
                {
                    double gamma = -2.273 + length * 0.459;
                    // Small samples get one more transform; gamma is linear in the size, so for 10
                    // observations gamma = -2.273 + 4.59 = 2.317.
                    ln = -Math.Log(gamma - ln);
                }
                return NormalDistribution.Standard.DistributionFunction(
                    (ln - correctionConst) / normalizingConst);
            }

            /// <summary>
            /// Always throws an exception, since the probability density
            /// cannot be efficiently calculated for this distribution.
            /// </summary>
            public override double ProbabilityDensityFunction(double x)
            {
                throw new NotSupportedException();
            }

            /// <summary>
            /// Always throws an exception, since the mean has not been defined
            /// for this distribution.
            /// </summary>
            public override double Mean
            {
                get { throw new NotSupportedException(); }
            }

            /// <summary>
            /// Always throws an exception, since the variance has not been defined
            /// for this distribution.
            /// </summary>
            public override double Variance
            {
                get { throw new NotSupportedException(); }
            }
        }

        #endregion Internal class

        #region Constructors

        /// <summary>
        /// Initializes a new instance of <see cref="ShapiroWilkTest"/>.
        /// </summary>
        /// <param name="sample">
        /// The sample on which the test is to be performed.
        /// </param>
        public ShapiroWilkTest(NumericalVariable sample)
            : base(sample, HypothesisType.OneTailedUpper, 0.05, null)
        {
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Performs the actual test calculation.
        /// </summary>
        protected override double CalculateStatistic()
        {
            int length = Sample.Length;
            // Sizes outside 3 to 5000 are rejected before any sorting or allocation.
            if ((length < 3) || (length > 5000))
                throw new InvalidOperationException("The Shapiro-Wilk test is " +
                    "valid only for sample sizes between 3 and 5000.");

            double result = 1.0;

            // a and n both hold the size, while b and n2 hold half of it by integer division, so 7
            // observations give 3 coefficients and the middle value gets none.
            int a = length;
            int b = length / 2;

            double[] sortedData = Sample.ToArray();
            Array.Sort<double>(sortedData);

            int n = length;
            int n2 = length / 2;

            // The range of the sorted data; every value is divided by it below.
            double sw = sortedData[a - 1] - sortedData[0];

            // The cutoff is the double-precision machine epsilon. A range below it means constant
            // data, and scaling by it would produce undefined values.
            if (sw < 2.2204460492503131e-16)
            {
                throw new InvalidOperationException(
                    "All observations are identical.");
            }

            regressionCoefficients = new double[b];

            if (length == 3)
            {
                // Three observations use the single coefficient 1/√2.
                regressionCoefficients[0] = 0.7071067811865476;
            }
            else
            {
                double sum = 0;
                for (int i = 0; i < b; i++)
                {
                    // Quantile at (i + 1 - 0.375) / (n + 0.25). For n = 10 and i = 0 this is 0.625
                    // / 10.25 ≈ 0.061, giving about -1.55.
                    regressionCoefficients[i] = NormalDistribution.Standard.
                        InverseDistributionFunction(((i + 1) - 0.375) / (n + 0.25));
                    sum += regressionCoefficients[i] * regressionCoefficients[i];
                }
                // Doubling counts the mirrored upper half, so sum is the squared length of the
                // full quantile vector.
                sum *= 2;
                double sqrtSum = Math.Sqrt(sum);
                double u = 1.0 / Math.Sqrt(n);
                double a1 = Polynomial.Evaluate(new double[] { 0, 0.221157, -0.147981,
                    -2.07119, 4.434685, -2.706056 }, u) - regressionCoefficients[0] / sqrtSum;
                double fac;
                int i1 = 0;
                // More than 5 observations correct the two most extreme coefficients; otherwise
                // only the first is corrected. i1 marks where plain rescaling starts.
                if (length > 5)
                {
                    i1 = 2;
                    double a2 = (-regressionCoefficients[1] / sqrtSum) + Polynomial.Evaluate(
                        new double[] { 0, 0.042981, -0.293762, -1.752461, 5.682633, -3.582633 },
                        u);
                    // fac is chosen so the remaining coefficients, divided by it, leave 1 - 2·a1²
                    // - 2·a2² as their doubled sum of squares. The full mirrored vector then has
                    // unit length.
                    fac = Math.Sqrt((sum - 2 * regressionCoefficients[0] * regressionCoefficients[0] -
                        2 * regressionCoefficients[1] * regressionCoefficients[1]) / (1 - 2 * a1 * a1 - 2 * a2 * a2));
                    regressionCoefficients[0] = a1;
                    regressionCoefficients[1] = a2;
                }
                else
                {
                    i1 = 1;
                    fac = Math.Sqrt((sum - 2 * regressionCoefficients[0] * regressionCoefficients[0]) / (1 - 2 * a1 * a1));
                    regressionCoefficients[0] = a1;
                }
                for (int i = i1; i < n2; i++)
                {
                    regressionCoefficients[i] = -regressionCoefficients[i] / fac;
                }
            }

            // ssa sums the scaled data, and xx sums the signed coefficient vector.
            double ssa = sortedData[0] / sw;
            double xx = -regressionCoefficients[0];
            // j1 tracks the mirror index n - 1 - i. Lower positions subtract coefficient i, upper
            // ones add coefficient j1, and an odd middle position adds nothing.
            int j1 = n - 2;
            for (int i = 1; i < a; i++)
            {
                double xi = sortedData[i] / sw;
                ssa += xi;
                if (i < j1)
                {
                    xx -= regressionCoefficients[Math.Min(i, j1)];
                }
                else if (i > j1)
                {
                    xx += regressionCoefficients[Math.Min(i, j1)];
                }
                j1--;
            }

            // Dividing by the size turns both sums into means. xx is zero apart from rounding,
            // because the mirrored terms cancel.
            xx /= a;
            ssa /= a;
            double y1 = 0;
            double x1 = 0;
            double x1x2 = 0;
            j1 = n - 1;
            // This second pass accumulates the sum of squares of the centred coefficients (x1), of
            // the centred scaled data (y1), and their cross product (x1x2).
            for (int i = 0; i < a; i++)
            {
                double y2 = (-xx);
                if (i < j1)
                {
                    y2 -= regressionCoefficients[Math.Min(i, j1)];
                }
                else if (i > j1)
                {
                    y2 += regressionCoefficients[Math.Min(i, j1)];
                }
                double x2 = sortedData[i] / sw - ssa;
                double xi1 = y2 * y2;
                double xi2 = x2 * x2;
                x1 += xi1;
                x1x2 += x2 * y2;
                y1 += xi2;
                j1--;
            }
            double x1x2fac = Math.Sqrt(x1 * y1);
            // This equals 1 - x1x2² / (x1·y1), so result is the squared correlation. It lies near
            // 1 when the sorted data line up with the coefficients.
            double xy1 = ((x1x2fac - x1x2) * (x1x2fac + x1x2)) / (x1 * y1);
            result = 1 - xy1;

            // The distribution is built from the same n, so the p-value matches this statistic.
            Distribution = new ShapiroWilkDistribution(n);

            return result;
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
            // Both the count and W come from a completed run.
            EnsureHasBeenRun();

            return String.Format("Number of observations: {0}", Sample.Length) +
                base.Summarize("W", options);
        }

        #endregion
    }
}
