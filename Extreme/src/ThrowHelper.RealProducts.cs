using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    internal static partial class ThrowHelper
    {
        /// <summary>
        /// Checks the operands of result = op(matrix) * vector for real matrices:
        /// <paramref name="vector"/> needs as many elements as op(matrix) has columns, and
        /// <paramref name="result"/>, when given, as many as op(matrix) has rows.
        /// </summary>
        public static void CheckProductDimensions(Matrix matrix, Vector vector, TransposeOperation transpose, DenseVector result)
        {
            ArgumentCheck.NotNull(vector, "vector");
            bool transposed = transpose.IsTransposed();
            if (vector.Length != (transposed ? matrix.RowCount : matrix.ColumnCount))
                throw new DimensionMismatchException(DimensionType.Length, "vector",
                    transposed ? DimensionType.Row : DimensionType.Column);
            if (!ReferenceEquals(result, null) && result.Length != (transposed ? matrix.ColumnCount : matrix.RowCount))
                throw new DimensionMismatchException(DimensionType.Length, "result",
                    transposed ? DimensionType.Column : DimensionType.Row);
        }

        /// <summary>
        /// Checks that op(left) * op(right) is defined for real matrices: op(left) has as many
        /// columns as op(right) has rows.
        /// </summary>
        public static void CheckProductDimensions(Matrix left, TransposeOperation leftOperation, Matrix right, TransposeOperation rightOperation)
        {
            int inner = leftOperation.IsTransposed() ? left.RowCount : left.ColumnCount;
            if (inner != (rightOperation.IsTransposed() ? right.ColumnCount : right.RowCount))
                throw new DimensionMismatchException(
                    leftOperation.IsTransposed() ? DimensionType.Row : DimensionType.Column, "left",
                    rightOperation.IsTransposed() ? DimensionType.Column : DimensionType.Row, "right");
        }

        /// <summary>
        /// Checks that op(matrix) and op(other) have the same shape, so that they can be added.
        /// </summary>
        public static void CheckDimensionsAdd(Matrix matrix, TransposeOperation transposeA, TransposeOperation transposeB, Matrix other)
        {
            ArgumentCheck.NotNull(other, "matrix");
            bool ta = transposeA.IsTransposed(), tb = transposeB.IsTransposed();
            if ((ta ? matrix.ColumnCount : matrix.RowCount) != (tb ? other.ColumnCount : other.RowCount))
                throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row);
            if ((ta ? matrix.RowCount : matrix.ColumnCount) != (tb ? other.RowCount : other.ColumnCount))
                throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Column);
        }
    }
}
