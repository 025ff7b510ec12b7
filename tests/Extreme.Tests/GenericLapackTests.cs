using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra.Implementation;
using Extreme.Mathematics.LinearAlgebra.Complex;
using System;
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
            GenericLapackRoutines<double>.Gbtrf(3, 3, 1, 1, ab, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, ipiv[0]);
            var b = new Array2D<C>(new C[] { 0, new C(3, 3), 3 }, 0, 3);
            GenericLapackRoutines<double>.Gbtrs(TransposeOperation.None, 3, 1, 1, 1, ab, ipiv, b, out info);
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
            GenericLapackRoutines<double>.Gbtrf(3, 3, 1, 1, ab, ipiv, out int info);
            GenericLapackRoutines<double>.Gbcon(MatrixNorm.OneNorm, 3, 1, 1, ab, ipiv, 4.0, out double rcond,
                new Array1D<C>(6), new Array1D<double>(3), out info);
            Assert.Equal(0, info);
            Assert.Equal(0.25, rcond, 12);
        }

        [Fact]
        public void ScaledTriangularSolvesTakeTheColumnNormsTheCallerSupplies()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [2 1 0; 0 4 1; 0 0 5] and b = A [1 1 1] = [3 5 5], full and as a band with the
            // diagonal in row 1; in the complex A the 1 above the first diagonal is i, so b(0) =
            // 2 + i. The off-diagonal column norms [0 1 1] are passed in: any flag but OneNorm.
            const MatrixNorm supplied = MatrixNorm.InfinityNorm;
            Func<Array1D<double>> norms = () => new Array1D<double>(new double[] { 0, 1, 1 });
            Action<int, double, double[]> check = (info, scale, x) =>
            {
                Assert.Equal(0, info);
                Assert.Equal(1.0, scale);
                foreach (var xi in x) Assert.Equal(1.0, xi, 12);
            };
            var b = new Array1D<double>(new double[] { 3, 5, 5 });
            GenericLapackRoutines<double>.DLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3,
                new Array2D<double>(new double[] { 2, 0, 0, 1, 4, 0, 0, 1, 5 }, 0, 3), b, out double s, norms(), out int info);
            check(info, s, new[] { b[0], b[1], b[2] });
            b = new Array1D<double>(new double[] { 3, 5, 5 });
            GenericLapackRoutines<double>.O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3, 1,
                new Array2D<double>(new double[] { 0, 2, 1, 4, 1, 5 }, 0, 2), b, out s, norms(), out info);
            check(info, s, new[] { b[0], b[1], b[2] });
            var z = new Array1D<C>(new C[] { new C(2, 1), 5, 5 });
            GenericLapackRoutines<double>.O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3,
                new Array2D<C>(new C[] { 2, 0, 0, I, 4, 0, 0, 1, 5 }, 0, 3), z, out s, norms(), out info);
            check(info, s, new[] { z[0].Re, z[1].Re, z[2].Re, z[0].Im + 1, z[1].Im + 1, z[2].Im + 1 });
            z = new Array1D<C>(new C[] { new C(2, 1), 5, 5 });
            GenericLapackRoutines<double>.ZLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3, 1,
                new Array2D<C>(new C[] { 0, 2, I, 4, 1, 5 }, 0, 2), z, out s, norms(), out info);
            check(info, s, new[] { z[0].Re, z[1].Re, z[2].Re, z[0].Im + 1, z[1].Im + 1, z[2].Im + 1 });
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
            GenericLapackRoutines<double>.Hetrs(MatrixTriangle.Upper, 2, 1, a, ipiv, b, out int info);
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

        [Fact]
        public void SymmetricIndefiniteSolveTakesATwoByTwoPivot()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [0 1 2; 1 0 3; 2 3 0] has a zero diagonal, so the factorization needs a 2 by 2
            // pivot block (a negative ipiv). x = [1 1 1] gives b = [3 4 5].
            foreach (var triangle in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<double>(new double[] { 0, 1, 2, 1, 0, 3, 2, 3, 0 }, 0, 3);
                var ipiv = new Array1D<int>(3);
                GenericLapackRoutines<double>.Sytrf(triangle, 3, a, ipiv, new Array1D<double>(3 * 64), 3 * 64, out int info);
                Assert.Equal(0, info);
                Assert.True(ipiv[0] < 0 || ipiv[1] < 0 || ipiv[2] < 0);
                var b = new Array2D<double>(new double[] { 3, 4, 5 }, 0, 3);
                GenericLapackRoutines<double>.Sytrs(triangle, 3, 1, a, ipiv, b, out info);
                for (int i = 0; i < 3; i++)
                    Assert.Equal(1.0, b[i, 0], 12);
            }
        }

        [Fact]
        public void SymmetricIndefiniteBlockedFactorizationSolves()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // Order 70 is above the block size, so panels of columns are factored (DLASYF) before
            // the last unblocked step. A(i,j) = 1/(1+|i-j|) off the diagonal, +-(i+1) on it; b is
            // A times a vector of ones, so the solve must give ones.
            const int n = 70;
            foreach (var triangle in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<double>(n, n);
                var b = new Array2D<double>(n, 1);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        a[i, j] = i == j ? (i % 2 == 0 ? i + 1 : -(i + 1)) : 1.0 / (1 + System.Math.Abs(i - j));
                        b[i, 0] += a[i, j];
                    }
                var ipiv = new Array1D<int>(n);
                GenericLapackRoutines<double>.Sytrf(triangle, n, a, ipiv, new Array1D<double>(n * 64), n * 64, out int info);
                Assert.Equal(0, info);
                GenericLapackRoutines<double>.Sytrs(triangle, n, 1, a, ipiv, b, out info);
                for (int i = 0; i < n; i++)
                    Assert.Equal(1.0, b[i, 0], 10);
            }
        }

        [Fact]
        public void TridiagonalEigenvectorsInAComplexMatrix()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // T = [2 1 0; 1 2 1; 0 1 2] has the eigenvalues 2 - sqrt(2), 2, 2 + sqrt(2) (in
            // increasing order); the first eigenvector is (1, -sqrt(2), 1) / 2 up to its sign.
            var d = new Array1D<double>(new double[] { 2, 2, 2 });
            var e = new Array1D<double>(new double[] { 1, 1 });
            var z = new Array2D<C>(3, 3);
            GenericLapackRoutines<double>.V('I', 3, d, e, z, new Array1D<double>(6), out int info);
            Assert.Equal(0, info);
            Assert.Equal(2 - System.Math.Sqrt(2), d[0], 12);
            Assert.Equal(2.0, d[1], 12);
            Assert.Equal(2 + System.Math.Sqrt(2), d[2], 12);
            Assert.Equal(0.5, System.Math.Abs(z[0, 0].Re), 12);
            Assert.Equal(System.Math.Sqrt(0.5), System.Math.Abs(z[1, 0].Re), 12);
            Assert.True(z[0, 0].Re * z[1, 0].Re < 0);
            Assert.Equal(0.0, z[1, 0].Im, 12);
        }

        [Fact]
        public void SecularEquationRootsLieBetweenThePoles()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // The roots of 1 + rho * sum(z(j)^2 / (d(j) - x)) = 0 for d = (0, 1, 2), z = (1, 1, 1) /
            // sqrt(3), rho = 1: one in each of (0, 1), (1, 2) and (2, 3), and they sum to the
            // trace of diag(d) + rho z z', 3 + 1 = 4.
            var d = new Array1D<double>(new double[] { 0, 1, 2 });
            double c = 1 / System.Math.Sqrt(3);
            var z = new Array1D<double>(new[] { c, c, c });
            double sum = 0;
            for (int i = 1; i <= 3; i++)
            {
                GenericLapackRoutines<double>.DLAED4(3, i, d, z, new Array1D<double>(3), 1.0, out double root, out int info);
                Assert.Equal(0, info);
                Assert.True(root > i - 1 && root < i);
                double f = 1.0;
                for (int j = 0; j < 3; j++)
                    f += z[j] * z[j] / (d[j] - root);
                Assert.Equal(0.0, f, 10);
                sum += root;
            }
            Assert.Equal(4.0, sum, 12);
        }

        [Fact]
        public void SymmetricEigenvaluesByDivideAndConquer()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // tridiag(1, 2, 1) of order 30 has the eigenvalues 2 + 2 cos(k pi / 31), k = 1..30,
            // and eigenvector k has the entries sin(i k pi / 31) up to scale. Order 30 is above the
            // block size 25 of the divide and conquer, so the halves are merged.
            const int n = 30;
            var a = new Array2D<double>(n, n);
            for (int i = 0; i < n; i++)
            {
                a[i, i] = 2;
                if (i > 0) a[i, i - 1] = a[i - 1, i] = 1;
            }
            var w = new Array1D<double>(n);
            int lwork = 1 + 6 * n + 2 * n * n, liwork = 3 + 5 * n;
            GenericLapackRoutines<double>.Syevd('V', MatrixTriangle.Lower, n, a, w, new Array1D<double>(lwork), lwork, new Array1D<int>(liwork), liwork, out int info);
            Assert.Equal(0, info);
            for (int k = 1; k <= n; k++)
                Assert.Equal(2 + 2 * System.Math.Cos((n + 1 - k) * System.Math.PI / (n + 1)), w[k - 1], 12);
            // The first eigenvector (smallest eigenvalue, k = 30): entries in the ratio sin(30 i pi / 31).
            double ratio = a[1, 0] / a[0, 0];
            Assert.Equal(System.Math.Sin(2 * 30 * System.Math.PI / 31) / System.Math.Sin(30 * System.Math.PI / 31), ratio, 10);
        }

        [Fact]
        public void EigenvalueWorkspaceQueryLeavesRoomForTheBlockedReduction()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // K(i,j) = min(i,j) + 1 of order 40 has the eigenvalues 1 / (4 sin^2((2k-1) pi / 162)).
            // Order 40 is above the crossover 32 of the tridiagonal reduction, whose blocked path
            // needs n * 32 entries beyond the 2n (symmetric) or n (Hermitian) taken before it.
            const int n = 40;
            var query = new Array1D<double>(1);
            GenericLapackRoutines<double>.Syevd('N', MatrixTriangle.Lower, n, new Array2D<double>(n, n), new Array1D<double>(n), query, -1, new Array1D<int>(1), -1, out int info);
            Assert.Equal(2 * n + n * 32, (int)query[0]);
            var cquery = new Array1D<C>(1);
            GenericLapackRoutines<double>.Heevd('N', MatrixTriangle.Lower, n, new Array2D<C>(n, n), new Array1D<double>(n), cquery, -1, new Array1D<double>(1), -1, new Array1D<int>(1), -1, out info);
            Assert.Equal(n + n * 32, (int)cquery[0].Re);
            var a = new Array2D<double>(n, n);
            var h = new Array2D<C>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                {
                    a[i, j] = System.Math.Min(i, j) + 1;
                    // diag(e^(ik)) K diag(e^(-ik)) is Hermitian with the same eigenvalues.
                    h[i, j] = a[i, j] * new C(System.Math.Cos(i - j), System.Math.Sin(i - j));
                }
            int lwork = (int)query[0];
            var w = new Array1D<double>(n);
            GenericLapackRoutines<double>.Syevd('N', MatrixTriangle.Lower, n, a, w, new Array1D<double>(lwork), lwork, new Array1D<int>(1), 1, out info);
            Assert.Equal(0, info);
            lwork = (int)cquery[0].Re;
            var wh = new Array1D<double>(n);
            GenericLapackRoutines<double>.Heevd('N', MatrixTriangle.Lower, n, h, wh, new Array1D<C>(lwork), lwork, new Array1D<double>(n), n, new Array1D<int>(1), 1, out info);
            Assert.Equal(0, info);
            for (int k = 1; k <= n; k++)
            {
                double s = System.Math.Sin((2 * k - 1) * System.Math.PI / (4 * n + 2)), expected = 1 / (4 * s * s);
                Assert.Equal(1.0, w[n - k] / expected, 10);
                Assert.Equal(1.0, wh[n - k] / expected, 10);
            }
        }

        [Fact]
        public void SymmetricIndefiniteConditionOfADiagonalMatrix()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = diag(2, -4, 1): |A|_1 = 4 and |inv(A)|_1 = 1, so rcond = 1/4.
            var a = new Array2D<double>(new double[] { 2, 0, 0, 0, -4, 0, 0, 0, 1 }, 0, 3);
            var ipiv = new Array1D<int>(3);
            GenericLapackRoutines<double>.Sytrf(MatrixTriangle.Upper, 3, a, ipiv, new Array1D<double>(3 * 64), 3 * 64, out int info);
            GenericLapackRoutines<double>.Sycon(MatrixTriangle.Upper, 3, a, ipiv, 4.0, out double rcond, new Array1D<double>(6), new Array1D<int>(3), out info);
            Assert.Equal(0, info);
            Assert.Equal(0.25, rcond, 12);
        }

        [Fact]
        public void ComplexDivideAndConquerKeepsTheReductionMatrix()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // tridiag(1, 2, 1) of order 30 with the unitary Q = diag(i^r) of a reduction given on
            // entry (compz 'V'): the eigenvalues are 2 + 2 cos(k pi / 31), and the vectors come back
            // as Q times the real ones, so row 1 over row 0 of the first is i sin(60 pi/31) / sin(30 pi/31).
            const int n = 30;
            var d = new Array1D<double>(n);
            var e = new Array1D<double>(n - 1);
            var q = new Array2D<C>(n, n);
            C phase = 1;
            for (int r = 0; r < n; r++)
            {
                d[r] = 2;
                if (r < n - 1) e[r] = 1;
                q[r, r] = phase;
                phase = phase * I;
            }
            int lwork = n * n, lrwork = 3 * n + 2 * n * 5 + 4 * n * n + 1, liwork = 6 * n + 5 * n * 5 + 6;
            GenericLapackRoutines<double>.O('V', n, d, e, q, new Array1D<C>(lwork), lwork, new Array1D<double>(lrwork), lrwork,
                new Array1D<int>(liwork), liwork, out int info);
            Assert.Equal(0, info);
            for (int k = 1; k <= n; k++)
                Assert.Equal(2 + 2 * System.Math.Cos((n + 1 - k) * System.Math.PI / (n + 1)), d[k - 1], 12);
            C ratio = q[1, 0] / q[0, 0];
            Assert.Equal(0.0, ratio.Re, 10);
            Assert.Equal(System.Math.Sin(60 * System.Math.PI / 31) / System.Math.Sin(30 * System.Math.PI / 31), ratio.Im, 10);
        }

        [Fact]
        public void BidiagonalSingularValuesByDivideAndConquer()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // The upper bidiagonal matrix of order 30 with ones on both diagonals has the singular
            // values 2 cos(k pi / 61), k = 1..30. Blocks of at most 6 rows are solved by QR
            // iteration and merged by the secular equation.
            const int n = 30;
            var d = new Array1D<double>(n);
            var e = new Array1D<double>(n);
            for (int i = 0; i < n; i++) { d[i] = 1; e[i] = 1; }
            // u and vt start as the identity (as the bidiagonal SVD driver sets them).
            var u = new Array2D<double>(n, n);
            var vt = new Array2D<double>(n, n);
            for (int i = 0; i < n; i++) u[i, i] = vt[i, i] = 1;
            GenericLapackRoutines<double>.V(n, 0, d, e, u, vt, 6, new Array1D<int>(8 * n), new Array1D<double>(3 * n * n + 2 * n), out int info);
            Assert.Equal(0, info);
            var s = (double[])d.Values.Clone();
            System.Array.Sort(s);
            for (int k = 1; k <= n; k++)
                Assert.Equal(2 * System.Math.Cos(k * System.Math.PI / 61), s[n - k], 12);
            // B v1 = s1 u1 for the first pair of vectors.
            int top = System.Array.IndexOf(d.Values, s[n - 1]);
            for (int i = 0; i < n; i++)
            {
                double bv = vt[top, i] + (i < n - 1 ? vt[top, i + 1] : 0);
                Assert.Equal(s[n - 1] * u[i, top], bv, 10);
            }
        }

        [Fact]
        public void ComplexSchurFormByMultishiftQR()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // The Hessenberg matrix tridiag(i, 2, -i) of order 100 is Hermitian with the
            // eigenvalues 2 + 2 cos(k pi / 101). Order 100 is above the crossover 75, so the
            // multishift QR with aggressive early deflation runs.
            const int n = 100;
            var h = new Array2D<C>(n, n);
            for (int i = 0; i < n; i++)
            {
                h[i, i] = 2;
                if (i > 0) { h[i, i - 1] = I; h[i - 1, i] = -I; }
            }
            var w = new Array1D<C>(n);
            var z = new Array2D<C>(n, n);
            GenericLapackRoutines<double>.Z('S', 'I', n, 1, n, h, w, z, new Array1D<C>(10 * n), 10 * n, out int info);
            Assert.Equal(0, info);
            var re = new double[n];
            for (int i = 0; i < n; i++)
            {
                Assert.Equal(0.0, w[i].Im, 10);
                re[i] = w[i].Re;
            }
            System.Array.Sort(re);
            for (int k = 1; k <= n; k++)
                Assert.Equal(2 + 2 * System.Math.Cos((n + 1 - k) * System.Math.PI / (n + 1)), re[k - 1], 10);
        }

        [Fact]
        public void DoubleComplexMultishiftQREigenvalues()
        {
            // The same Hermitian tridiag(i, 2, -i) of order 100 through the double complex
            // multishift QR (ZLAQR0 on DoubleComplex): eigenvalues 2 + 2 cos(k pi / 101).
            const int n = 100;
            var h = new Array2D<DoubleComplex>(n, n);
            for (int i = 0; i < n; i++)
            {
                h[i, i] = 2;
                if (i > 0) { h[i, i - 1] = new DoubleComplex(0, 1); h[i - 1, i] = new DoubleComplex(0, -1); }
            }
            var w = new Array1D<DoubleComplex>(n);
            LapackRoutines.O(false, false, n, 1, n, h, w, 1, n, new Array2D<DoubleComplex>(1, 1), new Array1D<DoubleComplex>(10 * n), 10 * n, out int info);
            Assert.Equal(0, info);
            var re = new double[n];
            for (int i = 0; i < n; i++) re[i] = w[i].Re;
            System.Array.Sort(re);
            for (int k = 1; k <= n; k++)
                Assert.Equal(2 + 2 * System.Math.Cos((n + 1 - k) * System.Math.PI / (n + 1)), re[k - 1], 10);
        }

        [Fact]
        public void ComplexGeneralizedSingularValuesAreTheSingularValues()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // A = [1 i; 0 2] (by columns), B = I: the pairs alpha/beta are the singular values of
            // A B^-1 = A. A^H A = [1 i; -i 5] has the eigenvalues 3 +- sqrt(5).
            var a = new Array2D<C>(new C[] { 1, 0, I, 2 }, 0, 2);
            var b = new Array2D<C>(new C[] { 1, 0, 0, 1 }, 0, 2);
            var alpha = new Array1D<double>(2);
            var beta = new Array1D<double>(2);
            var none = new Array2D<C>(1, 1);
            GenericLapackRoutines<double>.O('N', 'N', 'N', 2, 2, 2, out int k, out int l, a, b, alpha, beta, none, none, none,
                new Array1D<C>(10), new Array1D<double>(4), new Array1D<int>(2), out int info);
            Assert.Equal(0, info);
            Assert.Equal(0, k);
            Assert.Equal(2, l);
            var ratios = new[] { alpha[0] / beta[0], alpha[1] / beta[1] };
            System.Array.Sort(ratios);
            Assert.Equal(System.Math.Sqrt(3 - System.Math.Sqrt(5)), ratios[0], 12);
            Assert.Equal(System.Math.Sqrt(3 + System.Math.Sqrt(5)), ratios[1], 12);
        }

        [Fact]
        public void HermitianIndefiniteBlockedFactorizationSolves()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            // Order 70 is above the block size, so panels (ZLAHEF) are factored before the last
            // unblocked step. A(i,j) = i/(1+|i-j|) above the diagonal (its conjugate below),
            // +-(i+1) on it; b = A times ones, so the solve gives ones.
            const int n = 70;
            foreach (var triangle in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<C>(n, n);
                var b = new Array2D<C>(n, 1);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        C value = i == j ? new C(i % 2 == 0 ? i + 1 : -(i + 1)) : I * (i < j ? 1.0 : -1.0) / (1 + System.Math.Abs(i - j));
                        a[i, j] = value;
                        b[i, 0] += value;
                    }
                var ipiv = new Array1D<int>(n);
                GenericLapackRoutines<double>.Hetrf(triangle, n, a, ipiv, new Array1D<C>(n * 64), n * 64, out int info);
                Assert.Equal(0, info);
                GenericLapackRoutines<double>.Hetrs(triangle, n, 1, a, ipiv, b, out info);
                for (int i = 0; i < n; i++)
                {
                    Assert.Equal(1.0, b[i, 0].Re, 10);
                    Assert.Equal(0.0, b[i, 0].Im, 10);
                }
            }
        }

        [Fact]
        public void GenericProviderSolvesByLU()
        {
            // The generic managed provider registers GenericLapack<T> for the decompositions.
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            var ops = CoreImplementations<double>.Decompositions;
            Assert.IsType<GenericLapack<double>>(ops);
            // A = [2 1 1; 4 3 3; 8 7 9] (by columns), b = [4 10 24]: x = [1 1 1].
            var a = new Array2D<double>(new double[] { 2, 4, 8, 1, 3, 7, 1, 3, 9 }, 0, 3);
            var ipiv = new Array1D<int>(3);
            ops.LUDecompose(3, 3, a, ipiv, out int info);
            var b = new Array2D<double>(new double[] { 4, 10, 24 }, 0, 3);
            ops.LUSolve(TransposeOperation.None, 3, 1, a, ipiv, b, out info);
            Assert.Equal(0, info);
            for (int i = 0; i < 3; i++)
                Assert.Equal(1.0, b[i, 0], 12);
        }

        [Fact]
        public void GenericProviderSingularValuesAndEigenvalues()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            var ops = new GenericLapack<double>();
            // A = [3 0; 4 5]: A'A = [25 20; 20 25] has the eigenvalues 45 and 5.
            var a = new Array2D<double>(new double[] { 3, 4, 0, 5 }, 0, 2);
            var s = new Array1D<double>(2);
            ops.SingularValueDecompose('A', 2, 2, a, s, new Array2D<double>(2, 2), new Array2D<double>(2, 2), out int info);
            Assert.Equal(0, info);
            Assert.Equal(System.Math.Sqrt(45), s[0], 12);
            Assert.Equal(System.Math.Sqrt(5), s[1], 12);
            // [0 1; -2 -3] has the eigenvalues -1 and -2.
            var g = new Array2D<double>(new double[] { 0, -2, 1, -3 }, 0, 2);
            var wr = new Array1D<double>(2);
            var wi = new Array1D<double>(2);
            ops.EigenvalueDecompose('N', 'N', 2, g, wr, wi, new Array2D<double>(1, 1), new Array2D<double>(1, 1), out info);
            Assert.Equal(0, info);
            var sorted = new[] { wr[0], wr[1] };
            System.Array.Sort(sorted);
            Assert.Equal(-2.0, sorted[0], 12);
            Assert.Equal(-1.0, sorted[1], 12);
            Assert.Equal(0.0, wi[0], 12);
        }

        [Fact]
        public void GenericProviderComplexDecompositions()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            var ops = new GenericLapack<double>();
            // H = [2 i; -i 2] is Hermitian with the eigenvalues 1 and 3, which are also its
            // singular values.
            Func<Array2D<C>> h = () => new Array2D<C>(new C[] { 2, -I, I, 2 }, 0, 2);
            var w = new Array1D<double>(2);
            ops.HermitianEigenvalueDecompose('V', MatrixTriangle.Lower, 2, h(), w, out int info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, w[0], 12);
            Assert.Equal(3.0, w[1], 12);
            var wc = new Array1D<C>(2);
            ops.EigenvalueDecompose('N', 'V', 2, h(), wc, new Array2D<C>(1, 1), new Array2D<C>(2, 2), out info);
            Assert.Equal(0, info);
            var re = new[] { wc[0].Re, wc[1].Re };
            System.Array.Sort(re);
            Assert.Equal(1.0, re[0], 12);
            Assert.Equal(3.0, re[1], 12);
            var s = new Array1D<double>(2);
            ops.SingularValueDecompose('A', 2, 2, h(), s, new Array2D<C>(2, 2), new Array2D<C>(2, 2), out info);
            Assert.Equal(0, info);
            Assert.Equal(3.0, s[0], 12);
            Assert.Equal(1.0, s[1], 12);
            // The complex LU inverse: inv(H) = [2 -i; i 2] / 3.
            var hh = h();
            var ipiv = new Array1D<int>(2);
            ops.LUDecompose(2, 2, hh, ipiv, out info);
            ops.LUInvert(2, hh, ipiv, out info);
            Assert.Equal(0, info);
            Assert.Equal(2.0 / 3, hh[0, 0].Re, 12);
            Assert.Equal(-1.0 / 3, hh[0, 1].Im, 12);
        }

        [Fact]
        public void GenericProviderBlockedComplexCholeskySolves()
        {
            CoreImplementations<double>.Blas = new GenericBlas<double>();
            var ops = new GenericLapack<double>();
            // Order 90 is above the block size 64, so the blocks are updated by Hermitian rank-k
            // products (A^H A). A(i,j) = i/(1+|i-j|) above the diagonal (conjugate below), 20 + i on
            // it: the off-diagonal row sums stay below 9, so A is diagonally dominant and positive
            // definite. b = A times ones.
            const int n = 90;
            foreach (var triangle in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<C>(n, n);
                var b = new Array2D<C>(n, 1);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        C value = i == j ? new C(20 + i) : I * (i < j ? 1.0 : -1.0) / (1 + Math.Abs(i - j));
                        a[i, j] = value;
                        b[i, 0] += value;
                    }
                ops.CholeskyDecompose(triangle, n, a, out int info);
                Assert.Equal(0, info);
                ops.CholeskySolve(triangle, n, 1, a, b, out info);
                for (int i = 0; i < n; i++)
                {
                    Assert.Equal(1.0, b[i, 0].Re, 10);
                    Assert.Equal(0.0, b[i, 0].Im, 10);
                }
            }
        }

        [Fact]
        public void SymmetricIndefiniteDeterminantAndSolveWithTheLargerPivotFirst()
        {
            // S = [-5 1; 1 2] has pivots -5 and 2.2, the larger first: determinant -11, asked
            // before any other call, and S [1 1] = [-4 3].
            var s = Extreme.Mathematics.Matrix.CreateSymmetric(2, new double[] { -5, 1, 1, 2 }, MatrixTriangle.Lower);
            Assert.Equal(-11.0, s.GetSymmetricIndefiniteDecomposition(false).GetDeterminant(), 12);
            var x = s.GetSymmetricIndefiniteDecomposition(false).Solve(Extreme.Mathematics.Vector.Create(-4.0, 3), false);
            Assert.Equal(1.0, x[0], 12);
            Assert.Equal(1.0, x[1], 12);
        }
    }
}
