/*
 * Derives rank, inverse and condition estimate from the cached LU factors. Rank counts diagonal
 * entries of the factored matrix that reach a tolerance. The inverse is computed in place by the
 * core routine from the factors and pivots. The condition number is the reciprocal of the core
 * routine's one-norm estimate.
 */
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class LUDecompositionImplementation<A>
    {
        public override int Rank(A tolerance)
        {
            Decompose();
            // The tolerance is passed by reference so SetZeroTolerance can adjust it from the
            // matrix and its one-norm before the count.
            Decomposition<A>.SetZeroTolerance<A>(ref tolerance, BaseMatrix, oneNorm);

            //
            // Calculate rank
            //
            var diag = this.luMatrix.GetDiagonal(0);
            int rank = 0;
            for (int i = 0; i < diag.Length; i++)
            {
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(diag[i]), tolerance)) rank++;
            }

            return rank;
        }

        public override Matrix<A> GetInverse(bool overwrite)
        {
            //
            // Check for dimension consistency
            //
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
            {
                throw new DimensionMismatchException(
                    StringResources.GetString("matrixNotSquare"));
            }

            //
            // Get factorization
            //
            bool isReplaced = Factor(true);

            //
            // Check for singularity
            //
            if (IsSingular())
                throw new MatrixSingularException();

            DenseMatrix<A> result;
            // With overwrite the cached luMatrix itself receives the inverse; otherwise the result
            // of ToDenseMatrix is inverted.
            if (overwrite)
                result = luMatrix;
            else
                result = luMatrix.ToDenseMatrix();

            //
            // Solve the system
            //
            int info = 0;
            CoreImplementations<A>.Decompositions.LUInvert(result.RowCount, result.Storage,
                pivots.O, out info);

            return result;
        }

        public override A EstimateConditionNumber()
        {
            // Factors without write-back; when the factors already existed, luStorage is refreshed
            // from luMatrix so the estimate reads the current factors.
            bool isReplaced = Factor(false);
            if (!isReplaced)
                this.luStorage = luMatrix.GetRawStorage();

            int info;
            A rcond;
            CoreImplementations<A>.Decompositions.LUEstimateCondition(
                MatrixNorm.OneNorm, luMatrix.RowCount, this.luStorage, oneNorm, out rcond, out info);

            // The storage is set back into luMatrix after the estimate, keeping both in step.
            luMatrix.SetRawStorage(luStorage);

            // For example, an estimated reciprocal condition of 0.001 gives a condition number of
            // 1000.
            return Operations<A>.Reciprocal(rcond);
        }
    }
}
