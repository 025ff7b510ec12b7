namespace Extreme.Statistics.Distributions
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// Base class of the continuous probability distributions of vectors of a fixed order
    /// (dimension).
    /// </summary>
    [Serializable]
    public abstract class MultivariateContinuousDistribution
    {
        private readonly int order;

        /// <summary>Initializes a distribution of vectors of the given order.</summary>
        protected MultivariateContinuousDistribution(int order)
        {
            if (order < 0)
                throw new ArgumentOutOfRangeException("order");
            this.order = order;
        }

        /// <summary>Gets the order (dimension) of the distribution.</summary>
        public int Order
        {
            get { return order; }
        }

        /// <summary>Gets the logarithm of the probability density at <paramref name="x"/>.</summary>
        public abstract double LogProbabilityDensityFunction(Vector x);

        /// <summary>Gets the mean vector of the distribution.</summary>
        public abstract Vector GetMeans();

        /// <summary>Gets the variance-covariance matrix of the distribution.</summary>
        public abstract SymmetricMatrix GetVarianceCovarianceMatrix();

        /// <summary>Fills <paramref name="sample"/> with one random vector from the distribution.</summary>
        protected abstract void FillSampleCore(Random random, Vector sample);
    }
}
