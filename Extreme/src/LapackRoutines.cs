using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {

        /// <summary>
        /// Computes the eigenvalues of a complex upper Hessenberg matrix H
        /// and, optionally, the matrices T and Z from the Schur decomposition
        /// H = Z T Z**H, where T is an upper triangular matrix (the
        /// Schur form), and Z is the unitary matrix of Schur vectors.
        /// 
        /// Small matrices are handled by the double-shift QR routine; larger ones
        /// by the small bulge multi-shift QR algorithm with aggressive early deflation.
        /// </summary>
        /// <param name="wantT">True if the full Schur form T is required;
        /// false if only eigenvalues are required.</param>
        /// <param name="wantZ">True if the matrix of Schur vectors Z is required.</param>
        /// <param name="n">The order of the matrix H.</param>
        /// <param name="ilo">Index of the first row and column of the active Hessenberg submatrix.</param>
        /// <param name="ihi">Index of the last row and column of the active Hessenberg submatrix.</param>
        /// <param name="h">The upper Hessenberg matrix.</param>
        /// <param name="w">On exit, the computed eigenvalues.</param>
        /// <param name="iloz">The first row of Z to which transformations are applied.</param>
        /// <param name="ihiz">The last row of Z to which transformations are applied.</param>
        /// <param name="z">The matrix of Schur vectors. Not referenced if <paramref name="wantZ"/> is false.</param>
        /// <param name="work">Workspace. On exit, element 0 holds the optimal workspace size.</param>
        /// <param name="lwork">The size of the workspace. If -1, only a workspace query is performed.</param>
        /// <param name="info">0 on success; otherwise the index past which eigenvalues failed to converge.</param>
        public static void O(bool wantT, bool wantZ, int n, int ilo, int ihi, Array2D<DoubleComplex> h, Array1D<DoubleComplex> w, int iloz, int ihiz, Array2D<DoubleComplex> z, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            info = 0;
            var aa = DoubleComplex.Zero;
            var bb = DoubleComplex.Zero;
            var cc = DoubleComplex.Zero;
            var dd = DoubleComplex.Zero;
            var det = DoubleComplex.Zero;
            var rtdisc = DoubleComplex.Zero;
            var swap = DoubleComplex.Zero;
            var tr2 = DoubleComplex.Zero;
            var scale = 0.0;
            var i = 0;
            var inf = 0;
            var its = 0;
            var itmax = 0;
            var k = 0;
            var kacc22 = 0;
            var kbot = 0;
            var kdu = 0;
            var ks = 0;
            var kt = 0;
            var ktop = 0;
            var ku = 0;
            var kv = 0;
            var kwh = 0;
            var kwtop = 0;
            var kwv = 0;
            var ld = 0;
            var ls = 0;
            var lwkopt = 0;
            var ndec = 0;
            var ndfl = 0;
            var nh = 0;
            var nho = 0;
            var nibble = 0;
            var nmin = 0;
            var ns = 0;
            var nsmax = 0;
            var nsr = 0;
            var nve = 0;
            var nw = 0;
            var nwmax = 0;
            var nwr = 0;
            var nwupbd = 0;
            bool sorted = false;
            var jbcmpz = new string(' ', 2);

            Array2D<DoubleComplex> zdum = new Array2D<DoubleComplex>(1, 1);

            if (ags == null)
            {
                ags = new Func<DoubleComplex, double>(Cabs1);
            }
            Func<DoubleComplex, double> cabs1 = ags;

            info = 0;
            if (n == 0)
            {
                // ==== Quick return for N = 0: nothing to do. ====
                work[0] = DoubleComplex.One;
            }
            else
            {
                if (n <= 11)
                {
                    // ==== Tiny matrices use the double-shift QR routine. ====
                    lwkopt = 1;
                    if (lwork != -1)
                    {
                        ZLAHQR(wantT, wantZ, n, ilo, ihi, h, w, iloz, ihiz, z, out info);
                    }
                }
                else
                {
                    // ========== Set up job flags for ILAENV. ==========
                    info = 0;
                    if (wantT)
                    {
                        jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 0, 'S');
                    }
                    else
                    {
                        jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 0, 'E');
                    }
                    if (wantZ)
                    {
                        jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 1, 'V');
                    }
                    else
                    {
                        jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 1, 'N');
                    }

                    // ==== NWR: Recommended deflation window size ====
                    nwr = LapackRoutines.Ilaenv(13, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                    // Keep the window at least 2 wide, and no wider than the active block or a
                    // third of N. For example, N = 30 caps it at (30 - 1) / 3 = 9.
                    nwr = Math.Max(2, nwr);
                    nwr = Math.Min(ihi - ilo + 1, Math.Min((n - 1) / 3, nwr));

                    // ==== NSR: The number of simultaneous shifts ====
                    nsr = LapackRoutines.Ilaenv(15, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                    // Cap the shift count by the active block and by (N + 6) / 9, the largest
                    // count whose sweep workspace fits inside H. N = 30 gives at most 4 shifts.
                    nsr = Math.Min(nsr, Math.Min((n + 6) / 9, ihi - ilo));
                    // Shifts are used in pairs, so an odd count is rounded down. The Max keeps at
                    // least one pair; an odd 5 becomes 4, and 1 becomes 2.
                    nsr = Math.Max(2, nsr - (nsr % 2));

                    // ==== Workspace query for the deflation routine ====
                    V(wantT, wantZ, n, ilo, ihi, nwr + 1, h, iloz, ihiz, z, out ls, out ld, w, h, n, h, n, h, work, -1);

                    // ==== Optimal workspace ====
                    lwkopt = Math.Max(3 * nsr / 2, (int)work[0].Re);
                    // A workspace query returns here, before any tuning parameter past this point
                    // is read and before H is touched.
                    if (lwork == -1)
                    {
                        work[0] = new DoubleComplex(lwkopt, 0.0);
                        return;
                    }

                    // ==== NMIN: Crossover point for the small-matrix routine ====
                    nmin = Ilaenv(12, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                    // Never let the crossover fall below the order at which the small-matrix path
                    // was already taken above.
                    nmin = Math.Max(11, nmin);

                    // ==== NIBBLE: Crossover point for skipping a QR sweep ====
                    nibble = Ilaenv(14, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                    nibble = Math.Max(0, nibble);

                    // ==== KACC22: Accumulation of reflections in the sweep ====
                    kacc22 = Ilaenv(16, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                    kacc22 = Math.Max(0, kacc22);
                    kacc22 = Math.Min(2, kacc22);

                    // ==== NWMAX: Largest deflation window that fits the workspace ====
                    nwmax = Math.Min((n - 1) / 3, lwork / 2);
                    nw = nwmax;

                    // ==== NSMAX: Largest number of shifts that fits the workspace ====
                    nsmax = Math.Min((n + 6) / 9, 2 * lwork / 3);
                    // The shift maximum must be even, like NSR, because shifts are applied in
                    // pairs.
                    nsmax -= (nsmax % 2);

                    // ==== NDFL: an iteration count restarted at deflation. ====
                    ndfl = 1;

                    // ==== ITMAX: iteration limit ====
                    itmax = Math.Max(30, 12) * Math.Max(10, ihi - ilo + 1);
                    kbot = ihi - 1;
                    its = 0;
                    while (its < itmax)
                    {
                        if (kbot + 1 < ilo)
                        {
                            // ==== Done when KBOT < ILO ====
                            break;
                        }

                        // ==== Locate active block ====
                        for (k = kbot; k >= ilo; k--)
                        {
                            // An exactly zero subdiagonal marks a split; deflation routines store
                            // exact zeros when an entry is negligible. If none is found, K ends at
                            // ILO - 1, so KTOP becomes ILO.
                            if (h[k, k - 1] == DoubleComplex.Zero)
                            {
                                break;
                            }
                        }
                        ktop = k + 1;

                        // NH is the size of the active block in one-based terms: KBOT - KTOP + 1
                        // using the zero-based KBOT, plus one.
                        nh = kbot - ktop + 2;
                        nwupbd = Math.Min(nh, nwmax);

                        // ==== Choose deflation window ====
                        if (ndfl < 5)
                        {
                            // While deflation is still making progress, use the recommended window
                            // size. After five fruitless iterations, double the window each time,
                            // up to the upper bound.
                            nw = Math.Min(nwupbd, nwr);
                        }
                        else
                        {
                            nw = Math.Min(nwupbd, 2 * nw);
                        }
                        if (nw < nwmax)
                        {
                            // A window one short of the whole block is widened to cover it all,
                            // because leaving a single row outside gains nothing.
                            if (nw >= nh - 1)
                            {
                                nw = nh;
                            }
                            else
                            {
                                kwtop = kbot - nw + 1;
                                // Grow the window by one row when its spike entry is larger than
                                // the subdiagonal just above it. The next entry up is then a
                                // better place to split.
                                if (cabs1(h[kwtop, kwtop - 1]) > cabs1(h[kwtop - 1, kwtop - 2]))
                                {
                                    nw++;
                                }
                            }
                        }

                        if (ndfl < 5)
                        {
                            ndec = -1;
                        }
                        else
                        {
                            // Once the window has hit its upper bound with no deflation, shrink it
                            // by a growing amount each iteration, resetting when it would drop
                            // below 2. This varies the window so aggressive early deflation does
                            // not keep failing in the same place.
                            if (ndec >= 0 || nw >= nwupbd)
                            {
                                ndec++;
                                if (nw - ndec < 2)
                                {
                                    ndec = 0;
                                }
                                nw -= ndec;
                            }
                        }

                        // ==== Split the workspace of H ====
                        kv = n - nw;
                        kt = nw;
                        nho = n - nw - kt - 1;
                        kwv = nw + 1;
                        nve = n - nw - kwv;

                        // ==== Aggressive early deflation ====
                        V(
                            wantT, wantZ, n, ktop, kbot + 1,
                            nw,
                            h,
                            iloz, ihiz, z,
                            out ls, out ld,
                            w, h.From(kv, 0), nho,
                            h.From(kv, kt), nve, h.From(kwv, 0),
                            work, lwork);

                        // ==== Adjust active block ====
                        kbot -= ld;
                        ks = kbot - ls + 1;

                        // ==== Skip the QR sweep if enough eigenvalues deflated ====
                        if (ld == 0 || (100 * ld <= nw * nibble && kbot - ktop + 2 > Math.Min(nmin, nwmax)))
                        {
                            ns = Math.Min(nsmax, Math.Min(nsr, Math.Max(2, kbot - ktop + 1)));
                            ns -= ns % 2;
                            // Every sixth iteration without deflation, use ad hoc shifts built
                            // from the diagonal and subdiagonal. This breaks cycles in which the
                            // computed shifts stop making progress.
                            if (ndfl % 6 == 0)
                            {
                                // ==== Exceptional shifts ====
                                ks = kbot - ns + 1;
                                for (i = kbot; i >= ks + 1; i -= 2)
                                {
                                    w[i] = h[i, i] + (3.0 / 4.0) * cabs1(h[i, i - 1]);
                                    w[i - 1] = w[i];
                                }
                            }
                            else
                            {
                                // Too few shifts came back from AED, so compute eigenvalues of the
                                // trailing NS-by-NS submatrix instead. The copy and its
                                // eigen-solve use the spare bottom rows of H as scratch.
                                if (kbot - ks < ns / 2)
                                {
                                    // ==== Get shifts from a trailing submatrix ====
                                    ks = kbot - ns + 1;
                                    kt = n - ns;
                                    O(MatrixTriangle.Both, ns, ns, h.From(ks, ks), h.From(kt, 0));
                                    ZLAHQR(false, false, ns, 1, ns, h.From(kt, 0), w.From(ks), 1, 1, zdum, out inf);
                                    // INF counts the leading eigenvalues that failed to converge.
                                    // Skip them, because only the entries from KS + INF onward are
                                    // valid.
                                    ks += inf;
                                    if (ks >= kbot)
                                    {
                                        // ==== Use the eigenvalues of the trailing 2-by-2 block ====
                                        scale = cabs1(h[kbot - 1, kbot - 1]) + cabs1(h[kbot, kbot - 1]) + cabs1(h[kbot - 1, kbot]) + cabs1(h[kbot, kbot]);
                                        aa = h[kbot - 1, kbot - 1] / scale;
                                        cc = h[kbot, kbot - 1] / scale;
                                        bb = h[kbot - 1, kbot] / scale;
                                        dd = h[kbot, kbot] / scale;
                                        tr2 = (aa + dd) / 2.0;
                                        // Relative to the half trace, the two roots are tr2 ±
                                        // sqrt(-det'), where det' is the determinant of the
                                        // shifted block. This matches the quadratic (λ - tr2)^2 =
                                        // -det'.
                                        det = (aa - tr2) * (dd - tr2) - bb * cc;
                                        rtdisc = DoubleComplex.Sqrt(-det);
                                        w[kbot - 1] = (tr2 + rtdisc) * scale;
                                        w[kbot] = (tr2 - rtdisc) * scale;
                                        ks = kbot - 1;
                                    }
                                }

                                // When there are more candidates than needed, sort them in
                                // decreasing magnitude. The smallest ones then sit at the bottom,
                                // next to KBOT, and are the ones kept.
                                if (kbot - ks + 1 > ns)
                                {
                                    // ==== Sort the shifts (Helps a little) ====
                                    sorted = false;
                                    // This is a bubble sort that stops early once a full pass
                                    // makes no swap.
                                    for (k = kbot; k >= ks + 1; k--)
                                    {
                                        if (sorted)
                                        {
                                            break;
                                        }
                                        sorted = true;
                                        for (i = ks; i < k; i++)
                                        {
                                            if (cabs1(w[i]) < cabs1(w[i + 1]))
                                            {
                                                sorted = false;
                                                swap = w[i];
                                                w[i] = w[i + 1];
                                                w[i + 1] = swap;
                                            }
                                        }
                                    }
                                }
                            }
                            // With a single pair of shifts, use the one nearer H(KBOT,KBOT) for
                            // both. This keeps a real-like double shift and speeds up convergence
                            // at the bottom.
                            if (kbot - ks + 1 == 2)
                            {
                                // ==== Use the shift closer to H(KBOT,KBOT) twice ====
                                if (cabs1(w[kbot] - h[kbot, kbot]) < cabs1(w[kbot - 1] - h[kbot, kbot]))
                                {
                                    w[kbot - 1] = w[kbot];
                                }
                                else
                                {
                                    w[kbot] = w[kbot - 1];
                                }
                            }

                            // ==== Use up to NS of the smallest magnitude shifts ====
                            ns = Math.Min(ns, kbot - ks + 1);
                            ns -= ns % 2;
                            ks = kbot - ns + 1;

                            // ==== Split the workspace of H for the sweep ====
                            kdu = 3 * ns - 3;
                            ku = n - kdu;
                            kwh = kdu;
                            nho = n - kdu - kdu - 3;
                            kwv = kdu + 3;
                            nve = n - kdu - kwv;

                            // ==== Multi-shift sweep ====
                            ZLAQR5(wantT, wantZ, kacc22,
                                n, ktop,
                                kbot + 1, ns, w.From(ks),
                                h, iloz, ihiz, z, work.AsArray2DFrom(0, 3),
                                h.From(ku, 0), nve, h.From(kwv, 0),
                                nho, h.From(ku, kwh));
                        }

                        // ==== Iteration counter ====
                        if (ld > 0)
                        {
                            ndfl = 1;
                        }
                        else
                        {
                            ndfl++;
                        }
                        its++;
                    }

                    // ==== Iteration limit exceeded ====
                    if (its >= itmax)
                    {
                        // INFO is the one-based index of the last unconverged row. Eigenvalues in
                        // W after it have converged, and the rest are not valid.
                        info = kbot + 1;
                    }
                }

                // ==== Setting WORK to optimal workspace size. ====
                work[0] = new DoubleComplex(lwkopt, 0);
            }
        }

        /// <summary>
        /// Performs aggressive early deflation on the trailing deflation window
        /// of an upper Hessenberg matrix H.
        /// 
        /// The window is reduced to Schur form, converged eigenvalues are deflated,
        /// the remaining eigenvalues are returned as shifts, and the
        /// transformations are applied to H and, optionally, to Z.
        /// </summary>
        /// <param name="wantT">True if the full Schur form is being computed.</param>
        /// <param name="wantZ">True if the matrix of Schur vectors Z is updated.</param>
        /// <param name="n">The order of the matrix H.</param>
        /// <param name="ktop">The first row and column of the isolated diagonal block.</param>
        /// <param name="kbot">The last row and column of the isolated diagonal block.</param>
        /// <param name="nw">The requested deflation window size.</param>
        /// <param name="h">The upper Hessenberg matrix.</param>
        /// <param name="iloz">The first row of Z to which transformations are applied.</param>
        /// <param name="ihiz">The last row of Z to which transformations are applied.</param>
        /// <param name="z">The matrix of Schur vectors. Not referenced if <paramref name="wantZ"/> is false.</param>
        /// <param name="ns">On exit, the number of unconverged eigenvalues available as shifts.</param>
        /// <param name="nd">On exit, the number of converged eigenvalues.</param>
        /// <param name="sh">On exit, the shifts followed by the converged eigenvalues.</param>
        /// <param name="v">Workspace for the orthogonal transformation of the window.</param>
        /// <param name="nh">The number of columns of <paramref name="t"/> available as workspace.</param>
        /// <param name="t">Workspace for the deflation window.</param>
        /// <param name="nv">The number of rows of <paramref name="wv"/> available as workspace.</param>
        /// <param name="wv">Workspace.</param>
        /// <param name="work">Workspace. On exit, element 0 holds the optimal workspace size.</param>
        /// <param name="lwork">The size of the workspace. If -1, only a workspace query is performed.</param>
        public static void V(bool wantT, bool wantZ, int n, int ktop, int kbot, int nw, Array2D<DoubleComplex> h, int iloz, int ihiz, Array2D<DoubleComplex> z,
            out int ns, out int nd, Array1D<DoubleComplex> sh, Array2D<DoubleComplex> v, int nh, Array2D<DoubleComplex> t, int nv, Array2D<DoubleComplex> wv, Array1D<DoubleComplex> work, int lwork)
        {
            ns = 0;
            nd = 0;
            var linearAlgebra = CoreImplementations.LinearAlgebra;
            var alpha = DoubleComplex.Zero;
            var s = DoubleComplex.Zero;
            var tau = DoubleComplex.Zero;

            var foo = 0.0;
            var safmax = 0.0;
            var safmin = 0.0;
            var smlnum = 0.0;
            var ulp = 0.0;
            var i = 0;
            var ifst = 0;
            var ilst = 0;
            var info = 0;
            var infqr = 0;
            var j = 0;
            var jw = 0;
            var kcol = 0;
            var kln = 0;
            var knt = 0;
            var krow = 0;
            var kwtop = 0;
            var ltop = 0;
            var lwk1 = 0;
            var lwk2 = 0;
            var lwk3 = 0;
            var lwkopt = 0;
            var nmin = 0;

            var ldh = h.LeadingDimension;
            var ldv = v.LeadingDimension;
            var ldt = t.LeadingDimension;

            if (agt == null)
            {
                agt = new Func<DoubleComplex, double>(Cabs1);
            }
            Func<DoubleComplex, double> cabs1 = agt;

            // JW is the actual window size, clipped to the active block. Windows of size 1 or 2
            // need no LAPACK-style workspace.
            jw = Math.Min(nw, kbot - ktop + 1);
            if (jw <= 2)
            {
                lwkopt = 1;
            }
            else
            {
                // ==== Workspace for the Hessenberg reduction, the unitary update ====
                // ==== and the Schur factorization of the window ====
                ZGEHRD(jw, 1, jw - 1, t, work, work, -1, out info);
                lwk1 = (int)work[0].Re;
                V(MatrixOperationSide.Right, TransposeOperation.None, jw, jw, 1, jw - 1, t, work, v, work, -1, out info);
                lwk2 = (int)work[0].Re;
                O(true, true, jw, 1, jw, t, sh, 1, jw, v, work, -1, out infqr);
                lwk3 = (int)work[0].Re;
                // The Hessenberg reduction and the unitary update both need JW extra elements for
                // the Householder vector kept in WORK. The Schur solve runs on its own, so its
                // need is taken separately.
                lwkopt = Math.Max(jw + Math.Max(lwk1, lwk2), lwk3);
            }

            if (lwork == -1)
            {
                work[0] = new DoubleComplex(lwkopt, 0);
                return;
            }
            ns = 0;
            nd = 0;
            work[0] = DoubleComplex.One;
            // An empty block or an empty window deflates nothing. NS and ND stay 0 and the routine
            // returns.
            if (ktop > kbot)
            {
                return;
            }
            if (nw < 1)
            {
                return;
            }

            // ==== Machine constants for deflation ====
            safmin = DLAMCH('S');
            safmax = 1 / safmin;
            Ignore(ref safmin, ref safmax);
            ulp = DLAMCH('P');
            // The absolute deflation threshold scales with N. It keeps tiny entries from being
            // judged relative to a zero diagonal.
            smlnum = safmin * (n / ulp);
            jw = Math.Min(nw, kbot - ktop + 1);
            kwtop = kbot - jw;

            // ==== S is the value of the spike ====
            if (kwtop + 1 == ktop)
            {
                s = DoubleComplex.Zero;
            }
            else
            {
                s = h[kwtop, kwtop - 1];
            }
            if (kbot == kwtop + 1)
            {
                // ==== 1-by-1 deflation window ====
                sh[kwtop] = h[kwtop, kwtop];
                ns = 1;
                nd = 0;
                // A lone eigenvalue deflates when its coupling is negligible next to the diagonal
                // entry. The stored zero then splits the matrix for the caller's block search.
                if (cabs1(s) <= Math.Max(smlnum, ulp * cabs1(h[kwtop, kwtop])))
                {
                    ns = 0;
                    nd = 1;
                    if (kwtop + 1 > ktop)
                    {
                        h[kwtop, kwtop - 1] = DoubleComplex.Zero;

                    }
                }
                work[0] = DoubleComplex.One;
                return;
            }

            // ==== Copy the deflation window into T ====
            O(MatrixTriangle.Upper, jw, jw, h.From(kwtop, kwtop), t);

            // ==== Copy its subdiagonal ====
            linearAlgebra.Copy(jw - 1, h.VectorFrom(kwtop + 1, kwtop, ldh + 1), t.VectorFrom(1, 0, ldt + 1));

            // ==== Initialize V to the identity ====
            ZLASET(MatrixTriangle.Both, jw, jw, DoubleComplex.Zero, DoubleComplex.One, v);

            // ==== Schur factorization of the window ====
            nmin = LapackRoutines.Ilaenv(12, "ZLAQR3", "SV", jw, 1, jw, lwork);
            if (jw > nmin)
            {
                O(true, true, jw, 1, jw, t, sh.From(kwtop), 1, jw, v, work, lwork, out infqr);
            }
            else
            {
                ZLAHQR(true, true, jw, 1, jw, t, sh.From(kwtop), 1, jw, v, out infqr);
            }

            // ==== Deflation detection loop ====
            ns = jw;
            // The first INFQR window eigenvalues did not converge. They stay untested at the top,
            // and ILST marks where undeflatable ones are gathered.
            ilst = infqr + 1;
            knt = infqr + 1;
            while (knt <= jw)
            {
                // Each test reads the bottom unprocessed eigenvalue. Its spike component is s
                // times the first entry of its Schur vector, and a zero diagonal falls back to |s|
                // as the scale.
                foo = cabs1(t[ns - 1, ns - 1]);
                if (foo == 0)
                {
                    foo = cabs1(s);
                }

                if (cabs1(s) * cabs1(v[0, ns - 1]) <= Math.Max(smlnum, ulp * foo))
                {
                    // ==== Deflatable ====
                    ns--;
                }
                else
                {
                    // ==== Not deflatable: move it to the top of the window ====
                    ifst = ns - 1;
                    // Reordering moves the eigenvalue to the top of the undeflated group. A new
                    // one then sits at position NS, and the loop always examines the trailing
                    // entry.
                    O('V', jw, t, v, ifst + 1, ilst, out info);
                    ilst++;
                }
                knt++;
            }

            // ==== Return to Hessenberg form ====
            if (ns == 0)
            {
                s = DoubleComplex.Zero;
            }

            if (ns < jw)
            {
                // ==== Sort the diagonal of T into decreasing order of magnitude ====
                i = infqr;
                // This selection sort uses Schur swaps and changes T and V together. It puts
                // larger eigenvalues first, so the smallest remain as the shifts at the bottom.
                while (i < ns)
                {
                    ifst = i;
                    j = i + 1;
                    while (j < ns)
                    {
                        if (cabs1(t[j, j]) > cabs1(t[ifst, ifst]))
                        {
                            ifst = j;
                        }
                        j++;
                    }
                    ilst = i + 1;
                    if (ifst + 1 != ilst)
                    {
                        O('V', jw, t, v, ifst + 1, ilst, out info);
                    }
                    i++;
                }
            }

            // ==== Restore shift/eigenvalue array from T ====
            i = infqr;
            while (i < jw)
            {
                sh[kwtop + i] = t[i, i];
                i++;
            }

            // Nothing needs changing when the whole window stayed unconverged with a nonzero
            // spike. Otherwise T, the spike and the transformations are written back.
            if (ns < jw || s == DoubleComplex.Zero)
            {
                if (ns > 1 && s != DoubleComplex.Zero)
                {
                    // ==== Reflect spike back into lower triangle ====
                    linearAlgebra.Copy(ns, v.VectorFrom(0, 0, ldv), (ArraySlice<DoubleComplex>)work);

                    i = 0;
                    while (i < ns)
                    {
                        work[i] = DoubleComplex.Conjugate(work[i]);
                        i++;
                    }
                    alpha = work[0];
                    ZLARFG(ns, ref alpha, (ArraySlice<DoubleComplex>)work.From(1), out tau);
                    work[0] = DoubleComplex.One;

                    // Clear the stale lower part of T below the subdiagonal before applying the
                    // reflector and reducing back to Hessenberg form.
                    ZLASET(MatrixTriangle.Lower, jw - 2, jw - 2, DoubleComplex.Zero, DoubleComplex.Zero, t.From(2, 0));

                    ZLARF(MatrixOperationSide.Left, ns, jw, (ArraySlice<DoubleComplex>)work, DoubleComplex.Conjugate(tau), t, work.From(jw));
                    ZLARF(MatrixOperationSide.Right, ns, ns, (ArraySlice<DoubleComplex>)work, tau, t, work.From(jw));
                    ZLARF(MatrixOperationSide.Right, jw, ns, (ArraySlice<DoubleComplex>)work, tau, v, work.From(jw));
                    ZGEHRD(jw, 1, ns, t, work, work.From(jw), lwork - jw, out info);
                }

                // ==== Copy updated reduced window into place ====
                if (kwtop + 1 > 1)
                {
                    // The new spike collapses to the single entry s·conj(V(0,0)). It is skipped
                    // when the window starts at row 0, where no entry lies to its left.
                    h[kwtop, kwtop - 1] = DoubleComplexOperations.ConjugateMultiply(v[0, 0], s);
                }
                O(MatrixTriangle.Upper, jw, jw, t, h.From(kwtop, kwtop));
                linearAlgebra.Copy(jw - 1, t.VectorFrom(1, 0, ldt + 1), h.VectorFrom(kwtop + 1, kwtop, ldh + 1));

                // ==== Accumulate unitary matrix in order to update H and Z ====
                if (ns > 1 && s != DoubleComplex.Zero)
                {
                    V(MatrixOperationSide.Right, TransposeOperation.None, jw, ns, 1, ns, t, work, v, work.From(jw), lwork - jw, out info);
                }

                // ==== Update vertical slab in H ====
                if (wantT)
                {
                    ltop = 1;
                }
                else
                {
                    ltop = ktop;
                }
                krow = ltop - 1;
                // Apply V to the columns of the window above it in blocks of NV rows, buffered
                // through WV. Without the full Schur form (wantT false), rows above KTOP are left
                // alone.
                while (nv > 0 ? krow <= kwtop - 1 : krow >= kwtop - 1)
                {
                    kln = Math.Min(nv, kwtop - krow);
                    linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw, 
                        DoubleComplex.One,
                        h.From(krow, kwtop), v,
                        DoubleComplex.Zero, wv);
                    O(MatrixTriangle.Both, kln, jw, wv, h.From(krow, kwtop));
                    krow += nv;
                }

                // ==== Update horizontal slab in H ====
                if (wantT)
                {
                    kcol = kbot;
                    // The rows of the window to the right of it are updated only when the full
                    // Schur form is wanted, using T as a buffer NH columns wide.
                    while (nh > 0 ? kcol <= n - 1 : kcol >= n - 1)
                    {
                        kln = Math.Min(nh, n - kcol);
                        linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, jw, kln, jw,
                            DoubleComplex.One,
                            v, h.From(kwtop, kcol),
                            DoubleComplex.Zero, t);
                        O(MatrixTriangle.Both, jw, kln, t, h.From(kwtop, kcol));
                        kcol += nh;
                    }
                }

                // ==== Update vertical slab in Z ====
                if (wantZ)
                {
                    krow = iloz - 1;
                    while (nv > 0 ? krow <= ihiz - 1 : krow >= ihiz - 1)
                    {
                        kln = Math.Min(nv, ihiz - krow);
                        linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw,
                            DoubleComplex.One,
                            z.From(krow, kwtop), v,
                            DoubleComplex.Zero, wv);
                        O(MatrixTriangle.Both, kln, jw, wv, z.From(krow, kwtop));
                        krow += nv;
                    }
                }
            }

            // ==== Number of deflations and unconverged shifts ====
            nd = jw - ns;
            ns = ns - infqr;

            work[0] = new DoubleComplex(lwkopt, 0);
        }
    }
}
