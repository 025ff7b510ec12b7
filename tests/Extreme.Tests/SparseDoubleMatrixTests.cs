using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Xunit;

namespace Extreme.Tests
{
    public class SparseDoubleMatrixTests
    {
        [Fact]
        public void SparseMatrixTimesVector()
        {
            // [2 0 1]
            // [0 3 0]
            // [4 0 5]
            var a = new SparseCompressedColumnMatrix(3, 3, 5);
            a[0, 0] = 2; a[2, 0] = 4; a[1, 1] = 3; a[0, 2] = 1; a[2, 2] = 5;
            var ax = a * Vector.Create(1.0, 2.0, 3.0);
            // [2 + 3, 6, 4 + 15]
            Assert.Equal(new[] { 5.0, 6.0, 19.0 }, new[] { ax[0], ax[1], ax[2] });
            Assert.Equal(0.0, a[1, 0]);
        }
    }
}
