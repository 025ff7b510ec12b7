/*
 * Factors a symmetric, possibly indefinite matrix into a pivoted symmetric form and answers
 * solves, determinant, inverse, condition estimate and rank from it. The form is kept in one
 * triangle of a private copy, or of the input when overwriting is allowed. Decompose does its work
 * once and then sets Done, and every query calls it first, so callers never need a separate
 * decompose step. The factored storage in factors and the pivot array in pivots are read by all
 * later calls. The triangular factor properties are extracted from that same storage.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    internal class IndefiniteDecompositionImplementation<A> : IndefiniteDecomposition<A>
    {
        /// <summary>
        /// Symmetric matrix whose stored triangle is overwritten by the factorization; solves,
        /// inverse, determinant and condition estimate all read it.
        /// </summary>
        private SymmetricMatrix<A> factors;
        /// <summary>
        /// One entry per row, filled by SymmetricDecompose; GetDeterminant treats a positive entry
        /// at i as a 1×1 block and any other value as the start of a 2×2 block on rows i and i+1.
        /// </summary>
        private int[] pivots;
        /// <summary>
        /// One-norm taken before factoring, because the condition estimate needs the original norm
        /// and the storage no longer holds it afterwards.
        /// </summary>
        private A matrixNorm;
        #region Constructors & destructors

        public IndefiniteDecompositionImplementation(Matrix<A> matrix, bool overwrite)
            : base(matrix, overwrite)
        { }

        #endregion
        #region Methods

        public override void Decompose()
        {
            if (Done) return;
            A norm = BaseMatrix.OneNorm();
            factors = BaseMatrix as SymmetricMatrix<A>;
            // A matrix that is not symmetric is made symmetric from the lower triangle of its
            // dense form, and its upper triangle is ignored.
            if (factors == null)
                factors = SymmetricMatrix<A>.Extract(BaseMatrix.AsDenseMatrix(),
                    MatrixTriangle.Lower, true);
            // The shallow copy keeps the caller's matrix object untouched, and unless overwriting
            // is allowed the data is cloned as well, so factoring in place cannot alter the input.
            factors = (SymmetricMatrix<A>)factors.ShallowCopy();
            if (!Overwrite) factors.CloneData();
            pivots = new int[factors.RowCount];
            // Must run before SymmetricDecompose, which replaces the stored triangle with the
            // factors.
            matrixNorm = CoreImplementations<A>.LinearAlgebra.SymmetricMatrixNorm(MatrixNorm.OneNorm,
                        factors.Attributes.StorageTriangle, factors.RowCount, factors.Storage);
            CoreImplementations<A>.Decompositions.SymmetricDecompose(
                factors.Attributes.StorageTriangle, factors.RowCount, factors.Storage, pivots, out int info);
            // Marked singular when the largest absolute diagonal entry of the factored storage is
            // below 100·ε times the input one-norm; for example, with norm 4 and ε = 1e-16 the
            // threshold is 4e-14.
            if (Operations<A>.LessThan(Operations<A>.Abs(factors.Storage.Diagonal(0)[
                CoreImplementations<A>.LinearAlgebra.AbsoluteMaxIndex(factors.RowCount,
                    factors.Storage.Diagonal(0))]), Operations<A>.Multiply(Operations<A>.Multiply(
                    Operations<A>.FromInt32(100), Operations<A>.Epsilon), norm))) SetSingular();
            // The factor lies in whichever triangle held the data, and the opposite factor is its
            // transpose.
            if (factors.Attributes.IsStoredInLowerTriangle)
            {
                var factor = TriangularMatrix<A>.ExtractLowerTriangle(factors);
                LowerTriangularFactor = factor;
                UpperTriangularFactor = factor.Transpose();
            }
            else
            {
                var factor = TriangularMatrix<A>.ExtractUpperTriangle(factors);
                UpperTriangularFactor = factor;
                LowerTriangularFactor = factor.Transpose();
            }
            Done = true;
        }

        public override Vector<A> SolveInto(TransposeOperation operation, Vector<A> rightHandSide,
                                        Vector<A> result)
        {
            // Arguments are checked before Decompose, so bad input fails without any factoring.
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide",
                    DimensionType.Column);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            if (object.ReferenceEquals(result, null))
                result = Vector<A>.Create(rightHandSide.Length);
            else
            {
                if (result.Length != rightHandSide.Length) ThrowHelper.ThrowDimensionMismatch("rightHandSide", "result");
            }
            var storage = result.AsDenseVector();
            // The right-hand side is copied into the dense storage and solved in place there,
            // which leaves the input vector unchanged.
            rightHandSide.CopyTo(storage);
            Array1D<A> array1D = storage.GetRawStorage();
            // The vector's raw array is viewed as an n×1 column, so the matrix solver treats it as
            // one right-hand side.
            CoreImplementations<A>.Decompositions.SymmetricSolve(factors.Attributes.StorageTriangle, factors.RowCount, 1,
                factors.Storage, pivots, array1D.AsArray2DFrom(0, result.Length), out int info);
            // The storage is written back and then copied into result, so the solution ends up in
            // the returned vector.
            storage.SetRawStorage(array1D);
            return storage.CopyTo(result);
        }

        public override Matrix<A> SolveInto(TransposeOperation operation, Matrix<A> rightHandSide,
                                           Matrix<A> result)
        {
            LinearOperator<A>.CheckNotNull(rightHandSide, "rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide",
                    DimensionType.Column);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            if (object.ReferenceEquals(result, null))
                result = Matrix<A>.Create(rightHandSide.RowCount, rightHandSide.ColumnCount);
            else
            {
                if (result.RowCount != rightHandSide.RowCount)
                    throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row, "result");
                if (result.ColumnCount != rightHandSide.ColumnCount)
                    throw new DimensionMismatchException(DimensionType.Column, "rightHandSide", DimensionType.Column, "result");
            }
            var storage = result.AsDenseMatrix();
            rightHandSide.CopyTo(storage);
            Array2D<A> array2D = storage.GetRawStorage();
            // All columns are solved in one call, with the result's column count as the number of
            // right-hand sides.
            CoreImplementations<A>.Decompositions.SymmetricSolve(factors.Attributes.StorageTriangle, factors.RowCount,
                result.ColumnCount, factors.Storage, pivots, array2D, out int info);
            storage.SetRawStorage(array2D);
            return storage.CopyTo(result);
        }

        public override A GetDeterminant()
        {
            Decompose();
            A res = Operations<A>.One;
            int rc = factors.RowCount;
            for (int i = 0; i < rc; ++i)
            {
                // A positive pivot contributes its diagonal entry. Otherwise rows i and i+1 form a
                // 2×2 block with determinant d(i,i)·d(i+1,i+1) − d(i,i+1)²; for example,
                // [[2,3],[3,1]] gives 2·1 − 9 = −7.
                if (pivots[i] > 0)
                    res = Operations<A>.Multiply(res, factors[i, i]);
                else
                {
                    res = Operations<A>.Multiply(res,
                        Operations<A>.Subtract(Operations<A>.Multiply(factors[i, i], factors[i + 1, i + 1])
                        , Operations<A>.Pow(factors[i, i + 1], 2)));
                    // Skips the second row of the 2×2 block, which is already included.
                    ++i;
                }
            }
            return res;
        }

        public override Matrix<A> GetInverse(bool overwrite)
        {
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            var matrix = factors;
            // With overwrite set, inversion replaces the factored storage itself, so later calls
            // on this decomposition read the inverse and not the factors.
            if (!overwrite) matrix = (SymmetricMatrix<A>)factors.Clone();
            CoreImplementations<A>.Decompositions.SymmetricInvert(factors.Attributes.StorageTriangle, factors.RowCount, matrix.Storage, pivots, out int info);
            return matrix;
        }

        public override A EstimateConditionNumber()
        {
            Decompose();
            int info;
            CoreImplementations<A>.Decompositions.SymmetricEstimateCondition(
                factors.Attributes.StorageTriangle, factors.RowCount, factors.Storage, pivots, matrixNorm, out A reciprocalCondition, out info);
            // The core routine yields the reciprocal condition number, so its reciprocal is
            // returned.
            return Operations<A>.Reciprocal(reciprocalCondition);
        }

        public override int Rank(A tolerance)
        {
            Decompose();
            Vector<A> vector = LowerTriangularFactor.GetDiagonal(0);
            // A negative tolerance selects the default ε·max(rows, columns)·one-norm; for example,
            // a 3×3 matrix with norm 5 uses 15ε.
            if (Operations<A>.Sign(tolerance) < 0)
                tolerance = Operations<A>.Multiply(Operations<A>.Multiply(Operations<A>.Epsilon,
                    Operations<A>.FromInt32(Math.Max(BaseMatrix.RowCount,
                    BaseMatrix.ColumnCount))), BaseMatrix.OneNorm());
            int rank = 0;
            for (int j = 0; j < vector.Length; j++)
            {
                // Counts diagonal entries of the lower factor whose magnitude reaches the
                // tolerance, with equality counting toward the rank.
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(vector[j]), tolerance))
                    rank++;
            }
            return rank;
        }

        #endregion
    }
}
