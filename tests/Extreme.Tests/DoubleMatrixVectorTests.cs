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

        [Fact]
        public void DiagonalAndTriangularProductsKeepTheirShape()
        {
            // diag(2, 3) from the left scales the rows: [2 4 6; 12 15 18].
            Matrix d = new DiagonalMatrix(Vector.Create(2.0, 3.0));
            var dm = d.Multiply(Sample());
            Assert.Equal(new[] { 2.0, 6.0, 12.0, 18.0 }, new[] { dm[0, 0], dm[0, 2], dm[1, 0], dm[1, 2] });
            // A 3 by 2 diagonal matrix times [1, 1] is [2, 3, 0].
            var y = new DiagonalMatrix(3, 2, Vector.Create(2.0, 3.0)).AddProductToVector(1, Vector.Create(1.0, 1.0),
                TransposeOperation.None, 0, Vector.Create(3));
            Assert.Equal(new[] { 2.0, 3.0, 0.0 }, new[] { y[0], y[1], y[2] });
            // Scaling a 3 by 2 lower triangle reaches the row below the square part.
            var t = new TriangularMatrix(MatrixTriangle.Lower, 3, 2);
            t[0, 0] = 1; t[1, 0] = 2; t[1, 1] = 3; t[2, 0] = 5; t[2, 1] = 6;
            t.Multiply(2);
            Assert.Equal(new[] { 2.0, 6.0, 10.0, 12.0 }, new[] { t[0, 0], t[1, 1], t[2, 0], t[2, 1] });
            // The same lower triangle as the row-major transpose of an upper one.
            var u = new TriangularMatrix(MatrixTriangle.Upper, 2, 3);
            u[0, 0] = 1; u[0, 1] = 2; u[1, 1] = 3; u[0, 2] = 5; u[1, 2] = 6;
            var ut = u.Transpose();
            ut.Multiply(2);
            Assert.Equal(new[] { 2.0, 6.0, 10.0, 12.0 }, new[] { ut[0, 0], ut[1, 1], ut[2, 0], ut[2, 1] });
            // A unit diagonal is never zero, whatever the storage holds there.
            Assert.False(new TriangularMatrix(MatrixTriangle.Lower, 2, 2, MatrixDiagonal.UnitDiagonal).IsSingular());
        }

        [Fact]
        public void TransposedTriangularSolveRejectsARightHandSideOfTheWrongHeight()
        {
            // A 2 by 2 triangle cannot take a right-hand side of 1 row; without the check only the
            // corner element was solved with.
            var u = new TriangularMatrix(MatrixTriangle.Upper, 2, 2);
            u[0, 0] = 1; u[0, 1] = 2; u[1, 1] = 3;
            Assert.Throws<DimensionMismatchException>(() => u.SolveTranspose(Matrix.Create(1, 1), false));
        }

        [Fact]
        public void BandMatrixTimesAVector()
        {
            // [1 3 0; 2 4 6; 0 5 7] [1 1 1] = [4 12 12].
            var a = Matrix.CreateBanded(3, 3, 1, 1);
            a[0, 0] = 1; a[1, 0] = 2; a[0, 1] = 3; a[1, 1] = 4; a[2, 1] = 5; a[1, 2] = 6; a[2, 2] = 7;
            var ax = a * Vector.Create(1.0, 1.0, 1.0);
            Assert.Equal(new[] { 4.0, 12.0, 12.0 }, new[] { ax[0], ax[1], ax[2] });

            // An upper band [1 3; 0 4] times [1 1], doubled, replaces y: 2 [4 4] = [8 8].
            var u = Matrix.CreateUpperBanded(2, 2, 1, MatrixDiagonal.NonUnitDiagonal);
            u[0, 0] = 1; u[0, 1] = 3; u[1, 1] = 4;
            var y = u.AddProductToVector(2.0, Vector.Create(1.0, 1.0), TransposeOperation.None, 0.0, Vector.Create(5.0, 5.0));
            Assert.Equal(new[] { 8.0, 8.0 }, new[] { y[0], y[1] });
        }

        [Fact]
        public void DiagonalConstantAndTriangularMatricesTimesAVector()
        {
            // Without a result vector given, each product makes its own.
            var x = Vector.Create(1.0, 2.0);
            var dx = Matrix.CreateDiagonal(Vector.Create(3.0, 4.0)) * x;
            Assert.Equal(new[] { 3.0, 8.0 }, new[] { dx[0], dx[1] });
            var cx = Matrix.CreateConstant(2, 2, 2.0) * x;
            Assert.Equal(new[] { 6.0, 6.0 }, new[] { cx[0], cx[1] });
            var u = new TriangularMatrix(MatrixTriangle.Upper, 2, 2);
            u[0, 0] = 1; u[0, 1] = 2; u[1, 1] = 3;
            var ux = u * x;
            Assert.Equal(new[] { 5.0, 6.0 }, new[] { ux[0], ux[1] });
            var z = Extreme.Mathematics.LinearAlgebra.Complex.ComplexVector.Create(new DoubleComplex(1, 1), new DoubleComplex(2, 0));
            var dz = Extreme.Mathematics.LinearAlgebra.Complex.ComplexMatrix.CreateDiagonal(
                Extreme.Mathematics.LinearAlgebra.Complex.ComplexVector.Create(new DoubleComplex(3, 0), new DoubleComplex(0, 1))) * z;
            Assert.Equal(new[] { new DoubleComplex(3, 3), new DoubleComplex(0, 2) }, new[] { dz[0], dz[1] });
            var cz = Extreme.Mathematics.LinearAlgebra.Complex.ComplexMatrix.CreateConstant(2, 2, new DoubleComplex(2, 0)) * z;
            Assert.Equal(new[] { new DoubleComplex(6, 2), new DoubleComplex(6, 2) }, new[] { cz[0], cz[1] });
        }

        [Fact]
        public void BandMatrixWithTooManyDiagonalsKeepsItsRowsAndColumns()
        {
            // Five upper diagonals of a 3 by 3 matrix are cut to two: [1 3 8; 2 4 6; 0 5 7].
            var a = Matrix.CreateBanded(3, 3, 1, 5);
            a[0, 0] = 1; a[1, 0] = 2; a[0, 1] = 3; a[1, 1] = 4; a[2, 1] = 5; a[0, 2] = 8; a[1, 2] = 6; a[2, 2] = 7;
            Assert.Equal(2, a.UpperBandwidth);
            var column = a.GetColumn(1);
            var row = a.GetRow(1);
            Assert.Equal(new[] { 3.0, 4.0, 5.0 }, new[] { column[0], column[1], column[2] });
            Assert.Equal(new[] { 2.0, 4.0, 6.0 }, new[] { row[0], row[1], row[2] });
        }

        [Fact]
        public void SymmetricSwapOfRowsAndColumnsKeepsTheOtherCells()
        {
#pragma warning disable 618
            var s = new SymmetricMatrix(4, new double[16], MatrixTriangle.Lower);
#pragma warning restore 618
            for (int i = 0; i < 4; i++)
                for (int j = 0; j <= i; j++)
                    s[i, j] = 10 * i + j;
            // Swapping 1 and 3 permutes both indexes: s'[i, j] = s[p(i), p(j)].
            var before = s.ToDenseMatrix();
            s.SwapRowsAndColumns(1, 3);
            int[] p = { 0, 3, 2, 1 };
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    Assert.Equal(before[p[i], p[j]], s[i, j]);
        }
    }
}
