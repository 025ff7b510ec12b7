/*
 * Builds an LU decomposition over any matrix and sets the singularity tolerance to epsilon times
 * the smaller dimension, so a 4x6 matrix gets 4 epsilon.
 */
using System;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class LUDecompositionImplementation<A>
    {
        public LUDecompositionImplementation(Matrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            this.singularityTolerance = Operations<A>.Multiply(
                Operations<A>.Epsilon,
                Operations<A>.FromInt32(Math.Min(matrix.RowCount, matrix.ColumnCount)));
        }
    }
}
