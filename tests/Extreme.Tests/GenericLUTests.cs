using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class GenericLUTests
    {
        [Fact]
        public void GenericLUSolvesWithRowInterchanges()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [2 1 1; 4 3 3; 8 7 9] (by columns); A x = [4 10 24] and A' y = [14 11 13] have
            // x = y = [1 1 1]. The first pivot is row 3 (8).
            var a = new Array2D<double>(new double[] { 2, 4, 8, 1, 3, 7, 1, 3, 9 }, 0, 3);
            var ipiv = new Array1D<int>(3);
            GenericLapackRoutines<double>.Getrf(3, 3, a, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(3, ipiv[0]);
            var b = new Array2D<double>(new double[] { 4, 10, 24, 14, 11, 13 }, 0, 3);
            GenericLapackRoutines<double>.Getrs(TransposeOperation.None, 3, 1, a, ipiv, b, out info);
            GenericLapackRoutines<double>.Getrs(TransposeOperation.Transpose, 3, 1, a, ipiv, b.From(0, 1), out info);
            for (int i = 0; i < 3; i++)
            {
                Assert.Equal(1.0, b[i, 0], 12);
                Assert.Equal(1.0, b[i, 1], 12);
            }
        }

        [Fact]
        public void GenericCholeskySolvesAndStopsAtANonPositivePivot()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [4 2; 2 3] = L L' with L = [2 0; 1 sqrt(2)]; A x = [6 5] has x = [1 1].
            var a = new Array2D<double>(new double[] { 4, 2, 2, 3 }, 0, 2);
            GenericLapackRoutines<double>.Potrf(MatrixTriangle.Lower, 2, a, out int info);
            Assert.Equal(0, info);
            Assert.Equal(System.Math.Sqrt(2), a[1, 1], 14);
            var b = new Array2D<double>(new double[] { 6, 5 }, 0, 2);
            GenericLapackRoutines<double>.Potrs(MatrixTriangle.Lower, 2, 1, a, b, out info);
            Assert.Equal(1.0, b[0, 0], 12);
            Assert.Equal(1.0, b[1, 0], 12);
            // [1 2; 2 1] is indefinite: the second leading minor is -3.
            var c = new Array2D<double>(new double[] { 1, 2, 2, 1 }, 0, 2);
            GenericLapackRoutines<double>.Potrf(MatrixTriangle.Upper, 2, c, out info);
            Assert.Equal(2, info);
        }

        [Fact]
        public void GenericLUInverseTimesTheMatrixIsTheIdentity()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            double[] values = { 2, 4, 8, 1, 3, 7, 1, 3, 9 };
            var a = new Array2D<double>((double[])values.Clone(), 0, 3);
            var ipiv = new Array1D<int>(3);
            GenericLapackRoutines<double>.Getrf(3, 3, a, ipiv, out int info);
            GenericLapackRoutines<double>.Getri(3, a, ipiv, new Array1D<double>(3 * 64), 3 * 64, out info);
            Assert.Equal(0, info);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                {
                    double sum = 0;
                    for (int l = 0; l < 3; l++) sum += a[i, l] * values[l + 3 * j];
                    Assert.Equal(i == j ? 1.0 : 0.0, sum, 12);
                }
        }

        [Fact]
        public void GenericQRGivesTheTriangleOfTheNormalEquations()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [3 1; 4 2; 0 2] (by columns): A'A = [25 11; 11 9] = R'R.
            var a = new Array2D<double>(new double[] { 3, 4, 0, 1, 2, 2 }, 0, 3);
            var tau = new Array1D<double>(2);
            GenericLapackRoutines<double>.Geqrf(3, 2, a, tau, new Array1D<double>(2 * 64), 2 * 64, out int info);
            Assert.Equal(0, info);
            Assert.Equal(25.0, a[0, 0] * a[0, 0], 12);
            Assert.Equal(11.0, a[0, 0] * a[0, 1], 12);
            Assert.Equal(9.0, a[0, 1] * a[0, 1] + a[1, 1] * a[1, 1], 12);
        }

        [Fact]
        public void GenericBandCholeskySolvesATridiagonalSystem()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [4 2 0; 2 5 2; 0 2 5] in upper band storage (superdiagonal in row 0):
            // U = [2 1 0; 0 2 1; 0 0 2], and A [1 1 1] = [6 9 7].
            var ab = new Array2D<double>(new double[] { 0, 4, 2, 5, 2, 5 }, 0, 2);
            GenericLapackRoutines<double>.Pbtrf(MatrixTriangle.Upper, 3, 1, ab, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2.0, ab[1, 2], 14);
            Assert.Equal(1.0, ab[0, 2], 14);
            var b = new Array2D<double>(new double[] { 6, 9, 7 }, 0, 3);
            GenericLapackRoutines<double>.Pbtrs(MatrixTriangle.Upper, 3, 1, 1, ab, b, out info);
            for (int i = 0; i < 3; i++) Assert.Equal(1.0, b[i, 0], 12);
        }

        [Fact]
        public void GenericBandLUSolvesWithARowInterchange()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 2 0; 3 4 5; 0 6 7], kl = ku = 1, A(i,j) in row 2+i-j of the band storage
            // (one extra row for the fill-in); A [1 1 1] = [3 12 13]. Column 0 pivots on row 2.
            var ab = new Array2D<double>(new double[] { 0, 0, 1, 3, 0, 2, 4, 6, 0, 5, 7, 0 }, 0, 4);
            var ipiv = new Array1D<int>(3);
            GenericLapackRoutines<double>.Gbtrf(3, 3, 1, 1, ab, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, ipiv[0]);
            var b = new Array2D<double>(new double[] { 3, 12, 13 }, 0, 3);
            GenericLapackRoutines<double>.Gbtrs(TransposeOperation.None, 3, 1, 1, 1, ab, ipiv, b, out info);
            for (int i = 0; i < 3; i++) Assert.Equal(1.0, b[i, 0], 12);
        }

        [Fact]
        public void GenericCholeskyInverse()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // inv([4 2; 2 3]) = [3 -2; -2 4] / 8, in the lower triangle.
            var a = new Array2D<double>(new double[] { 4, 2, 2, 3 }, 0, 2);
            GenericLapackRoutines<double>.Potrf(MatrixTriangle.Lower, 2, a, out int info);
            GenericLapackRoutines<double>.Potri(MatrixTriangle.Lower, 2, a, out info);
            Assert.Equal(0, info);
            Assert.Equal(0.375, a[0, 0], 14);
            Assert.Equal(-0.25, a[1, 0], 14);
            Assert.Equal(0.5, a[1, 1], 14);
        }

        [Fact]
        public void GenericBandConditionEstimateIsTheExactOneNormCondition()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 2 0; 3 4 5; 0 6 7] as in the band LU test: |A|_1 = 12, |inv(A)|_1 = 41/44,
            // so rcond = 11/123.
            var ab = new Array2D<double>(new double[] { 0, 0, 1, 3, 0, 2, 4, 6, 0, 5, 7, 0 }, 0, 4);
            var ipiv = new Array1D<int>(3);
            GenericLapackRoutines<double>.Gbtrf(3, 3, 1, 1, ab, ipiv, out int info);
            GenericLapackRoutines<double>.Gbcon(MatrixNorm.OneNorm, 3, 1, 1, ab, ipiv, 12.0, out double rcond,
                new Array1D<double>(9), new Array1D<int>(3), out info);
            Assert.Equal(0, info);
            Assert.Equal(11.0 / 123.0, rcond, 12);
        }

        [Fact]
        public void GenericBandCholeskyConditionEstimate()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [4 2 0; 2 5 2; 0 2 5] as in the band Cholesky test: |A|_1 = 9,
            // |inv(A)|_1 = 19/32, so rcond = 32/171.
            var ab = new Array2D<double>(new double[] { 0, 4, 2, 5, 2, 5 }, 0, 2);
            GenericLapackRoutines<double>.Pbtrf(MatrixTriangle.Upper, 3, 1, ab, out int info);
            GenericLapackRoutines<double>.Pbcon(MatrixTriangle.Upper, 3, 1, ab, 9.0, out double rcond,
                new Array1D<double>(9), new Array1D<int>(3), out info);
            Assert.Equal(0, info);
            Assert.Equal(32.0 / 171.0, rcond, 12);
        }

        [Fact]
        public void GenericPivotedQRTakesTheLargestColumnFirst()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 0; 0 3; 0 4] (by columns): column 2 has the larger norm (5) and comes
            // first; (AP)'(AP) = [25 0; 0 1] = R'R.
            var a = new Array2D<double>(new double[] { 1, 0, 0, 0, 3, 4 }, 0, 3);
            var jpvt = new Array1D<int>(2);
            var tau = new Array1D<double>(2);
            GenericLapackRoutines<double>.Geqp3(3, 2, a, jpvt, tau, new Array1D<double>(200), 200, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, jpvt[0]);
            Assert.Equal(1, jpvt[1]);
            Assert.Equal(5.0, System.Math.Abs(a[0, 0]), 12);
            Assert.Equal(0.0, a[0, 1], 12);
            Assert.Equal(1.0, System.Math.Abs(a[1, 1]), 12);
        }

        [Fact]
        public void GenericComplexLUSolvesWithARowInterchange()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 i; 2 1] (by columns), A [1 1] = [1+i 3]; column 0 pivots on row 2.
            var one = new Complex<double>(1.0, 0.0);
            var a = new Array2D<Complex<double>>(new[] { one, new Complex<double>(2.0, 0.0), new Complex<double>(0.0, 1.0), one }, 0, 2);
            var ipiv = new Array1D<int>(2);
            GenericLapackRoutines<double>.Getrf(2, 2, a, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, ipiv[0]);
            var b = new Array2D<Complex<double>>(new[] { new Complex<double>(1.0, 1.0), new Complex<double>(3.0, 0.0) }, 0, 2);
            GenericLapackRoutines<double>.Getrs(TransposeOperation.None, 2, 1, a, ipiv, b, out info);
            for (int i = 0; i < 2; i++)
            {
                Assert.Equal(1.0, b[i, 0].Re, 12);
                Assert.Equal(0.0, b[i, 0].Im, 12);
            }
        }

        [Fact]
        public void GenericComplexTriangularAndHermitianBandSolves()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            var i1 = new Complex<double>(0.0, 1.0);
            var one = new Complex<double>(1.0, 0.0);
            var two = new Complex<double>(2.0, 0.0);
            // U = [2 i; 0 1]: U [1 1] = [2+i 1].
            var u = new Array2D<Complex<double>>(new[] { two, Complex<double>.Zero, i1, one }, 0, 2);
            var b = new Array2D<Complex<double>>(new[] { new Complex<double>(2.0, 1.0), one }, 0, 2);
            GenericLapackRoutines<double>.Trtrs(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, 2, 1, u, b, out int info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, b[0, 0].Re, 12);
            Assert.Equal(0.0, b[0, 0].Im, 12);
            // The same U as a band Cholesky factor (kd = 1): A = U^H U = [4 2i; -2i 2],
            // A [1 1] = [4+2i 2-2i].
            var ab = new Array2D<Complex<double>>(new[] { Complex<double>.Zero, two, i1, one }, 0, 2);
            var c = new Array2D<Complex<double>>(new[] { new Complex<double>(4.0, 2.0), new Complex<double>(2.0, -2.0) }, 0, 2);
            GenericLapackRoutines<double>.Pbtrs(MatrixTriangle.Upper, 2, 1, 1, ab, c, out info);
            for (int i = 0; i < 2; i++)
            {
                Assert.Equal(1.0, c[i, 0].Re, 12);
                Assert.Equal(0.0, c[i, 0].Im, 12);
            }
        }

        [Fact]
        public void LUConditionNumberIsTheNormTimesTheInverseNorm()
        {
            // diag(1, 4) has one-norm 4 and inverse one-norm 1.
            var d = Matrix<double>.CreateDiagonal(Vector<double>.Create(new double[] { 1, 4 }));
            Assert.Equal(4.0, d.GetLUDecomposition().EstimateConditionNumber(), 10);
        }
    }
}
