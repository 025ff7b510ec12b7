using System;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class LastLapackTests
    {
        [Fact]
        public void DqdsGivesTheSingularValuesOfTheBidiagonalOfOnes()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // Upper bidiagonal 3 by 3 with ones on both diagonals: B B^T = tridiag(1; 2, 2, 1; 1),
            // whose eigenvalues are 4 cos^2(k pi / 7), k = 1, 2, 3, so the singular values are
            // 2 cos(k pi / 7) = 1.8019, 1.2470, 0.4450. The qd array holds q = d^2 and e = e^2.
            var z = new Array1D<double>(12);
            double[] qd = { 1, 1, 1, 1, 1 };
            for (int i = 0; i < qd.Length; i++) z[i] = qd[i];
            BO<double>.O(3, z, out int info);
            Assert.Equal(0, info);
            for (int k = 1; k <= 3; k++)
                Assert.Equal(2 * Math.Cos(k * Math.PI / 7), Math.Sqrt(z[k - 1]), 12);
            // Trace of B B^T (5) and the sum of the eigenvalues.
            Assert.Equal(5.0, z[6], 12);
            Assert.Equal(5.0, z[7], 12);
        }
    }
}
