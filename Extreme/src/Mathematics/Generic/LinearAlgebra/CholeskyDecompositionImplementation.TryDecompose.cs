/*
 * Runs the Cholesky factorization once, stores the lower factor and its transpose, and returns
 * false when the core routine reports failure. The one-norm is saved before factoring because the
 * factor is written into the matrix storage.
 */
using Extreme.Mathematics.Generic;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override bool TryDecompose()
        {
            if (Done)
                return true;

            var matrix = BaseMatrix as SymmetricMatrix<A>;
            this.oneNorm = matrix.OneNorm();

            //
            // Factor the decomposition or calculate Cholesky factor
            //
            matrix = (SymmetricMatrix<A>)matrix.ShallowCopy();
            // Without Overwrite the shallow copy gets its own data, so the base matrix keeps its
            // values.
            if (!Overwrite)
                matrix.CloneData();

            int info;
            CoreImplementations<A>.Decompositions.CholeskyDecompose(
                matrix.Attributes.StorageTriangle, matrix.RowCount, 
                matrix.Storage, out info);

            // On a reported failure Done stays false and no factors are stored, so a later call
            // starts the factorization again.
            if (info > 0)
            {
                info--;
                return false;
            }

            var diag = matrix.Storage.Diagonal(0);
            // The matrix is flagged singular, but still factored, when the largest diagonal entry
            // of the factor is below 100 times epsilon times the one-norm.
            if (Operations<A>.LessThan(
                diag[CoreImplementations<A>.LinearAlgebra.AbsoluteMaxIndex(
                    matrix.RowCount, diag)], 
                Operations<A>.Multiply(
                    Operations<A>.Multiply(
                    Operations<A>.FromInt32(100),
                    Operations<A>.Epsilon),
                    this.oneNorm)))
            {
                SetSingular();
            }

            // Only the lower triangle of the factored storage holds L; its transpose serves as the
            // upper factor for solves.
            var lowerFactor = TriangularMatrix<A>.ExtractLowerTriangle(matrix);
            this.LowerTriangularFactor = lowerFactor;
            this.UpperTriangularFactor = lowerFactor.Transpose();

            Done = true;
            return true;
        }
    }
}
