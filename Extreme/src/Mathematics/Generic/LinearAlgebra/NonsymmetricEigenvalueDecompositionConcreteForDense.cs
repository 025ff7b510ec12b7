using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Provides a standard eigenvalue decomposition implementation for dense, 
    /// non-symmetric matrices (<see cref="DenseMatrix{T}"/>).
    /// </summary>
    internal partial class NonsymmetricEigenvalueDecompositionConcreteForDense<T> : NonsymmetricEigenvalueDecomposition<T>
    {
        /// <summary>
        /// The same instance as BaseMatrix; it is kept with its dense type.
        /// </summary>
        private DenseMatrix<T> denseMatrix;

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public NonsymmetricEigenvalueDecompositionConcreteForDense(DenseMatrix<T> matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            ((LinearOperator<T>)matrix).CheckSquare();
            this.denseMatrix = matrix;
        }
    }
}
