/*
 * Performs the LU factorization with row pivoting on demand and caches the dense working matrix,
 * its raw storage, pivots, one-norm, permutations and triangular factors. Decompose calls Factor
 * with write-back. The solve and condition routines call it without write-back and then set
 * luStorage back into luMatrix themselves.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class LUDecompositionImplementation<A>
    {
        /// <exclude/>
        public override void Decompose()
        {
            // Ignore the return value here.
            Factor(true);
        }

        /// <summary>
        /// Returns true only when the factorization runs on this call; false means the results of
        /// an earlier call are reused.
        /// </summary>
        private bool Factor(bool writeBack)
        {
            //
            // Do not repeat unless the base matrix has changed.
            //
            if (Done)
                return false;

            if (this.luMatrix == null)
            {
                // With Overwrite on a dense base matrix, the factors replace its elements;
                // otherwise the result of ToDenseMatrix is factored.
                if (BaseMatrix is DenseMatrix<A> && Overwrite)
                    this.luMatrix = (DenseMatrix<A>)BaseMatrix;
                else
                    this.luMatrix = BaseMatrix.ToDenseMatrix();
            }
            // The one-norm is taken before factoring because the condition estimate needs the norm
            // of the original matrix.
            this.oneNorm = this.luMatrix.OneNorm();

            //
            // Allocate storage for pivots
            //
            this.pivots = new PivotVector(
                luMatrix.RowCount, new int[Math.Min(luMatrix.RowCount, luMatrix.ColumnCount)]);

            int info = 0;

            //
            // Factor the decomposition or calculate the LU decomposition
            //
            this.luStorage = this.luMatrix.GetRawStorage();
            CoreImplementations<A>.Decompositions.LUDecompose(
                luMatrix.RowCount, luMatrix.ColumnCount, this.luStorage, this.pivots.O, out info);

            if (writeBack)
                luMatrix.SetRawStorage(this.luStorage);

            // The matrix is singular when the core routine reports failure through a positive
            // info, or when the smallest diagonal magnitude falls below singularityTolerance.
            if (info > 0)
                SetSingular();

            else if (Operations<A>.LessThan(luMatrix.GetDiagonal(0).AbsoluteMin(), singularityTolerance))
            {
                SetSingular();
            }

            RowPermutation = pivots.ToPermutation();
            // Only rows are pivoted, so the column permutation is the identity.
            ColumnPermutation = new Permutation(BaseMatrix.ColumnCount);

            // In column-major storage U takes the upper part with the stored diagonal and L the
            // strict lower part with a unit diagonal. For a 4x6 matrix U is 4x6 and L is 4x4.
            // Row-major storage is seen transposed by the core routine, so the unit diagonal moves
            // to U.
            if (luMatrix.ElementOrder == MatrixElementOrder.ColumnMajor)
            {
                UpperTriangularFactor = TriangularMatrix<A>.ExtractUpperTriangle(
                    luMatrix, Math.Min(luMatrix.RowCount, luMatrix.ColumnCount), luMatrix.ColumnCount,
                    MatrixDiagonal.NonUnitDiagonal);
                LowerTriangularFactor = TriangularMatrix<A>.ExtractLowerTriangle(
                    luMatrix, luMatrix.RowCount, Math.Min(luMatrix.RowCount, luMatrix.ColumnCount),
                    MatrixDiagonal.UnitDiagonal);
            }
            else
            {
                UpperTriangularFactor = TriangularMatrix<A>.ExtractUpperTriangle(
                    luMatrix, MatrixDiagonal.UnitDiagonal);
                LowerTriangularFactor = TriangularMatrix<A>.ExtractLowerTriangle(
                    luMatrix, MatrixDiagonal.NonUnitDiagonal);
            }

            Done = true;
            return true;
        }
    }
}
