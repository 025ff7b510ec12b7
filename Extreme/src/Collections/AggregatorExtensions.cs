namespace Extreme.Collections
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Aggregator extensions for simple computation of aggregate statistics.
    /// </summary>
    public static class AggregatorExtensions
    {
        /// <summary>
        /// Aggregates the specified vector returning the mean of its elements.
        /// </summary>
        /// <typeparam name="T">
        /// The type of the elements in the data vector.
        /// </typeparam>
        /// <param name="vector">
        /// A <see cref="Vector{T}"/> with the source values to aggregate.
        /// </param>
        /// <returns>
        /// A <see cref="double"/> value representing the mean of the elements of the
        /// specified vector.
        /// </returns>
        public static double Mean<T>(this Vector<T> vector)
        {
            double result;
            var success = Aggregators.Mean.Specialize<T>().TryAggregate(vector, out result);

            return result;
        }

        /// <summary>
        /// Aggregates the specified matrix returning the means of its column (if 
        /// <paramref name="aggregatedDimension"/> is <see cref="DimensionType.Column"/>) or row
        /// (if <paramref name="aggregatedDimension"/> is <see cref="DimensionType.Row"/>).
        /// </summary>
        /// <typeparam name="T">
        /// The type of the elements in the matrix.
        /// </typeparam>
        /// <param name="matrix">
        /// A <see cref="Matrix{T}"/> with the source values to aggregate.
        /// </param>
        /// <param name="aggregatedDimension">
        /// A <see cref="DimensionType"/> value identifying in which dimension to aggregate. If this
        /// parameter has the value <see cref="DimensionType.Column"/> (or simply ommitted), the
        /// result is a vector with the means of the data matrix's columns. If this parameter has the
        /// value <see cref="DimensionType.Row"/>, the result is a vector with the means of the
        /// data matrix's rows.
        /// </param>
        /// <returns>
        /// A <see cref="Vector{Double}"/> of means of the columns or rows of the specified matrix,
        /// depending on the value of the <paramref name="aggregatedDimension"/> argument.
        /// </returns>
        public static Vector<double> Mean<T>(
            this Matrix<T> matrix, DimensionType aggregatedDimension = DimensionType.Column)
        {
            return matrix.Reduce<double>(new Func<Vector<T>, double>(Mean<T>), aggregatedDimension);
        }
    }
}
