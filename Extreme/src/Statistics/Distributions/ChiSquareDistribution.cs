namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;

    /// <summary>
    /// The chi-square distribution with a given number of degrees of freedom.
    /// </summary>
    public class ChiSquareDistribution : ContinuousDistribution
    {
        private readonly double degreesOfFreedom;

        /// <summary>Initializes a chi-square distribution.</summary>
        public ChiSquareDistribution(double degreesOfFreedom)
        {
            if (!(degreesOfFreedom > 0)) throw new ArgumentOutOfRangeException("degreesOfFreedom");
            this.degreesOfFreedom = degreesOfFreedom;
        }

        /// <summary>Gets the degrees of freedom.</summary>
        public double DegreesOfFreedom { get { return degreesOfFreedom; } }

        public override double Mean { get { return degreesOfFreedom; } }
        public override double Variance { get { return 2 * degreesOfFreedom; } }
        public override double Skewness { get { return Math.Sqrt(8.0 / degreesOfFreedom); } }
        public override double Kurtosis { get { return 12.0 / degreesOfFreedom; } }

        public override double ProbabilityDensityFunction(double x)
        {
            if (x < 0) return 0.0;
            double k = 0.5 * degreesOfFreedom;
            if (x == 0) return k < 1 ? Double.PositiveInfinity : (k == 1 ? 0.5 : 0.0);
            return Math.Exp((k - 1) * Math.Log(x) - 0.5 * x - k * Math.Log(2.0) - Special.LogGamma(k));
        }

        public override double DistributionFunction(double x)
        {
            if (x <= 0) return 0.0;
            return Special.RegularizedGammaP(0.5 * degreesOfFreedom, 0.5 * x);
        }

        public override double Sample(Random random)
        {
            return 2.0 * GammaSample(random, 0.5 * degreesOfFreedom);
        }

        // Marsaglia-Tsang sampler of the gamma distribution with unit scale.
        internal static double GammaSample(Random random, double shape)
        {
            if (shape < 1)
                return GammaSample(random, shape + 1) * Math.Pow(1.0 - random.NextDouble(), 1.0 / shape);
            double d = shape - 1.0 / 3, c = 1.0 / Math.Sqrt(9 * d);
            while (true)
            {
                double z = NormalDistribution.Standard.Sample(random);
                double v = 1 + c * z;
                if (v <= 0) continue;
                v = v * v * v;
                double u = 1.0 - random.NextDouble();
                if (Math.Log(u) < 0.5 * z * z + d - d * v + d * Math.Log(v))
                    return d * v;
            }
        }
    }
}
