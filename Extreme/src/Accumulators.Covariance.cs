/*
 * Keeps a running sample covariance of paired values in double, decimal and generic arithmetic.
 * Each struct stores the count, both means and a single cross-product sum v. Add moves both means
 * and adds the first value's deviation from its old mean times the second value's deviation from
 * its new mean. Remove lowers the count first and undoes the same steps. CurrentValue divides v by
 * n - 1, which is why HasValue asks for two pairs.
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

        #region Covariance

        #region Covariance Accumulator
        #region Non-generic Data Types
        #region double

        /// <summary>
        /// Example: adding (1, 2) then (3, 6) gives v = 0 and then v = 2 * (6 - 4) = 4, so
        /// CurrentValue = 4 / 1 = 4, the sample covariance of those pairs.
        /// </summary>
        public struct Covariance : IAccumulator2<double, double>, IAccumulator2<double, double, double>
        {
            int n;
            double mean1;
            double mean2;
            /// <summary>
            /// Sum of cross deviations, divided by n - 1 only when read.
            /// </summary>
            double v;

            public void Reset()
            {
                n = 0;
                mean1 = 0;
                mean2 = 0;
                v = 0;
            }

            public double CurrentValue
            {
                // Writing n - 1.0 makes this a double division; with one pair the divisor is zero
                // and the result is infinity or NaN.
                get { return v / (n - 1.0); }
            }

            public void Add(double value1, double value2)
            {
                n++;
                // delta1 must be taken before mean1 is overwritten on the next line, since it uses
                // the old mean.
                double delta1 = value1 - mean1;
                mean1 = mean1 + (value1 - mean1) / n;
                // The cross term pairs delta1 with the second value's deviation from this new
                // mean.
                double newMean2 = mean2 + (value2 - mean2) / n;
                v = v + delta1 * (value2 - newMean2);
                mean2 = newMean2;
            }
            public void Remove(double value1, double value2)
            {
                // n is lowered before the divisions, so they use the count left after removal;
                // removing the last pair divides by zero.
                n--;
                // As in Add, delta1 is taken from the mean before it changes.
                double delta1 = value1 - mean1;
                mean1 = mean1 - (value1 - mean1) / n;
                double newMean2 = mean2 - (value2 - mean2) / n;
                v = v - delta1 * (value2 - newMean2);
                mean2 = newMean2;
            }

            /// <summary>
            /// This reports a value from two pairs on, since CurrentValue divides by n - 1.
            /// </summary>
            public bool HasValue => n > 1;
        }

        #endregion

        #region decimal

        /// <summary>
        /// Decimal version of Covariance. Its HasValue requires at least two pairs.
        /// </summary>
        public struct DecimalCovariance : IAccumulator2<decimal, double>, IAccumulator2<decimal, decimal, double>
        {
            int n;
            decimal mean1;
            decimal mean2;
            decimal v;

            public void Reset()
            {
                n = 0;
                mean1 = 0;
                mean2 = 0;
                v = 0;
            }

            public double CurrentValue
            {
                // The division runs in decimal with n - 1 converted from int and is cast to double
                // afterwards; with n of 1 it throws DivideByZeroException instead of giving
                // infinity.
                get { return (double)(v / (n - 1)); }
            }

            public void Add(decimal value1, decimal value2)
            {
                n++;
                decimal delta1 = value1 - mean1;
                mean1 = mean1 + (value1 - mean1) / n;
                decimal newMean2 = mean2 + (value2 - mean2) / n;
                v = v + delta1 * (value2 - newMean2);
                mean2 = newMean2;
            }
            public void Remove(decimal value1, decimal value2)
            {
                n--;
                decimal delta1 = value1 - mean1;
                mean1 = mean1 - (value1 - mean1) / n;
                decimal newMean2 = mean2 - (value2 - mean2) / n;
                v = v - delta1 * (value2 - newMean2);
                mean2 = newMean2;
            }

            public bool HasValue => n > 1;
        }

        #endregion
        #endregion


        #region Generic Data Types

        /// <summary>
        /// Generic covariance with the same update order as Covariance. The count is converted with
        /// FromInt32.
        /// </summary>
        public struct Covariance<A> : IAccumulator2<A, A, double>
        {
            int n;
            A mean1;
            A mean2;
            A v;

            public void Reset()
            {
                n = 0;
                mean1 = Operations<A>.Zero;
                mean2 = Operations<A>.Zero;
                v = Operations<A>.Zero;
            }

            public double CurrentValue
            {
                get { return Convert.ToDouble(Operations<A>.Divide(v, Operations<A>.FromInt32(n - 1))); }
            }

            public void Add(A value1, A value2)
            {
                n++;
                // delta1 is captured before mean1 is replaced, in the same order as
                // Covariance.Add.
                A delta1 = Operations<A>.Subtract(value1, mean1);
                mean1 = Operations<A>.Add(mean1,
                    Operations<A>.Divide(Operations<A>.Subtract(value1, mean1), Operations<A>.FromInt32(n)));
                A newMean2 = Operations<A>.Add(mean2,
                    Operations<A>.Divide(Operations<A>.Subtract(value2, mean2), Operations<A>.FromInt32(n)));
                v = Operations<A>.Add(v, Operations<A>.Multiply(delta1,
                    Operations<A>.Subtract(value2, newMean2)));
                mean2 = newMean2;
            }
            public void Remove(A value1, A value2)
            {
                // n is lowered first, so FromInt32(n) below is the remaining count.
                n--;
                A delta1 = Operations<A>.Subtract(value1, mean1);
                mean1 = Operations<A>.Subtract(mean1,
                    Operations<A>.Divide(Operations<A>.Subtract(value1, mean1), Operations<A>.FromInt32(n)));
                A newMean2 = Operations<A>.Subtract(mean2,
                    Operations<A>.Divide(Operations<A>.Subtract(value2, mean2), Operations<A>.FromInt32(n)));
                v = Operations<A>.Subtract(v, Operations<A>.Multiply(delta1,
                    Operations<A>.Subtract(value2, newMean2)));
                mean2 = newMean2;
            }

            public bool HasValue => n > 1;
        }
        #endregion
        #endregion Covariance Accumulator

        #endregion Covariance
    }
}
