/*
 * Computes the inverse of the symmetric matrix from its Cholesky factor. After the factorization
 * runs and a singular matrix is rejected, the core routine inverts the triangular factor in place,
 * and the result is read out as a symmetric matrix.
 */
using Extreme.Mathematics.Generic;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class CholeskyDecompositionImplementation<A>
    {
        public override Matrix<A> GetInverse(bool overwrite)
        {
            //
            // Do the decomposition if necessary and signal an environment 
            // exception, if the matrix is singular.
            //
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();

            var factor = LowerTriangularFactor as TriangularMatrix<A>;
            // Unless overwrite is set, a clone is inverted so the cached lower factor stays
            // usable.
            if (!overwrite)
                factor = (TriangularMatrix<A>)factor.Clone();

            int info;
            CoreImplementations<A>.Decompositions.CholeskyInvert(
                factor.ElementOrder == MatrixElementOrder.ColumnMajor ? MatrixTriangle.Lower : MatrixTriangle.Upper, 
                factor.RowCount, factor.Storage, out info);

            return SymmetricMatrix<A>.Extract(factor, factor.RowCount, 0, 0, factor.TriangleMode);
        }
    }
}
