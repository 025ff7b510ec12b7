using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Extreme.Mathematics.LinearAlgebra.Complex;
using Xunit;
using C = Extreme.Mathematics.Complex<double>;

namespace Extreme.Tests
{
    public class GenericLapackTests
    {
        static readonly C I = new C(0, 1);

        [Fact]
        public void ComplexBandLUSolvesWithARowInterchange()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 i 0; 2 3 1; 0 -i 2], kl = ku = 1, stored with room for the fill-in: a(i,j) in
            // row 2+i-j. x = [1 i 1] gives b = A x = [0, 3+3i, 3]. Column 0 pivots on row 2.
            var ab = new Array2D<C>(new C[] {
                0, 0, 1, 2,
                0, I, 3, -I,
                0, 1, 2, 0 }, 0, 4);
            var ipiv = new Array1D<int>(3);
            BO<double>.Z(3, 3, 1, 1, ab, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, ipiv[0]);
            var b = new Array2D<C>(new C[] { 0, new C(3, 3), 3 }, 0, 3);
            BO<double>.Gbtrs(TransposeOperation.None, 3, 1, 1, 1, ab, ipiv, b, out info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, b[0, 0].Re, 12);
            Assert.Equal(0.0, b[0, 0].Im, 12);
            Assert.Equal(0.0, b[1, 0].Re, 12);
            Assert.Equal(1.0, b[1, 0].Im, 12);
            Assert.Equal(1.0, b[2, 0].Re, 12);
            Assert.Equal(0.0, b[2, 0].Im, 12);
        }

        [Fact]
        public void ComplexBandConditionOfADiagonalMatrixIsExact()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = diag(2, 4i, 1) stored as a band with kl = ku = 1: |A|_1 = 4 and |inv(A)|_1 = 1,
            // so rcond = 1/4. The estimate runs the scaled band solves (ZLATBS).
            var ab = new Array2D<C>(new C[] {
                0, 0, 2, 0,
                0, 0, 4 * I, 0,
                0, 0, 1, 0 }, 0, 4);
            var ipiv = new Array1D<int>(3);
            BO<double>.Z(3, 3, 1, 1, ab, ipiv, out int info);
            BO<double>.O(MatrixNorm.OneNorm, 3, 1, 1, ab, ipiv, 4.0, out double rcond,
                new Array1D<C>(6), new Array1D<double>(3), out info);
            Assert.Equal(0, info);
            Assert.Equal(0.25, rcond, 12);
        }

        [Fact]
        public void HermitianIndefiniteSolveUsesTheUDUFactors()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // U = [1 i; 0 1], D = diag(1, 2): A = U D U^H = [3 2i; -2i 2]. x = [1 1] gives
            // b = [3+2i, 2-2i]. The factors are stored as ZHETRF leaves them (upper, 1 by 1 pivots).
            var a = new Array2D<C>(new C[] { 1, 0, I, 2 }, 0, 2);
            var ipiv = new Array1D<int>(new[] { 1, 2 });
            var b = new Array2D<C>(new C[] { new C(3, 2), new C(2, -2) }, 0, 2);
            BO<double>.Hetrs(MatrixTriangle.Upper, 2, 1, a, ipiv, b, out int info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, b[0, 0].Re, 12);
            Assert.Equal(0.0, b[0, 0].Im, 12);
            Assert.Equal(1.0, b[1, 0].Re, 12);
            Assert.Equal(0.0, b[1, 0].Im, 12);
        }
    

        [Fact]
        public void HermitianCholeskySolvesThroughTheLowerFactor()
        {
            // A = [4 2+2i; 2-2i 6] = L L^H with L = [2 0; 1-i 2]. x = [1 i] gives
            // b = A x = [2+2i, 2+4i].
            var a = new ComplexHermitianMatrix(2, new[] { new DoubleComplex(4), new DoubleComplex(2, -2),
                DoubleComplex.Zero, new DoubleComplex(6) }, MatrixTriangle.Lower);
            var chol = a.GetCholeskyDecomposition(false);
            var l = chol.LowerTriangularFactor;
            Assert.Equal(1.0, l[1, 0].Re, 12);
            Assert.Equal(-1.0, l[1, 0].Im, 12);
            Assert.Equal(2.0, l[1, 1].Re, 12);
            var x = chol.Solve(new ComplexDenseVector(2, new[] { new DoubleComplex(2, 2), new DoubleComplex(2, 4) }), false);
            Assert.Equal(1.0, x[0].Re, 12);
            Assert.Equal(0.0, x[0].Im, 12);
            Assert.Equal(0.0, x[1].Re, 12);
            Assert.Equal(1.0, x[1].Im, 12);
        }
    }
}
