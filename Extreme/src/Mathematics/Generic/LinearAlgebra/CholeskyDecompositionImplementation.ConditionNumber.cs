/*
 * Estimates the condition number of the symmetric matrix: it runs the factorization, gets the
 * reciprocal condition estimate from the core Cholesky routine using the saved one-norm, and
 * returns its reciprocal.
 */
using Extreme.Mathematics.Generic;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override A EstimateConditionNumber()
        {
            Decompose();

            int info;
            A rcond;

            var matrix = BaseMatrix as SymmetricMatrix<A>;
            CoreImplementations<A>.Decompositions.CholeskyEstimateCondition(
              matrix.Attributes.StorageTriangle, matrix.RowCount, matrix.Storage, oneNorm, out rcond, out info);

            return Operations<A>.Reciprocal(rcond);
        }
    }
}
