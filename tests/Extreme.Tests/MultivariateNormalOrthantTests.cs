using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics.Distributions;
using Xunit;

namespace Extreme.Tests
{
    public class MultivariateNormalOrthantTests
    {
        // Standard normals with every correlation 1/2: P(all ≤ 0) = 1 / (n + 1).
        private static MultivariateNormalDistribution Equicorrelated(int n)
        {
            var covariance = Matrix.CreateSymmetric(n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j <= i; j++)
                    covariance[i, j] = i == j ? 1.0 : 0.5;
            return new MultivariateNormalDistribution(Vector.Create(n), covariance);
        }

        [Fact]
        public void BivariateOrthantProbability()
        {
            // 1/4 + asin(1/2) / (2π) = 1/3.
            Assert.Equal(1.0 / 3, Equicorrelated(2).DistributionFunction(Vector.Create(2)), 8);
        }

        [Fact]
        public void FourVariateOrthantByAdaptiveCubature()
        {
            Assert.Equal(0.2, Equicorrelated(4).DistributionFunction(Vector.Create(4)), 5);
        }

        [Fact]
        public void BivariateFarAboveTheMeanIsCertain()
        {
            // Limits 40 and 200 standard deviations up: the probability is 1 to double precision.
            Assert.Equal(1.0, Equicorrelated(2).DistributionFunction(Vector.Create(40.0, 40.0)), 12);
            Assert.Equal(1.0, Equicorrelated(2).DistributionFunction(Vector.Create(200.0, 200.0)), 12);
        }

        [Fact]
        public void FourVariateLimitsAreStandardizedByTheCholeskyDiagonal()
        {
            // Doubling every standard deviation and every limit leaves the probability unchanged.
            var covariance = Matrix.CreateSymmetric(4);
            for (int i = 0; i < 4; i++)
                for (int j = 0; j <= i; j++)
                    covariance[i, j] = i == j ? 4.0 : 2.0;
            var scaled = new MultivariateNormalDistribution(Vector.Create(4), covariance);
            Assert.Equal(Equicorrelated(4).DistributionFunction(Vector.CreateConstant(4, 1.0)),
                scaled.DistributionFunction(Vector.CreateConstant(4, 2.0)), 5);
        }
    }
}
