/*
 * Factors a symmetric, possibly indefinite, matrix once into a triangular factor, a permutation
 * and a block diagonal of 1-by-1 and 2-by-2 blocks, keeping the result in a private symmetric
 * matrix and a pivot array. Every public operation calls Decompose first, which returns at once
 * after the first run. Solving, inversion and condition estimation pass the factored storage and
 * the pivots to the core routines, while the determinant and rank read the diagonal blocks
 * directly.
 */
namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;
    using CI = Extreme.Mathematics.CoreImplementations;

    /// <summary>
    /// Computes and represents the decomposition of a symmetric matrix into
    /// two triangular factor and a diagonal matrix. The triangular factors are
    /// unit triangular, and the diagonal matrix is a symmetric block diagonal,
    /// consisting of 1-by-1 and 2-by-2 blocks. 
    /// </summary>
    internal class DenseSymmetricIndefiniteDecomposition : SymmetricIndefiniteDecomposition
    {
        /// <summary>
        /// Holds the factored form after Decompose: the block diagonal and the triangular factor
        /// share this storage, in the triangle given by triangleMode.
        /// </summary>
        private SymmetricMatrix factoredMatrix;
        /// <summary>
        /// Pivot array filled by SymmetricDecompose, one entry per row; the same array must go back
        /// to every solve, invert and estimate call.
        /// </summary>
        private int[] pivots;
        /// <summary>
        /// One-norm of the matrix before factoring, kept for EstimateConditionNumber because the
        /// storage is overwritten afterwards.
        /// </summary>
        private double matrixNorm;


        /// <summary>
        /// Initializes an instance of the DenseSymmetricIndefiniteDecomposition class.
        /// </summary>
        /// <param name="matrix">The matrix to decompose.</param>
        /// <param name="overwrite">A value indicating whether the matrix may be overwritten.</param>
        public DenseSymmetricIndefiniteDecomposition(Matrix matrix, bool overwrite)
            : base(matrix, overwrite) 
        {}

        /// <summary>
        /// Computes the Bunch-Kaufman factorization of a symmetric matrix.
        /// </summary>
        public override void Decompose()
        {
            if (Done) return;

            // Scale for the singularity test below.
            var raf = BaseMatrix.OneNorm();

            factoredMatrix = BaseMatrix as SymmetricMatrix;

            // Any other matrix type is copied into a dense symmetric matrix built from its lower
            // triangle.
            if ((Matrix)factoredMatrix == (Matrix)null)
                factoredMatrix = SymmetricMatrix.Extract(BaseMatrix.AsDenseMatrix(), MatrixTriangle.Lower, true);

            // The factorization works in place on Storage, so without Overwrite the data is cloned
            // to leave the caller's matrix untouched.
            factoredMatrix = (SymmetricMatrix)factoredMatrix.ShallowCopy();

            if (!Overwrite) factoredMatrix.CloneData();

            pivots = new int[factoredMatrix.RowCount];

            // Taken before SymmetricDecompose, which replaces the values with the factors.
            matrixNorm = CI.LinearAlgebra.SymmetricMatrixNorm(MatrixNorm.OneNorm, factoredMatrix.TriangleMode, factoredMatrix.RowCount, factoredMatrix.Storage);

            int info;
            CI.Decompositions.SymmetricDecompose(factoredMatrix.triangleMode, factoredMatrix.rowCount, factoredMatrix.Storage, pivots, out info);

            // If even the largest diagonal entry of the factored storage is at most 100 times
            // machine epsilon times the norm, the matrix counts as singular; for a norm of 10 the
            // threshold is about 2.22e-13.
            int maxIndex = CI.LinearAlgebra.AbsoluteMaxIndex(factoredMatrix.rowCount, factoredMatrix.Storage.Diagonal(0));
            if (Math.Abs(factoredMatrix[maxIndex, maxIndex]) <= 
                2.220446049250313e-14 * raf) SetSingular();

            // The triangular factor is read from the stored triangle, and the opposite factor is
            // its transpose.
            if (factoredMatrix.triangleMode == MatrixTriangle.Lower)
            {
                var triangular = TriangularMatrix.ExtractLowerTriangle(factoredMatrix);

                LowerTriangularFactor = triangular;
                UpperTriangularFactor = triangular.Transpose();
            }
            else
            {
                var triangular = TriangularMatrix.ExtractUpperTriangle(factoredMatrix);
                UpperTriangularFactor = triangular;
                LowerTriangularFactor = triangular.Transpose();
            }

            Done = true;
        }

        /// <summary>
        /// Solves a system of equations with the current coefficient matrix 
        /// using the Bunch-Kaufman decomposition.
        /// </summary>
        /// <param name="rightHandSide">The right hand side of the linear system.</param>
        /// <param name="overwrite">A value indicating whether to overwrite the 
        /// right-hand-side with the solution.</param>
        /// <returns>The solution to the system.</returns>
        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null)) throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.columnCount != rightHandSide.Length) throw new DimensionMismatchException(
                DimensionType.Length, "rightHandSide",
                DimensionType.Column);

            Decompose();

            if (IsSingular()) throw new MatrixSingularException();

            var result = rightHandSide;

            if (!overwrite) result = (DenseVector)result.Clone();

            // The vector data is viewed as a one-column array so that SymmetricSolve can overwrite
            // it with the solution in place.
            var rhsData = result.GetContiguousStorage();

            int info;
            CI.Decompositions.SymmetricSolve(factoredMatrix.triangleMode, factoredMatrix.rowCount, 1, factoredMatrix.Storage,
                pivots, rhsData.AsArray2DFrom(0, result.length), out info);

            result.SetContiguousStorage(rhsData);

            return result;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null)) throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.columnCount != rightHandSide.rowCount) throw new DimensionMismatchException(
                DimensionType.Row, "rightHandSide",
                DimensionType.Column);

            Decompose();

            if (IsSingular()) throw new MatrixSingularException();

            var result = rightHandSide;

            // Copying keeps the caller's matrix intact, since the solve writes into the
            // column-major storage.
            if (!overwrite) result = result.ToDenseMatrix();

            var rhsData = result.GetColumnMajorStorage();

            int info;
            CI.Decompositions.SymmetricSolve(factoredMatrix.triangleMode, factoredMatrix.rowCount, result.columnCount, factoredMatrix.Storage,
                pivots, rhsData, out info);

            result.SetColumnMajorStorage(rhsData);

            return result;
        }

        public override double GetDeterminant()
        {
            Decompose();

            var result = 1.0;

            int n = factoredMatrix.RowCount;

            for (int i = 0; i < n; i++)
            {
                // A positive pivot marks a 1-by-1 block, and its diagonal entry is a factor of the
                // determinant.
                if (pivots[i] > 0)
                    result *= factoredMatrix[i, i];
                else
                {
                    // Otherwise rows i and i+1 form a 2-by-2 block whose determinant is d11*d22 -
                    // d12^2; for the block [[2,1],[1,3]] this gives 2*3 - 1 = 5.
                    result *= factoredMatrix[i, i] * factoredMatrix[i + 1, i + 1] - Elementary.Pow(factoredMatrix[i, i + 1], 2);
                    // Skip next
                    i++;
                }
            }

            return result;
        }

        public override Matrix GetInverse(bool overwrite)
        {
            Decompose();

            if (IsSingular()) throw new MatrixSingularException();

            var inverse = factoredMatrix;

            // SymmetricInvert overwrites its storage with the inverse, so without overwrite a
            // clone is used and the factors stay available.
            if (!overwrite) inverse = (SymmetricMatrix)factoredMatrix.Clone();

            int info;
            CI.Decompositions.SymmetricInvert(factoredMatrix.triangleMode, factoredMatrix.rowCount, inverse.Storage,
            pivots, out info);

            return inverse;
        }

        public override double EstimateConditionNumber()
        {
            Decompose();

            double rcond;
            int info;
            CI.Decompositions.SymmetricEstimateCondition(factoredMatrix.TriangleMode, factoredMatrix.rowCount,
                factoredMatrix.Storage, pivots, matrixNorm, out rcond, out info);

            // The routine returns the reciprocal condition number; an rcond of zero yields
            // positive infinity by floating-point division.
            return 1.0 / rcond;
        }

        public override int Rank(double tolerance)
        {
            Decompose();

            // A negative tolerance selects the default machine epsilon times the larger dimension
            // times the one-norm; for a 3-by-3 matrix with norm 6 that is about 4.0e-15.
            if (tolerance < 0.0) tolerance = 2.220446049250313e-16 *
                Math.Max(BaseMatrix.rowCount, BaseMatrix.columnCount) * BaseMatrix.OneNorm();

            var diagonal = LowerTriangularFactor.GetDiagonal(0);

            int rank = 0;

            // Each diagonal entry whose magnitude exceeds the tolerance adds one to the rank.
            for (int i = 0; i < diagonal.Length; i++)
                if (Math.Abs(diagonal[i]) > tolerance) ++rank;

            return rank;
        }
    }
}
