namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;

    /// <summary>
    /// The normal (Gaussian) distribution.
    /// </summary>
    public class NormalDistribution : ContinuousDistribution
    {
        private static readonly NormalDistribution standard = new NormalDistribution(0.0, 1.0);
        private readonly double mean;
        private readonly double standardDeviation;

        /// <summary>Initializes a normal distribution with the given mean and standard deviation.</summary>
        public NormalDistribution(double mean, double standardDeviation)
        {
            if (!(standardDeviation > 0)) throw new ArgumentOutOfRangeException("standardDeviation");
            this.mean = mean;
            this.standardDeviation = standardDeviation;
        }

        /// <summary>Gets the standard normal distribution (mean 0, standard deviation 1).</summary>
        public static NormalDistribution Standard
        {
            get { return standard; }
        }

        /// <summary>
        /// Gets the interval around <paramref name="mean"/> that holds the central
        /// <paramref name="confidenceLevel"/> part of a normal distribution with standard deviation
        /// <paramref name="standardError"/>.
        /// </summary>
        public static Interval GetConfidenceInterval(double mean, double standardError, double confidenceLevel)
        {
            double z = Standard.InverseDistributionFunction(0.5 + 0.5 * confidenceLevel);
            return new Interval(mean - z * standardError, mean + z * standardError);
        }

        public override double Mean { get { return mean; } }
        public override double Variance { get { return standardDeviation * standardDeviation; } }
        public override double StandardDeviation { get { return standardDeviation; } }
        public override double Skewness { get { return 0.0; } }

        /// <summary>Gets whether the density is symmetrical about the mean: it is.</summary>
        public override bool IsSymmetrical { get { return true; } }
        public override double Kurtosis { get { return 0.0; } }

        public override double ProbabilityDensityFunction(double x)
        {
            double z = (x - mean) / standardDeviation;
            return Math.Exp(-0.5 * z * z) / (standardDeviation * Math.Sqrt(2 * Math.PI));
        }

        public override double DistributionFunction(double x)
        {
            return DistributionFunction(x, mean, standardDeviation);
        }

        /// <summary>
        /// Gets the distribution function at <paramref name="x"/> of the normal distribution with
        /// the given mean and standard deviation.
        /// </summary>
        public static double DistributionFunction(double x, double mean, double standardDeviation)
        {
            return 0.5 * Special.Erfc(-(x - mean) / (standardDeviation * Math.Sqrt(2.0)));
        }

        public override double Sample(Random random)
        {
            // Box-Muller transform.
            double u1 = 1.0 - random.NextDouble();
            double u2 = random.NextDouble();
            return mean + standardDeviation * Math.Sqrt(-2.0 * Math.Log(u1)) * Math.Cos(2 * Math.PI * u2);
        }
    }
}
