using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZGETF2: LU factorization A = P * L * U of the complex m by n matrix a with partial
        /// pivoting, unblocked. ipiv holds one-based pivot rows; info &gt; 0 is the one-based index
        /// of the first exactly zero pivot, after which the factorization is still completed.
        /// </summary>
        public static void ZGETF2(int m, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("ZGETF2", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            double sfmin = DLAMCH('S');
            for (int j = 0; j < Math.Min(m, n); j++)
            {
                int jp = j + ops.AbsoluteMaxIndex(m - j, a.ColumnFrom(j, j));
                ipiv[j] = jp + 1;
                if (a[jp, j] != DoubleComplex.Zero)
                {
                    if (jp != j) ops.Swap(n, a.Row(j), a.Row(jp));
                    if (j < m - 1)
                    {
                        if (DoubleComplex.Abs(a[j, j]) >= sfmin)
                        {
                            ops.MultiplyInPlace(m - j - 1, DoubleComplex.One / a[j, j], a.ColumnFrom(j + 1, j));
                        }
                        else
                        {
                            for (int i = j + 1; i < m; i++)
                                a[i, j] = a[i, j] / a[j, j];
                        }
                    }
                }
                else if (info == 0)
                {
                    info = j + 1;
                }
                if (j < Math.Min(m, n) - 1)
                    ops.RankUpdate(m - j - 1, n - j - 1, -DoubleComplex.One, a.ColumnFrom(j + 1, j), a.RowFrom(j, j + 1), a.From(j + 1, j + 1));
            }
        }

        /// <summary>
        /// ZGETRF: LU factorization A = P * L * U of the complex m by n matrix a with partial
        /// pivoting, blocked.
        /// </summary>
        public static void ZGETRF(int m, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("ZGETRF", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            int nb = Ilaenv(1, "ZGETRF", " ", m, n, -1, -1);
            int mn = Math.Min(m, n);
            if (nb <= 1 || nb >= mn)
            {
                ZGETF2(m, n, a, ipiv, out info);
                return;
            }
            for (int j = 0; j < mn; j += nb)
            {
                int jb = Math.Min(mn - j, nb);
                int iinfo;
                ZGETF2(m - j, jb, a.From(j, j), ipiv.From(j), out iinfo);
                if (info == 0 && iinfo > 0) info = iinfo + j;
                for (int i = j; i < Math.Min(m, j + jb); i++)
                    ipiv[i] = j + ipiv[i];
                GenericLapackRoutines<DoubleComplex>.O(j, a, j + 1, j + jb, ipiv, 1);
                if (j + jb < n)
                {
                    GenericLapackRoutines<DoubleComplex>.O(n - j - jb, a.From(0, j + jb), j + 1, j + jb, ipiv, 1);
                    ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, n - j - jb, DoubleComplex.One, a.From(j, j), a.From(j, j + jb));
                    if (j + jb < m)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - j - jb, n - j - jb, jb, -DoubleComplex.One, a.From(j + jb, j), a.From(j, j + jb), DoubleComplex.One, a.From(j + jb, j + jb));
                }
            }
        }

        /// <summary>
        /// ZGETRS: solves A * X = B, A' * X = B or A^H * X = B with the factorization from ZGETRF;
        /// b is overwritten by X.
        /// </summary>
        public static void ZGETRS(TransposeOperation trans, int n, int nrhs, Array2D<DoubleComplex> a, Array1D<int> ipiv, Array2D<DoubleComplex> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool notran = trans == TransposeOperation.None;
            info = 0;
            if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                ops.XERBLA("ZGETRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            if (notran)
            {
                GenericLapackRoutines<DoubleComplex>.O(nrhs, b, 1, n, ipiv, 1);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
            }
            else
            {
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, trans, MatrixDiagonal.UnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                GenericLapackRoutines<DoubleComplex>.O(nrhs, b, 1, n, ipiv, -1);
            }
        }
        /// <summary>
        /// ZGETRI: replaces the factorization from ZGETRF in a by the inverse of the matrix.
        /// work needs lwork &gt;= n entries (n * block size for the blocked form); lwork = -1 only
        /// returns the optimal size in work[0].
        /// </summary>
        public static void ZGETRI(int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            int nb = Ilaenv(1, "ZGETRI", " ", n, -1, -1, -1);
            work[0] = new DoubleComplex(n * nb, 0.0);
            bool query = lwork == -1;
            if (n < 0) info = -1;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -3;
            else if (lwork < Math.Max(1, n) && !query) info = -6;
            if (info != 0)
            {
                ops.XERBLA("ZGETRI", -info);
                return;
            }
            if (query || n == 0) return;
            // Invert U; a singular U leaves info > 0 and nothing more is done.
            Ztrtri(MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
            if (info > 0) return;
            int nbmin = 2;
            int ldwork = n;
            int iws;
            if (nb > 1 && nb < n)
            {
                iws = Math.Max(ldwork * nb, 1);
                if (lwork < iws)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "ZGETRI", " ", n, -1, -1, -1));
                }
            }
            else
            {
                iws = n;
            }
            // Solve inv(A) * L = inv(U) for inv(A).
            if (nb < nbmin || nb >= n)
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    for (int i = j + 1; i < n; i++)
                    {
                        work[i] = a[i, j];
                        a[i, j] = DoubleComplex.Zero;
                    }
                    if (j < n - 1)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, n, n - j - 1, -DoubleComplex.One, a.From(0, j + 1), work.From(j + 1), DoubleComplex.One, a.Column(j));
                }
            }
            else
            {
                int nn = ((n - 1) / nb) * nb;
                for (int j = nn; j >= 0; j -= nb)
                {
                    int jb = Math.Min(nb, n - j);
                    for (int jj = j; jj < j + jb; jj++)
                    {
                        for (int i = jj + 1; i < n; i++)
                        {
                            work[i + (jj - j) * ldwork] = a[i, jj];
                            a[i, jj] = DoubleComplex.Zero;
                        }
                    }
                    if (j + jb < n)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n, jb, n - j - jb, -DoubleComplex.One, a.From(0, j + jb), work.AsArray2DFrom(j + jb, ldwork), DoubleComplex.One, a.From(0, j));
                    ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, jb, DoubleComplex.One, work.AsArray2DFrom(j, ldwork), a.From(0, j));
                }
            }
            // Undo the row interchanges of the factorization as column interchanges.
            for (int j = n - 2; j >= 0; j--)
            {
                int jp = ipiv[j] - 1;
                if (jp != j) ops.Swap(n, a.Column(j), a.Column(jp));
            }
            work[0] = new DoubleComplex(iws, 0.0);
        }

        /// <summary>
        /// ZGECON: estimates the reciprocal condition number, in the one or infinity norm, of the
        /// matrix whose factorization from ZGETRF is in a and whose norm is anorm. work needs 2n
        /// entries and rwork 2n.
        /// </summary>
        public static void ZGECON(MatrixNorm norm, int n, Array2D<DoubleComplex> a, double anorm, out double rcond, Array1D<DoubleComplex> work, Array1D<double> rwork, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool onenrm = norm == MatrixNorm.OneNorm;
            rcond = 0.0;
            info = 0;
            if (!onenrm && norm != MatrixNorm.InfinityNorm) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            else if (anorm < 0.0) info = -5;
            if (info != 0)
            {
                ops.XERBLA("ZGECON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = 1.0;
                return;
            }
            if (anorm == 0.0) return;
            double smlnum = DLAMCH('S');
            double ainvnm = 0.0;
            int kase1 = onenrm ? 1 : 2;
            int kase = 0;
            var isave = new Array1D<int>(3);
            while (true)
            {
                ZLACN2(n, work.From(n), work, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                double sl, su;
                if (kase == kase1)
                {
                    // Multiply by inv(L), then by inv(U).
                    ZLATRS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, rwork, out info);
                    ZLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, rwork.From(n), out info);
                }
                else
                {
                    // Multiply by inv(U^H), then by inv(L^H).
                    ZLATRS(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, rwork.From(n), out info);
                    ZLATRS(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, rwork, out info);
                }
                double scale = sl * su;
                if (scale != 1.0)
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (scale < Cabs1(work[ix]) * smlnum || scale == 0.0) return;
                    ZDRSCL(n, scale, work);
                }
            }
            if (ainvnm != 0.0)
                rcond = (1.0 / ainvnm) / anorm;
        }

        /// <summary>
        /// ZGBTRS: solves A * X = B, A' * X = B or A^H * X = B with the band factorization from
        /// ZGBTRF (kl sub- and ku super-diagonals); b is overwritten by X.
        /// </summary>
        public static void ZGBTRS(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<DoubleComplex> ab, Array1D<int> ipiv, Array2D<DoubleComplex> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool notran = trans == TransposeOperation.None;
            info = 0;
            if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (kl < 0) info = -3;
            else if (ku < 0) info = -4;
            else if (nrhs < 0) info = -5;
            else if (ab.LeadingDimension < 2 * kl + ku + 1) info = -7;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -10;
            if (info != 0)
            {
                ops.XERBLA("ZGBTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            int kd = ku + kl;
            bool lnoti = kl > 0;
            if (notran)
            {
                // Solve L * X = B, applying the interchanges as they happened.
                if (lnoti)
                {
                    for (int j = 0; j < n - 1; j++)
                    {
                        int lm = Math.Min(kl, n - j - 1);
                        int l = ipiv[j] - 1;
                        if (l != j) ops.Swap(nrhs, b.Row(l), b.Row(j));
                        ops.RankUpdate(lm, nrhs, -DoubleComplex.One, ab.ColumnFrom(kd + 1, j), b.Row(j), b.From(j + 1, 0));
                    }
                }
                for (int i = 0; i < nrhs; i++)
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, b.Column(i));
            }
            else
            {
                for (int i = 0; i < nrhs; i++)
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, b.Column(i));
                if (lnoti)
                {
                    for (int j = n - 2; j >= 0; j--)
                    {
                        int lm = Math.Min(kl, n - j - 1);
                        if (trans == TransposeOperation.ConjugateTranspose)
                        {
                            ZLACGV(nrhs, b.Row(j));
                            ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, lm, nrhs, -DoubleComplex.One, b.From(j + 1, 0), ab.ColumnFrom(kd + 1, j), DoubleComplex.One, b.Row(j));
                            ZLACGV(nrhs, b.Row(j));
                        }
                        else
                        {
                            ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, lm, nrhs, -DoubleComplex.One, b.From(j + 1, 0), ab.ColumnFrom(kd + 1, j), DoubleComplex.One, b.Row(j));
                        }
                        int l = ipiv[j] - 1;
                        if (l != j) ops.Swap(nrhs, b.Row(l), b.Row(j));
                    }
                }
            }
        }
    }
}
