namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;

    /// <summary>
    /// Student's t distribution with a given number of degrees of freedom.
    /// </summary>
    public class StudentTDistribution : ContinuousDistribution
    {
        private readonly double degreesOfFreedom;

        /// <summary>Initializes a t distribution.</summary>
        public StudentTDistribution(double degreesOfFreedom)
        {
            if (!(degreesOfFreedom > 0)) throw new ArgumentOutOfRangeException("degreesOfFreedom");
            this.degreesOfFreedom = degreesOfFreedom;
        }

        /// <summary>Gets the degrees of freedom.</summary>
        public double DegreesOfFreedom { get { return degreesOfFreedom; } }

        /// <summary>
        /// Gets the interval around <paramref name="mean"/> that holds the central
        /// <paramref name="confidenceLevel"/> part of a t distribution with the given degrees of
        /// freedom scaled by <paramref name="standardError"/>.
        /// </summary>
        public static Interval GetConfidenceInterval(double mean, double standardError, double confidenceLevel, double degreesOfFreedom)
        {
            double t = new StudentTDistribution(degreesOfFreedom).InverseDistributionFunction(0.5 + 0.5 * confidenceLevel);
            return new Interval(mean - t * standardError, mean + t * standardError);
        }

        public override double Mean { get { return degreesOfFreedom > 1 ? 0.0 : Double.NaN; } }
        public override double Variance
        {
            get
            {
                if (degreesOfFreedom > 2) return degreesOfFreedom / (degreesOfFreedom - 2);
                return degreesOfFreedom > 1 ? Double.PositiveInfinity : Double.NaN;
            }
        }
        public override double Skewness { get { return degreesOfFreedom > 3 ? 0.0 : Double.NaN; } }

        /// <summary>Gets whether the density is symmetrical about zero: it is.</summary>
        public override bool IsSymmetrical { get { return true; } }
        public override double Kurtosis
        {
            get { return degreesOfFreedom > 4 ? 6.0 / (degreesOfFreedom - 4) : Double.NaN; }
        }

        public override double ProbabilityDensityFunction(double x)
        {
            double n = degreesOfFreedom;
            return Math.Exp(Special.LogGamma(0.5 * (n + 1)) - Special.LogGamma(0.5 * n)
                - 0.5 * Math.Log(n * Math.PI) - 0.5 * (n + 1) * Math.Log(1 + x * x / n));
        }

        public override double DistributionFunction(double x)
        {
            double n = degreesOfFreedom;
            double tail = 0.5 * Special.RegularizedBeta(0.5 * n, 0.5, n / (n + x * x));
            return x > 0 ? 1.0 - tail : tail;
        }

        public override double Sample(Random random)
        {
            double z = NormalDistribution.Standard.Sample(random);
            double chi2 = 2.0 * ChiSquareDistribution.GammaSample(random, 0.5 * degreesOfFreedom);
            return z / Math.Sqrt(chi2 / degreesOfFreedom);
        }
    }
}
