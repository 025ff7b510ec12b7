using System;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// Chooses managed decomposition classes for complex matrices; each override only wraps the
    /// argument in a decomposition object, and the work is left to that object.
    /// </summary>
    internal class ComplexDecompositionFactory<A> : DecompositionFactory<Complex<A>> where A : struct, IEquatable<A>, IComparable<A>
    {
        /// <summary>
        /// Computes the LU decomposition using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="Matrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="LUDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override LUDecomposition<Complex<A>> CreateLU(Matrix<Complex<A>> matrix, bool includeFactors)
        {
            return new ComplexLUDecomposition<A>(matrix, includeFactors);
        }
        /// <summary>
        /// Computes the Cholesky decomposition using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="Matrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="CholeskyDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override CholeskyDecomposition<Complex<A>> CreateCholesky(Matrix<Complex<A>> matrix, bool includeFactors)
        {
            // Cholesky here needs Hermitian storage; any other matrix type, even one whose values
            // are Hermitian, is rejected rather than checked or converted.
            HermitianMatrix<Complex<A>> hermitian = matrix as HermitianMatrix<Complex<A>>;

            // Thrown with no message or parameter name, so a caller only learns that the matrix
            // was not a HermitianMatrix.
            if (hermitian == null) throw new ArgumentException();

            return new ComplexCholeskyDecomposition<A>(hermitian, includeFactors);
        }

        /// <summary>
        /// Computes the indefinite LDL' decomposition using fully managed code.
        /// </summary>
        /// <param name="matrix">The matrix of which to calculate the factorization.</param>
        /// <param name="includeFactors">A <see cref="bool"/> value indicating whether to
        /// include the factors in the results.</param>
        /// <returns>An <see cref="IndefiniteDecomposition{T}"/> object holding the results
        /// of the factorization.</returns>
        public override IndefiniteDecomposition<Complex<A>> CreateHermitianIndefinite(Matrix<Complex<A>> matrix, bool includeFactors)
        {
            return new ComplexHermitianIndefiniteDecomposition<A>(matrix, includeFactors);
        }

        /// <summary>
        /// Computes the QR decomposition using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="Matrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="QRDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override QRDecomposition<Complex<A>> CreateQR(Matrix<Complex<A>> matrix, bool includeFactors)
        {
            // The QR routine works on dense storage, so band, sparse or view inputs are turned
            // into dense form first.
            return new ComplexQRDecomposition<A>(matrix.AsDenseMatrix(), includeFactors);
        }

        /// <summary>
        /// Computes the eigenvalue decomposition using fully managed code.
        /// Hermitian matrices use a Hermitian decomposition; all others use a
        /// non-Hermitian decomposition.
        /// </summary>
        /// <param name="matrix">The matrix of which to calculate the factorization.</param>
        /// <param name="includeFactors">A <see cref="bool"/> value indicating whether to
        /// include the factors in the results.</param>
        /// <returns>An <see cref="EigenvalueDecomposition{T}"/> object holding the results
        /// of the factorization.</returns>
        public override EigenvalueDecomposition<Complex<A>> CreateEigenvalue(Matrix<Complex<A>> matrix, bool includeFactors)
        {
            HermitianMatrix<Complex<A>> hermitian = matrix as HermitianMatrix<Complex<A>>;
            // The storage type picks the routine: a HermitianMatrix takes the Hermitian path, and
            // a dense matrix with Hermitian values still takes the general path below.
            if (hermitian != null) return new ComplexHermitianEigenvalueDecomposition<A>(hermitian, includeFactors);
            // The general path also takes a dense form of the input.
            return new NonHermitianEigenvalueDecomposition<A>(matrix.AsDenseMatrix(), includeFactors);
        }

        /// <summary>
        /// Computes the singular-value decomposition using fully managed code.
        /// </summary>
        /// <param name="matrix">The matrix of which to calculate the factorization.</param>
        /// <param name="includeFactors">A <see cref="SingularValueDecompositionFactors"/> value indicating which of
        /// the factors should be included in the results.</param>
        /// <param name="squareFactors">A <see cref="bool"/> value indicating whether the
        /// factors should be made square.</param>
        /// <returns>A <see cref="SingularValueDecomposition{T}"/> object holding the results of
        /// the factorization.</returns>
        public override SingularValueDecomposition<Complex<A>> CreateSingularValue(Matrix<Complex<A>>
            matrix, SingularValueDecompositionFactors includeFactors, bool squareFactors)
        {
            // The singular value routine, like QR, only receives dense storage.
            return new ComplexSingularValueDecomposition<A>(matrix.AsDenseMatrix(), includeFactors, squareFactors);
        }

        /// <summary>
        /// Computes the LU decomposition of a band matrix using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="BandMatrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="LUDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override LUDecomposition<Complex<A>> CreateBandLU(BandMatrix<Complex<A>> matrix, bool includeFactors)
        {
            return new ComplexBandLUDecomposition<A>(matrix, includeFactors);
        }

        /// <summary>
        /// Computes the Cholesky decomposition of a band matrix using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="BandMatrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="CholeskyDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override CholeskyDecomposition<Complex<A>> CreateBandCholesky(BandMatrix<Complex<A>> matrix, bool includeFactors)
        {
            return new ComplexBandCholeskyDecomposition<A>(matrix, includeFactors);
        }

        /// <summary>
        /// Computes the LU decomposition of a sparse matrix using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="SparseMatrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="LUDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override LUDecomposition<Complex<A>> CreateSparseLU(SparseMatrix<Complex<A>> matrix, bool includeFactors)
        {
            // Unlike the dense and band routines, the sparse classes take the full element type
            // Complex<A> as their type argument.
            return new SparseLUDecomposition<Complex<A>>(matrix, includeFactors);
        }

        /// <summary>
        /// Computes the Cholesky decomposition of a sparse matrix using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="SparseCompressedColumnMatrix{T}"/>
        /// to be decomposed.</param>
        /// <param name="includeFactors">if true, this method returns the factors.</param>
        /// <returns>An <see cref="CholeskyDecomposition{T}"/> that holds the results of the decomposition.</returns>
        public override CholeskyDecomposition<Complex<A>> CreateSparseCholesky(SparseCompressedColumnMatrix<Complex<A>> matrix, bool includeFactors)
        {
            return new SparseCholeskyDecomposition<Complex<A>>(matrix, includeFactors);
        }

        /// <summary>
        /// Creates a solver for the equation Ax=b, where A is a triangular
        /// matrix, using fully managed code.
        /// </summary>
        /// <param name="matrix">The <see cref="TriangularMatrix{T}"/> that
        /// contains the lower or upper triangular part of the matrix.</param>
        /// <param name="trivial">A <see cref="bool"/> value passed on to the solver.</param>
        public override TriangularDecomposition<Complex<A>> CreateTriangular(TriangularMatrix<Complex<A>> matrix, bool trivial)
        {
            // The trivial flag is handed to the solver unchanged; its meaning is defined by the
            // solver.
            return new ComplexTriangularDecomposition<A>(matrix, trivial);
        }
    }
}
