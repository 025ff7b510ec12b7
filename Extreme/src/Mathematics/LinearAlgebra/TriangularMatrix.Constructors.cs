namespace Extreme.Mathematics.LinearAlgebra
{
    partial class TriangularMatrix
    {
        /// <summary>
        /// A triangular matrix whose elements are in <paramref name="values"/> from its start, in
        /// the given order, without gaps between the columns (or rows).
        /// </summary>
        internal TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
            double[] values, MatrixDiagonal diagonal, MatrixElementOrder order, bool noDataCloning)
            : this(triangleMode, rowCount, columnCount, values, 0,
                System.Math.Max(1, order == MatrixElementOrder.RowMajor ? columnCount : rowCount),
                diagonal, order, noDataCloning)
        {
        }
    }
}
