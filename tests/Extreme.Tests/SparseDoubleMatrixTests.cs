using Extreme.Mathematics;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class SparseDoubleMatrixTests
    {
        // [2 0 1]
        // [0 3 0]
        // [4 0 5]
        private static SparseCompressedColumnMatrix Sample()
        {
            var a = new SparseCompressedColumnMatrix(3, 3, 5);
            a[0, 0] = 2; a[2, 0] = 4; a[1, 1] = 3; a[0, 2] = 1; a[2, 2] = 5;
            return a;
        }

        [Fact]
        public void SparseMatrixTimesVector()
        {
            var a = Sample();
            var ax = a * Vector.Create(1.0, 2.0, 3.0);
            // [2 + 3, 6, 4 + 15]
            Assert.Equal(new[] { 5.0, 6.0, 19.0 }, new[] { ax[0], ax[1], ax[2] });
            Assert.Equal(0.0, a[1, 0]);
        }

        [Fact]
        public void SparseTransposeStaysSparse()
        {
            var at = (SparseCompressedColumnMatrix)Sample().Transpose();
            Assert.Equal(4.0, at[0, 2]);
            Assert.Equal(1.0, at[2, 0]);
            Assert.Equal(0.0, at[2, 1]);
            Assert.Equal(5, at.NonzeroCount);
        }

        [Fact]
        public void SparseLUSolvesAndGivesTheDeterminant()
        {
            var a = Sample();
            // det = 3 * (2 * 5 - 1 * 4) = 18
            Assert.Equal(18.0, a.GetDeterminant(), 12);
            // A x = [5, 6, 19] for x = [1, 2, 3].
            var lu = new Extreme.SparseSingularLUDecomposition(a, false) { ColumnOrdering = SparseColumnOrdering.Natural };
            var x = lu.Solve(new SparseVector(3, new[] { 0, 1, 2 }, new[] { 5.0, 6.0, 19.0 }));
            Assert.Equal(1.0, x[0], 12);
            Assert.Equal(2.0, x[1], 12);
            Assert.Equal(3.0, x[2], 12);
        }

        [Fact]
        public void SparseAddScalesTheOtherMatrix()
        {
            // A + 2 Aᵀ: element (0, 2) is 1 + 2 * 4, and a zero factor leaves A.
            var a = Sample();
            var sum = a.Add(TransposeOperation.None, TransposeOperation.None, 2.0, Sample().Transpose());
            Assert.Equal(9.0, sum[0, 2]);
            Assert.Equal(6.0, sum[0, 0]);
            Assert.Equal(1.0, a.Add(TransposeOperation.None, TransposeOperation.None, 0.0, Sample().Transpose())[0, 2]);
        }

        [Fact]
        public void TallDiagonalProductScalesAllOfY()
        {
            // diag(2, 3) as 3 by 2: y = A [1 1] + 2 [1 1 1] = [4 5 2].
            var operations = new ManagedSparseLinearAlgebraOperations();
            int[] rows = { 0, 1 }, begin = { 0, 1 }, end = { 1, 2 };
            var y = new double[] { 1, 1, 1 };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 3, 2, 1.0, MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.NonUnitDiagonal, new double[] { 2, 3 }, rows, begin, end,
                new ArraySlice<double>(new double[] { 1, 1 }), 2.0, new ArraySlice<double>(y));
            Assert.Equal(new double[] { 4, 5, 2 }, y);

            // The unit diagonal of a 2 by 3 matrix: y = A [1 2 3] + 2 [1 1] = [3 4].
            var w = new double[] { 1, 1 };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 2, 3, 1.0, MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.UnitDiagonal, new double[0], new int[0], new int[3], new int[3],
                new ArraySlice<double>(new double[] { 1, 2, 3 }), 2.0, new ArraySlice<double>(w));
            Assert.Equal(new double[] { 3, 4 }, w);

            var z = new[] { new DoubleComplex(1), new DoubleComplex(1), new DoubleComplex(1) };
            operations.MultiplyAndAddInPlace(TransposeOperation.None, 3, 2, new DoubleComplex(1), MatrixStructure.Diagonal, MatrixTriangle.Both,
                MatrixDiagonal.NonUnitDiagonal, new[] { new DoubleComplex(2), new DoubleComplex(3) }, rows, begin, end,
                new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(1), new DoubleComplex(1) }), new DoubleComplex(2), new ArraySlice<DoubleComplex>(z));
            Assert.Equal(new[] { new DoubleComplex(4), new DoubleComplex(5), new DoubleComplex(2) }, z);
        }
    }
}
