namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;

    /// <summary>
    /// The F distribution with numerator and denominator degrees of freedom.
    /// </summary>
    public class FDistribution : ContinuousDistribution
    {
        private readonly double d1;
        private readonly double d2;

        /// <summary>Initializes an F distribution.</summary>
        public FDistribution(double numeratorDegreesOfFreedom, double denominatorDegreesOfFreedom)
        {
            if (!(numeratorDegreesOfFreedom > 0)) throw new ArgumentOutOfRangeException("numeratorDegreesOfFreedom");
            if (!(denominatorDegreesOfFreedom > 0)) throw new ArgumentOutOfRangeException("denominatorDegreesOfFreedom");
            d1 = numeratorDegreesOfFreedom;
            d2 = denominatorDegreesOfFreedom;
        }

        public override double Mean { get { return d2 > 2 ? d2 / (d2 - 2) : Double.NaN; } }
        public override double Variance
        {
            get
            {
                if (!(d2 > 4)) return Double.NaN;
                return 2 * d2 * d2 * (d1 + d2 - 2) / (d1 * (d2 - 2) * (d2 - 2) * (d2 - 4));
            }
        }
        public override double Skewness
        {
            get
            {
                if (!(d2 > 6)) return Double.NaN;
                return (2 * d1 + d2 - 2) * Math.Sqrt(8 * (d2 - 4)) / ((d2 - 6) * Math.Sqrt(d1 * (d1 + d2 - 2)));
            }
        }
        public override double Kurtosis
        {
            get
            {
                if (!(d2 > 8)) return Double.NaN;
                return 12 * (d1 * (5 * d2 - 22) * (d1 + d2 - 2) + (d2 - 4) * (d2 - 2) * (d2 - 2))
                    / (d1 * (d2 - 6) * (d2 - 8) * (d1 + d2 - 2));
            }
        }

        public override double ProbabilityDensityFunction(double x)
        {
            if (x <= 0) return 0.0;
            return Math.Exp(0.5 * d1 * Math.Log(d1 * x) + 0.5 * d2 * Math.Log(d2) - 0.5 * (d1 + d2) * Math.Log(d1 * x + d2)
                - Math.Log(x) - (Special.LogGamma(0.5 * d1) + Special.LogGamma(0.5 * d2) - Special.LogGamma(0.5 * (d1 + d2))));
        }

        public override double DistributionFunction(double x)
        {
            if (x <= 0) return 0.0;
            return Special.RegularizedBeta(0.5 * d1, 0.5 * d2, d1 * x / (d1 * x + d2));
        }

        public override double Sample(Random random)
        {
            double x1 = 2.0 * ChiSquareDistribution.GammaSample(random, 0.5 * d1) / d1;
            double x2 = 2.0 * ChiSquareDistribution.GammaSample(random, 0.5 * d2) / d2;
            return x1 / x2;
        }
    }
}
