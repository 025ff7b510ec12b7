/*
 * Keeps a running weighted variance in double, decimal and generic arithmetic. Each struct stores
 * the weight sum, the weighted mean and the weighted sum of squared deviations. Add and Remove
 * update them in the same order as the weighted mean, adding or subtracting weight times the
 * product of the deviations from the old and new means. Only the final scaling in CurrentValue
 * differs between the versions.
 */
using System;
using System.Data.SqlTypes;
using Extreme.Mathematics;
using DMath = Extreme.Mathematics.DecimalMath;
using Extreme.Collections;
using System.Runtime.CompilerServices;

namespace Extreme
{
    static partial class Accumulators
    {

        #region Weighted Variance

        #region Weighted Variance Accumulator


        #region Non-generic Data Types
        #region double
        public struct WeightedVariance : IAccumulator2<double, double>, IAccumulator2<double, double, double>
        {
            /// <summary>
            /// Weight sum, used as the divisor of each mean step and as the basis of CurrentValue's
            /// divisor.
            /// </summary>
            double weightSum;
            double mean;
            /// <summary>
            /// Weighted sum of squared deviations, not yet divided.
            /// </summary>
            double variance;

            public void Reset()
            {
                weightSum = 0;
                mean = 0;
                variance = 0;
            }

            public double CurrentValue
            {
                // With the inputs in Add's example this gives 2 / (2 - 1) = 2; for whole-number
                // weights it equals the sample variance of each value repeated weight times.
                get { return variance / (weightSum - 1); }
            }

            /// <summary>
            /// Exposes the running weighted mean kept alongside the variance.
            /// </summary>
            public double Mean => mean;

            public double TotalWeight => weightSum;

            public void Add(double value, double weight)
            {
                // Raised first, since newMean divides by the new total.
                weightSum += weight;
                double newMean = mean + weight * (value - mean) / weightSum;
                // Like Add in Variance, this uses the old mean and newMean together, scaled by the
                // weight. For example, adding 1 with weight 1 and then 3 with weight 1 gives
                // variance = 1 * (3 - 1) * (3 - 2) = 2.
                variance += weight * (value - mean) * (value - newMean);
                mean = newMean;
            }
            public void Remove(double value, double weight)
            {
                // Lowered first. Here mean is the mean with the value and newMean the mean without
                // it, so the product below equals the one Add added. Example: after Add's example,
                // removing 3 with weight 1 gives weightSum 1, newMean 2 - 1 * (3 - 2) / 1 = 1 and
                // variance 2 - 1 * 1 * 2 = 0.
                weightSum -= weight;
                double newMean = mean - weight * (value - mean) / weightSum;
                variance -= weight * (value - mean) * (value - newMean);
                mean = newMean;
            }

            public bool HasValue => weightSum > 0;

        }

        #endregion

        #region decimal

        /// <summary>
        /// Decimal weighted variance. Unlike WeightedVariance, CurrentValue divides by the full weightSum.
        /// </summary>
        public struct DecimalWeightedVariance : IAccumulator2<decimal, double>, IAccumulator2<decimal, decimal, double>
        {
            decimal weightSum;
            decimal mean;
            decimal variance;

            public void Reset()
            {
                weightSum = 0;
                mean = 0;
                variance = 0;
            }

            public double CurrentValue
            {
                // For the inputs in WeightedVariance.Add's example this returns 2 / 2 = 1. A zero
                // weightSum throws DivideByZeroException.
                get { return (double)(variance / weightSum); }
            }

            public void Add(decimal value, decimal weight)
            {
                weightSum += weight;
                decimal newMean = mean + weight * (value - mean) / weightSum;
                // Same product as WeightedVariance.Add, computed in decimal.
                variance += weight * (value - mean) * (value - newMean);
                mean = newMean;
            }
            public void Remove(decimal value, decimal weight)
            {
                weightSum -= weight;
                decimal newMean = mean - weight * (value - mean) / weightSum;
                variance -= weight * (value - mean) * (value - newMean);
                mean = newMean;
            }

            public bool HasValue => weightSum > 0;
        }


        #endregion
        #endregion

        #region Generic Data Types

        /// <summary>
        /// Generic weighted variance. Like DecimalWeightedVariance, it divides by weightSum, not by weightSum - 1.
        /// </summary>
        public struct WeightedVariance<A> : IAccumulator2<A, A, double>
        {
            A weightSum;
            A mean;
            A variance;

            public void Reset()
            {
                weightSum = Operations<A>.Zero;
                mean = Operations<A>.Zero;
                variance = Operations<A>.Zero;
            }

            public double CurrentValue
            {
                get { return Convert.ToDouble(Operations<A>.Divide(variance, weightSum)); }
            }

            public void Add(A value, A weight)
            {
                weightSum = Operations<A>.Add(weightSum, weight);
                A newMean = Operations<A>.Add(mean, Operations<A>.Divide(Operations<A>.Multiply(weight,
                    Operations<A>.Subtract(value, mean)), weightSum));
                variance = Operations<A>.Add(variance, Operations<A>.Multiply(weight,
                    Operations<A>.Multiply(Operations<A>.Subtract(value, mean), Operations<A>.Subtract(value,
                    newMean))));
                mean = newMean;
            }
            public void Remove(A value, A weight)
            {
                weightSum = Operations<A>.Subtract(weightSum, weight);
                A newMean = Operations<A>.Subtract(mean, Operations<A>.Divide(Operations<A>.Multiply(weight,
                    Operations<A>.Subtract(value, mean)), weightSum));
                variance = Operations<A>.Subtract(variance, Operations<A>.Multiply(weight,
                    Operations<A>.Multiply(Operations<A>.Subtract(value, mean), Operations<A>.Subtract(value,
                    newMean))));
                mean = newMean;
            }

            /// <summary>
            /// Comparison goes through Operations&lt;A&gt;.GreaterThan, since A has no operators of
            /// its own.
            /// </summary>
            public bool HasValue => Operations<A>.GreaterThan(weightSum, Operations<A>.Zero);
        }

        #endregion
        #endregion Weighted Variance Accumulator

        #endregion Weighted Variance

    }
}
