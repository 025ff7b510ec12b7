namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class TriangularMatrix<T>
    {
        /// <summary>
        /// A triangular matrix whose elements are in <paramref name="values"/> from its start, in
        /// the given order, without gaps between the columns (or rows).
        /// </summary>
        internal TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
            T[] values, MatrixDiagonal diagonalMode, MatrixElementOrder order, bool dontCopy)
            : this(triangleMode, rowCount, columnCount, values, 0,
                System.Math.Max(1, order == MatrixElementOrder.RowMajor ? columnCount : rowCount),
                diagonalMode, order, dontCopy)
        {
        }
    }
}
