using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex drivers that ManagedLapack calls: the eigenproblem ZGEEV (balancing ZGEBAL and
    /// ZGEBAK, the Hessenberg reduction ZGEHRD/ZGEHD2, the Hessenberg QR ZHSEQR over ZLAHQR)
    /// and the singular value decomposition ZGESDD (the bidiagonal reduction ZGEBRD/ZGEBD2).
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZGEBAL: balances the complex matrix a: job 'P' permutes rows and columns to isolate
        /// eigenvalues (ilo and ihi then bound the rest, one-based), 'S' scales rows and columns
        /// to make their norms comparable, 'B' does both, 'N' neither. scale records the
        /// permutations and the scaling factors.
        /// </summary>
        public static void ZGEBAL(char job, int n, Array2D<DoubleComplex> a, out int ilo, out int ihi, Array1D<double> scale, out int info)
        {
            const double sclfac = 2.0, factor = 0.95;
            info = 0;
            ilo = 1;
            ihi = n;
            if (job != 'N' && job != 'P' && job != 'S' && job != 'B')
                info = -1;
            else if (n < 0)
                info = -2;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -4;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEBAL", -info);
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int k = 1, l = n;
            if (n == 0) goto Done;
            if (job == 'N')
            {
                for (int i = 0; i < n; i++) scale[i] = 1.0;
                goto Done;
            }
            if (job != 'S')
            {
                // Permutations: rows isolating an eigenvalue go to the bottom, columns to the left.
                // Indices below are one-based.
                bool found = true;
                while (found && l >= 1)
                {
                    found = false;
                    for (int j = l; j >= 1; j--)
                    {
                        bool isolated = true;
                        for (int i = 1; i <= l; i++)
                        {
                            if (i == j) continue;
                            if (a[j - 1, i - 1].Re != 0.0 || a[j - 1, i - 1].Im != 0.0) { isolated = false; break; }
                        }
                        if (isolated)
                        {
                            ExchangeForBalance(scale, j, l, k, l, n, a, ops);
                            if (l == 1) goto Done;
                            l = l - 1;
                            found = true;
                            break;
                        }
                    }
                }
                found = true;
                while (found)
                {
                    found = false;
                    for (int j = k; j <= l; j++)
                    {
                        bool isolated = true;
                        for (int i = k; i <= l; i++)
                        {
                            if (i == j) continue;
                            if (a[i - 1, j - 1].Re != 0.0 || a[i - 1, j - 1].Im != 0.0) { isolated = false; break; }
                        }
                        if (isolated)
                        {
                            ExchangeForBalance(scale, j, k, k, l, n, a, ops);
                            k = k + 1;
                            found = true;
                            break;
                        }
                    }
                }
            }
            for (int i = k; i <= l; i++) scale[i - 1] = 1.0;
            if (job == 'P') goto Done;

            // Balance the submatrix in rows k to l, iterating until the norms stop improving.
            double sfmin1 = DLAMCH('S') / DLAMCH('P');
            double sfmax1 = 1.0 / sfmin1;
            double sfmin2 = sfmin1 * sclfac;
            double sfmax2 = 1.0 / sfmin2;
            bool noconv = true;
            while (noconv)
            {
                noconv = false;
                for (int i = k; i <= l; i++)
                {
                    double c = ops.TwoNorm(l - k + 1, a.ColumnFrom(k - 1, i - 1));
                    double r = ops.TwoNorm(l - k + 1, a.RowFrom(i - 1, k - 1));
                    int ica = ops.AbsoluteMaxIndex(l, a.Column(i - 1));
                    double ca = DoubleComplex.Abs(a[ica, i - 1]);
                    int ira = ops.AbsoluteMaxIndex(n - k + 1, a.RowFrom(i - 1, k - 1));
                    double ra = DoubleComplex.Abs(a[i - 1, ira + k - 1]);

                    // Guard against zero c or r due to underflow.
                    if (c == 0.0 || r == 0.0) continue;
                    double g = r / sclfac;
                    double f = 1.0;
                    double s = c + r;
                    while (!(c >= g || Math.Max(f, Math.Max(c, ca)) >= sfmax2 || Math.Min(r, Math.Min(g, ra)) <= sfmin2))
                    {
                        if (double.IsNaN(c + f + ca + r + g + ra))
                        {
                            // A NaN: give up.
                            info = -3;
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEBAL", -info);
                            return;
                        }
                        f *= sclfac;
                        c *= sclfac;
                        ca *= sclfac;
                        r /= sclfac;
                        g /= sclfac;
                        ra /= sclfac;
                    }
                    g = c / sclfac;
                    while (!(g < r || Math.Max(r, ra) >= sfmax2 || Math.Min(Math.Min(f, c), Math.Min(g, ca)) <= sfmin2))
                    {
                        f /= sclfac;
                        c /= sclfac;
                        g /= sclfac;
                        ca /= sclfac;
                        r *= sclfac;
                        ra *= sclfac;
                    }

                    // Now balance.
                    if (c + r >= factor * s) continue;
                    if (f < 1.0 && scale[i - 1] < 1.0)
                    {
                        if (f * scale[i - 1] <= sfmin1) continue;
                    }
                    if (f > 1.0 && scale[i - 1] > 1.0)
                    {
                        if (scale[i - 1] >= sfmax1 / f) continue;
                    }
                    g = 1.0 / f;
                    scale[i - 1] = scale[i - 1] * f;
                    noconv = true;
                    ops.MultiplyInPlace(n - k + 1, g, a.RowFrom(i - 1, k - 1));
                    ops.MultiplyInPlace(l, f, a.Column(i - 1));
                }
            }

        Done:
            ilo = k;
            ihi = l;
        }

        /// <summary>
        /// ZGEBAL's exchange of row and column j with m (one-based), recorded in scale(m).
        /// </summary>
        private static void ExchangeForBalance(Array1D<double> scale, int j, int m, int k, int l, int n,
            Array2D<DoubleComplex> a, Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex> ops)
        {
            scale[m - 1] = j;
            if (j == m) return;
            ops.Swap(l, a.Column(j - 1), a.Column(m - 1));
            ops.Swap(n - k + 1, a.RowFrom(j - 1, k - 1), a.RowFrom(m - 1, k - 1));
        }

        /// <summary>
        /// ZGEBAK: transforms the eigenvectors v (m columns) of the balanced matrix back to those
        /// of the original one (side 'R' right, 'L' left eigenvectors), undoing ZGEBAL.
        /// </summary>
        public static void ZGEBAK(char job, char side, int n, int ilo, int ihi, Array1D<double> scale, int m,
            Array2D<DoubleComplex> v, out int info)
        {
            info = 0;
            bool rightv = side == 'R';
            bool leftv = side == 'L';
            if (job != 'N' && job != 'P' && job != 'S' && job != 'B')
                info = -1;
            else if (!rightv && !leftv)
                info = -2;
            else if (n < 0)
                info = -3;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -4;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -5;
            else if (m < 0)
                info = -7;
            else if (v.LeadingDimension < Math.Max(1, n))
                info = -9;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEBAK", -info);
                return;
            }
            if (n == 0 || m == 0 || job == 'N') return;
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;

            // Backward balance.
            if (ilo != ihi && (job == 'S' || job == 'B'))
            {
                for (int i = ilo; i <= ihi; i++)
                {
                    double s = rightv ? scale[i - 1] : 1.0 / scale[i - 1];
                    ops.MultiplyInPlace(m, s, v.Row(i - 1));
                }
            }

            // Backward permutation.
            if (job == 'P' || job == 'B')
            {
                for (int ii = 1; ii <= n; ii++)
                {
                    int i = ii;
                    if (i >= ilo && i <= ihi) continue;
                    if (i < ilo) i = ilo - ii;
                    int k = (int)scale[i - 1];
                    if (k == i) continue;
                    ops.Swap(m, v.Row(i - 1), v.Row(k - 1));
                }
            }
        }

        /// <summary>
        /// ZGEHRD: reduces rows and columns ilo..ihi (one-based) of the complex matrix a to upper
        /// Hessenberg form Q^H A Q, Q stored as reflectors below the subdiagonal with tau. The
        /// reduction is done column by column (ZGEHD2).
        /// </summary>
        public static void ZGEHRD(int n, int ilo, int ihi, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau,
            Array1D<DoubleComplex> work, int lwork, out int info)
        {
            info = 0;
            bool lquery = lwork == -1;
            if (n < 0)
                info = -1;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -2;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -3;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -5;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -8;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEHRD", -info);
                return;
            }
            work[0] = new DoubleComplex(Math.Max(1, n));
            if (lquery) return;

            // Entries 1..ilo-1 and ihi..n-1 of tau are zero.
            for (int i = 1; i <= ilo - 1; i++)
                tau[i - 1] = DoubleComplex.Zero;
            for (int i = Math.Max(1, ihi); i <= n - 1; i++)
                tau[i - 1] = DoubleComplex.Zero;
            if (ihi - ilo + 1 <= 1) return;

            // ZGEHD2.
            for (int i = ilo; i <= ihi - 1; i++)
            {
                // The reflector H(i) that annihilates a(i+2:ihi, i).
                DoubleComplex alpha = a[i, i - 1];
                ManagedLapack.ZLARFG(ihi - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, n) - 1, i - 1), out DoubleComplex taui);
                tau[i - 1] = taui;
                a[i, i - 1] = DoubleComplex.One;
                // Apply H(i) to a(1:ihi, i+1:ihi) from the right and H(i)^H to a(i+1:ihi, i+1:n)
                // from the left.
                ManagedLapack.ZLARF(MatrixOperationSide.Right, ihi, ihi - i, a.ColumnFrom(i, i - 1), taui, a.From(0, i), work);
                ManagedLapack.ZLARF(MatrixOperationSide.Left, ihi - i, n - i, a.ColumnFrom(i, i - 1), DoubleComplex.Conjugate(taui), a.From(i, i), work);
                a[i, i - 1] = alpha;
            }
            work[0] = new DoubleComplex(Math.Max(1, n));
        }

        /// <summary>
        /// ZHSEQR: the eigenvalues w of the complex upper Hessenberg matrix h and, for job 'S',
        /// its Schur form T in h; with compz 'I' z becomes the unitary matrix of Schur vectors,
        /// with 'V' the incoming z is multiplied by it. The small bulge multishift QR is not in
        /// the build: the single-shift QR of ZLAHQR serves every order. info &gt; 0: the
        /// eigenvalues info+1..ihi converged, the others did not.
        /// </summary>
        public static void ZHSEQR(char job, char compz, int n, int ilo, int ihi, Array2D<DoubleComplex> h,
            Array1D<DoubleComplex> w, Array2D<DoubleComplex> z, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            bool wantt = job == 'S';
            bool initz = compz == 'I';
            bool wantz = initz || compz == 'V';
            work[0] = new DoubleComplex(Math.Max(1, n));
            bool lquery = lwork == -1;
            info = 0;
            if (job != 'E' && !wantt)
                info = -1;
            else if (compz != 'N' && !wantz)
                info = -2;
            else if (n < 0)
                info = -3;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -4;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -5;
            else if (h.LeadingDimension < Math.Max(1, n))
                info = -7;
            else if (z.LeadingDimension < 1 || (wantz && z.LeadingDimension < Math.Max(1, n)))
                info = -10;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -12;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZHSEQR", -info);
                return;
            }
            if (n == 0 || lquery) return;

            // Eigenvalues isolated by ZGEBAL.
            for (int i = 1; i <= ilo - 1; i++)
                w[i - 1] = h[i - 1, i - 1];
            for (int i = ihi + 1; i <= n; i++)
                w[i - 1] = h[i - 1, i - 1];
            if (initz) ZLASET(MatrixTriangle.Both, n, n, DoubleComplex.Zero, DoubleComplex.One, z);
            if (ilo == ihi)
            {
                w[ilo - 1] = h[ilo - 1, ilo - 1];
                return;
            }
            ZLAHQR(wantt, wantz, n, ilo, ihi, h, w, ilo, ihi, z, out info);
            // Clear out the entries below the subdiagonal.
            if ((wantt || info != 0) && n > 2)
                ZLASET(MatrixTriangle.Lower, n - 2, n - 2, DoubleComplex.Zero, DoubleComplex.Zero, h.From(2, 0));
        }

        /// <summary>
        /// ZLAHQR: the single-shift complex QR algorithm on rows and columns ilo..ihi of the upper
        /// Hessenberg matrix h: the eigenvalues go to w, the Schur form T to h when wantt, and the
        /// transformations are applied to rows iloz..ihiz of z when wantz. info &gt; 0: the
        /// eigenvalues info+1..ihi converged, iterations ran out for the others.
        /// </summary>
        public static void ZLAHQR(bool wantt, bool wantz, int n, int ilo, int ihi, Array2D<DoubleComplex> h,
            Array1D<DoubleComplex> w, int iloz, int ihiz, Array2D<DoubleComplex> z, out int info)
        {
            const double dat1 = 3.0 / 4.0;
            const int kexsh = 10;
            info = 0;
            if (n == 0) return;
            if (ilo == ihi)
            {
                w[ilo - 1] = h[ilo - 1, ilo - 1];
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            // Indices below are one-based: H(i, j) is h[i - 1, j - 1].

            // Clear out the trash.
            for (int j = ilo; j <= ihi - 3; j++)
            {
                h[j + 1, j - 1] = DoubleComplex.Zero;
                h[j + 2, j - 1] = DoubleComplex.Zero;
            }
            if (ilo <= ihi - 2) h[ihi - 1, ihi - 3] = DoubleComplex.Zero;

            // Make the subdiagonal entries real.
            int jlo = wantt ? 1 : ilo;
            int jhi = wantt ? n : ihi;
            for (int i = ilo + 1; i <= ihi; i++)
            {
                if (h[i - 1, i - 2].Im != 0.0)
                {
                    DoubleComplex sc = h[i - 1, i - 2] / Cabs1(h[i - 1, i - 2]);
                    sc = DoubleComplex.Conjugate(sc) / DoubleComplex.Abs(sc);
                    h[i - 1, i - 2] = DoubleComplex.Abs(h[i - 1, i - 2]);
                    ops.MultiplyInPlace(jhi - i + 1, sc, h.RowFrom(i - 1, i - 1));
                    ops.MultiplyInPlace(Math.Min(jhi, i + 1) - jlo + 1, DoubleComplex.Conjugate(sc), h.ColumnFrom(jlo - 1, i - 1));
                    if (wantz) ops.MultiplyInPlace(ihiz - iloz + 1, DoubleComplex.Conjugate(sc), z.ColumnFrom(iloz - 1, i - 1));
                }
            }

            int nh = ihi - ilo + 1;
            int nz = ihiz - iloz + 1;

            // Constants for the stopping criterion.
            double safmin = DLAMCH('S');
            double safmax = 1.0 / safmin;
            Ignore(ref safmin, ref safmax);
            double ulp = DLAMCH('P');
            double smlnum = safmin * (nh / ulp);

            int i1 = 1, i2 = n;
            int itmax = 30 * Math.Max(10, nh);
            int kdefl = 0;
            var v = new Array1D<DoubleComplex>(2);

            // The active submatrix is in rows and columns l to i; eigenvalues i+1..ihi have
            // converged.
            int ii = ihi;
            while (ii >= ilo)
            {
                int i = ii;
                int l = ilo;
                bool converged = false;
                for (int its = 0; its <= itmax; its++)
                {
                    // Look for a single small subdiagonal entry.
                    int k;
                    for (k = i; k >= l + 1; k--)
                    {
                        if (Cabs1(h[k - 1, k - 2]) <= smlnum) break;
                        double tst = Cabs1(h[k - 2, k - 2]) + Cabs1(h[k - 1, k - 1]);
                        if (tst == 0.0)
                        {
                            if (k - 2 >= ilo) tst = tst + Math.Abs(h[k - 2, k - 3].Re);
                            if (k + 1 <= ihi) tst = tst + Math.Abs(h[k, k - 1].Re);
                        }
                        // The conservative deflation criterion of Ahues and Kressner.
                        if (Math.Abs(h[k - 1, k - 2].Re) <= ulp * tst)
                        {
                            double ab = Math.Max(Cabs1(h[k - 1, k - 2]), Cabs1(h[k - 2, k - 1]));
                            double ba = Math.Min(Cabs1(h[k - 1, k - 2]), Cabs1(h[k - 2, k - 1]));
                            double aa = Math.Max(Cabs1(h[k - 1, k - 1]), Cabs1(h[k - 2, k - 2] - h[k - 1, k - 1]));
                            double bb = Math.Min(Cabs1(h[k - 1, k - 1]), Cabs1(h[k - 2, k - 2] - h[k - 1, k - 1]));
                            double s0 = aa + ab;
                            if (ba * (ab / s0) <= Math.Max(smlnum, ulp * (bb * (aa / s0)))) break;
                        }
                    }
                    l = k;
                    // h(l, l-1) is negligible.
                    if (l > ilo) h[l - 1, l - 2] = DoubleComplex.Zero;

                    // A block of order 1 has split off.
                    if (l >= i)
                    {
                        converged = true;
                        break;
                    }
                    kdefl++;

                    // With eigenvalues only, only the active submatrix is transformed.
                    if (!wantt)
                    {
                        i1 = l;
                        i2 = i;
                    }

                    DoubleComplex t;
                    double s;
                    if (kdefl % (2 * kexsh) == 0)
                    {
                        // Exceptional shift.
                        s = dat1 * Math.Abs(h[i - 1, i - 2].Re);
                        t = s + h[i - 1, i - 1];
                    }
                    else if (kdefl % kexsh == 0)
                    {
                        // Exceptional shift.
                        s = dat1 * Math.Abs(h[l, l - 1].Re);
                        t = s + h[l - 1, l - 1];
                    }
                    else
                    {
                        // Wilkinson's shift.
                        t = h[i - 1, i - 1];
                        DoubleComplex u = DoubleComplex.Sqrt(h[i - 2, i - 1]) * DoubleComplex.Sqrt(h[i - 1, i - 2]);
                        s = Cabs1(u);
                        if (s != 0.0)
                        {
                            DoubleComplex x = 0.5 * (h[i - 2, i - 2] - t);
                            double sx = Cabs1(x);
                            s = Math.Max(s, Cabs1(x));
                            DoubleComplex xs = x / s, us = u / s;
                            DoubleComplex y = s * DoubleComplex.Sqrt(xs * xs + us * us);
                            if (sx > 0.0)
                            {
                                DoubleComplex xsx = x / sx;
                                if (xsx.Re * y.Re + xsx.Im * y.Im < 0.0) y = -y;
                            }
                            t = t - u * (u / (x + y));
                        }
                    }

                    // Look for two consecutive small subdiagonal entries.
                    int m;
                    DoubleComplex h11, h22, h11s;
                    double h21;
                    for (m = i - 1; m >= l + 1; m--)
                    {
                        // The effect of starting the single-shift step at row m.
                        h11 = h[m - 1, m - 1];
                        h22 = h[m, m];
                        h11s = h11 - t;
                        h21 = h[m, m - 1].Re;
                        s = Cabs1(h11s) + Math.Abs(h21);
                        h11s = h11s / s;
                        h21 = h21 / s;
                        v[0] = h11s;
                        v[1] = h21;
                        double h10 = h[m - 1, m - 2].Re;
                        if (Math.Abs(h10) * Math.Abs(h21) <= ulp * (Cabs1(h11s) * (Cabs1(h11) + Cabs1(h22)))) break;
                    }
                    if (m == l)
                    {
                        h11 = h[l - 1, l - 1];
                        h22 = h[l, l];
                        h11s = h11 - t;
                        h21 = h[l, l - 1].Re;
                        s = Cabs1(h11s) + Math.Abs(h21);
                        h11s = h11s / s;
                        h21 = h21 / s;
                        v[0] = h11s;
                        v[1] = h21;
                    }

                    // The single-shift QR step.
                    for (k = m; k <= i - 1; k++)
                    {
                        // The first pass makes a reflector from v and creates the bulge; each
                        // later one restores column k-1 and chases the bulge down. v(2) is real
                        // before ZLARFG, so t2 = t1 v(2) is real after it.
                        if (k > m)
                        {
                            v[0] = h[k - 1, k - 2];
                            v[1] = h[k, k - 2];
                        }
                        DoubleComplex alpha = v[0];
                        ManagedLapack.ZLARFG(2, ref alpha, v.From(1, 1), out DoubleComplex t1);
                        v[0] = alpha;
                        if (k > m)
                        {
                            h[k - 1, k - 2] = v[0];
                            h[k, k - 2] = DoubleComplex.Zero;
                        }
                        DoubleComplex v2 = v[1];
                        double t2 = (t1 * v2).Re;

                        // Apply the reflector from the left to columns k..i2.
                        for (int j = k; j <= i2; j++)
                        {
                            DoubleComplex sum = DoubleComplex.Conjugate(t1) * h[k - 1, j - 1] + t2 * h[k, j - 1];
                            h[k - 1, j - 1] -= sum;
                            h[k, j - 1] -= sum * v2;
                        }
                        // Apply it from the right to rows i1..min(k+2, i).
                        for (int j = i1; j <= Math.Min(k + 2, i); j++)
                        {
                            DoubleComplex sum = t1 * h[j - 1, k - 1] + t2 * h[j - 1, k];
                            h[j - 1, k - 1] -= sum;
                            h[j - 1, k] -= sum * DoubleComplex.Conjugate(v2);
                        }
                        if (wantz)
                        {
                            // Accumulate the transformations in z.
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                DoubleComplex sum = t1 * z[j - 1, k - 1] + t2 * z[j - 1, k];
                                z[j - 1, k - 1] -= sum;
                                z[j - 1, k] -= sum * DoubleComplex.Conjugate(v2);
                            }
                        }

                        if (k == m && m > l)
                        {
                            // The step started at row m &gt; l: scale so that h(m, m-1) stays real.
                            DoubleComplex temp = DoubleComplex.One - t1;
                            temp = temp / DoubleComplex.Abs(temp);
                            h[m, m - 1] = h[m, m - 1] * DoubleComplex.Conjugate(temp);
                            if (m + 2 <= i) h[m + 1, m] = h[m + 1, m] * temp;
                            for (int j = m; j <= i; j++)
                            {
                                if (j != m + 1)
                                {
                                    if (i2 > j) ops.MultiplyInPlace(i2 - j, temp, h.RowFrom(j - 1, j));
                                    ops.MultiplyInPlace(j - i1, DoubleComplex.Conjugate(temp), h.ColumnFrom(i1 - 1, j - 1));
                                    if (wantz) ops.MultiplyInPlace(nz, DoubleComplex.Conjugate(temp), z.ColumnFrom(iloz - 1, j - 1));
                                }
                            }
                        }
                    }

                    // Make h(i, i-1) real.
                    DoubleComplex tmp = h[i - 1, i - 2];
                    if (tmp.Im != 0.0)
                    {
                        double rtemp = DoubleComplex.Abs(tmp);
                        h[i - 1, i - 2] = rtemp;
                        tmp = tmp / rtemp;
                        if (i2 > i) ops.MultiplyInPlace(i2 - i, DoubleComplex.Conjugate(tmp), h.RowFrom(i - 1, i));
                        ops.MultiplyInPlace(i - i1, tmp, h.ColumnFrom(i1 - 1, i - 1));
                        if (wantz) ops.MultiplyInPlace(nz, tmp, z.ColumnFrom(iloz - 1, i - 1));
                    }
                }

                if (!converged)
                {
                    // Iterations ran out.
                    info = i;
                    return;
                }

                // h(i, i-1) is negligible: one eigenvalue has converged.
                w[i - 1] = h[i - 1, i - 1];
                kdefl = 0;
                ii = l - 1;
            }
        }

        /// <summary>
        /// ZGEEV: the eigenvalues w and, for jobvl or jobvr 'V', the left and right eigenvectors
        /// (normalized to unit norm with their largest component real) of the general complex
        /// matrix a, by balancing, Hessenberg reduction, the Hessenberg QR (ZHSEQR) and the
        /// eigenvectors of the Schur form (ZTREVC). lwork -1 only returns the workspace size in
        /// work[0]; rwork holds 2 n entries. info &gt; 0: the QR algorithm did not converge, and
        /// w(info+1..n) holds the eigenvalues that did.
        /// </summary>
        public static void Zgeev(char jobvl, char jobvr, int n, Array2D<DoubleComplex> a, Array1D<DoubleComplex> w,
            Array2D<DoubleComplex> vl, Array2D<DoubleComplex> vr, Array1D<DoubleComplex> work, int lwork,
            Array1D<double> rwork, out int info)
        {
            info = 0;
            bool lquery = lwork == -1;
            bool wantvl = jobvl == 'V';
            bool wantvr = jobvr == 'V';
            if (!wantvl && jobvl != 'N')
                info = -1;
            else if (!wantvr && jobvr != 'N')
                info = -2;
            else if (n < 0)
                info = -3;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -5;
            else if (vl.LeadingDimension < 1 || (wantvl && vl.LeadingDimension < n))
                info = -8;
            else if (vr.LeadingDimension < 1 || (wantvr && vr.LeadingDimension < n))
                info = -10;
            int minwrk = Math.Max(1, 2 * n);
            int maxwrk = Math.Max(minwrk, n + n * Math.Max(1, Ilaenv(1, "ZGEHRD", " ", n, 1, n, 0)));
            if (info == 0)
            {
                work[0] = new DoubleComplex(maxwrk);
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEEV", -info);
                return;
            }
            if (lquery) return;
            if (n == 0) return;
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;

            // Scale a if its largest entry lies outside the safe range.
            double eps = DLAMCH('P');
            double smlnum = DLAMCH('S');
            double bignum = 1.0 / smlnum;
            Ignore(ref smlnum, ref bignum);
            smlnum = Math.Sqrt(smlnum) / eps;
            bignum = 1.0 / smlnum;
            double anrm = ZLANGE(MatrixNorm.Maximum, n, n, a, rwork);
            bool scalea = false;
            double cscale = 1.0;
            int ierr;
            if (anrm > 0.0 && anrm < smlnum)
            {
                scalea = true;
                cscale = smlnum;
            }
            else if (anrm > bignum)
            {
                scalea = true;
                cscale = bignum;
            }
            if (scalea) ZLASCL('G', 0, 0, anrm, cscale, n, n, a, out ierr);

            // Balance, then reduce to Hessenberg form.
            var scale = rwork.From(0);
            ZGEBAL('B', n, a, out int ilo, out int ihi, scale, out ierr);
            var tau = new Array1D<DoubleComplex>(n);
            int lwrk = Math.Max(1, n * 64);
            var wrk = new Array1D<DoubleComplex>(lwrk);
            ZGEHRD(n, ilo, ihi, a, tau, wrk, lwrk, out ierr);

            // The Schur vectors go to vl (left wanted) or vr (right only).
            if (wantvl || wantvr)
            {
                Array2D<DoubleComplex> schur = wantvl ? vl : vr;
                ManagedLapack.ZLACPY(MatrixTriangle.Lower, n, n, a, schur);
                CB(n, ilo, ihi, schur, tau, wrk, lwrk, out ierr);
                ZHSEQR('S', 'V', n, ilo, ihi, a, w, schur, wrk, lwrk, out info);
                if (wantvl && wantvr)
                    ManagedLapack.ZLACPY(MatrixTriangle.Both, n, n, vl, vr);
            }
            else
                ZHSEQR('E', 'N', n, ilo, ihi, a, w, vr, wrk, lwrk, out info);

            if (info == 0 && (wantvl || wantvr))
            {
                // The eigenvectors of the Schur form, back-transformed by the Schur vectors. The
                // left side also computes the right vectors, so a right-hand array is supplied
                // when only the left vectors are wanted.
                var right = wantvr ? vr : wantvl ? new Array2D<DoubleComplex>(n, n) : vr;
                if (wantvl && !wantvr)
                    ManagedLapack.ZLACPY(MatrixTriangle.Both, n, n, vl, right);
                var trevcWork = new Array1D<DoubleComplex>(2 * n);
                var trevcRwork = new Array1D<double>(n);
                O(wantvl ? MatrixOperationSide.Left : MatrixOperationSide.Right, 'B', new Array1D<bool>(n), n, a,
                    vl, right, n, out int nout, trevcWork, trevcRwork, out ierr);
            }

            if (info == 0)
            {
                if (wantvl)
                {
                    // Undo the balancing, then normalize with the largest component real.
                    ZGEBAK('B', 'L', n, ilo, ihi, scale, n, vl, out ierr);
                    NormalizeEigenvectors(n, vl, ops);
                }
                if (wantvr)
                {
                    ZGEBAK('B', 'R', n, ilo, ihi, scale, n, vr, out ierr);
                    NormalizeEigenvectors(n, vr, ops);
                }
            }

            // Undo the scaling.
            if (scalea)
            {
                ZLASCL('G', 0, 0, cscale, anrm, n - info, 1, w.From(info).AsArray2DFrom(0, Math.Max(n - info, 1)), out ierr);
                if (info > 0)
                    ZLASCL('G', 0, 0, cscale, anrm, ilo - 1, 1, w.AsArray2DFrom(0, n), out ierr);
            }
            work[0] = new DoubleComplex(maxwrk);
        }

        /// <summary>
        /// ZGEEV's normalization: each column of v gets unit norm and its largest component real.
        /// </summary>
        private static void NormalizeEigenvectors(int n, Array2D<DoubleComplex> v,
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex> ops)
        {
            for (int i = 0; i < n; i++)
            {
                double scl = 1.0 / ops.TwoNorm(n, v.Column(i));
                ops.MultiplyInPlace(n, scl, v.Column(i));
                int k = 0;
                double best = -1.0;
                for (int r = 0; r < n; r++)
                {
                    double m2 = v[r, i].Re * v[r, i].Re + v[r, i].Im * v[r, i].Im;
                    if (m2 > best)
                    {
                        best = m2;
                        k = r;
                    }
                }
                DoubleComplex tmp = DoubleComplex.Conjugate(v[k, i]) / Math.Sqrt(best);
                ops.MultiplyInPlace(n, tmp, v.Column(i));
                v[k, i] = new DoubleComplex(v[k, i].Re, 0.0);
            }
        }

        /// <summary>
        /// ZGEBRD: reduces the m by n complex matrix a to real bidiagonal form Q^H A P (upper for
        /// m &gt;= n, lower otherwise), d and e the bidiagonal, Q and P stored as reflectors in
        /// a with tauq and taup. Panels of nb rows and columns go through ZLABRD, the rest through
        /// ZGEBD2. lwork -1 only returns the workspace size in work[0].
        /// </summary>
        public static void ZGEBRD(int m, int n, Array2D<DoubleComplex> a, Array1D<double> d, Array1D<double> e,
            Array1D<DoubleComplex> tauq, Array1D<DoubleComplex> taup, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            info = 0;
            int nb = Math.Max(1, Ilaenv(1, "ZGEBRD", " ", m, n, -1, -1));
            int lwkopt = (m + n) * nb;
            work[0] = new DoubleComplex(lwkopt);
            bool lquery = lwork == -1;
            if (m < 0)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (a.LeadingDimension < Math.Max(1, m))
                info = -4;
            else if (lwork < Math.Max(1, Math.Max(m, n)) && !lquery)
                info = -10;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEBRD", -info);
                return;
            }
            if (lquery) return;
            int minmn = Math.Min(m, n);
            if (minmn == 0)
            {
                work[0] = DoubleComplex.One;
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int ldwrkx = m;
            int ldwrky = n;
            int nx;
            if (nb > 1 && nb < minmn)
            {
                // The crossover point to the unblocked code.
                nx = Math.Max(nb, Ilaenv(3, "ZGEBRD", " ", m, n, -1, -1));
                if (nx < minmn)
                {
                    int ws = (m + n) * nb;
                    if (lwork < ws)
                    {
                        int nbmin = Ilaenv(2, "ZGEBRD", " ", m, n, -1, -1);
                        if (lwork >= (m + n) * nbmin)
                            nb = lwork / (m + n);
                        else
                        {
                            nb = 1;
                            nx = minmn;
                        }
                    }
                }
            }
            else
                nx = minmn;

            int i;
            for (i = 1; i <= minmn - nx; i += nb)
            {
                // Reduce rows and columns i..i+nb-1 and return x and y for the update
                // A := A - V Y^H - X U^H of the rest.
                Z(m - i + 1, n - i + 1, nb, a.From(i - 1, i - 1), d.From(i - 1), e.From(i - 1), tauq.From(i - 1), taup.From(i - 1),
                    work.AsArray2DFrom(0, ldwrkx), work.AsArray2DFrom(ldwrkx * nb, ldwrky));
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, m - nb - i + 1, n - nb - i + 1, nb,
                    -DoubleComplex.One, a.From(i + nb - 1, i - 1), work.AsArray2DFrom(ldwrkx * nb + nb, ldwrky), DoubleComplex.One,
                    a.From(i + nb - 1, i + nb - 1));
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - nb - i + 1, n - nb - i + 1, nb,
                    -DoubleComplex.One, work.AsArray2DFrom(nb, ldwrkx), a.From(i - 1, i + nb - 1), DoubleComplex.One,
                    a.From(i + nb - 1, i + nb - 1));
                // Copy the bidiagonal back into a.
                for (int j = i; j <= i + nb - 1; j++)
                {
                    a[j - 1, j - 1] = d[j - 1];
                    if (m >= n)
                        a[j - 1, j] = e[j - 1];
                    else
                        a[j, j - 1] = e[j - 1];
                }
            }

            // ZGEBD2 on the rest.
            ZGEBD2(m - i + 1, n - i + 1, a.From(i - 1, i - 1), d.From(i - 1), e.From(i - 1), tauq.From(i - 1), taup.From(i - 1), work);
            work[0] = new DoubleComplex(lwkopt);
        }

        /// <summary>
        /// ZGEBD2: ZGEBRD unblocked.
        /// </summary>
        public static void ZGEBD2(int m, int n, Array2D<DoubleComplex> a, Array1D<double> d, Array1D<double> e,
            Array1D<DoubleComplex> tauq, Array1D<DoubleComplex> taup, Array1D<DoubleComplex> work)
        {
            DoubleComplex alpha, t;
            if (m >= n)
            {
                // Reduce to upper bidiagonal form. i is one-based.
                for (int i = 1; i <= n; i++)
                {
                    // H(i) annihilates a(i+1:m, i).
                    alpha = a[i - 1, i - 1];
                    ManagedLapack.ZLARFG(m - i + 1, ref alpha, a.ColumnFrom(Math.Min(i + 1, m) - 1, i - 1), out t);
                    tauq[i - 1] = t;
                    d[i - 1] = alpha.Re;
                    a[i - 1, i - 1] = DoubleComplex.One;
                    // Apply H(i)^H to a(i:m, i+1:n) from the left.
                    if (i < n)
                        ManagedLapack.ZLARF(MatrixOperationSide.Left, m - i + 1, n - i, a.ColumnFrom(i - 1, i - 1), DoubleComplex.Conjugate(t), a.From(i - 1, i), work);
                    a[i - 1, i - 1] = d[i - 1];
                    if (i < n)
                    {
                        // G(i) annihilates a(i, i+2:n).
                        ManagedLapack.ZLACGV(n - i, a.RowFrom(i - 1, i));
                        alpha = a[i - 1, i];
                        ManagedLapack.ZLARFG(n - i, ref alpha, a.RowFrom(i - 1, Math.Min(i + 2, n) - 1), out t);
                        taup[i - 1] = t;
                        e[i - 1] = alpha.Re;
                        a[i - 1, i] = DoubleComplex.One;
                        // Apply G(i) to a(i+1:m, i+1:n) from the right.
                        ManagedLapack.ZLARF(MatrixOperationSide.Right, m - i, n - i, a.RowFrom(i - 1, i), t, a.From(i, i), work);
                        ManagedLapack.ZLACGV(n - i, a.RowFrom(i - 1, i));
                        a[i - 1, i] = e[i - 1];
                    }
                    else
                        taup[i - 1] = DoubleComplex.Zero;
                }
            }
            else
            {
                // Reduce to lower bidiagonal form.
                for (int i = 1; i <= m; i++)
                {
                    // G(i) annihilates a(i, i+1:n).
                    ManagedLapack.ZLACGV(n - i + 1, a.RowFrom(i - 1, i - 1));
                    alpha = a[i - 1, i - 1];
                    ManagedLapack.ZLARFG(n - i + 1, ref alpha, a.RowFrom(i - 1, Math.Min(i + 1, n) - 1), out t);
                    taup[i - 1] = t;
                    d[i - 1] = alpha.Re;
                    a[i - 1, i - 1] = DoubleComplex.One;
                    // Apply G(i) to a(i+1:m, i:n) from the right.
                    if (i < m)
                        ManagedLapack.ZLARF(MatrixOperationSide.Right, m - i, n - i + 1, a.RowFrom(i - 1, i - 1), t, a.From(i, i - 1), work);
                    ManagedLapack.ZLACGV(n - i + 1, a.RowFrom(i - 1, i - 1));
                    a[i - 1, i - 1] = d[i - 1];
                    if (i < m)
                    {
                        // H(i) annihilates a(i+2:m, i).
                        alpha = a[i, i - 1];
                        ManagedLapack.ZLARFG(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, m) - 1, i - 1), out t);
                        tauq[i - 1] = t;
                        e[i - 1] = alpha.Re;
                        a[i, i - 1] = DoubleComplex.One;
                        // Apply H(i)^H to a(i+1:m, i+1:n) from the left.
                        ManagedLapack.ZLARF(MatrixOperationSide.Left, m - i, n - i, a.ColumnFrom(i, i - 1), DoubleComplex.Conjugate(t), a.From(i, i), work);
                        a[i, i - 1] = e[i - 1];
                    }
                    else
                        tauq[i - 1] = DoubleComplex.Zero;
                }
            }
        }

        /// <summary>
        /// ZGESDD: the singular value decomposition A = U S V^H of the complex m by n matrix a,
        /// through the bidiagonal reduction (ZGEBRD), the divide and conquer SVD of the real
        /// bidiagonal matrix (DBDSDC) and the back transformation by Q and P^H (ZUNGBR). jobz as
        /// in DGESDD. lwork -1 only returns the workspace size in work[0]; rwork and iwork are
        /// the caller's. info &gt; 0: DBDSDC did not converge.
        /// </summary>
        public static void Zgesdd(char jobz, int m, int n, Array2D<DoubleComplex> a, Array1D<double> s, Array2D<DoubleComplex> u,
            Array2D<DoubleComplex> vt, Array1D<DoubleComplex> work, int lwork, Array1D<double> rwork, Array1D<int> iwork, out int info)
        {
            info = 0;
            int minmn = Math.Min(m, n);
            bool wntqa = jobz == 'A';
            bool wntqs = jobz == 'S';
            bool wntqo = jobz == 'O';
            bool wntqn = jobz == 'N';
            bool lquery = lwork == -1;
            if (!(wntqa || wntqs || wntqo || wntqn))
                info = -1;
            else if (m < 0)
                info = -2;
            else if (n < 0)
                info = -3;
            else if (a.LeadingDimension < Math.Max(1, m))
                info = -5;
            else if (u.LeadingDimension < 1 || ((wntqa || wntqs || (wntqo && m < n)) && u.LeadingDimension < m))
                info = -8;
            else if (vt.LeadingDimension < 1 || (wntqa && vt.LeadingDimension < n) || (wntqs && vt.LeadingDimension < minmn)
                || (wntqo && m >= n && vt.LeadingDimension < n))
                info = -10;
            int nb = Math.Max(1, Ilaenv(1, "ZGEBRD", " ", m, n, -1, -1));
            int minwrk = 2 * minmn + Math.Max(m, n);
            int maxwrk = Math.Max(minwrk, 2 * minmn + (m + n) * nb);
            if (info == 0)
            {
                work[0] = new DoubleComplex(maxwrk);
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGESDD", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            var e = new Array1D<double>(Math.Max(1, minmn));
            var tauq = new Array1D<DoubleComplex>(Math.Max(1, minmn));
            var taup = new Array1D<DoubleComplex>(Math.Max(1, minmn));
            int lwrk = Math.Max(1, (m + n) * nb);
            var wrk = new Array1D<DoubleComplex>(lwrk);

            // Scale a when its largest entry lies outside the safe range.
            double eps = DLAMCH('P');
            double smlnum = Math.Sqrt(DLAMCH('S')) / eps;
            double bignum = 1.0 / smlnum;
            double anrm = ZLANGE(MatrixNorm.Maximum, m, n, a, new Array1D<double>(1));
            int iscl = 0, ierr;
            if (anrm > 0.0 && anrm < smlnum)
            {
                iscl = 1;
                ZLASCL('G', 0, 0, anrm, smlnum, m, n, a, out ierr);
            }
            else if (anrm > bignum)
            {
                iscl = 1;
                ZLASCL('G', 0, 0, anrm, bignum, m, n, a, out ierr);
            }

            // Reduce to real bidiagonal form: upper for m &gt;= n, lower otherwise.
            ZGEBRD(m, n, a, s, e, tauq, taup, wrk, lwrk, out ierr);
            MatrixTriangle uplo = m >= n ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            var bdwork = new Array1D<double>(Math.Max(1, 3 * minmn * minmn + 4 * minmn));

            if (wntqn)
            {
                DBDSDC(uplo, 'N', minmn, s, e, new Array2D<double>(1, 1), new Array2D<double>(1, 1), new Array1D<double>(1),
                    new Array1D<int>(1), bdwork, iwork, out info);
            }
            else
            {
                // The real singular vectors of the bidiagonal matrix.
                var ub = new Array2D<double>(minmn, minmn);
                var vtb = new Array2D<double>(minmn, minmn);
                DBDSDC(uplo, 'I', minmn, s, e, ub, vtb, new Array1D<double>(1), new Array1D<int>(1), bdwork, iwork, out info);
                if (info == 0)
                {
                    int ucols = wntqa ? m : minmn;
                    int vtrows = wntqa ? n : minmn;

                    // Q (m by ucols) and P^H (vtrows by n) from the reflectors left in a.
                    var q = new Array2D<DoubleComplex>(m, Math.Max(m, n));
                    ManagedLapack.ZLACPY(MatrixTriangle.Both, m, n, a, q);
                    V('Q', m, ucols, n, q, tauq, wrk, lwrk, out ierr);
                    var pt = new Array2D<DoubleComplex>(Math.Max(vtrows, m), n);
                    ManagedLapack.ZLACPY(MatrixTriangle.Both, m, n, a, pt);
                    V('P', vtrows, n, m, pt, taup, wrk, lwrk, out ierr);

                    // U = Q diag(Ub, I) and V^H = diag(Vb', I) P^H.
                    var uOut = wntqo && m >= n ? a : u;
                    var vtOut = wntqo && m < n ? a : vt;
                    var prod = new Array1D<double>(2 * Math.Max(m, n) * minmn);
                    var uPart = new Array2D<DoubleComplex>(m, minmn);
                    O(m, minmn, q, ub, uPart, prod);
                    for (int j = 0; j < minmn; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = uPart[i, j];
                    for (int j = minmn; j < ucols; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = q[i, j];
                    var vPart = new Array2D<DoubleComplex>(minmn, n);
                    V(minmn, n, vtb, pt, vPart, prod);
                    for (int i = 0; i < minmn; i++)
                        for (int j = 0; j < n; j++)
                            vtOut[i, j] = vPart[i, j];
                    for (int i = minmn; i < vtrows; i++)
                        for (int j = 0; j < n; j++)
                            vtOut[i, j] = pt[i, j];
                }
            }

            // Undo the scaling.
            if (iscl == 1)
            {
                if (anrm > bignum)
                    O('G', 0, 0, bignum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out ierr);
                if (anrm < smlnum)
                    O('G', 0, 0, smlnum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out ierr);
            }
            work[0] = new DoubleComplex(maxwrk);
        }
    }
}
