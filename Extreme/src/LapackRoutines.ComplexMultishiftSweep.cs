using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// The multishift QR sweep ZLAQR5, with ZLAQR1, for the double complex Schur factorization
    /// ZLAQR0 (LapackRoutines.cs); no file holds it. It is the generic one of GenericLapackRoutines.ComplexHessenberg on
    /// DoubleComplex.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLAQR1 for DoubleComplex (GenericLapackRoutines has the generic one): a multiple of the first column of (H - s1 I)(H - s2 I) for the leading 2 by 2
        /// or 3 by 3 block of h (n = 2 or 3), scaled to avoid overflow; the start of a bulge.
        /// </summary>
        public static void ZLAQR1(int n, Array2D<DoubleComplex> h, DoubleComplex s1, DoubleComplex s2, ArraySlice<DoubleComplex> v)
        {
            Func<DoubleComplex, double> cabs1 = Cabs1;
            if (n == 2)
            {
                double s = cabs1(h[0, 0] - s2) + cabs1(h[1, 0]);
                if (s == 0.0)
                {
                    v[0] = DoubleComplex.Zero;
                    v[1] = DoubleComplex.Zero;
                }
                else
                {
                    DoubleComplex h21s = h[1, 0] / s;
                    v[0] = h21s * h[0, 1] + (h[0, 0] - s1) * ((h[0, 0] - s2) / s);
                    v[1] = h21s * (h[0, 0] + h[1, 1] - s1 - s2);
                }
            }
            else
            {
                double s = cabs1(h[0, 0] - s2) + cabs1(h[1, 0]) + cabs1(h[2, 0]);
                if (s == 0.0)
                {
                    v[0] = DoubleComplex.Zero;
                    v[1] = DoubleComplex.Zero;
                    v[2] = DoubleComplex.Zero;
                }
                else
                {
                    DoubleComplex h21s = h[1, 0] / s;
                    DoubleComplex h31s = h[2, 0] / s;
                    v[0] = (h[0, 0] - s1) * ((h[0, 0] - s2) / s) + h[0, 1] * h21s + h[0, 2] * h31s;
                    v[1] = h21s * (h[0, 0] + h[1, 1] - s1 - s2) + h[1, 2] * h31s;
                    v[2] = h31s * (h[0, 0] + h[2, 2] - s1 - s2) + h21s * h[2, 1];
                }
            }
        }

        /// <summary>
        /// ZLAQR5 for DoubleComplex, which the double ZLAQR0 (LapackRoutines.cs) calls (GenericLapackRoutines has the generic one): one multishift QR sweep over rows and columns ktop..kbot (one-based) of the
        /// Hessenberg matrix h with the nshfts shifts s, as a chain of 3 by 3 bulges (a 2 by 2 one
        /// at the bottom when needed) chased down the diagonal. With wantt the full Schur form is
        /// updated, with wantz the rows iloz..ihiz of z. kacc22 1 or 2 accumulates the reflections
        /// of each chain in u (kdu by kdu, kdu = 3 nshfts - 3) and applies them to the rest of h
        /// and to z by matrix products in blocks of nh columns (wh) and nv rows (wv); the products
        /// are taken with all of u also where kacc22 2 allows its 2 by 2 block structure. v (3 by
        /// nshfts/2) holds the reflectors.
        /// </summary>
        public static void ZLAQR5(bool wantt, bool wantz, int kacc22, int n, int ktop, int kbot, int nshfts, Array1D<DoubleComplex> s,
            Array2D<DoubleComplex> h, int iloz, int ihiz, Array2D<DoubleComplex> z, Array2D<DoubleComplex> v, Array2D<DoubleComplex> u,
            int nv, Array2D<DoubleComplex> wv, int nh, Array2D<DoubleComplex> wh)
        {
            var blas = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            Func<DoubleComplex, double> cabs1 = Cabs1;
            Func<DoubleComplex, DoubleComplex> conj = DoubleComplex.Conjugate;
            DoubleComplex zero = DoubleComplex.Zero, one = DoubleComplex.One;

            // If there are no shifts, or the active block is a single row, there is nothing to do.
            if (nshfts < 2) return;
            if (ktop >= kbot) return;
            // The shifts come in pairs; an odd last one is dropped.
            int ns = nshfts - nshfts % 2;

            // Machine constants for the deflation check.
            double safmin = DLAMCH('S');
            double safmax = 1.0 / safmin;
            Ignore(ref safmin, ref safmax);
            double ulp = DLAMCH('P');
            double smlnum = safmin * (n / ulp);

            bool accum = kacc22 == 1 || kacc22 == 2;

            // Clear the trash below the subdiagonal at the top.
            if (ktop + 2 <= kbot) h[ktop + 1, ktop - 1] = zero;

            // nbmps bulges, each chain moved kdu columns at a time.
            int nbmps = ns / 2;
            int kdu = 6 * nbmps - 3;
            var vt = new Array1D<DoubleComplex>(3);
            DoubleComplex refsum, tau;

            for (int incol = 3 * (1 - nbmps) + ktop - 1; incol <= kbot - 2; incol += 3 * nbmps - 2)
            {
                int ndcol = incol + kdu;
                if (accum) ZLASET(MatrixTriangle.Both, kdu, kdu, zero, one, u);

                // Near-the-diagonal bulge chase: krcol is the column where the top bulge starts.
                int krcolEnd = Math.Min(incol + 3 * nbmps - 3, kbot - 2);
                for (int krcol = incol; krcol <= krcolEnd; krcol++)
                {
                    // Bulges mtop..mbot are active; bmp22 marks a 2 by 2 bulge at the bottom.
                    int mtop = Math.Max(1, ((ktop - 1) - krcol + 2) / 3 + 1);
                    int mbot = Math.Min(nbmps, (kbot - krcol) / 3);
                    int m22 = mbot + 1;
                    bool bmp22 = mbot < nbmps && krcol + 3 * (m22 - 1) == kbot - 2;

                    // Generate the reflections that chase the 3 by 3 bulges one column down, or
                    // that start them at the top.
                    for (int m = mtop; m <= mbot; m++)
                    {
                        int k = krcol + 3 * (m - 1);
                        if (k == ktop - 1)
                        {
                            ZLAQR1(3, h.From(ktop - 1, ktop - 1), s[2 * m - 2], s[2 * m - 1], v.Column(m - 1));
                            DoubleComplex alpha = v[0, m - 1];
                            ZLARFG(3, ref alpha, v.ColumnFrom(1, m - 1), out tau);
                            v[0, m - 1] = tau;
                        }
                        else
                        {
                            DoubleComplex beta = h[k, k - 1];
                            v[1, m - 1] = h[k + 1, k - 1];
                            v[2, m - 1] = h[k + 2, k - 1];
                            ZLARFG(3, ref beta, v.ColumnFrom(1, m - 1), out tau);
                            v[0, m - 1] = tau;

                            // A bulge may collapse: if the new row below it is zero, a fresh
                            // reflector from the shifts is tried and kept when it leaves a
                            // negligible fill-in.
                            if (h[k + 2, k - 1] != zero || h[k + 2, k] != zero || h[k + 2, k + 1] == zero)
                            {
                                h[k, k - 1] = beta;
                                h[k + 1, k - 1] = zero;
                                h[k + 2, k - 1] = zero;
                            }
                            else
                            {
                                ZLAQR1(3, h.From(k, k), s[2 * m - 2], s[2 * m - 1], vt);
                                DoubleComplex alpha = vt[0];
                                ZLARFG(3, ref alpha, vt.From(1), out tau);
                                vt[0] = tau;
                                refsum = conj(vt[0]) * (h[k, k - 1] + conj(vt[1]) * h[k + 1, k - 1]);
                                if (cabs1(h[k + 1, k - 1] - refsum * vt[1]) + cabs1(refsum * vt[2])
                                    > ulp * (cabs1(h[k - 1, k - 1]) + cabs1(h[k, k]) + cabs1(h[k + 1, k + 1])))
                                {
                                    // The new reflector does not work: keep the old one.
                                    h[k, k - 1] = beta;
                                    h[k + 1, k - 1] = zero;
                                    h[k + 2, k - 1] = zero;
                                }
                                else
                                {
                                    // It does: use it and drop the negligible fill-in.
                                    h[k, k - 1] = h[k, k - 1] - refsum;
                                    h[k + 1, k - 1] = zero;
                                    h[k + 2, k - 1] = zero;
                                    v[0, m - 1] = vt[0];
                                    v[1, m - 1] = vt[1];
                                    v[2, m - 1] = vt[2];
                                }
                            }
                        }
                    }

                    // The 2 by 2 bulge at the bottom.
                    int k22 = krcol + 3 * (m22 - 1);
                    if (bmp22)
                    {
                        if (k22 == ktop - 1)
                        {
                            ZLAQR1(2, h.From(k22, k22), s[2 * m22 - 2], s[2 * m22 - 1], v.Column(m22 - 1));
                            DoubleComplex beta = v[0, m22 - 1];
                            ZLARFG(2, ref beta, v.ColumnFrom(1, m22 - 1), out tau);
                            v[0, m22 - 1] = tau;
                        }
                        else
                        {
                            DoubleComplex beta = h[k22, k22 - 1];
                            v[1, m22 - 1] = h[k22 + 1, k22 - 1];
                            ZLARFG(2, ref beta, v.ColumnFrom(1, m22 - 1), out tau);
                            v[0, m22 - 1] = tau;
                            h[k22, k22 - 1] = beta;
                            h[k22 + 1, k22 - 1] = zero;
                        }
                    }

                    // Apply the reflections to h from the left.
                    int jbot = accum ? Math.Min(ndcol, kbot) : (wantt ? n : kbot);
                    for (int j = Math.Max(ktop, krcol); j <= jbot; j++)
                    {
                        int mend = Math.Min(mbot, (j - krcol + 2) / 3);
                        for (int m = mtop; m <= mend; m++)
                        {
                            int k = krcol + 3 * (m - 1);
                            refsum = conj(v[0, m - 1]) * (h[k, j - 1] + conj(v[1, m - 1]) * h[k + 1, j - 1] + conj(v[2, m - 1]) * h[k + 2, j - 1]);
                            h[k, j - 1] = h[k, j - 1] - refsum;
                            h[k + 1, j - 1] = h[k + 1, j - 1] - refsum * v[1, m - 1];
                            h[k + 2, j - 1] = h[k + 2, j - 1] - refsum * v[2, m - 1];
                        }
                    }
                    if (bmp22)
                    {
                        for (int j = Math.Max(k22 + 1, ktop); j <= jbot; j++)
                        {
                            refsum = conj(v[0, m22 - 1]) * (h[k22, j - 1] + conj(v[1, m22 - 1]) * h[k22 + 1, j - 1]);
                            h[k22, j - 1] = h[k22, j - 1] - refsum;
                            h[k22 + 1, j - 1] = h[k22 + 1, j - 1] - refsum * v[1, m22 - 1];
                        }
                    }

                    // Apply them from the right, to h and to u (when accumulated) or z.
                    int jtop = accum ? Math.Max(ktop, incol) : (wantt ? 1 : ktop);
                    for (int m = mtop; m <= mbot; m++)
                    {
                        if (v[0, m - 1] == zero) continue;
                        int k = krcol + 3 * (m - 1);
                        for (int j = jtop; j <= Math.Min(kbot, k + 3); j++)
                        {
                            refsum = v[0, m - 1] * (h[j - 1, k] + v[1, m - 1] * h[j - 1, k + 1] + v[2, m - 1] * h[j - 1, k + 2]);
                            h[j - 1, k] = h[j - 1, k] - refsum;
                            h[j - 1, k + 1] = h[j - 1, k + 1] - refsum * conj(v[1, m - 1]);
                            h[j - 1, k + 2] = h[j - 1, k + 2] - refsum * conj(v[2, m - 1]);
                        }
                        if (accum)
                        {
                            int kms = k - incol;
                            for (int j = Math.Max(1, ktop - incol); j <= kdu; j++)
                            {
                                refsum = v[0, m - 1] * (u[j - 1, kms] + v[1, m - 1] * u[j - 1, kms + 1] + v[2, m - 1] * u[j - 1, kms + 2]);
                                u[j - 1, kms] = u[j - 1, kms] - refsum;
                                u[j - 1, kms + 1] = u[j - 1, kms + 1] - refsum * conj(v[1, m - 1]);
                                u[j - 1, kms + 2] = u[j - 1, kms + 2] - refsum * conj(v[2, m - 1]);
                            }
                        }
                        else if (wantz)
                        {
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                refsum = v[0, m - 1] * (z[j - 1, k] + v[1, m - 1] * z[j - 1, k + 1] + v[2, m - 1] * z[j - 1, k + 2]);
                                z[j - 1, k] = z[j - 1, k] - refsum;
                                z[j - 1, k + 1] = z[j - 1, k + 1] - refsum * conj(v[1, m - 1]);
                                z[j - 1, k + 2] = z[j - 1, k + 2] - refsum * conj(v[2, m - 1]);
                            }
                        }
                    }
                    if (bmp22 && v[0, m22 - 1] != zero)
                    {
                        for (int j = jtop; j <= Math.Min(kbot, k22 + 3); j++)
                        {
                            refsum = v[0, m22 - 1] * (h[j - 1, k22] + v[1, m22 - 1] * h[j - 1, k22 + 1]);
                            h[j - 1, k22] = h[j - 1, k22] - refsum;
                            h[j - 1, k22 + 1] = h[j - 1, k22 + 1] - refsum * conj(v[1, m22 - 1]);
                        }
                        if (accum)
                        {
                            int kms = k22 - incol;
                            for (int j = Math.Max(1, ktop - incol); j <= kdu; j++)
                            {
                                refsum = v[0, m22 - 1] * (u[j - 1, kms] + v[1, m22 - 1] * u[j - 1, kms + 1]);
                                u[j - 1, kms] = u[j - 1, kms] - refsum;
                                u[j - 1, kms + 1] = u[j - 1, kms + 1] - refsum * conj(v[1, m22 - 1]);
                            }
                        }
                        else if (wantz)
                        {
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                refsum = v[0, m22 - 1] * (z[j - 1, k22] + v[1, m22 - 1] * z[j - 1, k22 + 1]);
                                z[j - 1, k22] = z[j - 1, k22] - refsum;
                                z[j - 1, k22 + 1] = z[j - 1, k22 + 1] - refsum * conj(v[1, m22 - 1]);
                            }
                        }
                    }

                    // Vigilant deflation check: a subdiagonal entry is set to zero when it is small
                    // next to its neighbours on the diagonal and by the Ahues-Tisseur criterion.
                    int mstart = mtop;
                    if (krcol + 3 * (mstart - 1) < ktop) mstart++;
                    int mstop = mbot;
                    if (bmp22) mstop++;
                    if (krcol == kbot - 2) mstop++;
                    for (int m = mstart; m <= mstop; m++)
                    {
                        int k = Math.Min(kbot - 1, krcol + 3 * (m - 1));
                        if (h[k, k - 1] == zero) continue;
                        double tst1 = cabs1(h[k - 1, k - 1]) + cabs1(h[k, k]);
                        if (tst1 == 0.0)
                        {
                            if (k >= ktop + 1) tst1 += cabs1(h[k - 1, k - 2]);
                            if (k >= ktop + 2) tst1 += cabs1(h[k - 1, k - 3]);
                            if (k >= ktop + 3) tst1 += cabs1(h[k - 1, k - 4]);
                            if (k <= kbot - 2) tst1 += cabs1(h[k + 1, k]);
                            if (k <= kbot - 3) tst1 += cabs1(h[k + 2, k]);
                            if (k <= kbot - 4) tst1 += cabs1(h[k + 3, k]);
                        }
                        if (cabs1(h[k, k - 1]) <= Math.Max(smlnum, ulp * tst1))
                        {
                            double h12 = Math.Max(cabs1(h[k, k - 1]), cabs1(h[k - 1, k]));
                            double h21 = Math.Min(cabs1(h[k, k - 1]), cabs1(h[k - 1, k]));
                            double h11 = Math.Max(cabs1(h[k, k]), cabs1(h[k - 1, k - 1] - h[k, k]));
                            double h22 = Math.Min(cabs1(h[k, k]), cabs1(h[k - 1, k - 1] - h[k, k]));
                            double scl = h11 + h12;
                            double tst2 = h22 * (h11 / scl);
                            if (tst2 == 0.0 || h21 * (h12 / scl) <= Math.Max(smlnum, ulp * tst2))
                                h[k, k - 1] = zero;
                        }
                    }

                    // Fill in the last row of each bulge.
                    int mfill = Math.Min(nbmps, (kbot - krcol - 1) / 3);
                    for (int m = mtop; m <= mfill; m++)
                    {
                        int k = krcol + 3 * (m - 1);
                        refsum = v[0, m - 1] * v[2, m - 1] * h[k + 3, k + 2];
                        h[k + 3, k] = -refsum;
                        h[k + 3, k + 1] = -refsum * conj(v[1, m - 1]);
                        h[k + 3, k + 2] = h[k + 3, k + 2] - refsum * conj(v[2, m - 1]);
                    }
                }

                // Use the accumulated u to update the entries of h away from the diagonal, and z.
                if (accum)
                {
                    int jtop2 = wantt ? 1 : ktop;
                    int jbot2 = wantt ? n : kbot;
                    // k1 and nu place the part of u in use when bulges are brought in at the top or
                    // chased off at the bottom.
                    int k1 = Math.Max(1, ktop - incol);
                    int nu = (kdu - Math.Max(0, ndcol - kbot)) - k1 + 1;
                    // Horizontal multiply.
                    for (int jcol = Math.Min(ndcol, kbot) + 1; jcol <= jbot2; jcol += nh)
                    {
                        int jlen = Math.Min(nh, jbot2 - jcol + 1);
                        blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, nu, jlen, nu, one,
                            u.From(k1 - 1, k1 - 1), h.From(incol + k1 - 1, jcol - 1), zero, wh);
                        O(MatrixTriangle.Both, nu, jlen, wh, h.From(incol + k1 - 1, jcol - 1));
                    }
                    // Vertical multiply.
                    for (int jrow = jtop2; jrow <= Math.Max(ktop, incol) - 1; jrow += nv)
                    {
                        int jlen = Math.Min(nv, Math.Max(ktop, incol) - jrow);
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, jlen, nu, nu, one,
                            h.From(jrow - 1, incol + k1 - 1), u.From(k1 - 1, k1 - 1), zero, wv);
                        O(MatrixTriangle.Both, jlen, nu, wv, h.From(jrow - 1, incol + k1 - 1));
                    }
                    // z multiply (also vertical).
                    if (wantz)
                    {
                        for (int jrow = iloz; jrow <= ihiz; jrow += nv)
                        {
                            int jlen = Math.Min(nv, ihiz - jrow + 1);
                            blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, jlen, nu, nu, one,
                                z.From(jrow - 1, incol + k1 - 1), u.From(k1 - 1, k1 - 1), zero, wv);
                            O(MatrixTriangle.Both, jlen, nu, wv, z.From(jrow - 1, incol + k1 - 1));
                        }
                    }
                }
            }
        }
    }
}
