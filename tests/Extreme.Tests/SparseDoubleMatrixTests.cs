using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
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
    }
}
