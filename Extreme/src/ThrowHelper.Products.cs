using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    internal static partial class ThrowHelper
    {
        /// <summary>
        /// Checks the operands of result = op(matrix) * right: <paramref name="right"/> needs as
        /// many elements as op(matrix) has columns, and <paramref name="result"/>, when given, as
        /// many as op(matrix) has rows.
        /// </summary>
        public static void CheckProductDimensions<T>(Matrix<T> matrix, Vector<T> right, TransposeOperation transpose, Vector<T> result)
        {
            ArgumentCheck.NotNull(right, "right");
            bool transposed = transpose.IsTransposed();
            int columns = transposed ? matrix.RowCount : matrix.ColumnCount;
            int rows = transposed ? matrix.ColumnCount : matrix.RowCount;
            if (right.Length != columns)
                throw new DimensionMismatchException(DimensionType.Length, "right",
                    transposed ? DimensionType.Row : DimensionType.Column);
            if (!ReferenceEquals(result, null) && result.Length != rows)
                throw new DimensionMismatchException(DimensionType.Length, "result",
                    transposed ? DimensionType.Column : DimensionType.Row);
        }

        /// <summary>
        /// Checks that op(left) * op(right) is defined: op(left) has as many columns as op(right)
        /// has rows.
        /// </summary>
        public static void CheckProductDimensions<T>(Matrix<T> left, TransposeOperation leftOperation, Matrix<T> right, TransposeOperation rightOperation)
        {
            int inner = leftOperation.IsTransposed() ? left.RowCount : left.ColumnCount;
            if (inner != (rightOperation.IsTransposed() ? right.ColumnCount : right.RowCount))
                throw new DimensionMismatchException(
                    leftOperation.IsTransposed() ? DimensionType.Row : DimensionType.Column, "left",
                    rightOperation.IsTransposed() ? DimensionType.Column : DimensionType.Row, "right");
        }

        /// <summary>
        /// Checks that the product of <paramref name="matrix"/> and <paramref name="other"/> is
        /// defined: op(matrix) * op(other) when <paramref name="side"/> is Left, op(other) *
        /// op(matrix) when it is Right; gives the shape of the product.
        /// </summary>
        public static void CheckProductDimensions<T>(MatrixOperationSide side, Matrix<T> matrix, TransposeOperation operation,
            Matrix<T> other, TransposeOperation otherOperation, out int rowCount, out int columnCount)
        {
            ArgumentCheck.NotNull(other, "matrix");
            if (side == MatrixOperationSide.Left)
                CheckProductDimensions(matrix, operation, other, otherOperation, out rowCount, out columnCount);
            else
                CheckProductDimensions(other, otherOperation, matrix, operation, out rowCount, out columnCount);
        }

        /// <summary>
        /// Checks that op(left) * op(right) is defined and gives its shape.
        /// </summary>
        public static void CheckProductDimensions<T>(Matrix<T> left, TransposeOperation leftOperation,
            Matrix<T> right, TransposeOperation rightOperation, out int rowCount, out int columnCount)
        {
            CheckProductDimensions(left, leftOperation, right, rightOperation);
            rowCount = leftOperation.IsTransposed() ? left.ColumnCount : left.RowCount;
            columnCount = rightOperation.IsTransposed() ? right.RowCount : right.ColumnCount;
        }

        /// <summary>
        /// Checks that op(matrix) and op(other) have the same shape, so that they can be added.
        /// </summary>
        public static void CheckDimensionsAdd<T>(Matrix<T> matrix, TransposeOperation transposeA, TransposeOperation transposeB, Matrix<T> other)
        {
            ArgumentCheck.NotNull(other, "matrix");
            bool ta = transposeA.IsTransposed(), tb = transposeB.IsTransposed();
            if ((ta ? matrix.ColumnCount : matrix.RowCount) != (tb ? other.ColumnCount : other.RowCount))
                throw RowCountMismatch("matrix");
            if ((ta ? matrix.RowCount : matrix.ColumnCount) != (tb ? other.RowCount : other.ColumnCount))
                throw ColumnCountMismatch("matrix");
        }
    }
}
