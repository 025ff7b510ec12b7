using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    public partial class ComplexLUDecomposition
    {
        /// <summary>
        /// Factors a dense copy of the base matrix (or the matrix itself when it is dense and may be
        /// overwritten), PA = LU with partial pivoting, by the LAPACK routine behind CoreImplementations.
        /// </summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int n = BaseMatrix.RowCount;
            if (n != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            ComplexDenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            int[] pivots = new int[n];
            int info;
            CI.Decompositions.LUDecompose(n, n, factored.Storage, new Array1D<int>(pivots), out info);
            // info > 0: U(info-1, info-1) is exactly zero.
            if (info > 0)
                SetSingular();
            LowerTriangularFactor = new ComplexTriangularMatrix(MatrixTriangle.Lower, n, n, factored.Storage, MatrixDiagonal.UnitDiagonal);
            UpperTriangularFactor = new ComplexTriangularMatrix(MatrixTriangle.Upper, n, n, factored.Storage, MatrixDiagonal.NonUnitDiagonal);
            RowPermutation = new PivotVector(n, pivots).ToPermutation();
            ColumnPermutation = new Permutation(n);
            Done = true;
        }

        /// <summary>The condition number in the one-norm, ‖A‖₁ ‖inv(A)‖₁.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            if (IsSingular())
                return double.PositiveInfinity;
            return BaseMatrix.OneNorm() * GetInverse(false).OneNorm();
        }
    }
}
