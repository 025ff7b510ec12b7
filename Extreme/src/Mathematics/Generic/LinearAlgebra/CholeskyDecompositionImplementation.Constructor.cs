/*
 * Builds a Cholesky decomposition over a symmetric matrix; the base constructor receives the
 * matrix before the null check runs.
 */
using System;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public CholeskyDecompositionImplementation(SymmetricMatrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }
    }
}
