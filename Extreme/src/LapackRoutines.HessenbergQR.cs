using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The real Hessenberg QR algorithm that DGEEV calls: DHSEQR over the double-shift QR of
    /// DLAHQR.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DHSEQR: the eigenvalues (wr + i wi) of the upper Hessenberg matrix h and, for job
        /// 'S', its real Schur form T in h; with compz 'I' z becomes the orthogonal matrix of
        /// Schur vectors, with 'V' the incoming z is multiplied by it. Rows and columns outside
        /// ilo..ihi are taken as already triangular (DGEBAL). The small bulge multishift QR
        /// (DLAQR0) is not in the files: the double-shift QR of DLAHQR serves every order.
        /// lwork -1 only returns the workspace size in work[0]. info &gt; 0: the eigenvalues
        /// info+1..ihi converged, the others did not.
        /// </summary>
        public static void DHSEQR(char job, char compz, int n, int ilo, int ihi, Array2D<double> h, Array1D<double> wr,
            Array1D<double> wi, Array2D<double> z, Array1D<double> work, int lwork, out int info)
        {
            bool wantt = job == 'S';
            bool initz = compz == 'I';
            bool wantz = initz || compz == 'V';
            work[0] = Math.Max(1, n);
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
                info = -11;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -13;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DHSEQR", -info);
                return;
            }
            if (n == 0 || lquery) return;

            // Eigenvalues isolated by DGEBAL.
            for (int i = 1; i <= ilo - 1; i++)
            {
                wr[i - 1] = h[i - 1, i - 1];
                wi[i - 1] = 0.0;
            }
            for (int i = ihi + 1; i <= n; i++)
            {
                wr[i - 1] = h[i - 1, i - 1];
                wi[i - 1] = 0.0;
            }
            if (initz) O(MatrixTriangle.Both, n, n, 0.0, 1.0, z);
            if (ilo == ihi)
            {
                wr[ilo - 1] = h[ilo - 1, ilo - 1];
                wi[ilo - 1] = 0.0;
                return;
            }

            DLAHQR(wantt, wantz, n, ilo, ihi, h, wr, wi, ilo, ihi, z, out info);

            // Clear out the entries below the subdiagonal.
            if ((wantt || info != 0) && n > 2)
                O(MatrixTriangle.Lower, n - 2, n - 2, 0.0, 0.0, h.From(2, 0));
            work[0] = Math.Max(Math.Max(1, n), work[0]);
        }

        /// <summary>
        /// DLAHQR: the double-shift QR algorithm on rows and columns ilo..ihi of the upper
        /// Hessenberg matrix h: the eigenvalues go to wr + i wi (a complex pair consecutively,
        /// positive imaginary part first), the Schur form T to h when wantt, and the
        /// transformations are applied to rows iloz..ihiz of z when wantz. info &gt; 0: the
        /// eigenvalues info+1..ihi converged, iterations ran out for the others.
        /// </summary>
        public static void DLAHQR(bool wantt, bool wantz, int n, int ilo, int ihi, Array2D<double> h, Array1D<double> wr,
            Array1D<double> wi, int iloz, int ihiz, Array2D<double> z, out int info)
        {
            const double dat1 = 3.0 / 4.0, dat2 = -0.4375;
            const int kexsh = 10;
            info = 0;
            if (n == 0) return;
            if (ilo == ihi)
            {
                wr[ilo - 1] = h[ilo - 1, ilo - 1];
                wi[ilo - 1] = 0.0;
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;

            // Clear out the trash. Indices below are one-based: H(i, j) is h[i - 1, j - 1].
            for (int j = ilo; j <= ihi - 3; j++)
            {
                h[j + 1, j - 1] = 0.0;
                h[j + 2, j - 1] = 0.0;
            }
            if (ilo <= ihi - 2) h[ihi - 1, ihi - 3] = 0.0;

            int nh = ihi - ilo + 1;
            int nz = ihiz - iloz + 1;

            // Constants for the stopping criterion.
            double safmin = DLAMCH('S');
            double safmax = 1.0 / safmin;
            Ignore(ref safmin, ref safmax);
            double ulp = DLAMCH('P');
            double smlnum = safmin * (nh / ulp);

            // i1 and i2 are the first row and last column of h that transformations reach.
            int i1 = 1, i2 = n;
            int itmax = 30 * Math.Max(10, nh);
            int kdefl = 0;
            var v = new Array1D<double>(3);

            // The active submatrix is in rows and columns l to i; the eigenvalues i+1..ihi have
            // converged.
            int i = ihi;
            while (i >= ilo)
            {
                int l = ilo;
                bool converged = false;
                for (int its = 0; its <= itmax; its++)
                {
                    // Look for a single small subdiagonal entry.
                    int k;
                    for (k = i; k >= l + 1; k--)
                    {
                        if (Math.Abs(h[k - 1, k - 2]) <= smlnum) break;
                        double tst = Math.Abs(h[k - 2, k - 2]) + Math.Abs(h[k - 1, k - 1]);
                        if (tst == 0.0)
                        {
                            if (k - 2 >= ilo) tst = tst + Math.Abs(h[k - 2, k - 3]);
                            if (k + 1 <= ihi) tst = tst + Math.Abs(h[k, k - 1]);
                        }
                        // The conservative deflation criterion of Ahues and Kressner.
                        if (Math.Abs(h[k - 1, k - 2]) <= ulp * tst)
                        {
                            double ab = Math.Max(Math.Abs(h[k - 1, k - 2]), Math.Abs(h[k - 2, k - 1]));
                            double ba = Math.Min(Math.Abs(h[k - 1, k - 2]), Math.Abs(h[k - 2, k - 1]));
                            double aa = Math.Max(Math.Abs(h[k - 1, k - 1]), Math.Abs(h[k - 2, k - 2] - h[k - 1, k - 1]));
                            double bb = Math.Min(Math.Abs(h[k - 1, k - 1]), Math.Abs(h[k - 2, k - 2] - h[k - 1, k - 1]));
                            double s0 = aa + ab;
                            if (ba * (ab / s0) <= Math.Max(smlnum, ulp * (bb * (aa / s0)))) break;
                        }
                    }
                    l = k;
                    // h(l, l-1) is negligible.
                    if (l > ilo) h[l - 1, l - 2] = 0.0;

                    // A block of order 1 or 2 has split off.
                    if (l >= i - 1)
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

                    double h11, h12, h21, h22, s;
                    if (kdefl % (2 * kexsh) == 0)
                    {
                        // Exceptional shift.
                        s = Math.Abs(h[i - 1, i - 2]) + Math.Abs(h[i - 2, i - 3]);
                        h11 = dat1 * s + h[i - 1, i - 1];
                        h12 = dat2 * s;
                        h21 = s;
                        h22 = h11;
                    }
                    else if (kdefl % kexsh == 0)
                    {
                        // Exceptional shift.
                        s = Math.Abs(h[l, l - 1]) + Math.Abs(h[l + 1, l]);
                        h11 = dat1 * s + h[l - 1, l - 1];
                        h12 = dat2 * s;
                        h21 = s;
                        h22 = h11;
                    }
                    else
                    {
                        // Francis' double shift.
                        h11 = h[i - 2, i - 2];
                        h21 = h[i - 1, i - 2];
                        h12 = h[i - 2, i - 1];
                        h22 = h[i - 1, i - 1];
                    }
                    double rt1r, rt1i, rt2r, rt2i;
                    s = Math.Abs(h11) + Math.Abs(h12) + Math.Abs(h21) + Math.Abs(h22);
                    if (s == 0.0)
                    {
                        rt1r = 0.0; rt1i = 0.0; rt2r = 0.0; rt2i = 0.0;
                    }
                    else
                    {
                        h11 /= s; h21 /= s; h12 /= s; h22 /= s;
                        double tr = (h11 + h22) / 2.0;
                        double det = (h11 - tr) * (h22 - tr) - h12 * h21;
                        double rtdisc = Math.Sqrt(Math.Abs(det));
                        if (det >= 0.0)
                        {
                            // A complex conjugate pair of shifts.
                            rt1r = tr * s;
                            rt2r = rt1r;
                            rt1i = rtdisc * s;
                            rt2i = -rt1i;
                        }
                        else
                        {
                            // Real shifts: use only the one closer to h22.
                            rt1r = tr + rtdisc;
                            rt2r = tr - rtdisc;
                            if (Math.Abs(rt1r - h22) <= Math.Abs(rt2r - h22))
                            {
                                rt1r = rt1r * s;
                                rt2r = rt1r;
                            }
                            else
                            {
                                rt2r = rt2r * s;
                                rt1r = rt2r;
                            }
                            rt1i = 0.0;
                            rt2i = 0.0;
                        }
                    }

                    // Look for two consecutive small subdiagonal entries.
                    int m;
                    for (m = i - 2; m >= l; m--)
                    {
                        // The effect of starting the double-shift step at row m, scaled against
                        // overflow.
                        double h21s = h[m, m - 1];
                        s = Math.Abs(h[m - 1, m - 1] - rt2r) + Math.Abs(rt2i) + Math.Abs(h21s);
                        h21s = h[m, m - 1] / s;
                        v[0] = h21s * h[m - 1, m] + (h[m - 1, m - 1] - rt1r) * ((h[m - 1, m - 1] - rt2r) / s) - rt1i * (rt2i / s);
                        v[1] = h21s * (h[m - 1, m - 1] + h[m, m] - rt1r - rt2r);
                        v[2] = h21s * h[m + 1, m];
                        s = Math.Abs(v[0]) + Math.Abs(v[1]) + Math.Abs(v[2]);
                        v[0] /= s;
                        v[1] /= s;
                        v[2] /= s;
                        if (m == l) break;
                        double h00 = Math.Abs(h[m - 1, m - 2]) * (Math.Abs(v[1]) + Math.Abs(v[2]));
                        double h01 = Math.Abs(v[0]) * (Math.Abs(h[m - 2, m - 2]) + Math.Abs(h[m - 1, m - 1]) + Math.Abs(h[m, m]));
                        if (h00 <= ulp * h01) break;
                    }

                    // The double-shift QR step.
                    for (k = m; k <= i - 1; k++)
                    {
                        // The first pass makes a reflector from v and creates the bulge; each
                        // later one restores column k-1 and chases the bulge down. nr is the
                        // order of the reflector.
                        int nr = Math.Min(3, i - k + 1);
                        if (k > m)
                            for (int r = 0; r < nr; r++) v[r] = h[k - 1 + r, k - 2];
                        double alpha = v[0];
                        O(nr, ref alpha, v.From(1, 1), out double t1);
                        v[0] = alpha;
                        if (k > m)
                        {
                            h[k - 1, k - 2] = v[0];
                            h[k, k - 2] = 0.0;
                            if (k < i - 1) h[k + 1, k - 2] = 0.0;
                        }
                        else if (m > l)
                        {
                            // Rather than negating h(k, k-1), which misbehaves when v(2) and
                            // v(3) underflow.
                            h[k - 1, k - 2] = h[k - 1, k - 2] * (1.0 - t1);
                        }
                        double v2 = v[1];
                        double t2 = t1 * v2;
                        if (nr == 3)
                        {
                            double v3 = v[2];
                            double t3 = t1 * v3;
                            // Apply the reflector from the left to columns k..i2.
                            for (int j = k; j <= i2; j++)
                            {
                                double sum = h[k - 1, j - 1] + v2 * h[k, j - 1] + v3 * h[k + 1, j - 1];
                                h[k - 1, j - 1] -= sum * t1;
                                h[k, j - 1] -= sum * t2;
                                h[k + 1, j - 1] -= sum * t3;
                            }
                            // Apply it from the right to rows i1..min(k+3, i).
                            for (int j = i1; j <= Math.Min(k + 3, i); j++)
                            {
                                double sum = h[j - 1, k - 1] + v2 * h[j - 1, k] + v3 * h[j - 1, k + 1];
                                h[j - 1, k - 1] -= sum * t1;
                                h[j - 1, k] -= sum * t2;
                                h[j - 1, k + 1] -= sum * t3;
                            }
                            if (wantz)
                            {
                                // Accumulate the transformations in z.
                                for (int j = iloz; j <= ihiz; j++)
                                {
                                    double sum = z[j - 1, k - 1] + v2 * z[j - 1, k] + v3 * z[j - 1, k + 1];
                                    z[j - 1, k - 1] -= sum * t1;
                                    z[j - 1, k] -= sum * t2;
                                    z[j - 1, k + 1] -= sum * t3;
                                }
                            }
                        }
                        else if (nr == 2)
                        {
                            for (int j = k; j <= i2; j++)
                            {
                                double sum = h[k - 1, j - 1] + v2 * h[k, j - 1];
                                h[k - 1, j - 1] -= sum * t1;
                                h[k, j - 1] -= sum * t2;
                            }
                            for (int j = i1; j <= i; j++)
                            {
                                double sum = h[j - 1, k - 1] + v2 * h[j - 1, k];
                                h[j - 1, k - 1] -= sum * t1;
                                h[j - 1, k] -= sum * t2;
                            }
                            if (wantz)
                            {
                                for (int j = iloz; j <= ihiz; j++)
                                {
                                    double sum = z[j - 1, k - 1] + v2 * z[j - 1, k];
                                    z[j - 1, k - 1] -= sum * t1;
                                    z[j - 1, k] -= sum * t2;
                                }
                            }
                        }
                    }
                }

                if (!converged)
                {
                    // Iterations ran out.
                    info = i;
                    return;
                }

                if (l == i)
                {
                    // h(i, i-1) is negligible: one eigenvalue has converged.
                    wr[i - 1] = h[i - 1, i - 1];
                    wi[i - 1] = 0.0;
                }
                else if (l == i - 1)
                {
                    // h(i-1, i-2) is negligible: a pair has converged. The 2 by 2 block goes to
                    // standard Schur form.
                    double a = h[i - 2, i - 2], b = h[i - 2, i - 1], c = h[i - 1, i - 2], d = h[i - 1, i - 1];
                    V(ref a, ref b, ref c, ref d, out double rt1r, out double rt1i, out double rt2r, out double rt2i,
                        out double cs, out double sn);
                    h[i - 2, i - 2] = a; h[i - 2, i - 1] = b; h[i - 1, i - 2] = c; h[i - 1, i - 1] = d;
                    wr[i - 2] = rt1r; wi[i - 2] = rt1i; wr[i - 1] = rt2r; wi[i - 1] = rt2i;
                    if (wantt)
                    {
                        // Apply the transformation to the rest of h.
                        if (i2 > i)
                            ops.Rotate(i2 - i, h.RowFrom(i - 2, i), h.RowFrom(i - 1, i), cs, sn);
                        ops.Rotate(i - i1 - 1, h.ColumnFrom(i1 - 1, i - 2), h.ColumnFrom(i1 - 1, i - 1), cs, sn);
                    }
                    if (wantz)
                        ops.Rotate(nz, z.ColumnFrom(iloz - 1, i - 2), z.ColumnFrom(iloz - 1, i - 1), cs, sn);
                }
                // Reset the deflation counter and continue with the next block.
                kdefl = 0;
                i = l - 1;
            }
        }
    }
}
