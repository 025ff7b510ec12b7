using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Complex;
using Extreme.Mathematics.LinearAlgebra.Implementation;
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
            GenericLapackRoutines<double>.DLASQ2(3, z, out int info);
            Assert.Equal(0, info);
            for (int k = 1; k <= 3; k++)
                Assert.Equal(2 * Math.Cos(k * Math.PI / 7), Math.Sqrt(z[k - 1]), 12);
            // Trace of B B^T (5) and the sum of the eigenvalues.
            Assert.Equal(5.0, z[6], 12);
            Assert.Equal(5.0, z[7], 12);
        }
        // A = [1 0; 0 i; 1 1], b = (1, 0, i): A^H A = [2 1; 1 2] and A^H b = (1 + i, i), so
        // x = [2 -1; -1 2] (1 + i, i) / 3 = ((2 + i) / 3, (-1 + i) / 3); the residual
        // b - Ax = (1 - i, 1 + i, -1 + i) / 3 has the sum of squares 6 / 9 = 2 / 3.
        private static ComplexLeastSquaresSolver ThreeByTwoFit()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            var a = ComplexMatrix.Create(3, 2, new[] { DoubleComplex.One, DoubleComplex.Zero, DoubleComplex.One,
                DoubleComplex.Zero, new DoubleComplex(0, 1), DoubleComplex.One }, MatrixElementOrder.ColumnMajor);
            var b = ComplexVector.Create(DoubleComplex.One, DoubleComplex.Zero, new DoubleComplex(0, 1));
            return new ComplexLeastSquaresSolver(a, b);
        }

        private static void AssertFit(ComplexVector x)
        {
            Assert.Equal(2.0 / 3, x[0].Re, 12);
            Assert.Equal(1.0 / 3, x[0].Im, 12);
            Assert.Equal(-1.0 / 3, x[1].Re, 12);
            Assert.Equal(1.0 / 3, x[1].Im, 12);
        }

        [Fact]
        public void ComplexLeastSquaresByQRFitsTheOverdeterminedSystem()
        {
            var solver = ThreeByTwoFit();
            AssertFit(solver.Solve());
            // Taken from the last entry of Q^H b, which the QR step leaves behind.
            Assert.Equal(2.0 / 3, solver.GetResidualSumOfSquares(), 12);
        }

        [Fact]
        public void ComplexLeastSquaresBySingularValuesFitsTheOverdeterminedSystem()
        {
            var solver = ThreeByTwoFit();
            solver.SolutionMethod = LeastSquaresSolutionMethod.SingularValueDecomposition;
            AssertFit(solver.Solve());
        }
    }
}
