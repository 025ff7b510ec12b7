using Extreme.Mathematics;
using Xunit;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Tests
{
    public class DoubleMatrixVectorTests
    {
        private static DenseMatrix Sample()
        {
            // [1 2 3]
            // [4 5 6]
            return Matrix.Create(new double[,] { { 1, 2, 3 }, { 4, 5, 6 } });
        }

        [Fact]
        public void MatrixTimesVectorOnBothSides()
        {
            var a = Sample();
            // A x = [1 - 3, 4 - 6].
            var ax = a * Vector.Create(1.0, 0.0, -1.0);
            Assert.Equal(2, ax.Length);
            Assert.Equal(-2.0, ax[0]);
            Assert.Equal(-2.0, ax[1]);
            // yᵀA = [1 + 4, 2 + 5, 3 + 6].
            var ya = Vector.Create(1.0, 1.0) * a;
            Assert.Equal(new[] { 5.0, 7.0, 9.0 }, new[] { ya[0], ya[1], ya[2] });
        }

        [Fact]
        public void TransposeSwapsRowsAndColumns()
        {
            var t = Sample().Transpose();
            Assert.Equal(3, t.RowCount);
            Assert.Equal(2, t.ColumnCount);
            Assert.Equal(6.0, t[2, 1]);
            Assert.Equal(2.0, t[1, 0]);
        }

        [Fact]
        public void SubmatrixTakesTheRangeAndTheStride()
        {
            var a = Sample();
            var s = a.GetSubmatrix(0, 1, 1, 2);
            Assert.Equal(new[] { 2.0, 3.0, 5.0, 6.0 }, new[] { s[0, 0], s[0, 1], s[1, 0], s[1, 1] });
            // Every second column: columns 0 and 2.
            var strided = a.GetSubmatrix(0, 1, 1, 0, 2, 2, TransposeOperation.None);
            Assert.Equal(new[] { 1.0, 3.0, 4.0, 6.0 }, new[] { strided[0, 0], strided[0, 1], strided[1, 0], strided[1, 1] });
        }

        [Fact]
        public void CreateFromAnArrayCopiesTheValues()
        {
            // The form the VB parts call: Vector.Create(array).
            var values = new double[] { 3.0, 4.0 };
            var v = Vector.Create(values);
            values[0] = 100.0;
            Assert.Equal(2, v.Length);
            Assert.Equal(3.0, v[0]);
            Assert.Equal(5.0, v.Norm());
        }

        [Fact]
        public void InverseOfA2x2WithARowInterchange()
        {
            // inv([1 2; 3 4]) = [-2 1; 1.5 -0.5]; the LU pivots on row 2.
            var inv = Matrix.Create(new double[,] { { 1, 2 }, { 3, 4 } }).GetInverse();
            Assert.Equal(-2.0, inv[0, 0], 12);
            Assert.Equal(1.0, inv[0, 1], 12);
            Assert.Equal(1.5, inv[1, 0], 12);
            Assert.Equal(-0.5, inv[1, 1], 12);
        }
    }
}
