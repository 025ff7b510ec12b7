namespace Extreme.Statistics.Distributions
{
    using System;

    /// <summary>
    /// Base class of the probability distributions over the integers.
    /// </summary>
    public abstract class DiscreteDistribution : Distribution
    {
        /// <summary>Gets the probability of the value <paramref name="k"/>.</summary>
        public abstract double Probability(int k);

        /// <summary>Gets the probability that a value is at most <paramref name="k"/>.</summary>
        public abstract double DistributionFunction(int k);

        /// <summary>
        /// Gets the probability that a value lies in the range from <paramref name="lowerBound"/>
        /// (included) to <paramref name="upperBound"/> (excluded).
        /// </summary>
        public virtual double Probability(int lowerBound, int upperBound)
        {
            if (upperBound <= lowerBound) return 0.0;
            double below = lowerBound == Int32.MinValue ? 0.0 : DistributionFunction(lowerBound - 1);
            return DistributionFunction(upperBound - 1) - below;
        }
    }
}
