using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real QR factorization with column pivoting that GenericLapack calls as
    /// GenericLapackRoutines&lt;T&gt;.Geqp3 (DGEQP3 with its panel steps DLAQP2 and DLAQPS), in the form of the
    /// double ones (LapackRoutines.BidiagonalReductionAndLQ, LapackRoutines.PivotedQRAndBidiagonal).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// y := alpha op(A) x + beta y for the m by n block of a at (ai, aj) (zero-based), with x
        /// and y read along a column (or along a row when xRow, yRow); as in DGEMV, nothing is
        /// done when m or n is zero, and beta = 0 ignores what y held.
        /// </summary>
        private static void PanelGemv(bool trans, int m, int n, A alpha, Array2D<A> a, int ai, int aj,
            Array2D<A> x, int xi, int xj, bool xRow, A beta, Array2D<A> y, int yi, int yj, bool yRow)
        {
            if (m == 0 || n == 0) return;
            int leny = trans ? n : m;
            int lenx = trans ? m : n;
            var xv = new A[lenx];
            for (int k = 0; k < lenx; k++)
                xv[k] = xRow ? x[xi, xj + k] : x[xi + k, xj];
            bool zeroBeta = Operations<A>.IsZero(beta);
            for (int k = 0; k < leny; k++)
            {
                A sum = Operations<A>.Zero;
                if (trans)
                    for (int r = 0; r < m; r++) sum = Operations<A>.Add(sum, Operations<A>.Multiply(a[ai + r, aj + k], xv[r]));
                else
                    for (int c = 0; c < n; c++) sum = Operations<A>.Add(sum, Operations<A>.Multiply(a[ai + k, aj + c], xv[c]));
                A old = yRow ? y[yi, yj + k] : y[yi + k, yj];
                A value = Operations<A>.Multiply(alpha, sum);
                if (!zeroBeta) value = Operations<A>.Add(value, Operations<A>.Multiply(beta, old));
                if (yRow) y[yi, yj + k] = value;
                else y[yi + k, yj] = value;
            }
        }

        // The partial norm downdate factor of LAPACK Working Note 176: max(0, 1 - (|x| / vn)^2).
        private static A NormDowndate(A x, A vn)
        {
            A ratio = Operations<A>.Divide(Operations<A>.Abs(x), vn);
            return Operations<A>.Max(Operations<A>.Zero, Operations<A>.Multiply(Operations<A>.Add(Operations<A>.One, ratio), Operations<A>.Subtract(Operations<A>.One, ratio)));
        }

        /// <summary>
        /// DLAQP2: the QR factorization with column pivoting of rows offset+1..m of the m by n
        /// matrix a, one column at a time; jpvt records the permutation, vn1 and vn2 hold the
        /// partial and exact column norms, work n entries.
        /// </summary>
        public static void DLAQP2(int m, int n, int offset, Array2D<A> a, Array1D<int> jpvt, Array1D<A> tau,
            Array1D<A> vn1, Array1D<A> vn2, Array1D<A> work)
        {
            var blas = CoreImplementations<A>.Blas;
            int mn = Math.Min(m - offset, n);
            A tol3z = Operations<A>.Sqrt(GenericLapackRoutines<A>.DLAMCH('E'));
            // Indices below are one-based: A(i, j) is a[i - 1, j - 1].
            for (int i = 1; i <= mn; i++)
            {
                int offpi = offset + i;
                int pvt = (i - 1) + blas.AbsoluteMaxIndex(n - i + 1, vn1.From(i - 1)) + 1;
                if (pvt != i)
                {
                    blas.Swap(m, a.Column(pvt - 1), a.Column(i - 1));
                    int itemp = jpvt[pvt - 1];
                    jpvt[pvt - 1] = jpvt[i - 1];
                    jpvt[i - 1] = itemp;
                    vn1[pvt - 1] = vn1[i - 1];
                    vn2[pvt - 1] = vn2[i - 1];
                }
                A alpha = a[offpi - 1, i - 1];
                A taui;
                if (offpi < m)
                    GenericLapackRoutines<A>.O(m - offpi + 1, ref alpha, a.ColumnFrom(offpi, i - 1), out taui);
                else
                    GenericLapackRoutines<A>.O(1, ref alpha, a.ColumnFrom(m - 1, i - 1), out taui);
                a[offpi - 1, i - 1] = alpha;
                tau[i - 1] = taui;
                if (i < n)
                {
                    A aii = a[offpi - 1, i - 1];
                    a[offpi - 1, i - 1] = Operations<A>.One;
                    GenericLapackRoutines<A>.O(MatrixOperationSide.Left, m - offpi + 1, n - i, a.ColumnFrom(offpi - 1, i - 1), taui, a.From(offpi - 1, i), work);
                    a[offpi - 1, i - 1] = aii;
                }
                for (int j = i + 1; j <= n; j++)
                {
                    if (Operations<A>.IsZero(vn1[j - 1])) continue;
                    A temp = NormDowndate(a[offpi - 1, j - 1], vn1[j - 1]);
                    A ratio = Operations<A>.Divide(vn1[j - 1], vn2[j - 1]);
                    A temp2 = Operations<A>.Multiply(temp, Operations<A>.Multiply(ratio, ratio));
                    if (Operations<A>.LessThanOrEqual(temp2, tol3z))
                    {
                        if (offpi < m)
                        {
                            vn1[j - 1] = blas.TwoNorm(m - offpi, a.ColumnFrom(offpi, j - 1));
                            vn2[j - 1] = vn1[j - 1];
                        }
                        else
                        {
                            vn1[j - 1] = Operations<A>.Zero;
                            vn2[j - 1] = Operations<A>.Zero;
                        }
                    }
                    else
                        vn1[j - 1] = Operations<A>.Multiply(vn1[j - 1], Operations<A>.Sqrt(temp));
                }
            }
        }

        /// <summary>
        /// DLAQPS: nb steps (kb returns how many were done) of the QR factorization with column
        /// pivoting of rows offset+1..m of a, in blocked form: f (n by nb) holds what the update
        /// of the rest needs; columns whose norm estimate became unreliable stop the block and
        /// have their norms recomputed.
        /// </summary>
        public static void DLAQPS(int m, int n, int offset, int nb, out int kb, Array2D<A> a, Array1D<int> jpvt,
            Array1D<A> tau, Array1D<A> vn1, Array1D<A> vn2, Array1D<A> auxv, Array2D<A> f)
        {
            var blas = CoreImplementations<A>.Blas;
            A one = Operations<A>.One, minusOne = Operations<A>.MinusOne, zero = Operations<A>.Zero;
            int lastrk = Math.Min(m, n + offset);
            int lsticc = 0;
            int k = 0;
            A tol3z = Operations<A>.Sqrt(GenericLapackRoutines<A>.DLAMCH('E'));
            int rk;
            var aux = auxv.AsArray2DFrom(0, Math.Max(1, nb));
            // Indices below are one-based.
            while (k < nb && lsticc == 0)
            {
                k = k + 1;
                rk = offset + k;
                int pvt = (k - 1) + blas.AbsoluteMaxIndex(n - k + 1, vn1.From(k - 1)) + 1;
                if (pvt != k)
                {
                    blas.Swap(m, a.Column(pvt - 1), a.Column(k - 1));
                    blas.Swap(k - 1, f.Row(pvt - 1), f.Row(k - 1));
                    int itemp = jpvt[pvt - 1];
                    jpvt[pvt - 1] = jpvt[k - 1];
                    jpvt[k - 1] = itemp;
                    vn1[pvt - 1] = vn1[k - 1];
                    vn2[pvt - 1] = vn2[k - 1];
                }
                // a(rk:m, k) -= a(rk:m, 1:k-1) f(k, 1:k-1)'.
                if (k > 1)
                    PanelGemv(false, m - rk + 1, k - 1, minusOne, a, rk - 1, 0, f, k - 1, 0, true, one, a, rk - 1, k - 1, false);
                A alpha = a[rk - 1, k - 1];
                A tauk;
                if (rk < m)
                    GenericLapackRoutines<A>.O(m - rk + 1, ref alpha, a.ColumnFrom(rk, k - 1), out tauk);
                else
                    GenericLapackRoutines<A>.O(1, ref alpha, a.ColumnFrom(rk - 1, k - 1), out tauk);
                a[rk - 1, k - 1] = alpha;
                tau[k - 1] = tauk;
                A akk = a[rk - 1, k - 1];
                a[rk - 1, k - 1] = one;
                // f(k+1:n, k) = tau(k) a(rk:m, k+1:n)' a(rk:m, k).
                if (k < n)
                    PanelGemv(true, m - rk + 1, n - k, tauk, a, rk - 1, k, a, rk - 1, k - 1, false, zero, f, k, k - 1, false);
                for (int j = 1; j <= k; j++)
                    f[j - 1, k - 1] = zero;
                // f(1:n, k) -= tau(k) f(1:n, 1:k-1) a(rk:m, 1:k-1)' a(rk:m, k).
                if (k > 1)
                {
                    PanelGemv(true, m - rk + 1, k - 1, Operations<A>.Negate(tauk), a, rk - 1, 0, a, rk - 1, k - 1, false, zero, aux, 0, 0, false);
                    PanelGemv(false, n, k - 1, one, f, 0, 0, aux, 0, 0, false, one, f, 0, k - 1, false);
                }
                // a(rk, k+1:n) -= a(rk, 1:k) f(k+1:n, 1:k)'.
                if (k < n)
                    PanelGemv(false, n - k, k, minusOne, f, k, 0, a, rk - 1, 0, true, one, a, rk - 1, k, true);
                if (rk < lastrk)
                {
                    for (int j = k + 1; j <= n; j++)
                    {
                        if (Operations<A>.IsZero(vn1[j - 1])) continue;
                        A temp = NormDowndate(a[rk - 1, j - 1], vn1[j - 1]);
                        A ratio = Operations<A>.Divide(vn1[j - 1], vn2[j - 1]);
                        A temp2 = Operations<A>.Multiply(temp, Operations<A>.Multiply(ratio, ratio));
                        if (Operations<A>.LessThanOrEqual(temp2, tol3z))
                        {
                            // vn2 keeps the link to the previous difficult column.
                            vn2[j - 1] = Operations<A>.FromInt32(lsticc);
                            lsticc = j;
                        }
                        else
                            vn1[j - 1] = Operations<A>.Multiply(vn1[j - 1], Operations<A>.Sqrt(temp));
                    }
                }
                a[rk - 1, k - 1] = akk;
            }
            kb = k;
            rk = offset + kb;
            // a(rk+1:m, kb+1:n) -= a(rk+1:m, 1:kb) f(kb+1:n, 1:kb)'.
            if (kb < Math.Min(n, m - offset) && m - rk > 0 && n - kb > 0)
                blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, m - rk, n - kb, kb, minusOne,
                    a.From(rk, 0), f.From(kb, 0), one, a.From(rk, kb));
            while (lsticc > 0)
            {
                int itemp = Operations<A>.ToInt32(vn2[lsticc - 1]);
                vn1[lsticc - 1] = blas.TwoNorm(m - rk, a.ColumnFrom(rk, lsticc - 1));
                vn2[lsticc - 1] = vn1[lsticc - 1];
                lsticc = itemp;
            }
        }

        /// <summary>
        /// DGEQP3: A*P = Q*R with column pivoting, blocked (DLAQPS) with DLAQP2 for the rest.
        /// Columns with jpvt[j] != 0 are moved to the front and factored first; on return
        /// jpvt[j] = k (1-based) means column j of A*P was column k of A. lwork = -1 asks for the
        /// optimal size in work[0].
        /// </summary>
        public static void Geqp3(int m, int n, Array2D<A> a, Array1D<int> jpvt, Array1D<A> tau, Array1D<A> work, int lwork, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            info = 0;
            bool lquery = lwork == -1;
            int minmn = 0, iws = 0, lwkopt, nb = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info == 0)
            {
                minmn = Math.Min(m, n);
                if (minmn == 0)
                {
                    iws = 1;
                    lwkopt = 1;
                }
                else
                {
                    iws = 3 * n + 1;
                    nb = GenericLapackRoutines<A>.Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
                    lwkopt = 2 * n + (n + 1) * nb;
                }
                work[0] = Operations<A>.FromInt32(lwkopt);
                if (!(lwork >= iws || lquery)) info = -8;
            }
            if (info != 0)
            {
                blas.XERBLA("DGEQP3", -info);
                return;
            }
            if (lquery || minmn == 0) return;
            // Move the initial (fixed) columns up front.
            int nfxd = 0;
            for (int j = 0; j < n; j++)
            {
                if (jpvt[j] != 0)
                {
                    if (j != nfxd)
                    {
                        blas.Swap(m, a.Column(j), a.Column(nfxd));
                        jpvt[j] = jpvt[nfxd];
                        jpvt[nfxd] = j + 1;
                    }
                    else
                        jpvt[j] = j + 1;
                    nfxd++;
                }
                else
                    jpvt[j] = j + 1;
            }
            if (nfxd > 0)
            {
                int na = Math.Min(m, nfxd);
                Geqrf(m, na, a, tau, work, lwork, out info);
                iws = Math.Max(iws, Operations<A>.ToInt32(work[0]));
                if (na < n)
                {
                    GenericLapackRoutines<A>.DORMQR(MatrixOperationSide.Left, TransposeOperation.Transpose, m, n - na, na, a, tau, a.From(0, na), work, lwork, out info);
                    iws = Math.Max(iws, Operations<A>.ToInt32(work[0]));
                }
            }
            if (nfxd < minmn)
            {
                int sm = m - nfxd, sn = n - nfxd, sminmn = minmn - nfxd;
                nb = GenericLapackRoutines<A>.Ilaenv(1, "DGEQRF", " ", sm, sn, -1, -1);
                int nbmin = 2, nx = 0;
                if (nb > 1 && nb < sminmn)
                {
                    nx = Math.Max(0, GenericLapackRoutines<A>.Ilaenv(3, "DGEQRF", " ", sm, sn, -1, -1));
                    if (nx < sminmn)
                    {
                        int minws = 2 * sn + (sn + 1) * nb;
                        iws = Math.Max(iws, minws);
                        if (lwork < minws)
                        {
                            nb = (lwork - 2 * sn) / (sn + 1);
                            nbmin = Math.Max(2, GenericLapackRoutines<A>.Ilaenv(2, "DGEQRF", " ", sm, sn, -1, -1));
                        }
                    }
                }
                // Column norms of the free columns.
                for (int j = nfxd; j < n; j++)
                {
                    work[j] = blas.TwoNorm(sm, a.ColumnFrom(nfxd, j));
                    work[n + j] = work[j];
                }
                int jj = nfxd;
                if (nb >= nbmin && nb < sminmn && nx < sminmn)
                {
                    int topbmn = minmn - nx;
                    while (jj < topbmn)
                    {
                        int jb = Math.Min(nb, topbmn - jj);
                        int fjb;
                        GenericLapackRoutines<A>.DLAQPS(m, n - jj, jj, jb, out fjb, a.From(0, jj), jpvt.From(jj), tau.From(jj), work.From(jj),
                            work.From(n + jj), work.From(2 * n), work.AsArray2DFrom(2 * n + jb, n - jj));
                        jj += fjb;
                    }
                }
                if (jj < minmn)
                    GenericLapackRoutines<A>.DLAQP2(m, n - jj, jj, a.From(0, jj), jpvt.From(jj), tau.From(jj), work.From(jj), work.From(n + jj), work.From(2 * n));
            }
            work[0] = Operations<A>.FromInt32(iws);
        }
    }
}
