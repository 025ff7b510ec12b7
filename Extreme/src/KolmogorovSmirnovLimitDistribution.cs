using System;

namespace Extreme
{
    /// <summary>
    /// Represents the limiting distribution of the Kolmogorov-Smirnov statistic,
    /// scaled by the square root of the effective sample size.
    /// </summary>
    /// <remarks>
    /// 	<para>Only the distribution function and the mean are available.</para>
    /// </remarks>
    internal class KolmogorovSmirnovLimitDistribution : Extreme.Statistics.Distributions.ContinuousDistribution
    {
        double lambda;
        double squareRootOfLambda;

        /// <summary>
        /// Initializes a new instance of the <see cref="KolmogorovSmirnovLimitDistribution"/> class.
        /// </summary>
        public KolmogorovSmirnovLimitDistribution(int N)
        {
            lambda = N;
            squareRootOfLambda = System.Math.Sqrt(lambda);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="KolmogorovSmirnovLimitDistribution"/> class.
        /// </summary>
        public KolmogorovSmirnovLimitDistribution(int n, int m)
        {
            // The two-sample form uses the effective size nm/(n+m). With n = m = 10 this gives 5.
            lambda = 1.0 * n * m / (n + m);
            squareRootOfLambda = System.Math.Sqrt(lambda);
        }

        /// <summary>
        /// Calculates the upper tail probability Q(a) of the Kolmogorov distribution.
        /// </summary>
        /// <param name="a">The argument a.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        /// <remarks>
        /// <para>If a is less than 0.27 the function returns 1. If a is less than 1,
        /// the expression in terms of a theta function is used, truncated after
        /// three terms. Otherwise, the alternating series is summed until its
        /// terms become negligible.</para>
        /// </remarks>
        private static double UpperTailProbability(double a)
        {
            const double smallTerminationValue = 1e-16;
            double p;

            const double pi = Math.PI;

            // Below 0.27 the tail probability equals 1 to double precision, so no series is
            // summed.
            if (a < 0.27)
                return 1.0;

            if (a < 1.0)
            {
                // For small arguments the theta-function form converges quickly, and three terms
                // are enough below a = 1.
                double temp1 = -pi * pi / (8.0 * a * a);
                return 1.0 - Math.Sqrt(2.0 * pi) / a * (System.Math.Exp(temp1) + Math.Exp(9.0 * temp1) +
                    System.Math.Exp(25.0 * temp1));
            }

            p = 0.0;
            // term holds exp(-2a^2)^(2k-1) and expterm holds exp(-2a^2 k^2). For example, k = 2
            // gives exp(-8a^2) = exp(-2a^2) times exp(-6a^2).
            double term = System.Math.Exp(-2.0 * a * a);
            double expterm = term;
            double square = term * term;
            double sign = 1.0;
            do
            {
                p += sign * expterm;
                sign = -sign;
                term *= square;
                expterm *= term;
            } while (expterm > smallTerminationValue);
            p *= 2.0;
            return p;
        }

        /// <summary>
        /// Returns the probability for a given value for the distribution.
        /// </summary>
        /// <param name="x">The x value to evaluate the function at.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        public override double DistributionFunction(double x)
        {
            // The statistic is scaled by the square root of the effective size before the limiting
            // tail function is evaluated.
            return 1.0 - UpperTailProbability(squareRootOfLambda * x);
        }


        /// <summary>
        /// Gets the mean.
        /// </summary>
        /// <value>The mean.</value>
        public override double Mean
        {
            // Mean returns a fixed 0.0; it is not derived from the distribution function.
            get { return 0.0; }
        }

        /// <summary>
        /// Gets a sample realization from the distribution.
        /// </summary>
        /// <param name="random">The random number generator to use.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        public override double Sample(Random random)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets the value for the probability density function for this distribution.
        /// </summary>
        /// <param name="x">The parameter to evaluate.</param>
        /// <returns>A <see cref="System.Double"/> value.</returns>
        public override double ProbabilityDensityFunction(double x)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// Gets the variance.
        /// </summary>
        /// <value>The variance.</value>
        public override double Variance
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Gets the skewness.
        /// </summary>
        /// <value>The skewness.</value>
        public override double Skewness
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Gets the kurtosis.
        /// </summary>
        /// <value>The kurtosis.</value>
        public override double Kurtosis
        {
            get { throw new NotSupportedException(); }
        }
    }
}
