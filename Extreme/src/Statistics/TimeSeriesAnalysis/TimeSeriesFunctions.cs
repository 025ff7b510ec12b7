using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// Provides a set of methods to be applied to datasets.
    /// </summary>
    public static class TimeSeriesFunctions
    {
        #region Normal scaled

        /// <summary>
        /// Computes the auto-covariance function of the specified numerical variable.
        /// </summary>
        /// <param name="variable">The variable whose auto-covariance function to compute.</param>
        /// <param name="order">The order up to which to compute the auto correlation.</param>
        /// <returns>A <see cref="DenseVector"/> containing the first terms of the auto-covariance function.</returns>
        public static DenseVector AutoCovarianceFunction(this NumericalVariable variable,
                                                     int order)
        {
            if (object.ReferenceEquals(variable, null))
                throw new ArgumentNullException("variable");
            // The order may equal the length, and in that case the last lag only gets
            // contributions where i + k < n, which leaves it at 0.
            if (order < 0 || order > variable.Length)
                throw new ArgumentOutOfRangeException("order");

            int n = variable.Length;
            // Get the variable's values and subtract the mean.
            var ts = variable.ToVector() - variable.Mean;
            var array = ts.Storage;

            // acv[k] collects the sum over i of x[i] * x[i + k] for the centered series. The sums
            // are not divided by n here.
            var acv = new double[order + 1];

            for (int i = 0; i < n; i++)
            {
                var slice = array.From(i);

                // Each term i adds x[i] times x[i..i+m-1] into acv[0..m-1], with m capped by the
                // entries remaining. For example, n = 3, order = 1 and centered values (-1, 0, 1)
                // give acv = (2, 0).
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                    Math.Min(order + 1, n - i), array[i], slice, new ArraySlice<double>(acv));
            }

            return Vector.Create(acv, true);
        }

        /// <summary>
        /// Computes the auto-covariance function of the specified numerical variable.
        /// </summary>
        /// <param name="variable">The variable whose auto-covariance function to compute.</param>
        /// <param name="order">The order up to which to compute the auto correlation.</param>
        /// <returns>A <see cref="DenseVector"/> containing the first terms of the auto-covariance function.</returns>
        public static DenseVector AutoCovarianceFunction(this Vector variable,
                                     int order)
        {
            if (object.ReferenceEquals(variable, null))
                throw new ArgumentNullException("variable");
            // The order may equal the length, and in that case the last lag only gets
            // contributions where i + k < n, which leaves it at 0.
            if (order < 0 || order > variable.Length)
                throw new ArgumentOutOfRangeException("order");

            int n = variable.Length;
            // Get the variable's values and subtract the mean.
            var ts = variable - Stats.Mean(variable);
            var array = ts.Storage;

            var acv = new double[order + 1];

            for (int i = 0; i < n; i++)
            {
                var slice = array.From(i);

                // This is the same accumulation as the NumericalVariable overload. Row i adds x[i]
                // times the tail starting at i into acv, and the count is capped at n - i.
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                    Math.Min(order + 1, n - i), array[i], slice, new ArraySlice<double>(acv));
            }

            return Vector.Create(acv, true);
        }

        /// <summary>
        /// Computes the auto-correlation function of the specified numerical variable.
        /// </summary>
        /// <param name="variable">The variable whose auto-correlation function to compute.</param>
        /// <param name="order">The order up to which to compute the auto correlation.</param>
        /// <returns>A <see cref="DenseVector"/> containing the first terms of the auto-correlation function.</returns>
        public static DenseVector AutocorrelationFunction(this Vector variable,
                                                       int order)
        {
            var result = AutoCovarianceFunction(variable, 
                                                order);

            // Scaling by the lag-0 term makes result[0] equal 1. A constant series has a zero
            // lag-0 term, so every entry becomes NaN.
            result.MultiplyInPlace(1 / result[0]);
            return result;
        }

        /// <summary>
        /// Computes the auto-correlation function of the specified numerical variable.
        /// </summary>
        /// <param name="variable">The variable whose auto-correlation function to compute.</param>
        /// <param name="order">The order up to which to compute the auto correlation.</param>
        /// <returns>A <see cref="DenseVector"/> containing the first terms of the auto-correlation function.</returns>
        public static DenseVector AutocorrelationFunction(this NumericalVariable variable,
                                                       int order)
        {
            var result = AutoCovarianceFunction(variable,
                                                order);

            // Scaling by the lag-0 term makes result[0] equal 1. A constant series has a zero
            // lag-0 term, so every entry becomes NaN.
            result.MultiplyInPlace(1/result[0]);
            return result;
        }
        #endregion

        #region Simple scaled
        /// <summary>
        /// Computes a new numerical variable whose entries are the differences between the
        /// current entries and the preceding ones, dropping the first entries.
        /// </summary>
        /// <param name="variable">The variable whose elements are being differenced.</param>
        /// <returns>A <see cref="NumericalVariable"/> containing the differences between successive
        /// entries.</returns>
        public static NumericalVariable Difference(this NumericalVariable variable)
        {
            return variable.Difference(1);
        }

        /// <summary>
        /// Computes a new numerical variable consisting of the differences between consecutive
        /// <paramref name="order"/>-sized blocks of its elements.
        /// </summary>
        /// <param name="variable">The variable whose elements are being differenced.</param>
        /// <param name="order">The order of the difference computation.</param>
        /// <returns>A <see cref="NumericalVariable"/> containing the all elements of the
        /// order-<paramref name="order"/> differences between the entries.</returns>
        public static NumericalVariable Difference(this NumericalVariable variable, int order)
        {
            if (object.ReferenceEquals(variable, null))
                throw new ArgumentNullException("variable");

            if (order < 0)
                throw new ArgumentOutOfRangeException("order");

            // At least order + 1 values are needed to produce a single difference.
            if (! (variable.Length > order))
                throw new InsufficientDataException(order + 1,variable.Length);

            var result = variable;
            switch (order)
            {
                case 0:
                    // Order 0 returns the same instance, not a copy.
                    return result;
                case 1:
                    double[] newData = new double[result.Length - 1];
                    for (int i = 0; i < newData.Length; i++)
                        newData[i] = result[i + 1] - result[i];

                    return new NumericalVariable(newData);
                default:
                    // Compute the binomial coefficients for the order.
                    double[] coefficients = new double[order];
                    double c = order;
                    double sign = -1.0;
                    for (int i = 1; i < coefficients.Length; i++)
                    {
                        coefficients[i] = sign * c;
                        sign = -sign;
                        c = c *(order - i);
                        c = c / (i + 1);
                    }

                    double[] array = new double[variable.Length - order];
                    for (int i = 0; i < array.Length; i++)
                    {
                        array[i] = result[i];

                        for (int j = 1; j < coefficients.Length; j++)
                        {
                            array[i] += result[i + j] * coefficients[j];
                        }

                        // The last term has a coefficient of ±1 and is added outside the loop
                        // because the array has no slot for it.
                        array[i] += sign * result[i + order];

                        // For odd orders the whole sum is negated so the result is the forward
                        // difference. For order 3 that is -r0 + 3r1 - 3r2 + r3.
                        if (order % 2 == 1)
                            array[i] = -array[i];
                    }
                    return new NumericalVariable(array);
            }
        }

        #endregion
    }
}
