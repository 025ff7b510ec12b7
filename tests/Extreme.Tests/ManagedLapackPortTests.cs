using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Xunit;

namespace Extreme.Tests
{
    public class ManagedLapackPortTests
    {
        [Fact]
        public void SmallestSingularValueOfTwoColumnsIsZeroOnlyWhenTheyAreParallel()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            var x = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(3, 0), new DoubleComplex(0, 0) });
            var y = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(0, 0), new DoubleComplex(0, 4) });
            LapackRoutines.O(2, x, y, out double ssmin);
            Assert.Equal(3.0, ssmin, 12);

            x = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(1, 1), new DoubleComplex(2, 0) });
            y = new ArraySlice<DoubleComplex>(new[] { new DoubleComplex(2, 2), new DoubleComplex(4, 0) });
            LapackRoutines.O(2, x, y, out ssmin);
            Assert.Equal(0.0, ssmin, 12);
        }
    
        [Fact]
        public void RightEigenvectorsOfAQuasiTriangularMatrixSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Eigenvalue 1, and the pair 2 +- 3i from the standardized 2x2 block.
            double[,] tv = { { 1, 1, 1 }, { 0, 2, -3 }, { 0, 3, 2 } };
            var t = new Array2D<double>(3, 3);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    t[i, j] = tv[i, j];
            var vr = new Array2D<double>(3, 3);
            LapackRoutines.O(MatrixOperationSide.Right, 'A', new Array1D<bool>(3), 3, t, new Array2D<double>(1, 1), vr, 3, out int m,
                new Array1D<double>(9), out int info);
            Assert.Equal(0, info);
            Assert.Equal(3, m);
            for (int i = 0; i < 3; i++)
            {
                double tx = 0, tre = 0, tim = 0;
                for (int j = 0; j < 3; j++)
                {
                    tx += tv[i, j] * vr[j, 0];
                    tre += tv[i, j] * vr[j, 1];
                    tim += tv[i, j] * vr[j, 2];
                }
                Assert.Equal(1.0 * vr[i, 0], tx, 12);
                Assert.Equal(2.0 * vr[i, 1] - 3.0 * vr[i, 2], tre, 12);
                Assert.Equal(3.0 * vr[i, 1] + 2.0 * vr[i, 2], tim, 12);
            }
            Assert.NotEqual(0.0, vr[2, 2] * vr[2, 2] + vr[2, 1] * vr[2, 1]);
        }
    
        [Fact]
        public void DivideAndConquerEigenvectorsOfALargeTridiagonalMatrixSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Order 60 splits into subproblems that are merged through the secular equation.
            int n = 60;
            var d0 = new double[n];
            var e0 = new double[n - 1];
            for (int i = 0; i < n; i++) d0[i] = 2 + System.Math.Sin(i);
            for (int i = 0; i < n - 1; i++) e0[i] = 1 + 0.5 * System.Math.Cos(3 * i);
            var d = new Array1D<double>((double[])d0.Clone());
            var e = new Array1D<double>((double[])e0.Clone());
            var q = new Array2D<DoubleComplex>(n, n);
            for (int i = 0; i < n; i++) q[i, i] = DoubleComplex.One;
            LapackRoutines.O(n, n, d, e, q, new Array2D<DoubleComplex>(n, n), n, new Array1D<double>(1 + 4 * n + 2 * n * 6 + 3 * n * n),
                new Array1D<int>(6 + 6 * n + 5 * n * 6), out int info);
            Assert.Equal(0, info);
            for (int k = 0; k < n; k++)
            {
                if (k > 0) Assert.True(d[k - 1] <= d[k]);
                double norm2 = 0;
                for (int i = 0; i < n; i++) norm2 += DoubleComplex.Abs(q[i, k]) * DoubleComplex.Abs(q[i, k]);
                Assert.Equal(1.0, norm2, 10);
                for (int i = 0; i < n; i++)
                {
                    DoubleComplex tq = d0[i] * q[i, k];
                    if (i > 0) tq += e0[i - 1] * q[i - 1, k];
                    if (i < n - 1) tq += e0[i] * q[i + 1, k];
                    Assert.True(DoubleComplex.Abs(tq - d[k] * q[i, k]) < 1e-10);
                }
            }
        }
    
        [Fact]
        public void HermitianEigenvectorsByDivideAndConquerSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int n = 40;
            var h = new DoubleComplex[n, n];
            for (int i = 0; i < n; i++)
                for (int j = i; j < n; j++)
                {
                    h[i, j] = i == j ? new DoubleComplex(System.Math.Cos(i), 0) : new DoubleComplex(System.Math.Sin(i + 2 * j), System.Math.Cos(3 * i - j)) / (1 + j - i);
                    h[j, i] = DoubleComplex.Conjugate(h[i, j]);
                }
            var a = new Array2D<DoubleComplex>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = h[i, j];
            var w = new Array1D<double>(n);
            var work = new Array1D<DoubleComplex>(1);
            var rwork = new Array1D<double>(1);
            var iwork = new Array1D<int>(1);
            LapackRoutines.Zheevd('V', MatrixTriangle.Upper, n, a, w, work, -1, rwork, -1, iwork, -1, out int info);
            int lwork = (int)work[0].Re, lrwork = (int)rwork[0], liwork = iwork[0];
            LapackRoutines.Zheevd('V', MatrixTriangle.Upper, n, a, w, new Array1D<DoubleComplex>(lwork), lwork, new Array1D<double>(lrwork), lrwork,
                new Array1D<int>(liwork), liwork, out info);
            Assert.Equal(0, info);
            for (int k = 0; k < n; k++)
                for (int i = 0; i < n; i++)
                {
                    DoubleComplex hv = DoubleComplex.Zero;
                    for (int j = 0; j < n; j++) hv += h[i, j] * a[j, k];
                    Assert.True(DoubleComplex.Abs(hv - w[k] * a[i, k]) < 1e-10);
                }
            double norm2 = 0;
            for (int i = 0; i < n; i++) norm2 += DoubleComplex.Abs(a[i, 0]) * DoubleComplex.Abs(a[i, 0]);
            Assert.Equal(1.0, norm2, 10);
        }

        [Fact]
        public void ComplexCholeskyFactorReproducesTheHermitianMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            var h = new DoubleComplex[,] { { 4, new DoubleComplex(1, 1), 0 }, { new DoubleComplex(1, -1), 5, new DoubleComplex(0, 2) }, { 0, new DoubleComplex(0, -2), 6 } };
            var a = new Array2D<DoubleComplex>(3, 3);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    a[i, j] = h[i, j];
            LapackRoutines.Zpotrf(MatrixTriangle.Lower, 3, a, out int info);
            Assert.Equal(0, info);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j <= i; j++)
                {
                    DoubleComplex s = DoubleComplex.Zero;
                    for (int k = 0; k <= j; k++) s += a[i, k] * DoubleComplex.Conjugate(a[j, k]);
                    Assert.True(DoubleComplex.Abs(s - h[i, j]) < 1e-12);
                }
        }
    
        [Fact]
        public void EigenvalueWorkspaceQueryLeavesRoomForTheBlockedReduction()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // K(i,j) = min(i,j) + 1 of order 40 has the eigenvalues 1 / (4 sin^2((2k-1) pi / 162)).
            // Order 40 is above the crossover 32 of the tridiagonal reduction, whose blocked path
            // needs n * 32 entries beyond the 2n (symmetric) or n (Hermitian) taken before it.
            const int n = 40;
            var query = new Array1D<double>(1);
            LapackRoutines.Dsyevd('N', MatrixTriangle.Upper, n, new Array2D<double>(n, n), new Array1D<double>(n), query, -1, new Array1D<int>(1), -1, out int info);
            Assert.Equal(2 * n + n * 32, (int)query[0]);
            var cquery = new Array1D<DoubleComplex>(1);
            LapackRoutines.Zheevd('N', MatrixTriangle.Upper, n, new Array2D<DoubleComplex>(n, n), new Array1D<double>(n), cquery, -1, new Array1D<double>(1), -1, new Array1D<int>(1), -1, out info);
            Assert.Equal(n + n * 32, (int)cquery[0].Re);
            var a = new Array2D<double>(n, n);
            var h = new Array2D<DoubleComplex>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                {
                    a[i, j] = System.Math.Min(i, j) + 1;
                    // diag(e^(ik)) K diag(e^(-ik)) is Hermitian with the same eigenvalues.
                    h[i, j] = a[i, j] * new DoubleComplex(System.Math.Cos(i - j), System.Math.Sin(i - j));
                }
            int lwork = (int)query[0];
            var w = new Array1D<double>(n);
            LapackRoutines.Dsyevd('N', MatrixTriangle.Upper, n, a, w, new Array1D<double>(lwork), lwork, new Array1D<int>(1), 1, out info);
            Assert.Equal(0, info);
            lwork = (int)cquery[0].Re;
            var wh = new Array1D<double>(n);
            LapackRoutines.Zheevd('N', MatrixTriangle.Upper, n, h, wh, new Array1D<DoubleComplex>(lwork), lwork, new Array1D<double>(n), n, new Array1D<int>(1), 1, out info);
            Assert.Equal(0, info);
            for (int k = 1; k <= n; k++)
            {
                double s = System.Math.Sin((2 * k - 1) * System.Math.PI / (4 * n + 2)), expected = 1 / (4 * s * s);
                Assert.Equal(1.0, w[n - k] / expected, 10);
                Assert.Equal(1.0, wh[n - k] / expected, 10);
            }
        }
    
        [Fact]
        public void ScaledTriangularSolvesTakeTheColumnNormsTheCallerSupplies()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // A = [2 1 0; 0 4 1; 0 0 5] and b = A [1 1 1] = [3 5 5]; in the complex A the 1 above
            // the first diagonal is i, so b(0) = 2 + i, and the band form has the diagonal in row
            // 1. The off-diagonal column norms [0 1 1] are passed in: any flag but OneNorm.
            const MatrixNorm supplied = MatrixNorm.InfinityNorm;
            System.Func<Array1D<double>> norms = () => new Array1D<double>(new double[] { 0, 1, 1 });
            System.Action<int, double, double[]> check = (info, scale, x) =>
            {
                Assert.Equal(0, info);
                Assert.Equal(1.0, scale);
                foreach (var xi in x) Assert.Equal(1.0, xi, 12);
            };
            var b = new Array1D<double>(new double[] { 3, 5, 5 });
            LapackRoutines.DLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3,
                new Array2D<double>(new double[] { 2, 0, 0, 1, 4, 0, 0, 1, 5 }, 0, 3), b, out double s, norms(), out int info);
            check(info, s, new[] { b[0], b[1], b[2] });
            var z = new Array1D<DoubleComplex>(new DoubleComplex[] { new DoubleComplex(2, 1), 5, 5 });
            var i1 = new DoubleComplex(0, 1);
            ManagedLapack.ZLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3,
                new Array2D<DoubleComplex>(new DoubleComplex[] { 2, 0, 0, i1, 4, 0, 0, 1, 5 }, 0, 3), z, out s, norms(), out info);
            check(info, s, new[] { z[0].Re, z[1].Re, z[2].Re, z[0].Im + 1, z[1].Im + 1, z[2].Im + 1 });
            z = new Array1D<DoubleComplex>(new DoubleComplex[] { new DoubleComplex(2, 1), 5, 5 });
            LapackRoutines.ZLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, supplied, 3, 1,
                new Array2D<DoubleComplex>(new DoubleComplex[] { 0, 2, i1, 4, 1, 5 }, 0, 2), z, out s, norms(), out info);
            check(info, s, new[] { z[0].Re, z[1].Re, z[2].Re, z[0].Im + 1, z[1].Im + 1, z[2].Im + 1 });
        }
    
        [Fact]
        public void SymmetricEigenvectorsByDivideAndConquerSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int n = 40;
            var s = new double[n, n];
            for (int i = 0; i < n; i++)
                for (int j = i; j < n; j++)
                    s[i, j] = s[j, i] = i == j ? System.Math.Cos(i) : System.Math.Sin(i + 2 * j) / (1 + j - i);
            foreach (var uplo in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<double>(n, n);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                        a[i, j] = s[i, j];
                int lwork = 1 + 6 * n + 2 * n * n, liwork = 3 + 5 * n;
                var w = new Array1D<double>(n);
                LapackRoutines.Dsyevd('V', uplo, n, a, w, new Array1D<double>(lwork), lwork, new Array1D<int>(liwork), liwork, out int info);
                Assert.Equal(0, info);
                for (int k = 0; k < n; k++)
                {
                    double norm2 = 0;
                    for (int i = 0; i < n; i++)
                    {
                        double sv = 0;
                        for (int j = 0; j < n; j++) sv += s[i, j] * a[j, k];
                        Assert.Equal(w[k] * a[i, k], sv, 10);
                        norm2 += a[i, k] * a[i, k];
                    }
                    Assert.Equal(1.0, norm2, 10);
                }
            }
        }
    
        [Fact]
        public void LuFactorizationSolvesASmallSystem()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // A * (1, -2, 3) = (8, -11, -3); the first pivot is the 3 in the last row.
            double[,] av = { { 2, 1, 2 }, { 1, -3, -1 }, { 3, 4, 0 } };
            var a = new Array2D<double>(3, 3);
            for (int i = 0; i < 3; i++)
                for (int j = 0; j < 3; j++)
                    a[i, j] = av[i, j];
            var ipiv = new Array1D<int>(3);
            LapackRoutines.Dgetrf(3, 3, a, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(3, ipiv[0]);
            var b = new Array2D<double>(3, 1);
            b[0, 0] = 6; b[1, 0] = 4; b[2, 0] = -5;
            LapackRoutines.Dgetrs(TransposeOperation.None, 3, 1, a, ipiv, b, out info);
            Assert.Equal(0, info);
            Assert.Equal(1.0, b[0, 0], 12);
            Assert.Equal(-2.0, b[1, 0], 12);
            Assert.Equal(3.0, b[2, 0], 12);
        }

        [Fact]
        public void BidiagonalSingularValueDecompositionReproducesTheMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Order 5 goes through DLASDQ, order 40 through the divide and conquer.
            foreach (int n in new[] { 5, 40 })
            {
                var d0 = new double[n];
                var e0 = new double[n - 1];
                for (int i = 0; i < n; i++) d0[i] = 1 + System.Math.Abs(System.Math.Sin(3 * i));
                for (int i = 0; i < n - 1; i++) e0[i] = System.Math.Cos(2 * i);
                var d = new Array1D<double>((double[])d0.Clone());
                var e = new Array1D<double>((double[])e0.Clone());
                var u = new Array2D<double>(n, n);
                var vt = new Array2D<double>(n, n);
                LapackRoutines.DBDSDC(MatrixTriangle.Upper, 'I', n, d, e, u, vt, new Array1D<double>(1), new Array1D<int>(1),
                    new Array1D<double>(3 * n * n + 4 * n), new Array1D<int>(8 * n), out int info);
                Assert.Equal(0, info);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        double b = 0;
                        for (int k = 0; k < n; k++) b += u[i, k] * d[k] * vt[k, j];
                        double expected = i == j ? d0[i] : j == i + 1 ? e0[i] : 0.0;
                        Assert.Equal(expected, b, 10);
                    }
                for (int k = 1; k < n; k++) Assert.True(d[k - 1] >= d[k]);
            }
        }
    
        [Fact]
        public void GeneralEigenvectorsSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int n = 6;
            var av = new double[n, n];
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    av[i, j] = System.Math.Sin(1 + i + 3 * j) + (j == (i + 1) % n ? 2 : 0);
            var a = new Array2D<double>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = av[i, j];
            var wr = new Array1D<double>(n);
            var wi = new Array1D<double>(n);
            var vr = new Array2D<double>(n, n);
            var work = new Array1D<double>(1);
            LapackRoutines.Dgeev('N', 'V', n, a, wr, wi, new Array2D<double>(1, 1), vr, work, -1, out int info);
            int lwork = (int)work[0];
            LapackRoutines.Dgeev('N', 'V', n, a, wr, wi, new Array2D<double>(1, 1), vr, new Array1D<double>(lwork), lwork, out info);
            Assert.Equal(0, info);
            bool complexPair = false;
            for (int k = 0; k < n; k++)
            {
                // A real eigenvalue has its vector in column k; a pair (wi > 0 first) has the real
                // part in column k and the imaginary part in column k + 1.
                double[] re = new double[n], im = new double[n];
                for (int i = 0; i < n; i++)
                {
                    re[i] = vr[i, k];
                    im[i] = wi[k] > 0 ? vr[i, k + 1] : wi[k] < 0 ? -vr[i, k] : 0;
                    if (wi[k] < 0) re[i] = vr[i, k - 1];
                }
                if (wi[k] != 0) complexPair = true;
                for (int i = 0; i < n; i++)
                {
                    double sre = 0, sim = 0;
                    for (int j = 0; j < n; j++) { sre += av[i, j] * re[j]; sim += av[i, j] * im[j]; }
                    Assert.Equal(wr[k] * re[i] - wi[k] * im[i], sre, 10);
                    Assert.Equal(wr[k] * im[i] + wi[k] * re[i], sim, 10);
                }
            }
            Assert.True(complexPair);
        }

        [Fact]
        public void LeftEigenvectorsAloneNeedNoRightArray()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Real eigenvalues (5 -+ sqrt 5) / 2 and 5; y^T A = w y^T for each column y of vl.
            double[,] av = { { 2, 1, 0 }, { 1, 3, 1 }, { 0, 0, 5 } };
            for (int pass = 0; pass < 2; pass++)
            {
                var a = new Array2D<double>(3, 3);
                for (int i = 0; i < 3; i++)
                    for (int j = 0; j < 3; j++)
                        a[i, j] = av[i, j];
                var wr = new Array1D<double>(3);
                var wi = new Array1D<double>(3);
                var vl = new Array2D<double>(3, 3);
                int info;
                if (pass == 0)
                    LapackRoutines.Dgeev('V', 'N', 3, a, wr, wi, vl, new Array2D<double>(1, 1), new Array1D<double>(64), 64, out info);
                else
                    GenericLapackRoutines<double>.Geev('V', 'N', 3, a, wr, wi, vl, new Array2D<double>(1, 1), new Array1D<double>(64), 64, out info);
                Assert.Equal(0, info);
                for (int k = 0; k < 3; k++)
                    for (int i = 0; i < 3; i++)
                    {
                        double ya = 0;
                        for (int j = 0; j < 3; j++) ya += vl[j, k] * av[j, i];
                        Assert.Equal(wr[k] * vl[i, k], ya, 12);
                    }
            }
        }

        [Fact]
        public void QrFactorizationReproducesTheMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int m = 5, n = 3;
            var av = new double[m, n];
            var a = new Array2D<double>(m, n);
            for (int i = 0; i < m; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = av[i, j] = System.Math.Cos(i * n + j) + (i == j ? 3 : 0);
            var tau = new Array1D<double>(n);
            LapackRoutines.Dgeqrf(m, n, a, tau, new Array1D<double>(64 * n), 64 * n, out int info);
            Assert.Equal(0, info);
            var r = new double[n, n];
            for (int i = 0; i < n; i++)
                for (int j = i; j < n; j++)
                    r[i, j] = a[i, j];
            LapackRoutines.DORGQR(m, n, n, a, tau, new Array1D<double>(64 * n), 64 * n, out info);
            Assert.Equal(0, info);
            for (int i = 0; i < m; i++)
                for (int j = 0; j < n; j++)
                {
                    double qr = 0;
                    for (int k = 0; k <= j; k++) qr += a[i, k] * r[k, j];
                    Assert.Equal(av[i, j], qr, 12);
                }
        }
    
        [Fact]
        public void PivotedQrFactorizationReproducesThePermutedMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Order 150 runs the blocked steps (DLAQPS), the last columns the unblocked ones (DLAQP2).
            foreach (int n in new[] { 5, 150 })
            {
                int m = n + 1;
                var av = new double[m, n];
                var a = new Array2D<double>(m, n);
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                        a[i, j] = av[i, j] = System.Math.Sin(i * 7 + j * j + 0.3 * i * j);
                var jpvt = new Array1D<int>(n);
                var tau = new Array1D<double>(n);
                var work = new Array1D<double>(1);
                LapackRoutines.Dgeqp3(m, n, a, jpvt, tau, work, -1, out int info);
                int lwork = (int)work[0];
                LapackRoutines.Dgeqp3(m, n, a, jpvt, tau, new Array1D<double>(lwork), lwork, out info);
                Assert.Equal(0, info);
                var r = new double[n, n];
                for (int i = 0; i < n; i++) for (int j = i; j < n; j++) r[i, j] = a[i, j];
                LapackRoutines.DORGQR(m, n, n, a, tau, new Array1D<double>(64 * n), 64 * n, out info);
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                    {
                        double qr = 0;
                        for (int k = 0; k <= j; k++) qr += a[i, k] * r[k, j];
                        Assert.Equal(av[i, jpvt[j] - 1], qr, 10);
                    }
                for (int k = 1; k < n; k++) Assert.True(System.Math.Abs(r[k - 1, k - 1]) >= System.Math.Abs(r[k, k]) - 1e-12);
            }
        }
    
        [Fact]
        public void ComplexLuFactorizationSolvesASmallSystem()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // [1 i; 2 1] x = b for x = (2, 1 + i); the first pivot is the 2 in the second row.
            var a = new Array2D<DoubleComplex>(2, 2);
            a[0, 0] = 1; a[0, 1] = new DoubleComplex(0, 1); a[1, 0] = 2; a[1, 1] = 1;
            var x = new[] { new DoubleComplex(2, 0), new DoubleComplex(1, 1) };
            var b = new Array2D<DoubleComplex>(2, 1);
            b[0, 0] = a[0, 0] * x[0] + a[0, 1] * x[1];
            b[1, 0] = a[1, 0] * x[0] + a[1, 1] * x[1];
            var ipiv = new Array1D<int>(2);
            LapackRoutines.ZGETRF(2, 2, a, ipiv, out int info);
            Assert.Equal(0, info);
            Assert.Equal(2, ipiv[0]);
            LapackRoutines.ZGETRS(TransposeOperation.None, 2, 1, a, ipiv, b, out info);
            Assert.True(DoubleComplex.Abs(b[0, 0] - x[0]) < 1e-14);
            Assert.True(DoubleComplex.Abs(b[1, 0] - x[1]) < 1e-14);
        }
    
        [Fact]
        public void SymmetricIndefiniteFactorizationSolvesASystem()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Order 100 goes through the blocked panels (DLASYF), order 5 through DSYTF2.
            foreach (int n in new[] { 5, 100 })
                foreach (var uplo in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
                {
                    var s = new double[n, n];
                    for (int i = 0; i < n; i++)
                        for (int j = i; j < n; j++)
                            s[i, j] = s[j, i] = i == j ? System.Math.Sin(5 * i) : System.Math.Cos(i + 3 * j);
                    var a = new Array2D<double>(n, n);
                    var b = new Array2D<double>(n, 1);
                    for (int i = 0; i < n; i++)
                    {
                        for (int j = 0; j < n; j++)
                        {
                            a[i, j] = s[i, j];
                            b[i, 0] += s[i, j] * (j + 1);
                        }
                    }
                    var ipiv = new Array1D<int>(n);
                    LapackRoutines.Dsytrf(uplo, n, a, ipiv, new Array1D<double>(64 * n), 64 * n, out int info);
                    Assert.Equal(0, info);
                    LapackRoutines.Dsytrs(uplo, n, 1, a, ipiv, b, out info);
                    Assert.Equal(0, info);
                    for (int i = 0; i < n; i++)
                        Assert.Equal(i + 1.0, b[i, 0], 8);
                }
        }
    
        [Fact]
        public void BlockedHermitianIndefiniteFactorizationSolvesASystem()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Order 100 factors panels with 2 by 2 pivots, whose pivot entries the solve reads.
            int n = 100;
            foreach (var uplo in new[] { MatrixTriangle.Upper, MatrixTriangle.Lower })
            {
                var a = new Array2D<DoubleComplex>(n, n);
                var b = new Array2D<DoubleComplex>(n, 1);
                for (int i = 0; i < n; i++)
                    for (int j = 0; j < n; j++)
                    {
                        a[i, j] = i == j ? System.Math.Sin(5 * i) : System.Math.Cos(System.Math.Min(i, j) + 3 * System.Math.Max(i, j));
                        b[i, 0] += a[i, j] * (j + 1);
                    }
                var ipiv = new Array1D<int>(n);
                LapackRoutines.Zhetrf(uplo, n, a, ipiv, new Array1D<DoubleComplex>(64 * n), 64 * n, out int info);
                Assert.Equal(0, info);
                LapackRoutines.Zhetrs(uplo, n, 1, a, ipiv, b, out info);
                for (int i = 0; i < n; i++)
                    Assert.True(DoubleComplex.Abs(b[i, 0] - (i + 1)) < 1e-8);
            }
        }
    
        [Fact]
        public void SingularValueDecompositionReproducesTheMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            // Tall and wide shapes, all and leading vectors; 30 by 40 runs the divide and conquer.
            foreach (var (m, n, jobz) in new[] { (5, 3, 'A'), (3, 5, 'A'), (30, 40, 'S'), (40, 30, 'O') })
            {
                int k = System.Math.Min(m, n);
                var av = new double[m, n];
                var a = new Array2D<double>(m, n);
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                        a[i, j] = av[i, j] = System.Math.Sin(i + 2 * j + 0.5 * i * j);
                var s = new Array1D<double>(k);
                var u = new Array2D<double>(m, jobz == 'A' ? m : k);
                var vt = new Array2D<double>(jobz == 'A' ? n : k, n);
                var work = new Array1D<double>(1);
                var iwork = new Array1D<int>(8 * k);
                LapackRoutines.Dgesdd(jobz, m, n, a, s, u, vt, work, -1, iwork, out int info);
                int lwork = (int)work[0];
                LapackRoutines.Dgesdd(jobz, m, n, a, s, u, vt, new Array1D<double>(lwork), lwork, iwork, out info);
                Assert.Equal(0, info);
                var uu = jobz == 'O' ? a : u;
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                    {
                        double usv = 0;
                        for (int l = 0; l < k; l++) usv += uu[i, l] * s[l] * vt[l, j];
                        Assert.Equal(av[i, j], usv, 10);
                    }
                for (int l = 1; l < k; l++) Assert.True(s[l - 1] >= s[l]);
            }
        }
    
        [Fact]
        public void ComplexEigenvectorsSatisfyTheEigenEquation()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int n = 7;
            var av = new DoubleComplex[n, n];
            var a = new Array2D<DoubleComplex>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = av[i, j] = new DoubleComplex(System.Math.Sin(i + 2 * j), System.Math.Cos(3 * i - j));
            var w = new Array1D<DoubleComplex>(n);
            var vl = new Array2D<DoubleComplex>(n, n);
            var vr = new Array2D<DoubleComplex>(n, n);
            var work = new Array1D<DoubleComplex>(1);
            LapackRoutines.Zgeev('V', 'V', n, a, w, vl, vr, work, -1, new Array1D<double>(2 * n), out int info);
            int lwork = (int)work[0].Re;
            LapackRoutines.Zgeev('V', 'V', n, a, w, vl, vr, new Array1D<DoubleComplex>(lwork), lwork, new Array1D<double>(2 * n), out info);
            Assert.Equal(0, info);
            for (int k = 0; k < n; k++)
                for (int i = 0; i < n; i++)
                {
                    DoubleComplex av1 = DoubleComplex.Zero, va = DoubleComplex.Zero;
                    for (int j = 0; j < n; j++)
                    {
                        av1 += av[i, j] * vr[j, k];
                        va += DoubleComplex.Conjugate(vl[j, k]) * av[j, i];
                    }
                    Assert.True(DoubleComplex.Abs(av1 - w[k] * vr[i, k]) < 1e-10);
                    Assert.True(DoubleComplex.Abs(va - w[k] * DoubleComplex.Conjugate(vl[i, k])) < 1e-10);
                }
        }

        [Fact]
        public void ComplexSingularValueDecompositionReproducesTheMatrix()
        {
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            foreach (var (m, n, jobz) in new[] { (5, 3, 'A'), (3, 5, 'S') })
            {
                int k = System.Math.Min(m, n);
                var av = new DoubleComplex[m, n];
                var a = new Array2D<DoubleComplex>(m, n);
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                        a[i, j] = av[i, j] = new DoubleComplex(System.Math.Sin(i + 2 * j), System.Math.Cos(i * j));
                var s = new Array1D<double>(k);
                var u = new Array2D<DoubleComplex>(m, jobz == 'A' ? m : k);
                var vt = new Array2D<DoubleComplex>(jobz == 'A' ? n : k, n);
                var work = new Array1D<DoubleComplex>(1);
                var rwork = new Array1D<double>(k * System.Math.Max(5 * k + 7, 2 * System.Math.Max(m, n) + 2 * k + 1));
                LapackRoutines.Zgesdd(jobz, m, n, a, s, u, vt, work, -1, rwork, new Array1D<int>(8 * k), out int info);
                int lwork = (int)work[0].Re;
                LapackRoutines.Zgesdd(jobz, m, n, a, s, u, vt, new Array1D<DoubleComplex>(lwork), lwork, rwork, new Array1D<int>(8 * k), out info);
                Assert.Equal(0, info);
                for (int i = 0; i < m; i++)
                    for (int j = 0; j < n; j++)
                    {
                        DoubleComplex usv = DoubleComplex.Zero;
                        for (int l = 0; l < k; l++) usv += u[i, l] * s[l] * vt[l, j];
                        Assert.True(DoubleComplex.Abs(usv - av[i, j]) < 1e-10);
                    }
            }
        }
    
        [Fact]
        public void TransposedTriangularVectorProductsUseTheWholeTriangle()
        {
            var ops = new ManagedDoubleLinearAlgebraOperations();
            int n = 4;
            var a = new Array2D<double>(n, n);
            for (int i = 0; i < n; i++)
                for (int j = 0; j < n; j++)
                    a[i, j] = 1 + i + 2 * j;
            foreach (var tri in new[] { MatrixTriangle.Lower, MatrixTriangle.Upper })
                foreach (var diag in new[] { MatrixDiagonal.UnitDiagonal, MatrixDiagonal.NonUnitDiagonal })
                {
                    var x = new Array1D<double>(new double[] { 1, -1, 2, 3 });
                    ops.TriangularMultiplyInPlace(tri, TransposeOperation.Transpose, diag, n, a, x);
                    double[] x0 = { 1, -1, 2, 3 };
                    for (int j = 0; j < n; j++)
                    {
                        double s = 0;
                        for (int i = 0; i < n; i++)
                        {
                            bool stored = tri == MatrixTriangle.Lower ? i > j : i < j;
                            double aij = i == j ? (diag == MatrixDiagonal.UnitDiagonal ? 1 : a[i, j]) : stored ? a[i, j] : 0;
                            s += aij * x0[i];
                        }
                        Assert.Equal(s, x[j], 12);
                    }
                }
        }

        [Fact]
        public void BlockedBandLUSolvesAWideBand()
        {
            // ku > 64 and kl >= 32 select the blocked factorization; A(i, j) sits in row
            // kl + ku + i - j of the band storage, and A [1 ... 1] is the row sums.
            CoreImplementations.LinearAlgebra = new ManagedDoubleLinearAlgebraOperations();
            int n = 100, kl = 33, ku = 65, ldab = 2 * kl + ku + 1;
            var ab = new Array2D<double>(ldab, n);
            var zab = new Array2D<DoubleComplex>(ldab, n);
            var b = new Array2D<double>(n, 1);
            var zb = new Array2D<DoubleComplex>(n, 1);
            for (int j = 0; j < n; j++)
                for (int i = System.Math.Max(0, j - ku); i <= System.Math.Min(n - 1, j + kl); i++)
                {
                    double v = System.Math.Sin(3 * i + 7 * j + 1);
                    ab[kl + ku + i - j, j] = v;
                    b[i, 0] += v;
                    zab[kl + ku + i - j, j] = new DoubleComplex(v, System.Math.Cos(i - 2 * j));
                    zb[i, 0] += zab[kl + ku + i - j, j];
                }
            var ipiv = new Array1D<int>(n);
            LapackRoutines.Dgbtrf(n, n, kl, ku, ab, ipiv, out int info);
            Assert.Equal(0, info);
            LapackRoutines.Dgbtrs(TransposeOperation.None, n, kl, ku, 1, ab, ipiv, b, out info);
            for (int i = 0; i < n; i++)
                Assert.Equal(1.0, b[i, 0], 8);
            LapackRoutines.ZGBTRF(n, n, kl, ku, zab, ipiv, out info);
            Assert.Equal(0, info);
            LapackRoutines.ZGBTRS(TransposeOperation.None, n, kl, ku, 1, zab, ipiv, zb, out info);
            for (int i = 0; i < n; i++)
                Assert.True(DoubleComplex.Abs(zb[i, 0] - 1) < 1e-8);
        }
    }
}
