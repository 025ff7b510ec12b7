using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// Provides managed implementations of LAPACK routines for complex matrices.
    /// </summary>
    /// <typeparam name="A">A type supporting basic algebraic operations.</typeparam>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Computes the eigenvalues and Schur factorization of an upper Hessenberg matrix using the
        /// multishift QR algorithm with aggressive early deflation.
        /// </summary>
        /// <param name="wantT">Indicates whether the full Schur form is required.</param>
        /// <param name="wantZ">Indicates whether the Schur vectors are required.</param>
        /// <param name="n">The order of the matrix.</param>
        /// <param name="ilo">The first row of the active block.</param>
        /// <param name="ihi">The last row of the active block.</param>
        /// <param name="h">The upper Hessenberg matrix.</param>
        /// <param name="w">On return, the computed eigenvalues.</param>
        /// <param name="iLoZ">The first row of z to which transformations are applied.</param>
        /// <param name="iHiZ">The last row of z to which transformations are applied.</param>
        /// <param name="z">The matrix of Schur vectors.</param>
        /// <param name="work">Workspace. On return, the first element contains the optimal workspace size.</param>
        /// <param name="lWork">The size of the workspace, or -1 for a workspace query.</param>
        /// <param name="info">
        /// 0: successful exit
        /// > 0: the algorithm failed to compute all the eigenvalues within the maximum number of iterations.
        /// </param>
        public static void V
        (
            bool wantT, bool wantZ, int n, int ilo, int ihi, Array2D<Complex<A>> h, Array1D<Complex<A>> w, int iLoZ,
            int iHiZ, Array2D<Complex<A>> z, Array1D<Complex<A>> work, int lWork, out int info
        )
        {
            // Every path through this method sets info again before using it, so a caller that
            // ignores the query path still sees 0 unless the sweep runs out of iterations.
            info = 0;
            Complex<A> h11 = Complex<A>.Zero;
            Complex<A> h12 = Complex<A>.Zero;
            Complex<A> h21 = Complex<A>.Zero;
            Complex<A> h22 = Complex<A>.Zero;
            Complex<A> det = Complex<A>.Zero;
            Complex<A> rtDisc = Complex<A>.Zero;
            Complex<A> swap = Complex<A>.Zero;
            Complex<A> tr2 = Complex<A>.Zero;
            A s = Operations<A>.Zero;
            int i = 0;
            int inf = 0;
            int it = 0;
            int itMax = 0;
            int k = 0;
            int kacc22 = 0;
            int kBot = 0;
            int kdu = 0;
            int ks = 0;
            int kt = 0;
            int kTop = 0;
            int ku = 0;
            int kv = 0;
            int kwh = 0;
            int kwTop = 0;
            int kwv = 0;
            int ld = 0;
            int ls = 0;
            int lWkOpt = 0;
            int nDec = 0;
            int ndfl = 0;
            int nh = 0;
            int nho = 0;
            int nibble = 0;
            int nMin = 0;
            int ns = 0;
            int nsMax = 0;
            int nsr = 0;
            int nve = 0;
            int nw = 0;
            int nwMax = 0;
            int nwr = 0;
            int nwUpBd = 0;

            bool sorted = false;
            string ch = new string(' ', 2);
            Array2D<Complex<A>> H1 = new Array2D<Complex<A>>(1, 1);

            // The magnitude function is resolved once and cached in abp. Every magnitude
            // comparison below goes through cabs1, so changing it changes deflation, window and
            // shift decisions together.
            if (abp == null) abp = Cabs1;
            Func<Complex<A>, A> cabs1 = abp;

            info = 0;
            if (n == 0)
            {
                work[0] = Complex<A>.One;
                return;
            }
            else
            {
                // Matrices of order 11 or less go straight to the small-matrix routine. A
                // workspace query (lWork == -1) then just reports a size of 1 and leaves h
                // untouched.
                if (n <= 11)
                {
                    // small matrix
                    lWkOpt = 1;
                    if (lWork != -1)
                        ZLAHQR(wantT, wantZ, n, ilo, ihi, h, w, iLoZ, iHiZ, z, out info);
                }
                else
                {
                    info = 0;
                    if (wantT) ch = ManagedLapack.ReplaceCharacter(ch, 0, 'S');
                    else ch = ManagedLapack.ReplaceCharacter(ch, 0, 'E');

                    if (wantZ) ch = ManagedLapack.ReplaceCharacter(ch, 1, 'V');
                    else ch = ManagedLapack.ReplaceCharacter(ch, 1, 'N');

                    // Recommended deflation window size.
                    nwr = Ilaenv(13, "ZLAQR0", ch, n, ilo, ihi, lWork);
                    // The deflation window needs at least 2 rows. It can be no larger than the
                    // active block, and no larger than (n-1)/3, because its workspace is carved
                    // out of h itself. For example, n = 30 caps the window at 9.
                    nwr = Math.Max(2, nwr);
                    nwr = Math.Min(ihi - ilo + 1, Math.Min((n - 1) / 3, nwr));

                    // Recommended number of simultaneous shifts.
                    nsr = Ilaenv(15, "ZLAQR0", ch, n, ilo, ihi, lWork);
                    // The shift count is capped by the block size and by (n+6)/9, then forced to
                    // be even and at least 2. For example, 7 becomes 6.
                    nsr = Math.Min(nsr, Math.Min((n + 6) / 9, ihi - ilo));
                    nsr = Math.Max(2, nsr - (nsr % 2));

                    // Workspace query for the deflation step.
                    V(wantT, wantZ, n, ilo, ihi, nwr + 1, h, iLoZ, iHiZ, z, out ls, out ld, w, h, n, h, n, h, work, -1);
                    // The optimal size is the larger of what the shift sweep needs (3*nsr/2) and
                    // what the deflation step reported.
                    lWkOpt = Math.Max(3 * nsr / 2, Operations<A>.ToInt32.Invoke(work[0].Re));

                    // A workspace query returns here, before any tuning value is read or h is
                    // changed.
                    if (lWork == -1)
                    {
                        work[0] = new Complex<A>(Operations<A>.FromInt32.Invoke(lWkOpt), Operations<A>.FromInt32.Invoke(0));
                        return;
                    }

                    // Crossover point to the small matrix algorithm.
                    nMin = Ilaenv(12, "ZLAQR0", ch, n, ilo, ihi, lWork);
                    // The crossover never drops below 11, so the small-matrix path above and the
                    // recursive shift computation below agree on a lower limit.
                    nMin = Math.Max(11, nMin);
                    // Threshold for skipping a QR sweep.
                    nibble = Ilaenv(14, "ZLAQR0", ch, n, ilo, ihi, lWork);
                    nibble = Math.Max(0, nibble);
                    // Use of matrix-matrix multiplication in the sweeps.
                    kacc22 = Ilaenv(16, "ZLAQR0", ch, n, ilo, ihi, lWork);
                    kacc22 = Math.Max(0, kacc22);
                    // kacc22 is clamped to 0..2 before it is passed on to the sweep.
                    kacc22 = Math.Min(2, kacc22);

                    // These caps follow the actual workspace: a window of nw needs about 2*nw
                    // entries, and ns shifts need about 3*ns/2.
                    nwMax = Math.Min((n - 1) / 3, lWork / 2);
                    nw = nwMax;
                    nsMax = Math.Min((n + 6) / 9, 2 * lWork / 3);
                    // The shift limit has to stay even, because shifts are applied in pairs.
                    nsMax -= nsMax % 2;
                    ndfl = 1;
                    // This evaluates to 30 * max(10, block size). For example, a 50-row block
                    // allows 1500 iterations before failure is reported.
                    itMax = Math.Max(30, 12) * Math.Max(10, ihi - ilo + 1);
                    // kBot is zero-based. The loop below finishes when every row down to ilo has
                    // deflated.
                    kBot = ihi - 1;
                    for (it = 0; it < itMax; it++)
                    {
                        if (kBot + 1 < ilo) break;

                        // Locate the active block.
                        for (k = kBot; k >= ilo; k--)
                        {
                            // An exact zero on the subdiagonal splits the matrix. If none is
                            // found, k ends at ilo - 1, so kTop becomes ilo.
                            if (h[k, k - 1] == Complex<A>.Zero) break;
                        }
                        kTop = k + 1;

                        // Select the deflation window size.
                        nh = kBot - kTop + 2;
                        nwUpBd = Math.Min(nh, nwMax);
                        // While deflation keeps succeeding, the recommended window is used. After
                        // 5 sweeps without deflation, the window doubles each time, up to the
                        // bound.
                        if (ndfl < 5) nw = Math.Min(nwUpBd, nwr);
                        else nw = Math.Min(nwUpBd, 2 * nw);
                        if (nw < nwMax)
                        {
                            // When the window would cover all but one row of the block, it takes
                            // the whole block instead.
                            if (nw >= nh - 1) nw = nh;
                            else
                            {
                                kwTop = kBot - nw + 1;
                                // The window grows by one row when the subdiagonal at its top edge
                                // is larger than the one just above it, so the edge falls on the
                                // smaller entry.
                                if (Operations<A>.GreaterThan.Invoke(cabs1.Invoke(h[kwTop, kwTop - 1]), cabs1.Invoke(h[kwTop - 1, kwTop - 2])))
                                    nw++;
                            }
                        }

                        // nDec = -1 switches off shrinking. Once windows have grown to the bound
                        // without success, each later pass shrinks the window by a growing amount,
                        // wrapping back to 0 rather than leaving fewer than 2 rows.
                        if (ndfl < 5) nDec = -1;
                        else if (nDec >= 0 || nw >= nwUpBd)
                        {
                            nDec++;
                            if (nw - nDec < 2) nDec = 0;
                            nw -= nDec;
                        }

                        // Aggressive early deflation.
                        kv = n - nw;
                        kt = nw;
                        nho = n - nw - kt - 1;
                        kwv = nw + 1;
                        nve = n - nw - kwv;
                        V
                        (
                            wantT, wantZ, n, kTop, kBot + 1, nw, h, iLoZ, iHiZ, z, out ls, out ld, w,
                            h.From(kv, 0), nho, h.From(kv, kt), nve, h.From(kwv, 0), work, lWork
                        );
                        // ld eigenvalues have converged at the bottom and leave the active block.
                        // ls shifts have been left in w, ending at the new kBot.
                        kBot -= ld;
                        ks = kBot - ls + 1;

                        // A sweep runs only when nothing deflated, or when fewer than nibble
                        // percent of the window deflated and the block is still large. For
                        // example, with nibble = 14 and nw = 10, ld = 1 still sweeps.
                        if (ld == 0 || (100 * ld <= nw * nibble && kBot - kTop + 2 > Math.Min(nMin, nwMax)))
                        {
                            ns = Math.Min(nsMax, Math.Min(nsr, Math.Max(2, kBot - kTop + 1)));
                            ns -= ns % 2;

                            // On every sixth pass without deflation, exceptional shifts replace
                            // the computed ones to break a stall. Each pair is h[i,i] +
                            // 0.75*|h[i,i-1]|, used twice.
                            if (ndfl % 6 == 0)
                            {
                                // Exceptional shifts.
                                ks = kBot - ns + 1;
                                for (i = kBot; i >= ks + 1; i -= 2)
                                {
                                    w[i] = Operations<Complex<A>>.Add.Invoke(h[i, i], (Complex<A>)Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(0.75), cabs1.Invoke(h[i, i - 1])));
                                    w[i - 1] = w[i];
                                }
                            }
                            else
                            {
                                // When deflation left too few shifts, they are taken as the
                                // eigenvalues of the trailing ns-by-ns block, copied into scratch
                                // rows of h starting at row kt.
                                if (kBot - ks < ns / 2)
                                {
                                    // Compute the shifts from a trailing submatrix.
                                    ks = kBot - ns + 1;
                                    kt = n - ns;
                                    O(MatrixTriangle.Both, ns, ns, h.From(ks, ks), h.From(kt, 0));
                                    // Large shift blocks recurse into the multishift routine, and
                                    // small ones use the small-matrix routine. Neither one
                                    // accumulates vectors.
                                    if (ns > nMin)
                                        O(false, false, ns, 1, ns, h.From(kt, 0), w.From(ks), 1, 1, H1, work, lWork, out inf);
                                    else
                                        ZLAHQR(false, false, ns, 1, ns, h.From(kt, 0), w.From(ks), 1, 1, H1, out inf);
                                    // inf counts leading eigenvalues that did not converge. Those
                                    // entries of w are skipped.
                                    ks += inf;

                                    // If none converged, the shifts fall back to the two
                                    // eigenvalues of the trailing 2-by-2 block.
                                    if (ks >= kBot)
                                    {
                                        // Use the eigenvalues of the trailing 2-by-2 block.
                                        s = Operations<A>.Add.Invoke(Operations<A>.Add.Invoke(Operations<A>.Add.Invoke(
                                            cabs1.Invoke(h[kBot - 1, kBot - 1]), cabs1.Invoke(h[kBot, kBot - 1])),
                                            cabs1.Invoke(h[kBot - 1, kBot])), cabs1.Invoke(h[kBot, kBot]));
                                        // Dividing by the sum of magnitudes s keeps the products
                                        // below in range. The results are multiplied by s again at
                                        // the end.
                                        h11 = Operations<Complex<A>>.Divide.Invoke(h[kBot - 1, kBot - 1], (Complex<A>)s);
                                        h21 = Operations<Complex<A>>.Divide.Invoke(h[kBot, kBot - 1], (Complex<A>)s);
                                        h12 = Operations<Complex<A>>.Divide.Invoke(h[kBot - 1, kBot], (Complex<A>)s);
                                        h22 = Operations<Complex<A>>.Divide.Invoke(h[kBot, kBot], (Complex<A>)s);
                                        tr2 = Operations<Complex<A>>.Divide.Invoke(Operations<Complex<A>>.Add.Invoke(h11, h22), (Complex<A>)Operations<A>.FromInt32.Invoke(2));
                                        // det is (h11-tr2)(h22-tr2) - h12*h21, the negated
                                        // discriminant. The roots are tr2 ± sqrt(-det).
                                        det = Operations<Complex<A>>.Subtract.Invoke(
                                            Operations<Complex<A>>.Multiply.Invoke(Operations<Complex<A>>.Subtract.Invoke(h11, tr2), Operations<Complex<A>>.Subtract.Invoke(h22, tr2)),
                                            Operations<Complex<A>>.Multiply.Invoke(h12, h21));
                                        rtDisc = Complex<A>.Sqrt(Operations<Complex<A>>.Negate.Invoke(det));
                                        w[kBot - 1] = Operations<Complex<A>>.Multiply.Invoke(Operations<Complex<A>>.Add.Invoke(tr2, rtDisc), (Complex<A>)s);
                                        w[kBot] = Operations<Complex<A>>.Multiply.Invoke(Operations<Complex<A>>.Subtract.Invoke(tr2, rtDisc), (Complex<A>)s);
                                        ks = kBot - 1;
                                    }
                                }

                                // The sort by magnitude uses a bubble sort that stops after the
                                // first pass without a swap.
                                if (kBot - ks + 1 > ns)
                                {
                                    // Sort the shifts by decreasing magnitude.
                                    sorted = false;
                                    for (k = kBot; k >= ks + 1; k--)
                                    {
                                        if (sorted) break;
                                        sorted = true;
                                        for (i = ks; i < k; i++)
                                        {
                                            if (Operations<A>.LessThan.Invoke(cabs1.Invoke(w[i]), cabs1.Invoke(w[i + 1])))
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

                            // If there are only two shifts, use the one closest to the trailing diagonal element twice.
                            if (kBot - ks + 1 == 2)
                            {
                                // Both entries end up holding the shift nearer h[kBot,kBot], so
                                // the pair is applied as one repeated shift.
                                if (Operations<A>.LessThan.Invoke(
                                    cabs1.Invoke(Operations<Complex<A>>.Subtract.Invoke(w[kBot], h[kBot, kBot])),
                                    cabs1.Invoke(Operations<Complex<A>>.Subtract.Invoke(w[kBot - 1], h[kBot, kBot]))))
                                    w[kBot - 1] = w[kBot];
                                else
                                    w[kBot] = w[kBot - 1];
                            }

                            // ns is trimmed to the shifts actually available and kept even. ks is
                            // then set so that exactly ns shifts end at kBot.
                            ns = Math.Min(ns, kBot - ks + 1);
                            ns -= ns % 2;
                            ks = kBot - ns + 1;

                            // Small-bulge multishift QR sweep.
                            kdu = 3 * ns - 3;
                            ku = n - kdu;
                            kwh = kdu;
                            nho = n - kdu - kdu - 3;
                            kwv = kdu + 3;
                            nve = n - kdu - kwv;

                            ZLAQR5
                            (
                                wantT, wantZ, kacc22, n, kTop, kBot + 1, ns, w.From(ks), h, iLoZ, iHiZ,
                                z, work.AsArray2DFrom(0, 3), h.From(ku, 0), nve, h.From(kwv, 0), nho,
                                h.From(ku, kwh)
                            );
                        }

                        // Any deflation resets the counter that drives window growth and
                        // exceptional shifts.
                        if (ld > 0) ndfl = 1;
                        else ndfl++;
                    }
                    // A failure is reported as the one-based index of the row where the sweep
                    // stalled.
                    if (it >= itMax) info = kBot + 1;
                }
                // work[0] always returns the optimal workspace size, including after the
                // small-matrix path.
                work[0] = new Complex<A>(Operations<A>.FromInt32.Invoke(lWkOpt), Operations<A>.FromInt32.Invoke(0));
            }
        }

        /// <summary>
        /// Multiplies a matrix by the ratio <paramref name="cTo"/>/<paramref name="cFrom"/>
        /// without overflow or underflow.
        /// </summary>
        /// <param name="type">
        /// Specifies the type of matrix.
        /// 'G': general matrix
        /// 'L': lower triangular matrix
        /// 'U': upper triangular matrix
        /// 'H': upper Hessenberg matrix
        /// 'B': symmetric band matrix, lower half stored
        /// 'Q': symmetric band matrix, upper half stored
        /// 'Z': band matrix
        /// </param>
        /// <param name="kl">The lower bandwidth.</param>
        /// <param name="ku">The upper bandwidth.</param>
        /// <param name="cFrom">The denominator of the scale factor.</param>
        /// <param name="cTo">The numerator of the scale factor.</param>
        /// <param name="m">The number of rows in the matrix.</param>
        /// <param name="n">The number of columns in the matrix.</param>
        /// <param name="a">The matrix.</param>
        /// <param name="info">0 on success; a negative value indicates an invalid argument.</param>
        public static void O(char type, int kl, int ku, A cFrom, A cTo, int m, int n, Array2D<Complex<A>> a, out int info)
        {
            info = 0;
            bool done = false;
            int itype = 0;
            int j = 0;
            int k1 = 0;
            int k2 = 0;
            int k3 = 0;
            int k4 = 0;
            A smlNum = Operations<A>.Zero;
            A bigNum = Operations<A>.Zero;
            A cFrom1 = Operations<A>.Zero;
            A cFromC = Operations<A>.Zero;
            A cTo1 = Operations<A>.Zero;
            A cToC = Operations<A>.Zero;
            A mul = Operations<A>.Zero;
            int lda = a.LeadingDimension;
            Array1D<Complex<A>> column;

            // Testing the input parameters.
            if (type == 'G') itype = 0;
            else if (type == 'L') itype = 1;
            else if (type == 'U') itype = 2;
            else if (type == 'H') itype = 3;
            else if (type == 'B') itype = 4;
            else if (type == 'Q') itype = 5;
            else if (type == 'Z') itype = 6;
            else itype = -1;

            // Each error code is the negated position of the offending argument.
            if (itype == -1) info = -1;
            else if (Operations<A>.EqualTo.Invoke(cFrom, Operations<A>.Zero) || Operations<A>.IsNaN(cFrom)) info = -4;
            else if (Operations<A>.IsNaN(cTo)) info = -5;
            else if (m < 0) info = -6;
            else if (n < 0 || (itype == 4 && n != m) || (itype == 5 && n != m)) info = -7;
            else if (itype <= 3 && lda < Math.Max(1, m)) info = -9;
            else if (itype >= 4)
            {
                // Band widths are checked only for the band storage types. Symmetric band types
                // need kl == ku.
                if (kl < 0 || kl > Math.Max(m - 1, 0)) info = -2;
                else if (ku < 0 || ku > Math.Max(n - 1, 0) || ((itype == 4 || itype == 5) && kl != ku)) info = -3;
                else if ((itype == 4 && lda < kl + 1) || (itype == 5 && lda < ku + 1) ||
                    (itype == 6 && lda < 2 * kl + ku + 1)) info = -9;
            }
            if (info != 0)
            {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("ZLASCL", -info);
                return;
            }

            // Quick return if possible.
            if (n == 0 || m == 0) return;

            // Get machine parameters.
            smlNum = DLAMCH('S');
            bigNum = Operations<A>.Divide.Invoke(Operations<A>.One, smlNum);

            cFromC = cFrom;
            cToC = cTo;

            // Each pass multiplies the matrix by one safe factor and adjusts cFromC or cToC so
            // that the remaining ratio is unchanged. The loop ends once the leftover ratio can be
            // applied directly.
            do
            {
                cFrom1 = Operations<A>.Multiply.Invoke(cFromC, smlNum);
                // Only an infinite cFromC stays unchanged when multiplied by smlNum, because zero
                // was rejected above.
                if (Operations<A>.EqualTo.Invoke(cFrom1, cFromC))
                {
                    // cFromC is an infinity. Multiply by a correctly signed zero for
                    // finite cToC, or a NaN if cToC is infinite.
                    mul = Operations<A>.Divide.Invoke(cToC, cFromC);
                    done = true;
                    cTo1 = cToC;
                }
                else
                {
                    cTo1 = Operations<A>.Divide.Invoke(cToC, bigNum);
                    // Only 0 or an infinity stays unchanged when divided by bigNum.
                    if (Operations<A>.EqualTo.Invoke(cTo1, cToC))
                    {
                        // cToC is either 0 or an infinity. In both cases, cToC itself
                        // serves as the correct multiplication factor.
                        mul = cToC;
                        done = true;
                        cFromC = Operations<A>.One;
                    }
                    else if (Operations<A>.GreaterThan.Invoke(Operations<A>.Abs(cFrom1), Operations<A>.Abs(cToC)) &&
                        Operations<A>.NotEqualTo.Invoke(cToC, Operations<A>.Zero))
                    {
                        // The denominator is still too large, so this pass scales by smlNum and
                        // records that in cFromC.
                        mul = smlNum;
                        done = false;
                        cFromC = cFrom1;
                    }
                    else if (Operations<A>.GreaterThan.Invoke(Operations<A>.Abs(cTo1), Operations<A>.Abs(cFromC)))
                    {
                        // The numerator is still too large, so this pass scales by bigNum and
                        // shrinks cToC to match.
                        mul = bigNum;
                        done = false;
                        cToC = cTo1;
                    }
                    else
                    {
                        mul = Operations<A>.Divide.Invoke(cToC, cFromC);
                        done = true;
                    }
                }

                if (itype == 0)
                {
                    // Full matrix
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        BlasKernels<A>.Scale(m, (Complex<A>)mul, (ArraySlice<Complex<A>>)column);
                    }
                }
                else if (itype == 1)
                {
                    // Lower triangular matrix
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        BlasKernels<A>.Scale(m - j, (Complex<A>)mul, (ArraySlice<Complex<A>>)column.From(j));
                    }
                }
                else if (itype == 2)
                {
                    // Upper triangular matrix
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        BlasKernels<A>.Scale(Math.Min(j + 1, m), (Complex<A>)mul, (ArraySlice<Complex<A>>)column);
                    }
                }
                else if (itype == 3)
                {
                    // Upper Hessenberg matrix
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        BlasKernels<A>.Scale(Math.Min(j + 2, m), (Complex<A>)mul, (ArraySlice<Complex<A>>)column);
                    }
                }
                else if (itype == 4)
                {
                    // Lower half of a symmetric band matrix
                    k3 = kl + 1;
                    k4 = n + 1;
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        // In lower symmetric band storage, column j holds min(kl+1, n-j) entries
                        // starting at row 0.
                        BlasKernels<A>.Scale(Math.Min(k3, k4 - j - 1), (Complex<A>)mul, (ArraySlice<Complex<A>>)column);
                    }
                }
                else if (itype == 5)
                {
                    // Upper half of a symmetric band matrix
                    k1 = ku + 2;
                    k3 = ku + 1;
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        // In upper symmetric band storage, column j starts at row max(ku-j, 0) and
                        // runs to row ku.
                        BlasKernels<A>.Scale(k3 - Math.Max(k1 - j - 1, 1) + 1, (Complex<A>)mul,
                            (ArraySlice<Complex<A>>)column.From(Math.Max(k1 - j - 1, 1) - 1));
                    }
                }
                else if (itype == 6)
                {
                    // Band matrix
                    k1 = kl + ku + 2;
                    k2 = kl + 1;
                    k3 = 2 * kl + ku + 1;
                    k4 = kl + ku + m + 1;
                    for (j = 0; j < n; j++)
                    {
                        column = a.Column(j);
                        // General band storage keeps kl extra rows at the top, so rows from
                        // max(kl+ku-j, kl) through min(2kl+ku, kl+ku+m-j-1) are scaled.
                        BlasKernels<A>.Scale(Math.Min(k3, k4 - j - 1) - Math.Max(k1 - j - 1, k2) + 1, (Complex<A>)mul,
                            (ArraySlice<Complex<A>>)column.From(Math.Max(k1 - j - 1, k2) - 1));
                    }
                }
            } while (!done);
        }

        /// <summary>
        /// Updates a scaled sum of squares with the squared moduli of the elements of a vector.
        /// </summary>
        /// <param name="n">The number of elements.</param>
        /// <param name="zz">The vector.</param>
        /// <param name="scale">The scale factor.</param>
        /// <param name="ssq">The scaled sum of squares.</param>
        public static void Z(int n, ArraySlice<Complex<A>> zz, ref A scale, ref A ssq)
        {
            int ix = 0;
            A temp1 = Operations<A>.Zero;
            var x = zz.AsArray1D();
            int incx = zz.Stride;
            // The invariant is that scale^2 * ssq equals the running sum of squares. For example,
            // with scale 3, ssq 1 and a new value 4, ssq becomes 1*(3/4)^2 + 1 = 1.5625 and scale
            // becomes 4, and 16 * 1.5625 = 25.
            if (n > 0)
                for (ix = 0; incx > 0 ? ix <= (n - 1) * incx : ix >= (n - 1) * incx; ix += incx)
                {
                    // Real and imaginary parts are added as separate entries, so each complex
                    // element adds its squared modulus.
                    temp1 = Operations<A>.Abs(x[ix].Re);
                    if (Operations<A>.GreaterThan.Invoke(temp1, Operations<A>.Zero) || Operations<A>.IsNaN(temp1))
                    {
                        if (Operations<A>.LessThan.Invoke(scale, temp1))
                        {
                            ssq = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(ssq, Operations<A>.Pow(
                                Operations<A>.Divide.Invoke(scale, temp1), 2)), Operations<A>.FromInt32.Invoke(1));
                            scale = temp1;
                        }
                        else
                            ssq = Operations<A>.Add.Invoke(ssq, Operations<A>.Pow(Operations<A>.Divide.Invoke(temp1, scale), 2));
                    }
                    temp1 = Operations<A>.Abs(x[ix].Im);
                    if (Operations<A>.GreaterThan.Invoke(temp1, Operations<A>.Zero) || Operations<A>.IsNaN(temp1))
                    {
                        if (Operations<A>.LessThan.Invoke(scale, temp1))
                        {
                            ssq = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(ssq, Operations<A>.Pow(
                                Operations<A>.Divide.Invoke(scale, temp1), 2)), Operations<A>.FromInt32.Invoke(1));
                            scale = temp1;
                        }
                        else
                            ssq = Operations<A>.Add.Invoke(ssq, Operations<A>.Pow(Operations<A>.Divide.Invoke(temp1, scale), 2));
                    }
                }
        }

        /// <summary>
        /// Gets the entrywise norm or matrix norm of a matrix.
        /// </summary>
        /// <param name="norm">The norm to compute.</param>
        /// <param name="m">The number of rows.</param>
        /// <param name="n">The number of columns.</param>
        /// <param name="A">The matrix.</param>
        /// <param name="work">Workspace of length at least <paramref name="m"/> for the infinity norm.</param>
        /// <returns>The value of the norm.</returns>
        public static A O(MatrixNorm norm, int m, int n, Array2D<Complex<A>> A, Array1D<A> work)
        {
            A ret = Operations<A>.Zero;
            int i = 0, j = 0;
            A sum = Operations<A>.Zero;
            A scale = Operations<A>.Zero, value = Operations<A>.Zero;
            A temp = Operations<A>.Zero;

            int lda = A.LeadingDimension;
            // An empty matrix has norm zero for every norm type.
            if (Math.Min(m, n) == 0)
            {
                value = Operations<A>.Zero;
            }
            else if (norm == MatrixNorm.Maximum)
            {
                // Find the largest modulus.
                value = Operations<A>.Zero;
                for (j = 0; j < n; j++)
                {
                    var acol = A.Column(j);
                    for (i = 0; i < m; i++)
                    {
                        temp = Complex<A>.Abs(acol[i]);
                        if (Operations<A>.LessThan.Invoke(value, temp) || Operations<A>.IsNaN(temp)) value = temp;
                    }
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.OneNorm)
            {
                // Find the one norm as the largest column sum.
                value = Operations<A>.Zero;
                for (j = 0; j < n; j++)
                {
                    var acol = A.Column(j);
                    sum = Operations<A>.Zero;
                    for (i = 0; i < m; i++)
                    {
                        sum = Operations<A>.Add.Invoke(sum, Complex<A>.Abs(acol[i]));
                    }
                    if (Operations<A>.LessThan.Invoke(value, sum) || Operations<A>.IsNaN(sum))
                        value = sum;
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                // Find the infinity norm as the largest row sum.
                ArrayKernels.O<A>(m, Operations<A>.Zero, work);

                for (j = 0; j < n; j++)
                {
                    var acol = A.Column(j);
                    for (i = 0; i < m; i++)
                    {
                        work[i] = Operations<A>.Add.Invoke(work[i], Complex<A>.Abs(acol[i]));
                    }
                }

                value = Operations<A>.Zero;

                for (i = 0; i < m; i++)
                {
                    temp = work[i];
                    if (Operations<A>.LessThan.Invoke(value, temp) || Operations<A>.IsNaN(temp)) value = temp;
                }
            }
            else if (norm == MatrixNorm.FrobeniusNorm || norm == MatrixNorm.Frobenius)
            {
                // Find the norm using a scaled sum of squares.
                scale = Operations<A>.Zero;
                sum = Operations<A>.One;

                for (j = 0; j < n; j++)
                {
                    GenericLapackRoutines<A>.Z(m, (ArraySlice<Complex<A>>)A.Column(j), ref scale, ref sum);
                }

                value = Operations<A>.Multiply.Invoke(scale, Operations<A>.Sqrt(sum));
            }

            ret = value;
            return ret;
        }
    }
}
