using System;
using System.Collections.ObjectModel;

using Extreme.Mathematics;
using Extreme.Mathematics.Generic.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents an indefinite decomposition of a square invertible matrix.
    /// </summary>
    /// <typeparam name="T">
    /// The type of elements of the decomposed matrix.
    /// </typeparam>
    public abstract class IndefiniteDecomposition<T> : Decomposition<T>
    {
        /// <summary>
        /// Derived classes must set both factors inside Decompose, because the getters only trigger
        /// Decompose and then return these fields.
        /// </summary>
        Matrix<T> lowerFactor;
        Matrix<T> upperFactor;
        ReadOnlyCollection<Matrix<T>> factors;

        /// <summary>
        /// Initializes a new instance of the <see cref="IndefiniteDecomposition{T}"/> class, specifying the
        /// matrix to be decomposed and whether the matrix may be overwritten during the
        /// decomposition.
        /// </summary>
        /// <param name="matrix">
        /// The <see cref="Matrix{T}"/> to be decomposed. The matrix
        /// must not be a <strong>null</strong> reference.
        /// </param>
        /// <param name="overwrite">
        /// A value indicating whether the matrix is allowed to be overwritten
        /// during the decomposition. The result matrices of the decomposition then
        /// occupy the same storage as the original matrix.
        /// </param>
        protected IndefiniteDecomposition(Matrix<T> matrix, bool overwrite)
            : base(matrix, overwrite)
        { }

        /// <summary>
        /// Gets the upper triangular factor <strong>U</strong> of the matrix decomposition.
        /// </summary>
        /// <value>
        /// A matrix containing the upper triangular factor <strong>U</strong>
        /// of the matrix decomposition.
        /// </value>
        public Matrix<T> UpperTriangularFactor
        {
            get
            {
                Decompose();
                return upperFactor;
            }
            protected set { upperFactor = value; }
        }

        /// <summary>
        /// Gets the lower triangular factor <strong>L</strong> of the matrix decomposition.
        /// </summary>
        /// <value>
        /// A matrix containing the lower triangular factor <strong>L</strong>
        /// of the matrix decomposition.
        /// </value>
        public Matrix<T> LowerTriangularFactor
        {
            get
            {
                Decompose();
                return lowerFactor;
            }
            protected set { lowerFactor = value; }
        }

        /// <summary>
        /// Computes the rank of the decomposed matrix.
        /// </summary>
        /// <param name="tolerance">
        /// A tolerance limit to be used when judging near-zero values in the
        /// pivot.
        /// </param>
        public override int Rank(T tolerance)
        {
            Decompose();

            Vector<T> diag;

            // A negative tolerance asks for the default: epsilon times the larger dimension times
            // the one-norm.
            if (Operations<T>.Compare(tolerance, Operations<T>.Zero) < 0)
            {
                tolerance = Operations<T>.Multiply.
                    Invoke(Operations<T>.Multiply.
                    Invoke(Operations<T>.Epsilon,
                    Operations<T>.FromInt32(Math.Max(BaseMatrix.RowCount,
                    BaseMatrix.ColumnCount))), BaseMatrix.OneNorm());
            }

            // The rank counts diagonal entries of L whose magnitude is strictly greater than the
            // tolerance, so an entry equal to the tolerance is treated as zero.
            diag = LowerTriangularFactor.GetDiagonal();

            int rank = 0;
            for (int i = 0; i < diag.Length; i++)
            {
                if (Operations<T>.Compare(Operations<T>.Abs(diag[i]), tolerance) > 0)
                    rank++;
            }

            return rank;
        }

        /// <summary>
        /// Gets the factor of a decomposition.
        /// </summary>
        public override ReadOnlyCollection<Matrix<T>> Factors
        {
            get
            {
                Decompose();
                // The list is created once and reused, so it reflects the factors present at the
                // first read.
                if (object.ReferenceEquals(factors, null))
                {
                    Matrix<T>[] factorArray = new Matrix<T>[]
                    {
                        LowerTriangularFactor,
                        UpperTriangularFactor
                    };

                    factors = new ReadOnlyCollection<Matrix<T>>(factorArray);
                }

                return factors;
            }
        }
    }
}
