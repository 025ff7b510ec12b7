/*
 * Keeps running sample statistics of single values. A moments accumulator tracks the mean and the
 * sums of second, third and fourth powers of deviations, and the sample-variance accumulators work
 * in double, decimal and generic arithmetic. Each Add folds one value into the stored sums. Each
 * Remove rebuilds the mean from before that value was added and subtracts the same terms, so any
 * value added earlier can be taken out. HasValue asks for two values in every struct, in line with
 * the n - 1 divisor.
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
        #region Sample Variance

        #region Sample Variance Accumulator

        #region Non-generic Data Types

        #region double

        /// <summary>
        /// Holds its running state as a RunningMoments&lt;double&gt; built from five zeros by Reset; HasValue
        /// reads only its n field.
        /// </summary>
        public struct Moments : IAccumulator<double, RunningMoments<double>>
        {
            /// <summary>
            /// Holds the count n, Mean and the power sums M2, M3 and M4; Add and Remove change its
            /// fields in place.
            /// </summary>
            RunningMoments<double> _value;
            public void Reset()
            {
                _value = new RunningMoments<double>(0,0,0,0,0);
            }

            public RunningMoments<double> CurrentValue
            {
                get { return _value; }
            }

            public void Add(double value)
            {
                // Updates the mean and the sums of powers of deviations (V, Z, AB) in one pass.
                int n = _value.n + 1;
                // delta is the deviation from the mean before this value and deltaN is the shift
                // of the mean. term is delta squared times (n - 1) / n, the increase of M2.
                double delta = value - _value.Mean;
                double deltaN = delta / n;
                double term = delta * deltaN * (n - 1);
                // M4 and M3 are updated before M2 and Mean because their formulas read the old M2
                // and M3. Writing (double)n * n forms the square of the count in double, not as an
                // int product.
                _value.M4 += term * deltaN * deltaN * ((double)n * n - 3 * n + 3)
                    + 6 * deltaN * deltaN * _value.M2 - 4 * deltaN * _value.M3;
                _value.M3 += term * deltaN * (n - 2) - 3 * deltaN * _value.M2;
                _value.M2 += term;
                _value.Mean += deltaN;
                _value.n = n;
            }

            public void Remove(double value)
            {
                // Reverses Add: the sums before the value was added are found from the lower
                // powers first.
                int n = _value.n;
                // Mean before the value was added, from Mean * n = old mean * (n - 1) + value;
                // with n of 1 this divides by zero.
                double mean = (_value.Mean * n - value) / (n - 1);
                // delta, deltaN and term come out equal to the ones Add computed for this value.
                double delta = value - mean;
                double deltaN = delta / n;
                double term = delta * deltaN * (n - 1);
                // The order is reversed: M2 is restored first so the M3 line reads the earlier M2,
                // and M4 then reads both restored sums, the same values Add read.
                _value.M2 -= term;
                _value.M3 -= term * deltaN * (n - 2) - 3 * deltaN * _value.M2;
                _value.M4 -= term * deltaN * deltaN * ((double)n * n - 3 * n + 3)
                    + 6 * deltaN * deltaN * _value.M2 - 4 * deltaN * _value.M3;
                _value.Mean = mean;
                _value.n = n - 1;
            }

            public bool HasValue
            {
                get { return _value.n > 1; }
            }
        }
        #endregion
        #region double

        public struct Variance : IAccumulator<double, double>
        {
            int n;
            double mean;
            double v;

            public void Reset()
            {
                n = 0;
                mean = 0;
                v = 0;
            }

            public double CurrentValue
            {
                // v is double, so n - 1 is converted and the division runs in double; with one
                // value v is 0 and the result is 0/0, NaN.
                get { return v / (n - 1); }
            }

            /// <summary>
            /// Example: adding 1 gives mean 1 and v 0. Adding 3 gives newMean 2 and v = (3 - 1) *
            /// (3 - 2) = 2, so CurrentValue is 2 / 1 = 2.
            /// </summary>
            public void Add(double value)
            {
                n++;
                double newMean = mean + (value - mean) / n;
                v = v + (value - mean) * (value - newMean);
                mean = newMean;
            }
            public void Remove(double value)
            {
                // Computed while n still counts the value. Example: removing 3 from the state
                // above gives newMean (2 * 2 - 3) / 1 = 1 and v = 2 - (3 - 2) * (3 - 1) = 0. With
                // one value, n - 1 is zero and mean becomes infinity or NaN.
                double newMean = (mean * n - value) / (n - 1);
                v = v - (value - mean) * (value - newMean);
                // n is lowered only after both formulas, which need the count that includes the
                // value.
                n--;
                mean = newMean;
            }
            public bool HasValue => n > 1;
        }
        #endregion

        #region decimal
        /// <summary>
        /// Same algorithm as Variance, but the sums are kept in decimal and only the result is converted
        /// to double.
        /// </summary>
        public struct DecimalVariance : IAccumulator<decimal, double>
        {
            int n;
            decimal mean;
            decimal v;

            public void Reset()
            {
                n = 0;
                mean = 0;
                v = 0;
            }

            public double CurrentValue
            {
                // The cast applies to v alone, so the division by n - 1 runs in double; one value
                // gives NaN instead of a decimal DivideByZeroException.
                get { return (double)v / (n - 1); }
            }

            public void Add(decimal value)
            {
                n++;
                decimal newMean = mean + (value - mean) / n;
                v = v + (value - mean) * (value - newMean);
                mean = newMean;
            }
            public void Remove(decimal value)
            {
                // With one value left this is a decimal division by zero and throws
                // DivideByZeroException.
                decimal newMean = (mean * n - value) / (n - 1);
                v = v - (value - mean) * (value - newMean);
                n--;
                mean = newMean;
            }
            public bool HasValue => n > 1;
        }
        #endregion
        #endregion

        #region Generic Data Types
        /// <summary>
        /// Same algorithm as Variance for any type that Operations&lt;A&gt; supports. The count is kept
        /// as an int and converted with FromInt32 at each step.
        /// </summary>
        public struct Variance<A> : IAccumulator<A, double>
        {
            int n;
            A mean;
            A v;

            public void Reset()
            {
                n = 0;
                mean = Operations<A>.Zero;
                v = Operations<A>.Zero;
            }

            public double CurrentValue
            {
                // v is converted to double before dividing, as in DecimalVariance, so one value
                // gives NaN rather than a division in A.
                get { return Convert.ToDouble(v) / (n - 1); }
            }

            public void Add(A value)
            {
                n++;
                A newMean = Operations<A>.Add(mean,
                    Operations<A>.Divide(Operations<A>.Subtract(value, mean), Operations<A>.FromInt32(n)));
                v = Operations<A>.Add(v, Operations<A>.Multiply(Operations<A>.Subtract(value, mean),
                    Operations<A>.Subtract(value, newMean)));
                mean = newMean;
            }
            public void Remove(A value)
            {
                // The old mean is rebuilt as (mean * n - value) / (n - 1), with both counts made
                // by FromInt32 while n still includes the value.
                A newMean = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(mean,
                    Operations<A>.FromInt32(n)), value), Operations<A>.FromInt32(n - 1));
                v = Operations<A>.Subtract(v, Operations<A>.Multiply(Operations<A>.Subtract(value, mean),
                    Operations<A>.Subtract(value, newMean)));
                n--;
                mean = newMean;
            }
            public bool HasValue => n > 1;
        }
        #endregion
        #endregion Sample Variance Accumulator

        #endregion Sample Variance
    }
}
