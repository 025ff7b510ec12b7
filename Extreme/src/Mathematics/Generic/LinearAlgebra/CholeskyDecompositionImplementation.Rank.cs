/*
 * Counts the rank as the number of diagonal entries of the Cholesky factor whose magnitude reaches
 * the tolerance.
 */
using Extreme.Mathematics.Generic;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override int Rank(A tolerance)
        {
            Decompose();

            //
            // Get tolerance parameter
            //
            var diag = this.LowerTriangularFactor.GetDiagonal(0);
            // A negative tolerance selects a default of epsilon times the larger dimension times
            // the one-norm; for a 3x3 matrix with one-norm 10 that is 30 epsilon.
            if (Operations<A>.Sign(tolerance) < 0)
            {
                tolerance = Operations<A>.Multiply(Operations<A>.Multiply(Operations<A>.Epsilon,
                    Operations<A>.FromInt32(System.Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount))), oneNorm);
            }

            //
            // Calculate rank
            //
            int rank = 0;
            for (int i = 0; i < diag.Length; i++)
            {
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(diag[i]), tolerance)) rank++;
            }
            return rank;
        }
    }
}
