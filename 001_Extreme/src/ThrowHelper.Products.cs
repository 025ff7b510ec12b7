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
    }
}
