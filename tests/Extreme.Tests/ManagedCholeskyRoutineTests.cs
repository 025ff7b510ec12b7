using Extreme.Collections;
using Extreme.Mathematics;
using Xunit;

namespace Extreme.Tests
{
    public class ManagedCholeskyRoutineTests
    {
        private static Array2D<double> Matrix(double[,] values)
        {
            int n = values.GetLength(0);
            var a = new Array2D<double>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = values[i, j];
            return a;
        }

        [Fact]
        public void PositiveDefiniteSystemIsSolvedThroughTheManagedBlas()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // A * (1, 2, 3) = (14, 21, 26).
            var a = Matrix(new double[,] { { 4, 2, 2 }, { 2, 5, 3 }, { 2, 3, 6 } });
            var b = new Array2D<double>(3, 1);
            b[0, 0] = 14; b[1, 0] = 21; b[2, 0] = 26;
            LapackRoutines.Dpotrf(MatrixTriangle.Lower, 3, a, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2.0, a[0, 0], 12);
            LapackRoutines.Dpotrs(MatrixTriangle.Lower, 3, 1, a, b, out info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, b[0, 0], 12);
            Assert.Equal(2.0, b[1, 0], 12);
            Assert.Equal(3.0, b[2, 0], 12);
        }

        [Fact]
        public void FactorizationStopsAtTheFirstNonPositivePivot()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // The second leading minor is 1 * 1 - 2 * 2 < 0.
            var a = Matrix(new double[,] { { 1, 2, 0 }, { 2, 1, 0 }, { 0, 0, 1 } });
            LapackRoutines.Dpotrf(MatrixTriangle.Upper, 3, a, out int info);
            Assert.Equal(2, info);
        }
    }
}
