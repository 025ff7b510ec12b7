namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;

    /// <summary>
    /// Base class of the probability distributions.
    /// </summary>
    public abstract class Distribution
    {
        /// <summary>Gets the mean of the distribution.</summary>
        public abstract double Mean { get; }

        /// <summary>Gets the variance of the distribution.</summary>
        public abstract double Variance { get; }

        /// <summary>Gets the skewness of the distribution.</summary>
        public virtual double Skewness
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>Gets the (excess) kurtosis of the distribution.</summary>
        public virtual double Kurtosis
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>Gets the standard deviation of the distribution.</summary>
        public virtual double StandardDeviation
        {
            get { return Math.Sqrt(Variance); }
        }
    }

    /// <summary>
    /// Base class of the continuous probability distributions.
    /// </summary>
    public abstract class ContinuousDistribution : Distribution
    {
        /// <summary>Gets the probability density at <paramref name="x"/>.</summary>
        public abstract double ProbabilityDensityFunction(double x);

        /// <summary>Gets the probability that a value is at most <paramref name="x"/>.</summary>
        public abstract double DistributionFunction(double x);

        /// <summary>Gets the probability that a value is greater than <paramref name="x"/>.</summary>
        public virtual double SurvivorDistributionFunction(double x)
        {
            return 1.0 - DistributionFunction(x);
        }

        /// <summary>Gets a random value from the distribution (by inverting the distribution function).</summary>
        public virtual double Sample(Random random)
        {
            return InverseDistributionFunction(random.NextDouble());
        }

        /// <summary>Fills <paramref name="values"/> with random values from the distribution.</summary>
        public void Sample(Random random, Vector values)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            for (int i = 0; i < values.Length; i++)
                values[i] = Sample(random);
        }

        /// <summary>Gets whether the density is symmetrical about the mean.</summary>
        public virtual bool IsSymmetrical
        {
            get { return false; }
        }

        /// <summary>Gets the range outside which the probability density is zero.</summary>
        public virtual Interval Support
        {
            get { return new Interval(Double.NegativeInfinity, Double.PositiveInfinity); }
        }

        /// <summary>
        /// Returns a histogram with the given bounds whose bins hold the counts expected in a
        /// sample of <paramref name="totalCount"/> values from the distribution.
        /// </summary>
        public Histogram GetExpectedHistogram(double[] bounds, double totalCount)
        {
            Histogram histogram = new Histogram(bounds);
            foreach (HistogramBin bin in histogram.Bins)
                bin.Value = totalCount * (DistributionFunction(bin.UpperBound) - DistributionFunction(bin.LowerBound));
            return histogram;
        }

        /// <summary>
        /// Gets the value at which the distribution function reaches <paramref name="probability"/>.
        /// </summary>
        /// <remarks>Brackets the value by doubling outward from the mean, then bisects.</remarks>
        public virtual double InverseDistributionFunction(double probability)
        {
            if (probability < 0 || probability > 1)
                throw new ArgumentOutOfRangeException("probability");
            double center = Mean;
            if (Double.IsNaN(center) || Double.IsInfinity(center)) center = 0.0;
            Interval support = Support;
            double step = 1.0;
            double low = Math.Max(center - step, support.LowerBound), high = center + step;
            while (DistributionFunction(low) > probability && step < 1e300 && low > support.LowerBound)
            {
                step *= 2;
                low = Math.Max(center - step, support.LowerBound);
            }
            step = 1.0;
            while (DistributionFunction(high) < probability && step < 1e300)
            {
                step *= 2;
                high = center + step;
            }
            for (int i = 0; i < 2000; i++)
            {
                double mid = 0.5 * (low + high);
                if (mid == low || mid == high) break;
                if (DistributionFunction(mid) < probability)
                    low = mid;
                else
                    high = mid;
            }
            return 0.5 * (low + high);
        }
    }
}
