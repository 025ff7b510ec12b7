using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Xunit;

namespace Extreme.Tests
{
    public class DoubleCholeskyTests
    {
        [Fact]
        public void CholeskyFactorReproducesTheMatrix()
        {
            // A = [4 2; 2 5] = L Lᵀ with L = [2 0; 1 2].
            var a = Matrix.CreateSymmetric(2, new double[] { 4, 2, 2, 5 }, MatrixTriangle.Lower);
            var l = a.GetCholeskyDecomposition().LowerTriangularFactor;
            Assert.Equal(2.0, l[0, 0], 12);
            Assert.Equal(1.0, l[1, 0], 12);
            Assert.Equal(2.0, l[1, 1], 12);
            Assert.Equal(0.0, l[0, 1], 12);
        }
    }
}
