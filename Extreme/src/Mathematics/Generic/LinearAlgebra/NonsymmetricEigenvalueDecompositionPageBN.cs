/*
 * Builds an eigenvalue decomposition of a dense matrix by passing it and the overwrite flag to the
 * base constructor, then requiring a non-null square matrix.
 */
using System;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        public NonsymmetricEigenvalueDecomposition(DenseMatrix<T> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            // The base constructor has already received the matrix before this check runs.
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            ((LinearOperator<T>)matrix).CheckSquare();
        }
    }
}
