using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Xunit;

namespace Extreme.Tests
{
    public class SparseDoubleCholeskyTests
    {
        [Fact]
        public void SparseCholeskyFactorsPositiveDefiniteMatrix()
        {
            // [4 2 0]
            // [2 5 1]
            // [0 1 3], det = 4 * (15 - 1) - 2 * 6 = 44
            var a = new SparseCompressedColumnMatrix(3, 3, 7);
            a[0, 0] = 4; a[0, 1] = 2; a[1, 0] = 2; a[1, 1] = 5; a[1, 2] = 1; a[2, 1] = 1; a[2, 2] = 3;
            var cholesky = new SparseCholeskyDecomposition(a, false);
            Assert.True(cholesky.TryDecompose());
            Assert.Equal(44.0, cholesky.GetDeterminant(), 10);
            // L Lᵀ is A with rows and columns in the order of the permutation.
            var l = cholesky.LowerTriangularFactor;
            var p = cholesky.Permutation;
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    Assert.Equal(a[p[i], p[j]], l[i, 0] * l[j, 0] + l[i, 1] * l[j, 1] + l[i, 2] * l[j, 2], 10);
        }

        [Fact]
        public void SparseCholeskyRefusesIndefiniteMatrix()
        {
            // [1 2; 2 1] has eigenvalues 3 and -1.
            var a = new SparseCompressedColumnMatrix(2, 2, 4);
            a[0, 0] = 1; a[0, 1] = 2; a[1, 0] = 2; a[1, 1] = 1;
            Assert.False(new SparseCholeskyDecomposition(a, false).TryDecompose());
        }
    }
}
