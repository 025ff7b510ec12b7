using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra
{
    partial class DenseMatrix
    {
        /// <summary>
        /// A block of consecutive rows and columns of a column-major matrix is a view that shares
        /// the matrix's storage, so writing to it writes to the matrix; other parts are copies.
        /// </summary>
        public override Matrix GetSubmatrix(int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            if (rowStride != 1 || columnStride != 1 || transposeOperation.IsTransposed()
                || elementOrder != MatrixElementOrder.ColumnMajor
                || startRow < 0 || endRow >= RowCount || startRow > endRow
                || startColumn < 0 || endColumn >= ColumnCount || startColumn > endColumn)
                return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
            return new DenseMatrix(endRow - startRow + 1, endColumn - startColumn + 1,
                new Array2D<double>(storage.Values, storage.Offset + startRow + startColumn * storage.LeadingDimension, storage.LeadingDimension));
        }
    }
}
