/*
 * Keeps a running weighted mean in double, decimal and generic arithmetic. Each struct stores only
 * the weight sum and the current mean. Add raises the sum and moves the mean toward the value by
 * the weight over the new sum. Remove lowers the sum first and applies the opposite step. HasValue
 * is true while the weight sum is positive.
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

        #region Weighted Mean

        #region Weighted Mean Accumulator

        #region Non-generic Data Types
        #region double
        /// <summary>
        /// Example: adding 2 with weight 1 gives mean 2. Adding 5 with weight 2 makes weightSum 3
        /// and mean 2 + 2 * 3 / 3 = 4, which is (2 + 10) / 3. Removing 5 with weight 2 then gives 4
        /// - 2 * 1 / 1 = 2.
        /// </summary>
        public struct WeightedMean : IAccumulator2<double, double>, IAccumulator2<double, double, double>
        {
            double weightSum;
            double mean;

            public void Reset()
            {
                weightSum = 0;
                mean = 0;
            }

            public double CurrentValue
            {
                get { return mean; }
            }

            /// <summary>
            /// Exposes the running weight sum that the mean is divided by.
            /// </summary>
            public double TotalWeight => weightSum;

            public void Add(double value, double weight)
            {
                // weightSum must change before the mean, since the step divides by the new total.
                // A first weight of zero leaves weightSum at zero, so the step is 0/0, NaN, and
                // mean keeps that NaN.
                weightSum += weight;
                mean += weight * (value - mean) / weightSum;
            }
            public void Remove(double value, double weight)
            {
                // Lowering weightSum first makes the step divide by the weight left after removal;
                // removing all the weight divides by zero.
                weightSum -= weight;
                mean -= weight * (value - mean) / weightSum;
            }

            /// <summary>
            /// Tests the total weight, not a count, so values added with zero weight do not make
            /// this true.
            /// </summary>
            public bool HasValue => weightSum > 0;
        }

        #endregion

        #region decimal
        /// <summary>
        /// Decimal version of WeightedMean. Only CurrentValue converts to double.
        /// </summary>
        public struct DecimalWeightedMean : IAccumulator2<decimal, double>, IAccumulator2<decimal, decimal, double>
        {
            decimal weightSum;
            decimal mean;

            public void Reset()
            {
                weightSum = 0;
                mean = 0;
            }

            public double CurrentValue
            {
                get { return (double)mean; }
            }

            public void Add(decimal value, decimal weight)
            {
                weightSum += weight;
                // For decimal, a zero weightSum here throws DivideByZeroException instead of
                // giving NaN.
                mean += weight * (value - mean) / weightSum;
            }
            public void Remove(decimal value, decimal weight)
            {
                weightSum -= weight;
                mean -= weight * (value - mean) / weightSum;
            }

            public bool HasValue => weightSum > 0;

        }

        #endregion
        #endregion

        #region Generic Data Types
        /// <summary>
        /// Generic version of WeightedMean. Weights have the same type A as the values.
        /// </summary>
        public struct WeightedMean<A> : IAccumulator2<A, A, double>
        {
            A weightSum;
            A mean;

            public void Reset()
            {
                weightSum = Operations<A>.Zero;
                mean = Operations<A>.Zero;
            }

            public double CurrentValue
            {
                get { return Convert.ToDouble(mean); }
            }

            public void Add(A value, A weight)
            {
                weightSum = Operations<A>.Add(weightSum, weight);
                mean = Operations<A>.Add(mean, Operations<A>.Divide(Operations<A>.Multiply(weight,
                    Operations<A>.Subtract(value, mean)), weightSum));
            }
            public void Remove(A value, A weight)
            {
                weightSum = Operations<A>.Subtract(weightSum, weight);
                mean = Operations<A>.Subtract(mean, Operations<A>.Divide(Operations<A>.Multiply(weight,
                    Operations<A>.Subtract(value, mean)), weightSum));
            }

            /// <summary>
            /// Comparison goes through Operations&lt;A&gt;.GreaterThan against Zero, since A has no
            /// built-in operators.
            /// </summary>
            public bool HasValue => Operations<A>.GreaterThan(weightSum, Operations<A>.Zero);

        }
        #endregion
        #endregion Weighted Mean Accumulator

        #endregion Weighted Mean
    }
}
