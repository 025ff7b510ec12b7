using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class GenericLinearAlgebraTests
    {
        [Fact]
        public void GenericBlasMultipliesByTheTransposeAndSolvesATriangle()
        {
            var blas = new GenericBlas<double>();
            // A = [1 2 3; 4 5 6] by columns; y := 2 Aᵀ [1 1] + y = 2 [5 7 9] + [1 1 1].
            var a = new Array2D<double>(new double[] { 1, 4, 2, 5, 3, 6 }, 0, 2);
            var y = new double[] { 1, 1, 1 };
            blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, 2, 3, 2.0, a,
                new ArraySlice<double>(new double[] { 1, 1 }), 1.0, new ArraySlice<double>(y));
            Assert.Equal(new double[] { 11, 15, 19 }, y);

            // U = [2 1; 0 4], U x = [4 8]: x1 = 2, x0 = (4 - 2) / 2 = 1.
            var u = new Array2D<double>(new double[] { 2, 0, 1, 4 }, 0, 2);
            var x = new double[] { 4, 8 };
            blas.TriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, 2, u, new ArraySlice<double>(x));
            Assert.Equal(new double[] { 1, 2 }, x);
        }

        [Fact]
        public void SparseLUSolvesWithARowInterchange()
        {
            // [1 2 0; 3 4 0; 0 0 2] x = [5 11 4] has x = [1 2 2]; column 0 pivots on row 1.
            var a = Matrix<double>.CreateSparse(3, 3,
                new[] { 0, 1, 0, 1, 2 }, new[] { 0, 0, 1, 1, 2 }, new double[] { 1, 3, 2, 4, 2 });
            var lu = new SparseLUDecomposition<double>(a, false);
            lu.PivotingStrategy = SparseColumnOrdering.Natural;
            var b = Vector<double>.CreateSparse(3);
            b[0] = 5; b[1] = 11; b[2] = 4;
            var x = lu.SolveSparse(b);
            Assert.Equal(1.0, x[0], 12);
            Assert.Equal(2.0, x[1], 12);
            Assert.Equal(2.0, x[2], 12);
        }

        [Fact]
        public void GenericSparseSolveGivesTheDenseSolution()
        {
            // [4 1 0; 1 3 1; 0 1 2] x = [1 2 3], by the generic sparse and the double dense solve.
            var a = Matrix<double>.CreateSparse(3, 3,
                new[] { 0, 1, 0, 1, 2, 1, 2 }, new[] { 0, 0, 1, 1, 1, 2, 2 }, new double[] { 4, 1, 1, 3, 1, 1, 2 });
            var x = a.Solve(Vector<double>.Create(1.0, 2.0, 3.0));
            var dense = Matrix.Create(new double[,] { { 4, 1, 0 }, { 1, 3, 1 }, { 0, 1, 2 } }).Solve(Vector.Create(1.0, 2.0, 3.0));
            for (int i = 0; i < 3; i++)
                Assert.Equal(dense[i], x[i], 12);
        }

        [Fact]
        public void CopyToAnOverlappingStridedViewOfTheSameArrayReadsEveryValueFirst()
        {
            // Elements 0, 2, 4, 6 go to 2, 4, 6, 8 of the same array: a plain forward copy would
            // write 0 into position 2 before reading it.
            var values = new double[] { 0, 1, 2, 3, 4, 5, 6, 7, 8 };
            var all = Vector<double>.Create(values, true);
            all.GetSubvector(0, 6, 2, Intent.Writable).CopyTo(all.GetSubvector(2, 8, 2, Intent.Writable), 0);
            Assert.Equal(new double[] { 0, 1, 0, 3, 2, 5, 4, 7, 6 }, values);

            // The complex vector with the target one element on: 0, 2, 4, 6 go to 6, 8, 10, 12.
            var complex = new DoubleComplex[13];
            for (int i = 0; i < 13; i++) complex[i] = new DoubleComplex(i, 0);
            var whole = new Extreme.Mathematics.LinearAlgebra.Complex.ComplexDenseVector(13, complex, 0, 1);
            whole.GetSubvector(0, 6, 2).CopyTo(whole.GetSubvector(4, 12, 2), 1);
            Assert.Equal(new double[] { 4, 0, 2, 4, 6 }, new[] { complex[4].Re, complex[6].Re, complex[8].Re, complex[10].Re, complex[12].Re });
        }
    }
}
