using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics
{
    public abstract partial class Vector
    {
        /// <summary>
        /// Replaces this vector by its product with a square matrix, in place: the matrix times the
        /// vector when the matrix is on the left, the vector times the matrix when it is on the right.
        /// </summary>
        public Vector MultiplyInPlace(Matrix matrix, MatrixOperationSide side)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (matrix.RowCount != length || matrix.ColumnCount != length)
                throw new DimensionMismatchException();
            Vector product = side == MatrixOperationSide.Left ? matrix.Multiply(this) : matrix.MultiplyTranspose(this);
            product.CopyTo(this);
            return this;
        }
    }
}
