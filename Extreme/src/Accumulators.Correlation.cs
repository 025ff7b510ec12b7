/*
 * Keeps running sums for the correlation coefficient of paired values, in double, decimal and
 * generic arithmetic, so pairs can be added and removed one at a time without revisiting earlier
 * ones. Each struct stores a count, two means, two sums of squared deviations and a sum of cross
 * products. Add updates them in one pass from the old and new means. Remove runs the same formulas
 * backward with the count already lowered. CurrentValue divides the cross sum by the root of the
 * two squared sums, so the count cancels out, and HasValue reports whether at least two pairs are
 * held.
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
        #region Spearman Rho

        #region Spearman Rho Accumulator

        #region Non-generic Data Types
        #region double
        /// <summary>
        /// The state is held in plain fields of a struct, so a copy carries its own sums and does
        /// not see updates made to the original afterwards.
        /// </summary>
        public struct Correlation : IAccumulator2<double, double>, IAccumulator2<double, double, double>
        {
            /// <summary>
            /// Number of pairs currently held; Add raises it and Remove lowers it before any mean
            /// is recomputed.
            /// </summary>
            int n;
            double mean1;
            double mean2;
            /// <summary>
            /// Sum of squared deviations of the first series, never divided by the count;
            /// CurrentValue needs only its ratio to covariance.
            /// </summary>
            double variance1;
            double variance2;
            /// <summary>
            /// Sum of cross deviations, likewise left undivided.
            /// </summary>
            double covariance;

            public void Reset()
            {
                n = 0;
                mean1 = 0;
                mean2 = 0;
                variance1 = 0;
                variance2 = 0;
                covariance = 0;
            }

            public double CurrentValue
            {
                // Example: adding (1, 2) then (3, 6) leaves covariance 4, variance1 2 and
                // variance2 8, so this returns 4 / sqrt(16) = 1. If either series is constant,
                // covariance and one variance sum are both zero, and the double result is 0/0,
                // which is NaN.
                get { return covariance / Math.Sqrt(variance1 * variance2); }
            }

            public void Add(double value1, double value2)
            {
                n++;
                // The new means go into locals because the three sums below need the old and the
                // new mean together; mean1 and mean2 are overwritten only at the end.
                double newMean1 = mean1 + (value1 - mean1) / n;
                double newMean2 = mean2 + (value2 - mean2) / n;
                // The product of the deviation from the old mean and the deviation from the new
                // mean equals the growth of the sum of squared deviations, so no earlier value is
                // needed.
                variance1 += (value1 - mean1) * (value1 - newMean1);
                variance2 += (value2 - mean2) * (value2 - newMean2);
                // The cross term pairs the old-mean deviation of the first series with the
                // new-mean deviation of the second, the same as in Covariance.
                covariance += (value1 - mean1) * (value2 - newMean2);
                mean1 = newMean1;
                mean2 = newMean2;
            }
            public void Remove(double value1, double value2)
            {
                // The count is lowered first, so dividing by n divides by the number of pairs
                // left. For example, removing 3 from a mean of 2 over two values gives 2 - (3 - 2)
                // / 1 = 1. With one pair left, n becomes zero and the double divisions give
                // infinity or NaN.
                n--;
                double newMean1 = mean1 - (value1 - mean1) / n;
                double newMean2 = mean2 - (value2 - mean2) / n;
                // Here mean is the mean that includes the value and newMean the mean without it,
                // the reverse of the pair Add used.
                variance1 -= (value1 - mean1) * (value1 - newMean1);
                variance2 -= (value2 - mean2) * (value2 - newMean2);
                covariance -= (value1 - mean1) * (value2 - newMean2);
                mean1 = newMean1;
                mean2 = newMean2;
            }

            /// <summary>
            /// This reports a value from two pairs on, as DecimalCorrelation and Correlation&lt;A&gt; do.
            /// </summary>
            public bool HasValue => n > 1;
        }

        #endregion

        #region decimal

        /// <summary>
        /// Same update as Correlation, carried out in decimal; only CurrentValue leaves decimal,
        /// after its division.
        /// </summary>
        public struct DecimalCorrelation : IAccumulator2<decimal, double>, IAccumulator2<decimal, decimal, double>
        {
            int n;
            decimal mean1;
            decimal mean2;
            decimal variance1;
            decimal variance2;
            decimal covariance;

            public void Reset()
            {
                n = 0;
                mean1 = 0;
                mean2 = 0;
                variance1 = 0;
                variance2 = 0;
                covariance = 0;
            }

            public double CurrentValue
            {
                // The product of the two roots never exceeds the larger sum, while variance1 *
                // variance2 could pass decimal's range. A constant series makes the divisor zero,
                // and decimal division then throws DivideByZeroException.
                get { return (double)(covariance / (DMath.Sqrt(variance1) * DMath.Sqrt(variance2))); }
            }

            public void Add(decimal value1, decimal value2)
            {
                n++;
                // Dividing by the int n converts it to decimal implicitly.
                decimal newMean1 = mean1 + (value1 - mean1) / n;
                decimal newMean2 = mean2 + (value2 - mean2) / n;
                variance1 += (value1 - mean1) * (value1 - newMean1);
                variance2 += (value2 - mean2) * (value2 - newMean2);
                covariance += (value1 - mean1) * (value2 - newMean2);
                mean1 = newMean1;
                mean2 = newMean2;
            }
            public void Remove(decimal value1, decimal value2)
            {
                n--;
                // As in Correlation.Remove, n is already lowered, so removing the last pair
                // divides by zero, which throws for decimal.
                decimal newMean1 = mean1 - (value1 - mean1) / n;
                decimal newMean2 = mean2 - (value2 - mean2) / n;
                variance1 -= (value1 - mean1) * (value1 - newMean1);
                variance2 -= (value2 - mean2) * (value2 - newMean2);
                covariance -= (value1 - mean1) * (value2 - newMean2);
                mean1 = newMean1;
                mean2 = newMean2;
            }

            public bool HasValue => n > 1;
        }

        #endregion
        #endregion Non-generic Data Types
        #region Generic Data Types

        /// <summary>
        /// Generic correlation. Unlike DecimalCorrelation, it multiplies the two sums of squares before taking a
        /// single Operations&lt;A&gt;.Sqrt.
        /// </summary>
        public struct Correlation<A> : IAccumulator2<A, A, double>
        {
            /// <summary>
            /// Count kept as an int and turned into A with Operations&lt;A&gt;.FromInt32 wherever a
            /// division needs it.
            /// </summary>
            int n;
            A mean1;
            A mean2;
            A variance1;
            A variance2;
            A covariance;

            public void Reset()
            {
                n = 0;
                // Only Reset sets the A fields to Operations<A>.Zero; until it runs they hold
                // default(A).
                mean1 = Operations<A>.Zero;
                mean2 = Operations<A>.Zero;
                variance1 = Operations<A>.Zero;
                variance2 = Operations<A>.Zero;
                covariance = Operations<A>.Zero;
            }

            public double CurrentValue
            {
                get
                {
                    return Convert.ToDouble(Operations<A>.Divide(covariance,
                        Operations<A>.Sqrt(Operations<A>.Multiply(variance1, variance2))));
                }
            }

            public void Add(A value1, A value2)
            {
                n++;
                // The new means stay apart from mean1 and mean2 because the three sums below read
                // both old and new means.
                A newMean1 = Operations<A>.Add(mean1,
                    Operations<A>.Divide(Operations<A>.Subtract(value1, mean1), Operations<A>.FromInt32(n)));
                A newMean2 = Operations<A>.Add(mean2,
                    Operations<A>.Divide(Operations<A>.Subtract(value2, mean2), Operations<A>.FromInt32(n)));
                variance1 = Operations<A>.Add(variance1, Operations<A>.Multiply(Operations<A>.Subtract(value1, mean1),
                    Operations<A>.Subtract(value1, newMean1)));
                variance2 = Operations<A>.Add(variance2, Operations<A>.Multiply(Operations<A>.Subtract(value2, mean2),
                    Operations<A>.Subtract(value2, newMean2)));
                covariance = Operations<A>.Add(covariance, Operations<A>.Multiply(Operations<A>.Subtract(value1, mean1),
                    Operations<A>.Subtract(value2, newMean2)));
                mean1 = newMean1;
                mean2 = newMean2;
            }
            public void Remove(A value1, A value2)
            {
                // This mirrors Correlation.Remove. The updates below read mean1 and mean2 before they are
                // replaced.
                n--;
                A newMean1 = Operations<A>.Subtract(mean1,
                    Operations<A>.Divide(Operations<A>.Subtract(value1, mean1), Operations<A>.FromInt32(n)));
                A newMean2 = Operations<A>.Subtract(mean2,
                    Operations<A>.Divide(Operations<A>.Subtract(value2, mean2), Operations<A>.FromInt32(n)));
                variance1 = Operations<A>.Subtract(variance1, Operations<A>.Multiply(Operations<A>.Subtract(value1,
                    mean1), Operations<A>.Subtract(value1, newMean1)));
                variance2 = Operations<A>.Subtract(variance2, Operations<A>.Multiply(Operations<A>.Subtract(value2,
                    mean2), Operations<A>.Subtract(value2, newMean2)));
                covariance = Operations<A>.Subtract(covariance, Operations<A>.Multiply(Operations<A>.Subtract(value1,
                    mean1), Operations<A>.Subtract(value2, newMean2)));
                mean1 = newMean1;
                mean2 = newMean2;
            }

            public bool HasValue => n > 1;
        }
        #endregion
        #endregion Spearman Rho Accumulator

        #endregion Spearman Rho
    }
}
