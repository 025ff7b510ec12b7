using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Complex;
using Xunit;

namespace Extreme.Tests
{
    public class ComplexCholeskyDecompositionTests
    {
        // Uses the base class's own factorization and solve.
        private sealed class BaseCholesky : ComplexCholeskyDecomposition
        {
            public BaseCholesky(ComplexMatrix matrix) : base(matrix, false) { }
        }

        [Fact]
        public void BaseSolveAppliesTheLowerFactorFirst()
        {
            // A = [4 2; 2 5] = L Lᵀ with L = [2 0; 1 2]; A x = [6 7] has x = [1 1], and
            // A X = [6 4; 7 6] has X = [1 0.5; 1 1].
            var a = ComplexMatrix.Create(2, 2, new DoubleComplex[] { 4, 2, 2, 5 }, MatrixElementOrder.ColumnMajor);
            var x = new BaseCholesky(a).Solve(ComplexVector.Create(6, 7), false);
            Assert.True(DoubleComplex.Abs(x[0] - 1) < 1e-12);
            Assert.True(DoubleComplex.Abs(x[1] - 1) < 1e-12);
            var b = ComplexMatrix.Create(2, 2, new DoubleComplex[] { 6, 7, 4, 6 }, MatrixElementOrder.ColumnMajor);
            var xx = new BaseCholesky(a).Solve(b, false);
            Assert.True(DoubleComplex.Abs(xx[0, 0] - 1) < 1e-12);
            Assert.True(DoubleComplex.Abs(xx[1, 0] - 1) < 1e-12);
            Assert.True(DoubleComplex.Abs(xx[0, 1] - 0.5) < 1e-12);
            Assert.True(DoubleComplex.Abs(xx[1, 1] - 1) < 1e-12);
        }
    }
}
