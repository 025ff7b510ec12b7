using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The real eigenvalue driver that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Geev (DGEEV), with DGEBAL,
    /// DGEHD2 and DGEHRD, DHSEQR with DLAHQR, DTREVC, DGEBAK and DLANV2, in the form of the double ones
    /// (LapackRoutines.GeneralEigenvaluesAndQR, LapackRoutines.HessenbergQR, LapackRoutines.SchurEigenvectors, LapackRoutines.LUAndBidiagonalDivideAndConquer, LapackRoutines.BlockReflectorAndSchur2x2).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Computes the eigenvalues and, optionally, the left and right eigenvectors
        /// of a general matrix (DGEEV).
        /// </summary>
        public static void Geev(char jobvl, char jobvr, int n, Array2D<A> a, Array1D<A> wr, Array1D<A> wi, Array2D<A> vl, Array2D<A> vr, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;

            var ops = CoreImplementations<A>.Blas;
            bool lquery = false;
            bool scalea = false;
            bool wantvl = false;
            bool wantvr = false;
            MatrixOperationSide side = MatrixOperationSide.Left;
            int hswork = 0;
            int i = 0;
            int ibal = 0;
            int ierr = 0;
            int ihi = 0;
            int ilo = 0;
            int itau = 0;
            int iwrk = 0;
            int k = 0;
            int maxwrk = 0;
            int minwrk = 0;
            int nout = 0;
            A anrm = zero;
            A bignum = zero;
            A cs = zero;
            A cscale = zero;
            A eps = zero;
            A r = zero;
            A scl = zero;
            A smlnum = zero;
            A sn = zero;
            // select and dum are single-element placeholders. The eigenvector routine is called
            // with 'B', so select is not consulted to choose vectors, and the max norm needs no
            // work array.
            Array1D < bool > select = new Array1D<bool>(1);
            Array1D<A> dum = new Array1D<A>(1);

            int lda = a.LeadingDimension;
            int ldvl = vl.LeadingDimension;
            int ldvr = vr.LeadingDimension;

            lquery = lwork == -1;

            wantvl = jobvl == 'V';
            wantvr = jobvr == 'V';

            // Test the input arguments.
            if (!(wantvl || jobvl == 'N'))
                info = -1;
            else if (!(wantvr || jobvr == 'N'))
                info = -2;
            else if (n < 0)
                info = -3;
            else if (lda < Math.Max(1, n))
                info = -5;
            else if (ldvl < 1 || (wantvl && ldvl < n))
                info = -9;
            else if (ldvr < 1 || (wantvr && ldvr < n))
                info = -11;

            if (info == 0)
            {
                if (n == 0)
                {
                    minwrk = 1;
                    maxwrk = 1;
                }
                else
                {
                    // The layout is scale (n), then tau (n), then the Hessenberg workspace, which
                    // gives 2 * n plus the block term. The smaller of this and the requirement
                    // with eigenvectors is kept.
                    maxwrk = 2 * n + n * Ilaenv(1, "DGEHRD", " ", n, 1, n, 0);

                    // Left eigenvectors wanted.
                    if (wantvl)
                    {
                        minwrk = 4 * n;
                        maxwrk = Math.Max(maxwrk, 2 * n + (n - 1) * Ilaenv(1, "DORGHR", " ", n, 1, n, -1));

                        // This workspace query runs the QR-iteration routine with lwork = -1 just
                        // to read its work[0]. info is set here, but it is overwritten only within
                        // this block before lwork is checked.
                        DHSEQR('S', 'V', n, 1, n, a, wr, wi, vl, work, -1, out info);

                        hswork = Operations<A>.ToInt32(work[0]);

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                        maxwrk = Math.Max(maxwrk, 4 * n);
                    }
                    // Only right eigenvectors wanted.
                    else if (wantvr)
                    {
                        minwrk = 4 * n;
                        maxwrk = Math.Max(maxwrk, 2 * n + (n - 1) * Ilaenv(1, "DORGHR", " ", n, 1, n, -1));

                        DHSEQR('S', 'V', n, 1, n, a, wr, wi, vr, work, -1, out info);

                        hswork = Operations<A>.ToInt32(work[0]);

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                        maxwrk = Math.Max(maxwrk, 4 * n);
                    }
                    // Eigenvalues only.
                    else
                    {
                        minwrk = 3 * n;

                        DHSEQR('E', 'N', n, 1, n, a, wr, wi, vr, work, -1, out info);

                        hswork = Operations<A>.ToInt32(work[0]);

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                    }
                    maxwrk = Math.Max(maxwrk, minwrk);
                }

                work[0] = Operations<A>.FromInt32(maxwrk);

                // A too-small lwork is reported after work[0] is set, so the caller still receives
                // the recommended size.
                if (lwork < minwrk && !lquery)
                    info = -13;
            }

            if (info != 0)
            {
                ops.XERBLA("DGEEV ", -info);

                return;
            }
            else if (lquery)
                return;

            // Quick return
            if (n == 0)
                return;

            // Get machine constants.
            eps = DLAMCH('P');
            smlnum = DLAMCH('S');
            bignum = div(one, smlnum);
            Ignore(ref smlnum, ref bignum);

            // Thresholds near the square root of the safe range keep the norms squared during the
            // iteration from overflowing or underflowing.
            smlnum = div(Operations<A>.Sqrt(smlnum), eps);
            bignum = div(one, smlnum);

            // Scale A if its largest element is outside the range [SMLNUM,BIGNUM].
            anrm = DLANGE(MatrixNorm.Maximum, n, n, a, dum);
            scalea = false;

            // A zero matrix (anrm = 0) is never scaled. Otherwise, entries are rescaled into
            // [smlnum, bignum], and the eigenvalues are scaled back at the end.
            if (gt(anrm, zero) && lt(anrm, smlnum))
            {
                scalea = true;
                cscale = smlnum;
            }
            else if (gt(anrm, bignum))
            {
                scalea = true;
                cscale = bignum;
            }
            if (scalea)
                O('G', 0, 0, anrm, cscale, n, n, a, out ierr);

            // Balance the matrix
            ibal = 0;
            // Workspace offsets: balancing factors at 0..n-1, tau at n..2n-1, and the rest from
            // 2n. Setting iwrk back to itau later reuses the tau space once Q has been formed.
            O('B', n, a, out ilo, out ihi, work.From(ibal), out ierr);

            // Reduce to upper Hessenberg form
            itau = ibal + n;
            iwrk = itau + n;
            O(n, ilo, ihi, a, work.From(itau), work.From(iwrk), lwork - iwrk, out ierr);

            if (wantvl)
            {
                // Want the left eigenvectors.
                // Copy Householder vectors to VL
                side = MatrixOperationSide.Left;
                // Only the lower triangle holding the Householder vectors is copied. The routine
                // that generates Q then builds the orthogonal matrix in place in vl.
                O(MatrixTriangle.Lower, n, n, a, vl);

                // Generate the orthogonal matrix in VL
                DORGHR(n, ilo, ihi, vl, work.From(itau), work.From(iwrk), lwork - iwrk, out ierr);
                iwrk = itau;

                // Perform QR iteration, accumulating Schur vectors in VL
                DHSEQR('S', 'V', n, ilo, ihi, a, wr, wi, vl, work.From(iwrk), lwork - iwrk, out info);

                if (wantvr)
                {
                    // Want left and right eigenvectors
                    // Copy Schur vectors to VR
                    side = MatrixOperationSide.Left;
                    // With both sides wanted, vr starts as a copy of the Schur vectors, and side
                    // stays Left. The eigenvector call with 'B' back-transforms both vl and vr.
                    O(MatrixTriangle.Both, n, n, vl, vr);
                }
            }
            else if (wantvr)
            {
                // Want right eigenvectors
                // Copy Householder vectors to VR
                side = MatrixOperationSide.Right;
                O(MatrixTriangle.Lower, n, n, a, vr);

                // Generate the orthogonal matrix in VR
                DORGHR(n, ilo, ihi, vr, work.From(itau), work.From(iwrk), lwork - iwrk, out ierr);
                iwrk = itau;

                // Perform QR iteration, accumulating Schur vectors in VR
                DHSEQR('S', 'V', n, ilo, ihi, a, wr, wi, vr, work.From(iwrk), lwork - iwrk, out info);
            }
            else
            {
                // Compute eigenvalues only
                iwrk = itau;

                // Perform QR iteration, computing eigenvalues only
                DHSEQR('E', 'N', n, ilo, ihi, a, wr, wi, vr, work.From(iwrk), lwork - iwrk, out info);
            }

            // The eigenvectors are only computed if the QR iteration succeeded.
            if (info <= 0)
            {
                if (wantvl || wantvr)
                {
                    // Compute left and/or right eigenvectors. Side Left also computes the right
                    // vectors, so a copy of the Schur vectors takes them when only the left ones
                    // are wanted.
                    var right = wantvr ? vr : new Array2D<A>(n, n);
                    if (!wantvr)
                        O(MatrixTriangle.Both, n, n, vl, right);
                    O(side, 'B', select, n, a, vl, right, n, out nout, work.From(iwrk), out ierr);
                }

                if (wantvl)
                {
                    // Undo balancing of the left eigenvectors
                    DGEBAK('B', MatrixOperationSide.Left, n, ilo, ihi, work.From(ibal), n, vl, out ierr);

                    // Normalize left eigenvectors and make largest component real
                    for (i = 0; i < n; i++)
                    {
                        Array1D<A> column = vl.Column(i);

                        if (Operations<A>.EqualTo(wi[i], zero))
                        {
                            scl = div(one, ops.TwoNorm(n, vl.Column(i)));
                            ops.MultiplyInPlace(n, scl, vl.Column(i));
                        }
                        else if (gt(wi[i], zero))
                        {
                            // For a complex pair, columns i and i+1 hold the real and imaginary
                            // parts. Both are scaled by the combined norm so the complex vector
                            // gets unit 2-norm, and the loop passes over i+1 through its negative
                            // wi.
                            scl = div(one, Operations<A>.Hypot(ops.TwoNorm(n, vl.Column(i)), ops.TwoNorm(n, vl.Column(i + 1))));
                            ops.MultiplyInPlace(n, scl, vl.Column(i));
                            ops.MultiplyInPlace(n, scl, vl.Column(i + 1));

                            // The squared modulus of each complex component goes into work, and
                            // the largest gives the row k to rotate on.
                            for (k = 0; k < n; k++)
                                work[iwrk + k] = add(mul(column[k], column[k]), mul(vl[k, i + 1], vl[k, i + 1]));

                            k = ops.AbsoluteMaxIndex(n, work.From(iwrk));

                            // The plane rotation of the two columns turns component k into a real
                            // number. The imaginary part at k is then set to exactly zero to
                            // remove rounding residue.
                            V(vl[k, i], vl[k, i + 1], out cs, out sn, out r);

                            ops.Rotate(n, vl.Column(i), vl.Column(i + 1), cs, sn);

                            vl[k, i + 1] = zero;
                        }
                    }
                }

                if (wantvr)
                {
                    // Undo balancing of the right eigenvectors
                    DGEBAK('B', MatrixOperationSide.Right, n, ilo, ihi, work.From(ibal), n, vr, out ierr);

                    // Normalize right eigenvectors and make largest component real
                    for (i = 0; i < n; i++)
                    {
                        Array1D<A> column = vr.Column(i);

                        if (Operations<A>.EqualTo(wi[i], zero))
                        {
                            scl = div(one, ops.TwoNorm(n, vr.Column(i)));
                            ops.MultiplyInPlace(n, scl, vr.Column(i));
                        }
                        else if (gt(wi[i], zero))
                        {
                            scl = div(one, Operations<A>.Hypot(ops.TwoNorm(n, vr.Column(i)), ops.TwoNorm(n, vr.Column(i + 1))));
                            ops.MultiplyInPlace(n, scl, vr.Column(i));
                            ops.MultiplyInPlace(n, scl, vr.Column(i + 1));

                            for (k = 0; k < n; k++)
                                work[iwrk + k] = add(mul(column[k], column[k]), mul(vr[k, i + 1], vr[k, i + 1]));

                            k = ops.AbsoluteMaxIndex(n, work.From(iwrk));

                            V(vr[k, i], vr[k, i + 1], out cs, out sn, out r);

                            ops.Rotate(n, vr.Column(i), vr.Column(i + 1), cs, sn);

                            vr[k, i + 1] = zero;
                        }
                    }
                }
            }

            // Undo scaling if necessary
            if (scalea)
            {
                // After a failure, only entries info..n-1 are valid and rescaled. The Math.Max
                // keeps the leading dimension at least 1 when info = n.
                O('G', 0, 0, cscale, anrm, n - info, 1, wr.AsArray2DFrom(info, Math.Max(n - info, 1)), out ierr);

                O('G', 0, 0, cscale, anrm, n - info, 1, wi.AsArray2DFrom(info, Math.Max(n - info, 1)), out ierr);

                if (info > 0)
                {
                    // After a failure, the eigenvalues isolated by balancing (indices 0..ilo-2)
                    // are also valid and must be rescaled.
                    O('G', 0, 0, cscale, anrm, ilo - 1, 1, wr.AsArray2DFrom(0, n), out ierr);

                    O('G', 0, 0, cscale, anrm, ilo - 1, 1, wi.AsArray2DFrom(0, n), out ierr);
                }
            }

            // work[0] is set again because the calls above overwrote it.
            work[0] = Operations<A>.FromInt32(maxwrk);
        }

        /// <summary>
        /// Balances a general matrix (DGEBAL).
        /// </summary>
        public static void O(char job, int n, Array2D<A> a, out int ilo, out int ihi, Array1D<A> scale, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            ilo = 0;
            ihi = 0;
            info = 0;
            var ops = CoreImplementations<A>.Blas;
            bool noconv = false;
            int i = 0;
            int j = 0;
            int k = 0;
            int l = 0;
            int m = 0;
            int ica = 0;
            int ira = 0;
            A c = zero;
            A ca = zero;
            A f = zero;
            A g = zero;
            A r = zero;
            A ra = zero;
            A s = zero;
            A sfmin1 = zero;
            A sfmax1 = zero;
            A sfmin2 = zero;
            A sfmax2 = zero;
            // a.LeadingDimension is only read for the argument check; the routine then indexes a
            // directly.
            int lda = a.LeadingDimension;

            bool validJob = job == 'N' || job == 'P' || job == 'S' || job == 'B';

            // Test the input parameters.
            if (!validJob)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (lda < Math.Max(1, n))
                info = -4;

            // Arguments are checked before anything is written to scale, so a rejected call leaves
            // a and scale as they were and ilo and ihi at zero.
            if (info != 0)
            {
                ops.XERBLA("DGEBAL", -info);

                return;
            }

            // k and l bound the active submatrix as 0-based half-open [k, l); ilo and ihi are
            // returned 1-based as k + 1 and l, so ilo = 1 and ihi = n means nothing was isolated.
            k = 0;
            l = n;

            // Quick return if possible.
            if (n == 0)
            {
                ilo = k + 1;
                ihi = l;

                return;
            }

            if (job == 'N')
            {
                // With job 'N', every scale entry is set to 1.0, so later back-transformations see
                // an identity balancing.
                ArrayKernels.O<A>(n, one, scale);
                ilo = k + 1;
                ihi = l;

                return;
            }

            // Job 'S' skips the permutation search, so k stays 0 and l stays n, and scaling covers
            // the whole matrix.
            if (job != 'S')
            {
                // Search for rows isolating an eigenvalue and push them down.
                while (true)
                {
                    bool found = false;

                    // A row j qualifies when every off-diagonal entry in columns 0..l-1 is zero.
                    // Its diagonal entry is then an eigenvalue, and it is moved to the bottom of
                    // the active block.
                    for (j = l - 1; j >= 0; j--)
                    {
                        ArraySlice<A> row = a.Row(j);
                        found = true;

                        for (i = 0; i < l; i++)
                        {
                            if (i != j && Operations<A>.NotEqualTo(row[i], zero))
                            {
                                found = false;
                                break;
                            }
                        }

                        if (found)
                            break;
                    }

                    if (!found)
                        break;

                    // Exchange row and column j with row and column l.
                    m = l - 1;
                    // The permutation is stored 1-based in the slot it moves to. For example,
                    // swapping row 2 into slot 4 of a 5-by-5 matrix stores 3.0 in scale[4].
                    // Scaling factors are written later only for indices k..l-1, so permuted slots
                    // keep their index.
                    scale[m] = Operations<A>.FromInt32(j + 1);

                    if (j != m)
                    {
                        // The column swap covers rows 0..l-1 only, and the row swap covers columns
                        // k..n-1 only. Entries outside these ranges are already zero, or they
                        // belong to blocks that have been finalized.
                        ops.Swap(l, a.Column(j), a.Column(m));
                        ops.Swap(n - k, a.RowFrom(j, k), a.RowFrom(m, k));
                    }

                    // When the last remaining row is isolated, the whole matrix is permuted to
                    // triangular form. Scaling would have nothing to do, so the routine returns at
                    // once with ilo = 1 and ihi = 1.
                    if (l == 1)
                    {
                        ilo = k + 1;
                        ihi = l;

                        return;
                    }

                    // Shrinking l before the next pass means each pass searches only the rows
                    // still active, so the loop ends after at most n passes.
                    l--;
                }

                // Search for columns isolating an eigenvalue and push them left.
                while (true)
                {
                    bool found = false;

                    // The column search runs only over rows k..l-1. Any column found is moved to
                    // the left edge, and k grows by one each time.
                    for (j = k; j < l; j++)
                    {
                        Array1D<A> column = a.Column(j);
                        found = true;

                        for (i = k; i < l; i++)
                        {
                            if (i != j && Operations<A>.NotEqualTo(column[i], zero))
                            {
                                found = false;
                                break;
                            }
                        }

                        if (found)
                            break;
                    }

                    if (!found)
                        break;

                    // Exchange row and column j with row and column k.
                    m = k;
                    scale[m] = Operations<A>.FromInt32(j + 1);

                    if (j != m)
                    {
                        ops.Swap(l, a.Column(j), a.Column(m));
                        ops.Swap(n - k, a.RowFrom(j, k), a.RowFrom(m, k));
                    }

                    k++;
                }
            }

            // Every index in the active block starts with a scale factor of 1.0. Indices outside
            // it keep the permutation values written above.
            ArrayKernels.O<A>(l - k, one, scale.From(k));

            // Job 'P' stops after permuting, and no diagonal scaling is applied.
            if (job == 'P')
            {
                ilo = k + 1;
                ihi = l;

                return;
            }

            // Compute the scaling bounds.
            sfmin1 = div(DLAMCH('S'), DLAMCH('P'));
            // sfmin1 is the safe minimum divided by the precision, and its reciprocal is sfmax1.
            // The doubled pair sfmin2 and sfmax2 is used as the stop limit inside the power-of-two
            // loops below, so f, c and r stay clear of overflow and underflow.
            sfmax1 = div(one, sfmin1);
            sfmin2 = mul(sfmin1, two);
            sfmax2 = div(one, sfmin2);

            // Iterate until the norms of the rows and columns are balanced.
            do
            {
                // Each sweep clears noconv. Any rescaling during the sweep sets it again, so the
                // loop repeats until a full sweep leaves every scale factor unchanged.
                noconv = false;

                for (i = k; i < l; i++)
                {
                    Array1D<A> column = a.Column(i);
                    ArraySlice<A> row = a.Row(i);

                    c = zero;
                    r = zero;

                    for (j = k; j < l; j++)
                    {
                        // The diagonal entry is left out of both norms because a similarity
                        // scaling by f leaves it unchanged.
                        if (j == i)
                            continue;

                        c = add(c, Operations<A>.Abs(column[j]));
                        r = add(r, Operations<A>.Abs(row[j]));
                    }

                    // ica indexes the column across rows 0..l-1, and ira is a 1-based offset
                    // within the row starting at column k. That is why ra reads column ira + k -
                    // 1.
                    ica = ops.AbsoluteMaxIndex(l, column);
                    ca = Operations<A>.Abs(a[ica, i]);
                    ira = ops.AbsoluteMaxIndex(n - k, a.RowFrom(i, k)) + 1;
                    ra = Operations<A>.Abs(a[i, ira + k - 1]);

                    // Guard against zero norms.
                    if (Operations<A>.EqualTo(c, zero) || Operations<A>.EqualTo(r, zero))
                        continue;

                    // Comparisons are made against half of the other norm, and f moves only by
                    // powers of two, so the scaling introduces no rounding error.
                    g = div(r, two);
                    f = one;
                    s = add(c, r);

                    while (true)
                    {
                        if (ge(c, g) || ge(Operations<A>.Max(f, Operations<A>.Max(c, ca)), sfmax2) || le(Operations<A>.Min(r, Operations<A>.Min(g, ra)), sfmin2))
                            break;

                        // If any of the running quantities becomes NaN, the routine reports
                        // argument 3 (the matrix) and returns. The scale factors written so far
                        // stay in place.
                        if (Operations<A>.IsNaN(add(add(add(add(add(c, f), ca), r), g), ra)))
                        {
                            info = -3;
                            ops.XERBLA("DGEBAL", -info);

                            return;
                        }

                        // Doubling the column and halving the row keeps the product c * r fixed.
                        // For example, c = 1 and r = 16 become c = 2, r = 8, then c = 4, r = 4,
                        // and the loop stops once c >= r / 2.
                        f = mul(f, two);
                        c = mul(c, two);
                        ca = mul(ca, two);
                        r = div(r, two);
                        g = div(g, two);
                        ra = div(ra, two);
                    }

                    // This second loop shrinks the column when it is more than twice the row. It
                    // is the mirror of the loop above, with the same bounds guarding against
                    // underflow and overflow.
                    g = div(c, two);
                    while (true)
                    {
                        if (lt(g, r) || ge(Operations<A>.Max(r, ra), sfmax2) || le(Operations<A>.Min(f, Operations<A>.Min(c, Operations<A>.Min(g, ca))), sfmin2))
                            break;

                        f = div(f, two);
                        c = div(c, two);
                        g = div(g, two);
                        ca = div(ca, two);
                        r = mul(r, two);
                        ra = mul(ra, two);
                    }

                    // Balance the row and column.
                    if (ge(add(c, r), mul(Operations<A>.FromDouble(0.95), s)))
                        continue;

                    // These checks refuse any factor that would push the accumulated scale[i] past
                    // sfmin1 or sfmax1, so the stored scale factors stay representable.
                    if (lt(f, one) && lt(scale[i], one))
                    {
                        if (le(mul(f, scale[i]), sfmin1))
                            continue;
                    }

                    if (gt(f, one) && gt(scale[i], one))
                    {
                        if (ge(scale[i], div(sfmax1, f)))
                            continue;
                    }

                    g = div(one, f);
                    scale[i] = mul(scale[i], f);
                    noconv = true;

                    // Row i is divided by f from column k on, and column i is multiplied by f in
                    // rows 0..l-1. This is a diagonal similarity transform, so the eigenvalues are
                    // unchanged.
                    ops.MultiplyInPlace(n - k, g, a.RowFrom(i, k));
                    ops.MultiplyInPlace(l, f, a.Column(i));
                }
            }
            while (noconv) ;

            ilo = k + 1;
            ihi = l;
        }

        /// <summary>
        /// Reduces a general matrix to upper Hessenberg form using unblocked code (DGEHD2).
        /// </summary>
        public static void O(int n, int ilo, int ihi, Array2D<A> a, Array1D<A> tau, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;

            int i = 0;
            A aii = zero;
            int lda = a.LeadingDimension;

            // Test the input parameters.
            if (n < 0)
                info = -1;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -2;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -3;
            else if (lda < Math.Max(1, n))
                info = -5;

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGEHD2", -info);

                return;
            }

            for (i = ilo - 1; i <= ihi - 2; i++)
            {
                // The reflector has length ihi - i - 1. It acts on rows i+1..ihi-1 of column i,
                // and a[i+1, i] is its leading element.
                int length = ihi - i - 1;

                // Generate elementary reflector H(i) to annihilate
                // A(i+2:ihi,i)
                O(length, ref a.Values[a.GetIndex(i + 1, i)], a.ColumnFrom(Math.Min(i + 3, n) - 1, i), out tau.Values[tau.GetIndex(i)]);

                // Apply H(i) to A(1:ihi,i+1:ihi) from the right
                aii = a[i + 1, i];
                // The subdiagonal entry is set to 1.0 for a while so that the column slice holds
                // the full reflector vector v with v[0] = 1. The beta value saved in aii must be
                // put back after both applications.
                a[i + 1, i] = one;

                // The right application covers rows 0..ihi-1 only. Rows at or beyond ihi are
                // untouched because the balancing left that part already reduced.
                O(MatrixOperationSide.Right, ihi, ihi - i - 1, a.ColumnFrom(i + 1, i), tau[i], a.From(0, i + 1), work);

                // Apply H(i) to A(i+1:ihi,i+1:n) from the left
                O(MatrixOperationSide.Left, ihi - i - 1, n - i - 1, a.ColumnFrom(i + 1, i), tau[i], a.From(i + 1, i + 1), work);

                a[i + 1, i] = aii;
            }

            return;
        }

        /// <summary>
        /// Reduces a general matrix to upper Hessenberg form (DGEHRD).
        /// </summary>
        public static void O(int n, int ilo, int ihi, Array2D<A> a, Array1D<A> tau, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;

            var ops = CoreImplementations<A>.Blas;
            bool lquery = false;
            int i = 0;
            int ib = 0;
            int iinfo = 0;
            int iws = 0;
            int j = 0;
            int ldwork = 0;
            int lwkopt = 0;
            int nb = 0;
            int nbmin = 0;
            int nh = 0;
            int nx = 0;
            A ei = zero;
            int lda = a.LeadingDimension;

            // t is a fixed 65-by-64 buffer for the block reflector's triangular factor. This is
            // why nb is capped at 64 on the next lines.
            Array2D<A> t = new Array2D<A>(65, 64);

            lquery = lwork == -1;
            // Compute the optimal workspace size.
            nb = Math.Min(64, Ilaenv(1, "DGEHRD", " ", n, ilo, ihi, -1));
            lwkopt = n * nb;
            // work[0] reports n * nb even on a workspace query, so a caller can size work before
            // any argument check succeeds.
            work[0] = Operations<A>.FromInt32(lwkopt);

            // Test the input arguments
            if (n < 0)
                info = -1;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -2;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -3;
            else if (lda < Math.Max(1, n))
                info = -5;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -8;

            if (info != 0)
            {
                ops.XERBLA("DGEHRD", -info);

                return;
            }
            else if (lquery)
                return;

            // Set elements 1:ilo-1 and ihi:n-1 of TAU to zero
            ArrayKernels.O<A>(ilo - 1, zero, tau);
            ArrayKernels.O<A>(n - Math.Max(1, ihi), zero, tau.From(Math.Max(1, ihi) - 1));

            nh = ihi - ilo + 1;

            // Quick return if possible.
            if (nh <= 1)
            {
                // An active block of one row or fewer is already Hessenberg, so only the minimal
                // workspace of 1 is reported.
                work[0] = one;

                return;
            }

            // Determine the block size.
            nb = Math.Min(64, Ilaenv(1, "DGEHRD", " ", n, ilo, ihi, -1));
            nbmin = 2;
            iws = 1;
            if (nb > 1 && nb < nh)
            {
                // Determine when to cross over from blocked to unblocked code
                // (last block is always handled by unblocked code)

                nx = Math.Max(nb, Ilaenv(3, "DGEHRD", " ", n, ilo, ihi, -1));
                if (nx < nh)
                {
                    // Determine if workspace is large enough for blocked code.

                    iws = n * nb;
                    if (lwork < iws)
                    {
                        // Not enough workspace to use optimal NB:  determine the
                        // minimum value of NB, and reduce NB or force use of
                        // unblocked code.
                        nbmin = Math.Max(2, Ilaenv(2, "DGEHRD", " ", n, ilo, ihi, -1));
                        // With too little workspace, nb drops to the largest block that fits in
                        // lwork / n. For example, n = 100 and lwork = 1000 give nb = 10. Below
                        // nbmin, only the unblocked code is used.
                        if (lwork >= n * nbmin)
                            nb = lwork / n;
                        else
                            nb = 1;
                    }
                }
            }

            ldwork = n;

            // When blocking is not worthwhile, i is set to ilo - 1. The unblocked call below then
            // starts at the first active column, i + 1 = ilo.
            if (nb < nbmin || nb >= nh)
            {
                i = ilo - 1;
            }
            else
            {
                // Perform the reduction in blocks
                for (i = ilo - 1; i <= ihi - nx - 2; i += nb)
                {
                    ib = Math.Min(nb, ihi - i - 1);

                    // Reduce the current block and compute its block reflector.
                    O(ihi, i + 1, ib, a.From(0, i), tau.From(i), t, work.AsArray2DFrom(0, ldwork));

                    // The subdiagonal entry is overwritten with 1 so the stored reflectors form a
                    // unit lower-trapezoidal V for the product below, and it is restored straight
                    // afterwards. ei holds the beta value that is put back.
                    ei = a[i + ib, i + ib - 1];

                    a[i + ib, i + ib - 1] = one;

                    // Apply the block reflector to the trailing columns from the right.
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, ihi, ihi - i - ib, ib, Operations<A>.MinusOne, work.AsArray2DFrom(0, ldwork), a.From(i + ib, i), Operations<A>.One, a.From(0, i + ib));
                    a[i + ib, i + ib - 1] = ei;

                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, i + 1, ib - 1, Operations<A>.One, a.From(i + 1, i), work.AsArray2DFrom(0, ldwork));

                    // These rank-one updates finish applying the block to columns i+1..i+ib-1 in
                    // rows 0..i. The multiply above left these out.
                    for (j = 0; j <= ib - 2; j++)
                        ops.MultiplyAndAddInPlace(i + 1, Operations<A>.Negate(one), work.From(ldwork * j), a.Column(i + j + 1));

                    // Apply the block reflector to the rest of the matrix from the left.
                    V(MatrixOperationSide.Left, TransposeOperation.Transpose, 'F', 'C', ihi - i - 1, n - i - ib, ib, a.From(i + 1, i), t, a.From(i + 1, i + ib), work.AsArray2DFrom(0, ldwork));
                }
            }

            // Use unblocked code to reduce the last or only block
            O(n, i + 1, ihi, a, tau, work, out iinfo);
            // work[0] reports the workspace the chosen path actually needed. This is 1 when
            // unblocked code ran, or n * nb when blocked code ran.
            work[0] = Operations<A>.FromInt32(iws);
        }

        /// <summary>
        /// DHSEQR: the eigenvalues (wr + i wi) of the upper Hessenberg matrix h and, for job
        /// 'S', its real Schur form T in h; with compz 'I' z becomes the orthogonal matrix of
        /// Schur vectors, with 'V' the incoming z is multiplied by it. Rows and columns outside
        /// ilo..ihi are taken as already triangular (DGEBAL). The small bulge multishift QR
        /// (DLAQR0) is not in the files: the double-shift QR of DLAHQR serves every order.
        /// lwork -1 only returns the workspace size in work[0]. info &gt; 0: the eigenvalues
        /// info+1..ihi converged, the others did not.
        /// </summary>
        public static void DHSEQR(char job, char compz, int n, int ilo, int ihi, Array2D<A> h, Array1D<A> wr, Array1D<A> wi, Array2D<A> z, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            bool wantt = job == 'S';
            bool initz = compz == 'I';
            bool wantz = initz || compz == 'V';
            work[0] = Operations<A>.FromInt32(Math.Max(1, n));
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
                CoreImplementations<A>.Blas.XERBLA("DHSEQR", -info);
                return;
            }
            if (n == 0 || lquery) return;

            // Eigenvalues isolated by DGEBAL.
            for (int i = 1; i <= ilo - 1; i++)
            {
                wr[i - 1] = h[i - 1, i - 1];
                wi[i - 1] = zero;
            }
            for (int i = ihi + 1; i <= n; i++)
            {
                wr[i - 1] = h[i - 1, i - 1];
                wi[i - 1] = zero;
            }
            if (initz) O(MatrixTriangle.Both, n, n, zero, one, z);
            if (ilo == ihi)
            {
                wr[ilo - 1] = h[ilo - 1, ilo - 1];
                wi[ilo - 1] = zero;
                return;
            }

            DLAHQR(wantt, wantz, n, ilo, ihi, h, wr, wi, ilo, ihi, z, out info);

            // Clear out the entries below the subdiagonal.
            if ((wantt || info != 0) && n > 2)
                O(MatrixTriangle.Lower, n - 2, n - 2, zero, zero, h.From(2, 0));
            work[0] = Operations<A>.Max(Operations<A>.FromInt32(Math.Max(1, n)), work[0]);
        }

        /// <summary>
        /// DLAHQR: the double-shift QR algorithm on rows and columns ilo..ihi of the upper
        /// Hessenberg matrix h: the eigenvalues go to wr + i wi (a complex pair consecutively,
        /// positive imaginary part first), the Schur form T to h when wantt, and the
        /// transformations are applied to rows iloz..ihiz of z when wantz. info &gt; 0: the
        /// eigenvalues info+1..ihi converged, iterations ran out for the others.
        /// </summary>
        public static void DLAHQR(bool wantt, bool wantz, int n, int ilo, int ihi, Array2D<A> h, Array1D<A> wr, Array1D<A> wi, int iloz, int ihiz, Array2D<A> z, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            A dat1 = div(Operations<A>.FromInt32(3), Operations<A>.FromInt32(4)), dat2 = Operations<A>.Negate(Operations<A>.FromDouble(0.4375));
            const int kexsh = 10;
            info = 0;
            if (n == 0) return;
            if (ilo == ihi)
            {
                wr[ilo - 1] = h[ilo - 1, ilo - 1];
                wi[ilo - 1] = zero;
                return;
            }
            var ops = CoreImplementations<A>.Blas;

            // Clear out the trash. Indices below are one-based: H(i, j) is h[i - 1, j - 1].
            for (int j = ilo; j <= ihi - 3; j++)
            {
                h[j + 1, j - 1] = zero;
                h[j + 2, j - 1] = zero;
            }
            if (ilo <= ihi - 2) h[ihi - 1, ihi - 3] = zero;

            int nh = ihi - ilo + 1;
            int nz = ihiz - iloz + 1;

            // Constants for the stopping criterion.
            A safmin = DLAMCH('S');
            A safmax = div(one, safmin);
            Ignore(ref safmin, ref safmax);
            A ulp = DLAMCH('P');
            A smlnum = mul(safmin, div(Operations<A>.FromInt32(nh), ulp));

            // i1 and i2 are the first row and last column of h that transformations reach.
            int i1 = 1, i2 = n;
            int itmax = 30 * Math.Max(10, nh);
            int kdefl = 0;
            var v = new Array1D<A>(3);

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
                        if (le(Operations<A>.Abs(h[k - 1, k - 2]), smlnum)) break;
                        A tst = add(Operations<A>.Abs(h[k - 2, k - 2]), Operations<A>.Abs(h[k - 1, k - 1]));
                        if (Operations<A>.EqualTo(tst, zero))
                        {
                            if (k - 2 >= ilo) tst = add(tst, Operations<A>.Abs(h[k - 2, k - 3]));
                            if (k + 1 <= ihi) tst = add(tst, Operations<A>.Abs(h[k, k - 1]));
                        }
                        // The conservative deflation criterion of Ahues and Kressner.
                        if (le(Operations<A>.Abs(h[k - 1, k - 2]), mul(ulp, tst)))
                        {
                            A ab = Operations<A>.Max(Operations<A>.Abs(h[k - 1, k - 2]), Operations<A>.Abs(h[k - 2, k - 1]));
                            A ba = Operations<A>.Min(Operations<A>.Abs(h[k - 1, k - 2]), Operations<A>.Abs(h[k - 2, k - 1]));
                            A aa = Operations<A>.Max(Operations<A>.Abs(h[k - 1, k - 1]), Operations<A>.Abs(sub(h[k - 2, k - 2], h[k - 1, k - 1])));
                            A bb = Operations<A>.Min(Operations<A>.Abs(h[k - 1, k - 1]), Operations<A>.Abs(sub(h[k - 2, k - 2], h[k - 1, k - 1])));
                            A s0 = add(aa, ab);
                            if (le(mul(ba, div(ab, s0)), Operations<A>.Max(smlnum, mul(ulp, mul(bb, div(aa, s0)))))) break;
                        }
                    }
                    l = k;
                    // h(l, l-1) is negligible.
                    if (l > ilo) h[l - 1, l - 2] = zero;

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

                    A h11, h12, h21, h22, s;
                    if (kdefl % (2 * kexsh) == 0)
                    {
                        // Exceptional shift.
                        s = add(Operations<A>.Abs(h[i - 1, i - 2]), Operations<A>.Abs(h[i - 2, i - 3]));
                        h11 = add(mul(dat1, s), h[i - 1, i - 1]);
                        h12 = mul(dat2, s);
                        h21 = s;
                        h22 = h11;
                    }
                    else if (kdefl % kexsh == 0)
                    {
                        // Exceptional shift.
                        s = add(Operations<A>.Abs(h[l, l - 1]), Operations<A>.Abs(h[l + 1, l]));
                        h11 = add(mul(dat1, s), h[l - 1, l - 1]);
                        h12 = mul(dat2, s);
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
                    A rt1r, rt1i, rt2r, rt2i;
                    s = add(add(add(Operations<A>.Abs(h11), Operations<A>.Abs(h12)), Operations<A>.Abs(h21)), Operations<A>.Abs(h22));
                    if (Operations<A>.EqualTo(s, zero))
                    {
                        rt1r = zero;
                        rt1i = zero;
                        rt2r = zero;
                        rt2i = zero;
                    }
                    else
                    {
                        h11 = div(h11, s);
                        h21 = div(h21, s);
                        h12 = div(h12, s);
                        h22 = div(h22, s);
                        A tr = div(add(h11, h22), two);
                        A det = sub(mul(sub(h11, tr), sub(h22, tr)), mul(h12, h21));
                        A rtdisc = Operations<A>.Sqrt(Operations<A>.Abs(det));
                        if (ge(det, zero))
                        {
                            // A complex conjugate pair of shifts.
                            rt1r = mul(tr, s);
                            rt2r = rt1r;
                            rt1i = mul(rtdisc, s);
                            rt2i = Operations<A>.Negate(rt1i);
                        }
                        else
                        {
                            // Real shifts: use only the one closer to h22.
                            rt1r = add(tr, rtdisc);
                            rt2r = sub(tr, rtdisc);
                            if (le(Operations<A>.Abs(sub(rt1r, h22)), Operations<A>.Abs(sub(rt2r, h22))))
                            {
                                rt1r = mul(rt1r, s);
                                rt2r = rt1r;
                            }
                            else
                            {
                                rt2r = mul(rt2r, s);
                                rt1r = rt2r;
                            }
                            rt1i = zero;
                            rt2i = zero;
                        }
                    }

                    // Look for two consecutive small subdiagonal entries.
                    int m;
                    for (m = i - 2; m >= l; m--)
                    {
                        // The effect of starting the double-shift step at row m, scaled against
                        // overflow.
                        A h21s = h[m, m - 1];
                        s = add(add(Operations<A>.Abs(sub(h[m - 1, m - 1], rt2r)), Operations<A>.Abs(rt2i)), Operations<A>.Abs(h21s));
                        h21s = div(h[m, m - 1], s);
                        v[0] = sub(add(mul(h21s, h[m - 1, m]), mul(sub(h[m - 1, m - 1], rt1r), div(sub(h[m - 1, m - 1], rt2r), s))), mul(rt1i, div(rt2i, s)));
                        v[1] = mul(h21s, sub(sub(add(h[m - 1, m - 1], h[m, m]), rt1r), rt2r));
                        v[2] = mul(h21s, h[m + 1, m]);
                        s = add(add(Operations<A>.Abs(v[0]), Operations<A>.Abs(v[1])), Operations<A>.Abs(v[2]));
                        v[0] = div(v[0], s);
                        v[1] = div(v[1], s);
                        v[2] = div(v[2], s);
                        if (m == l) break;
                        A h00 = mul(Operations<A>.Abs(h[m - 1, m - 2]), add(Operations<A>.Abs(v[1]), Operations<A>.Abs(v[2])));
                        A h01 = mul(Operations<A>.Abs(v[0]), add(add(Operations<A>.Abs(h[m - 2, m - 2]), Operations<A>.Abs(h[m - 1, m - 1])), Operations<A>.Abs(h[m, m])));
                        if (le(h00, mul(ulp, h01))) break;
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
                        A alpha = v[0];
                        O(nr, ref alpha, v.From(1, 1), out A t1);
                        v[0] = alpha;
                        if (k > m)
                        {
                            h[k - 1, k - 2] = v[0];
                            h[k, k - 2] = zero;
                            if (k < i - 1) h[k + 1, k - 2] = zero;
                        }
                        else if (m > l)
                        {
                            // Rather than negating h(k, k-1), which misbehaves when v(2) and
                            // v(3) underflow.
                            h[k - 1, k - 2] = mul(h[k - 1, k - 2], sub(one, t1));
                        }
                        A v2 = v[1];
                        A t2 = mul(t1, v2);
                        if (nr == 3)
                        {
                            A v3 = v[2];
                            A t3 = mul(t1, v3);
                            // Apply the reflector from the left to columns k..i2.
                            for (int j = k; j <= i2; j++)
                            {
                                A sum = add(add(h[k - 1, j - 1], mul(v2, h[k, j - 1])), mul(v3, h[k + 1, j - 1]));
                                h[k - 1, j - 1] = sub(h[k - 1, j - 1], mul(sum, t1));
                                h[k, j - 1] = sub(h[k, j - 1], mul(sum, t2));
                                h[k + 1, j - 1] = sub(h[k + 1, j - 1], mul(sum, t3));
                            }
                            // Apply it from the right to rows i1..min(k+3, i).
                            for (int j = i1; j <= Math.Min(k + 3, i); j++)
                            {
                                A sum = add(add(h[j - 1, k - 1], mul(v2, h[j - 1, k])), mul(v3, h[j - 1, k + 1]));
                                h[j - 1, k - 1] = sub(h[j - 1, k - 1], mul(sum, t1));
                                h[j - 1, k] = sub(h[j - 1, k], mul(sum, t2));
                                h[j - 1, k + 1] = sub(h[j - 1, k + 1], mul(sum, t3));
                            }
                            if (wantz)
                            {
                                // Accumulate the transformations in z.
                                for (int j = iloz; j <= ihiz; j++)
                                {
                                    A sum = add(add(z[j - 1, k - 1], mul(v2, z[j - 1, k])), mul(v3, z[j - 1, k + 1]));
                                    z[j - 1, k - 1] = sub(z[j - 1, k - 1], mul(sum, t1));
                                    z[j - 1, k] = sub(z[j - 1, k], mul(sum, t2));
                                    z[j - 1, k + 1] = sub(z[j - 1, k + 1], mul(sum, t3));
                                }
                            }
                        }
                        else if (nr == 2)
                        {
                            for (int j = k; j <= i2; j++)
                            {
                                A sum = add(h[k - 1, j - 1], mul(v2, h[k, j - 1]));
                                h[k - 1, j - 1] = sub(h[k - 1, j - 1], mul(sum, t1));
                                h[k, j - 1] = sub(h[k, j - 1], mul(sum, t2));
                            }
                            for (int j = i1; j <= i; j++)
                            {
                                A sum = add(h[j - 1, k - 1], mul(v2, h[j - 1, k]));
                                h[j - 1, k - 1] = sub(h[j - 1, k - 1], mul(sum, t1));
                                h[j - 1, k] = sub(h[j - 1, k], mul(sum, t2));
                            }
                            if (wantz)
                            {
                                for (int j = iloz; j <= ihiz; j++)
                                {
                                    A sum = add(z[j - 1, k - 1], mul(v2, z[j - 1, k]));
                                    z[j - 1, k - 1] = sub(z[j - 1, k - 1], mul(sum, t1));
                                    z[j - 1, k] = sub(z[j - 1, k], mul(sum, t2));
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
                    wi[i - 1] = zero;
                }
                else if (l == i - 1)
                {
                    // h(i-1, i-2) is negligible: a pair has converged. The 2 by 2 block goes to
                    // standard Schur form.
                    A a = h[i - 2, i - 2], b = h[i - 2, i - 1], c = h[i - 1, i - 2], d = h[i - 1, i - 1];
                        V(ref a, ref b, ref c, ref d, out A rt1r, out A rt1i, out A rt2r, out A rt2i, out A cs, out A sn);
                    h[i - 2, i - 2] = a;
                    h[i - 2, i - 1] = b;
                    h[i - 1, i - 2] = c;
                    h[i - 1, i - 1] = d;
                    wr[i - 2] = rt1r;
                    wi[i - 2] = rt1i;
                    wr[i - 1] = rt2r;
                    wi[i - 1] = rt2i;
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

	  /// <summary>
	  /// Computes right and/or left eigenvectors of the upper quasi-triangular matrix t, whose 2x2
	  /// diagonal blocks hold complex conjugate pairs. On return m is the number of columns used in
	  /// vl/vr; info &lt; 0 names the first invalid argument by position.
	  /// </summary>
	  public static void O(MatrixOperationSide side, char howMany, Array1D<bool> select, int n, Array2D<A> t, Array2D<A> vl, Array2D<A> vr, int mm, out int m, Array1D<A> work, out int info)
	  {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
		m = 0;
		info = 0;
		  var lapack = CoreImplementations<A>.Blas;
		bool allVectors = false;
		bool bothSides = false;
		bool leftVectors = false;
		bool backTransform = false;
		bool pair = false;
		bool rightVectors = false;
		bool someVectors = false;
		int i = 0;
		int ierr = 0;
		int maxIndex = 0;
		int ip = 0;
		int col = 0;
		int j = 0;
		int j1 = 0;
		int j2 = 0;
		int jnxt = 0;
		int k = 0;
		int ki = 0;
		int n2 = 0;
		A beta = zero;
		A bignum = zero;
		A emax = zero;
		A ovfl = zero;
		A rec = zero;
		A remax = zero;
		A scale = zero;
		A smin = zero;
		A smlnum = zero;
		A ulp = zero;
		A unfl = zero;
		A vcrit = zero;
		A vmax = zero;
		A wi = zero;
		A wr = zero;
		A xnorm = zero;
		  Array2D<A> x = new Array2D<A>(2, 2);
		int ldt = t.LeadingDimension;
		int ldvl = vl.LeadingDimension;
		int ldvr = vr.LeadingDimension;
		// MatrixOperationSide.Left selects both sides, and the default enum value selects left
		// only; the three flags follow that mapping rather than the member names.
		bothSides = side == MatrixOperationSide.Left;
		rightVectors = side == MatrixOperationSide.Right || bothSides;
		leftVectors = side == default(MatrixOperationSide) || bothSides;
		allVectors = howMany == 'A';
		backTransform = howMany == 'B';
		someVectors = howMany == 'S';
		info = 0;
		Array1D<A> column, tColumn, vrColumn;
		ArraySlice<A> tRow;
		Array1D<A> vlColumn;
		if (!rightVectors && !leftVectors) info = -1;
		else if (!allVectors && !backTransform && !someVectors) info = -2;
		else if (n < 0) info = -4;
		else if (ldt < Math.Max(1, n)) info = -6;
		else if (ldvl < 1 || (leftVectors && ldvl < n)) info = -8;
		else if (ldvr < 1 || (rightVectors && ldvr < n)) info = -10;
		else
		{
		  // With 'S', a complex pair is selected as a whole if either of its two entries is
		  // selected; the first entry is set true, the second false, and the pair counts as two
		  // columns toward m.
		  if (someVectors)
		  {
			m = 0;
			pair = false;
			for (j = 0; j < n; j++)
			{
			  // The second row of a 2x2 block was already handled with the first, so its flag is
			  // cleared and it is skipped.
			  if (pair)
			  {
				pair = false;
				select[j] = false;
			  }
			  else if (j + 1 < n)
			  {
				if (Operations<A>.EqualTo(t[j + 1, j], zero))
				{
				  if (select[j]) m = m + 1;
				}
				else
				{
				  pair = true;
				  if (select[j] || select[j + 1])
				  {
					select[j] = true;
					m = m + 2;
				  }
				}
			  }
			  else
			  {
				if (select[n - 1]) m = m + 1;
			  }
			}
		  }
		  else m = n;
		  // The selected vectors must fit in the mm columns supplied; otherwise argument 11 is
		  // reported.
		  if (mm < m) info = -11;
		}
		if (info != 0)
		{
		  lapack.XERBLA("DTREVC", -info);
		  return;
		}
		// An empty matrix needs no work once the arguments have passed the checks.
		if (n == 0) return;
		unfl = DLAMCH('S');
		ovfl = div(one, unfl);
		Ignore(ref unfl, ref ovfl);
		ulp = DLAMCH('P');
		// smlnum is the smallest magnitude treated as nonzero in the solves, and bignum its
		// reciprocal bound; for example, with n = 100 the threshold is unfl * 100 / ulp.
		smlnum = mul(unfl, div(Operations<A>.FromInt32(n), ulp));
		bignum = div(sub(one, ulp), smlnum);
		// work[j] holds the 1-norm of the strictly upper part of column j; these norms bound the
		// growth of each update and are checked against bignum / xnorm before updating, to avoid
		// overflow.
		work[0] = zero;
		for (j = 1; j < n; j++)
		{
		  column = t.Column(j);
		  work[j] = zero;
		  for (i = 0; i < j; i++)
			work[j] = add(work[j], Operations<A>.Abs(column[i]));
		}
		// work is used as three blocks of length n: column norms in [0,n), the real part in [n,2n)
		// and the imaginary part in [2n,3n), so work needs at least 3n entries.
		n2 = 2 * n;
		if (rightVectors)
		{
		  ip = 0;
		  col = m - 1;
		  // Right vectors run from the last eigenvalue backward and are stored from column m-1
		  // down, so each one fills the slot just before the previous one.
		  for (ki = n - 1; ki >= 0; ki--)
		  {
			tColumn = t.Column(ki);
			vrColumn = vr.Column(ki);
			// ip is 0 for a real eigenvalue, -1 at the second row of a pair (processed there) and
			// 1 at the first row of a pair already done, which is then skipped.
			if (ip != 1)
			{
			  if (ki > 0 && Operations<A>.NotEqualTo(t[ki, ki - 1], zero)) ip = -1;
			  if (!someVectors || (ip == 0 ? select[ki] : select[ki - 1]))
			  {
				wr = t[ki, ki];
				wi = zero;
				// For a 2x2 block in standard form, the imaginary part is sqrt(|b|)*sqrt(|c|) from
				// the two off-diagonal entries; taking the roots separately keeps the product from
				// overflowing.
				  if (ip != 0) wi = mul(Operations<A>.Sqrt(Operations<A>.Abs(t[ki, ki - 1])), Operations<A>.Sqrt(Operations<A>.Abs(t[ki - 1, ki])));
				// smin stops the shifted diagonal from dropping below a relative tolerance, so the
				// small solves stay finite when eigenvalues nearly coincide.
				smin = Operations<A>.Max(mul(ulp, add(Operations<A>.Abs(wr), Operations<A>.Abs(wi))), smlnum);
				if (ip == 0)
				{
				  work[ki + n] = one;
				  for (k = 0; k < ki; k++)
					work[k + n] = Operations<A>.Negate(tColumn[k]);
				  jnxt = ki;
				  // Back-substitution upward; jnxt skips the row already consumed as the top of a
				  // 2x2 block.
				  for (j = ki - 1; j >= 0; j--)
				  {
					if (j + 1 <= jnxt)
					{
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j;
					  if (j + 1 > 1 && Operations<A>.NotEqualTo(t[j, j - 1], zero))
					  {
						j1 = j;
						jnxt = j - 1;
					  }
					  if (j1 == j2)
					  {
						  O(false, 1, 1, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, zero, x, out scale, out xnorm, out ierr);
						// If adding x times the column could exceed bignum, x is scaled down
						// first, and scale records the factor so the whole vector stays
						// consistent.
						if (gt(xnorm, one) && gt(work[j], div(bignum, xnorm)))
						{
						  x[0, 0] = div(x[0, 0], xnorm);
						  scale = div(scale, xnorm);
						}
						// The scale factor is applied to the whole partial solution, including
						// entries already computed, so all of them share one scale.
						if (Operations<A>.NotEqualTo(scale, one)) lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n));
						work[j + n] = x[0, 0];
						  lapack.MultiplyAndAddInPlace(j, Operations<A>.Negate(x[0, 0]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n));
					  }
					  else
					  {
						  O(false, 2, 1, smin, one, t.From(j - 1, j - 1), one, one, work.AsArray2DFrom(j + n - 1, n), wr, zero, x, out scale, out xnorm, out ierr);
						if (gt(xnorm, one))
						{
						  beta = Operations<A>.Max(work[j - 1], work[j]);
						  if (gt(beta, div(bignum, xnorm)))
						  {
							x[0, 0] = div(x[0, 0], xnorm);
							x[1, 0] = div(x[1, 0], xnorm);
							scale = div(scale, xnorm);
						  }
						}
						if (Operations<A>.NotEqualTo(scale, one)) lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n));
						work[j + n - 1] = x[0, 0];
						work[j + n] = x[1, 0];
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[0, 0]), (ArraySlice<A>)t.Column(j - 1), (ArraySlice<A>)work.From(n));
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[1, 0]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n));
					  }
					}
				  }
				  if (!backTransform)
				  {
					  lapack.Copy(ki + 1, (ArraySlice<A>)work.From(n), (ArraySlice<A>)vr.Column(col));
					// Scaled so its largest entry has magnitude 1; rows below ki are zero because
					// t is upper quasi-triangular.
					maxIndex = lapack.AbsoluteMaxIndex(ki + 1, (ArraySlice<A>)vr.Column(col));
					remax = div(one, Operations<A>.Abs(vr[maxIndex, col]));
					lapack.MultiplyInPlace(ki + 1, remax, (ArraySlice<A>)vr.Column(col));
					ArrayKernels.O<A>(n - ki - 1, zero, vr.ColumnFrom(ki + 1, col));
				  }
				  else
				  {
					// Back-transforms with the supplied matrix in vr: the first ki columns are
					// combined with the solution and added to column ki times its diagonal weight,
					// in place.
					  if (ki + 1 > 1) lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, ki, one, vr, (ArraySlice<A>)work.From(n), work[ki + n], (ArraySlice<A>)vr.Column(ki));
					maxIndex = lapack.AbsoluteMaxIndex(n, (ArraySlice<A>)vr.Column(ki));
					remax = div(one, Operations<A>.Abs(vr[maxIndex, ki]));
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vr.Column(ki));
				  }
				}
				else
				{
				  // The starting vector for the pair is chosen from the larger off-diagonal entry,
				  // which avoids dividing by a tiny one.
				  if (ge(Operations<A>.Abs(t[ki - 1, ki]), Operations<A>.Abs(t[ki, ki - 1])))
				  {
					work[ki + n - 1] = one;
					work[ki + n2] = div(wi, t[ki - 1, ki]);
				  }
				  else
				  {
					work[ki + n - 1] = div(Operations<A>.Negate(wi), t[ki, ki - 1]);
					work[ki + n2] = one;
				  }
				  work[ki + n] = zero;
				  work[ki + n2 - 1] = zero;
				  for (k = 0; k <= ki - 2; k++)
				  {
					work[k + n] = mul(Operations<A>.Negate(work[ki + n - 1]), t[k, ki - 1]);
					work[k + n2] = mul(Operations<A>.Negate(work[ki + n2]), tColumn[k]);
				  }
				  jnxt = ki - 1;
				  for (j = ki - 2; j >= 0; j--)
				  {
					if (j + 1 <= jnxt)
					{
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j;
					  if (j + 1 > 1 && Operations<A>.NotEqualTo(t[j, j - 1], zero))
					  {
						j1 = j;
						jnxt = j - 1;
					  }
					  if (j1 == j2)
					  {
						  O(false, 1, 2, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, wi, x, out scale, out xnorm, out ierr);
						if (gt(xnorm, one) && gt(work[j], div(bignum, xnorm)))
						{
						  x[0, 0] = div(x[0, 0], xnorm);
						  x[0, 1] = div(x[0, 1], xnorm);
						  scale = div(scale, xnorm);
						}
						if (Operations<A>.NotEqualTo(scale, one))
						{
						  lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n));
						  lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						  lapack.MultiplyAndAddInPlace(j, Operations<A>.Negate(x[0, 0]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n));
						  lapack.MultiplyAndAddInPlace(j, Operations<A>.Negate(x[0, 1]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n2));
					  }
					  else
					  {
						  O(false, 2, 2, smin, one, t.From(j - 1, j - 1), one, one, work.AsArray2DFrom(j + n - 1, n), wr, wi, x, out scale, out xnorm, out ierr);
						if (gt(xnorm, one))
						{
						  beta = Operations<A>.Max(work[j - 1], work[j]);
						  if (gt(beta, div(bignum, xnorm)))
						  {
							rec = div(one, xnorm);
							x[0, 0] = mul(x[0, 0], rec);
							x[0, 1] = mul(x[0, 1], rec);
							x[1, 0] = mul(x[1, 0], rec);
							x[1, 1] = mul(x[1, 1], rec);
							scale = mul(scale, rec);
						  }
						}
						if (Operations<A>.NotEqualTo(scale, one))
						{
						  lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n));
						  lapack.MultiplyInPlace(ki + 1, scale, (ArraySlice<A>)work.From(n2));
						}
						work[j + n - 1] = x[0, 0];
						work[j + n] = x[1, 0];
						work[j + n2 - 1] = x[0, 1];
						work[j + n2] = x[1, 1];
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[0, 0]), (ArraySlice<A>)t.Column(j - 1), (ArraySlice<A>)work.From(n));
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[1, 0]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n));
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[0, 1]), (ArraySlice<A>)t.Column(j - 1), (ArraySlice<A>)work.From(n2));
						  lapack.MultiplyAndAddInPlace(j - 1, Operations<A>.Negate(x[1, 1]), (ArraySlice<A>)t.Column(j), (ArraySlice<A>)work.From(n2));
					  }
					}
				  }
				  // For complex pairs the real part goes to col-1 and the imaginary part to col;
				  // both are divided by the largest |re|+|im| so that this quantity is 1.
				  if (!backTransform)
				  {
					  lapack.Copy(ki + 1, (ArraySlice<A>)work.From(n), (ArraySlice<A>)vr.Column(col - 1));
					lapack.Copy(ki + 1, (ArraySlice<A>)work.From(n2), (ArraySlice<A>)vr.Column(col));
					emax = zero;
					for (k = 0; k <= ki; k++)
					  emax = Operations<A>.Max(emax, add(Operations<A>.Abs(vr[k, col - 1]), Operations<A>.Abs(vr[k, col])));
					remax = div(one, emax);
					lapack.MultiplyInPlace(ki + 1, remax, (ArraySlice<A>)vr.Column(col - 1));
					lapack.MultiplyInPlace(ki + 1, remax, (ArraySlice<A>)vr.Column(col));
					for (k = ki + 1; k < n; k++)
					{
					  vr[k, col - 1] = zero;
					  vr[k, col] = zero;
					}
				  }
				  else
				  {
					// With ki+1 == 2 there are no earlier columns to combine, so the two columns
					// are only rescaled by their diagonal weights.
					if (ki + 1 > 2)
					{
						lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, ki - 1, one, vr, (ArraySlice<A>)work.From(n), work[ki + n - 1], (ArraySlice<A>)vr.Column(ki - 1));
						lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, ki - 1, one, vr, (ArraySlice<A>)work.From(n2), work[ki + n2], (ArraySlice<A>)vr.Column(ki));
					}
					else
					{
						lapack.MultiplyInPlace(n, work[ki + n - 1], (ArraySlice<A>)vr.Column(ki - 1));
					  lapack.MultiplyInPlace(n, work[ki + n2], (ArraySlice<A>)vr.Column(ki));
					}
					emax = zero;
					for (k = 0; k < n; k++)
					  emax = Operations<A>.Max(emax, add(Operations<A>.Abs(vr[k, ki - 1]), Operations<A>.Abs(vrColumn[k])));
					remax = div(one, emax);
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vr.Column(ki - 1));
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vr.Column(ki));
				  }
				}
				// One column is used for a real eigenvalue and two for a complex pair.
				col--;
				if (ip != 0) col--;
			  }
			}
			// This advances the pair state: a completed second row becomes "skip the next row".
			if (ip == 1) ip = 0;
			if (ip == -1) ip = 1;
		  }
		}
		if (leftVectors)
		{
		  ip = 0;
		  col = 0;
		  // Left vectors run forward and fill vl from column 0 upward, solving the transposed
		  // system from ki toward n-1.
		  for (ki = 0; ki < n; ki++)
		  {
			tRow = t.Row(ki);
			vlColumn = vl.Column(ki);
			if (ip != -1)
			{
			  if (ki + 1 != n && Operations<A>.NotEqualTo(t[ki + 1, ki], zero)) ip = 1;
			  if (!someVectors || select[ki])
			  {
				wr = t[ki, ki];
				wi = zero;
				  if (ip != 0) wi = mul(Operations<A>.Sqrt(Operations<A>.Abs(t[ki, ki + 1])), Operations<A>.Sqrt(Operations<A>.Abs(t[ki + 1, ki])));
				smin = Operations<A>.Max(mul(ulp, add(Operations<A>.Abs(wr), Operations<A>.Abs(wi))), smlnum);
				if (ip == 0)
				{
				  work[ki + n] = one;
				  for (k = ki + 1; k < n; k++)
					work[k + n] = Operations<A>.Negate(tRow[k]);
				  // vmax tracks the largest entry of the vector so far and vcrit = bignum / vmax;
				  // when a column norm exceeds vcrit, the vector is divided by vmax before the dot
				  // product, so it cannot overflow.
				  vmax = one;
				  vcrit = bignum;
				  jnxt = ki + 2;
				  for (j = ki + 1; j < n; j++)
				  {
					if (j + 1 >= jnxt)
					{
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j + 2;
					  if (j + 1 < n && Operations<A>.NotEqualTo(t[j + 1, j], zero))
					  {
						j2 = j + 2;
						jnxt = j + 3;
					  }
					  if (j1 == j2)
					  {
						if (gt(work[j], vcrit))
						{
						  rec = div(one, vmax);
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n));
						  vmax = one;
						  vcrit = bignum;
						}
						// Dot product with the entries already solved between ki+1 and j-1; the
						// count is zero for the first row.
						  work[j + n] = sub(work[j + n], lapack.DotProduct(j - ki - 1, (ArraySlice<A>)t.ColumnFrom(ki + 1, j), (ArraySlice<A>)work.From(ki + n + 1)));
						  O(false, 1, 1, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, zero, x, out scale, out xnorm, out ierr);
						  if (Operations<A>.NotEqualTo(scale, one)) lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n));
						work[j + n] = x[0, 0];
						vmax = Operations<A>.Max(Operations<A>.Abs(work[j + n]), vmax);
						vcrit = div(bignum, vmax);
					  }
					  else
					  {
						beta = Operations<A>.Max(work[j], work[j + 1]);
						if (gt(beta, vcrit))
						{
						  rec = div(one, vmax);
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n));
						  vmax = one;
						  vcrit = bignum;
						}
						  work[j + n] = sub(work[j + n], lapack.DotProduct(j - ki - 1, (ArraySlice<A>)t.ColumnFrom(ki + 1, j), (ArraySlice<A>)work.From(ki + n + 1)));
						  work[j + n + 1] = sub(work[j + n + 1], lapack.DotProduct(j - ki - 1, (ArraySlice<A>)t.ColumnFrom(ki + 1, j + 1), (ArraySlice<A>)work.From(ki + n + 1)));
						// The first argument true solves with the transposed 2x2 block, since left
						// vectors satisfy the transposed equation.
						  O(true, 2, 1, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, zero, x, out scale, out xnorm, out ierr);
						  if (Operations<A>.NotEqualTo(scale, one)) lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n));
						work[j + n] = x[0, 0];
						work[j + n + 1] = x[1, 0];
						  vmax = Operations<A>.Max(Operations<A>.Abs(work[j + n]), Operations<A>.Max(Operations<A>.Abs(work[j + n + 1]), vmax));
						vcrit = div(bignum, vmax);
					  }
					}
				  }
				  if (!backTransform)
				  {
					lapack.Copy(n - ki, (ArraySlice<A>)work.From(ki + n), (ArraySlice<A>)vl.ColumnFrom(ki, col));
					  maxIndex = lapack.AbsoluteMaxIndex(n - ki, (ArraySlice<A>)vl.ColumnFrom(ki, col)) + ki;
					remax = div(one, Operations<A>.Abs(vl[maxIndex, col]));
					  lapack.MultiplyInPlace(n - ki, remax, (ArraySlice<A>)vl.ColumnFrom(ki, col));
					// Entries above ki are zero for a left vector of a quasi-triangular matrix.
					ArrayKernels.O<A>(ki, zero, vl.Column(col));
				  }
				  else
				  {
					  if (ki + 1 < n) lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, n - ki - 1, one, vl.From(0, ki + 1), (ArraySlice<A>)work.From(ki + n + 1), work[ki + n], (ArraySlice<A>)vl.Column(ki));
					maxIndex = lapack.AbsoluteMaxIndex(n, (ArraySlice<A>)vl.Column(ki));
					remax = div(one, Operations<A>.Abs(vl[maxIndex, ki]));
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vl.Column(ki));
				  }
				}
				else
				{
				  if (ge(Operations<A>.Abs(t[ki, ki + 1]), Operations<A>.Abs(t[ki + 1, ki])))
				  {
					// For a left pair the roles of the two off-diagonal entries are swapped
					// compared with the right case.
					work[ki + n] = div(wi, t[ki, ki + 1]);
					work[ki + n2 + 1] = one;
				  }
				  else
				  {
					work[ki + n] = one;
					work[ki + n2 + 1] = div(Operations<A>.Negate(wi), t[ki + 1, ki]);
				  }
				  work[ki + n + 1] = zero;
				  work[ki + n2] = zero;
				  for (k = ki + 2; k < n; k++)
				  {
					work[k + n] = mul(Operations<A>.Negate(work[ki + n]), tRow[k]);
					work[k + n2] = mul(Operations<A>.Negate(work[ki + n2 + 1]), t[ki + 1, k]);
				  }
				  vmax = one;
				  vcrit = bignum;
				  jnxt = ki + 3;
				  for (j = ki + 2; j < n; j++)
				  {
					if (j + 1 >= jnxt)
					{
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j + 2;
					  if (j + 1 < n && Operations<A>.NotEqualTo(t[j + 1, j], zero))
					  {
						j2 = j + 2;
						jnxt = j + 3;
					  }
					  if (j1 == j2)
					  {
						if (gt(work[j], vcrit))
						{
						  rec = div(one, vmax);
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n));
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n2));
						  vmax = one;
						  vcrit = bignum;
						}
						  work[j + n] = sub(work[j + n], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j), (ArraySlice<A>)work.From(ki + n + 2)));
						  work[j + n2] = sub(work[j + n2], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j), (ArraySlice<A>)work.From(ki + n2 + 2)));
						// -wi is passed because the left vector of a pair goes with the conjugate
						// eigenvalue in this formulation.
						  O(false, 1, 2, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, Operations<A>.Negate(wi), x, out scale, out xnorm, out ierr);
						if (Operations<A>.NotEqualTo(scale, one))
						{
							lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n));
							lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						  vmax = Operations<A>.Max(Operations<A>.Abs(work[j + n]), Operations<A>.Max(Operations<A>.Abs(work[j + n2]), vmax));
						vcrit = div(bignum, vmax);
					  }
					  else
					  {
						beta = Operations<A>.Max(work[j], work[j + 1]);
						if (gt(beta, vcrit))
						{
						  rec = div(one, vmax);
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n));
							lapack.MultiplyInPlace(n - ki, rec, (ArraySlice<A>)work.From(ki + n2));
						  vmax = one;
						  vcrit = bignum;
						}
						  work[j + n] = sub(work[j + n], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j), (ArraySlice<A>)work.From(ki + n + 2)));
						  work[j + n2] = sub(work[j + n2], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j), (ArraySlice<A>)work.From(ki + n2 + 2)));
						  work[j + n + 1] = sub(work[j + n + 1], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j + 1), (ArraySlice<A>)work.From(ki + n + 2)));
						  work[j + n2 + 1] = sub(work[j + n2 + 1], lapack.DotProduct(j - ki - 2, (ArraySlice<A>)t.ColumnFrom(ki + 2, j + 1), (ArraySlice<A>)work.From(ki + n2 + 2)));
						  O(true, 2, 2, smin, one, t.From(j, j), one, one, work.AsArray2DFrom(j + n, n), wr, Operations<A>.Negate(wi), x, out scale, out xnorm, out ierr);
						if (Operations<A>.NotEqualTo(scale, one))
						{
							lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n));
							lapack.MultiplyInPlace(n - ki, scale, (ArraySlice<A>)work.From(ki + n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						work[j + n + 1] = x[1, 0];
						work[j + n2 + 1] = x[1, 1];
						  vmax = Operations<A>.Max(Operations<A>.Abs(x[0, 0]), Operations<A>.Max(Operations<A>.Abs(x[0, 1]), Operations<A>.Max(Operations<A>.Abs(x[1, 0]), Operations<A>.Max(Operations<A>.Abs(x[1, 1]), vmax))));
						vcrit = div(bignum, vmax);
					  }
					}
				  }
				  if (!backTransform)
				  {
					lapack.Copy(n - ki, (ArraySlice<A>)work.From(ki + n), (ArraySlice<A>)vl.ColumnFrom(ki, col));
					lapack.Copy(n - ki, (ArraySlice<A>)work.From(ki + n2), (ArraySlice<A>)vl.ColumnFrom(ki, col + 1));
					emax = zero;
					for (k = ki; k < n; k++)
						emax = Operations<A>.Max(emax, add(Operations<A>.Abs(vl[k, col]), Operations<A>.Abs(vl[k, col + 1])));
					remax = div(one, emax);
					  lapack.MultiplyInPlace(n - ki, remax, (ArraySlice<A>)vl.ColumnFrom(ki, col));
					  lapack.MultiplyInPlace(n - ki, remax, (ArraySlice<A>)vl.ColumnFrom(ki, col + 1));
					for (k = 0; k < ki; k++)
					{
					  vl[k, col] = zero;
					  vl[k, col + 1] = zero;
					}
				  }
				  else
				  {
					// Only when a trailing part exists beyond the pair are the remaining columns
					// of vl combined; otherwise the two columns are just rescaled.
					if (ki + 1 < n - 1)
					{
						lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, n - ki - 2, one, vl.From(0, ki + 2), (ArraySlice<A>)work.From(ki + n + 2), work[ki + n], (ArraySlice<A>)vl.Column(ki));
						lapack.MultiplyAndAddInPlace(TransposeOperation.None, n, n - ki - 2, one, vl.From(0, ki + 2), (ArraySlice<A>)work.From(ki + n2 + 2), work[ki + n2 + 1], (ArraySlice<A>)vl.Column(ki + 1));
					}
					else
					{
						lapack.MultiplyInPlace(n, work[ki + n], (ArraySlice<A>)vl.Column(ki));
						lapack.MultiplyInPlace(n, work[ki + n2 + 1], (ArraySlice<A>)vl.Column(ki + 1));
					}
					emax = zero;
					for (k = 0; k < n; k++)
						emax = Operations<A>.Max(emax, add(Operations<A>.Abs(vlColumn[k]), Operations<A>.Abs(vl[k, ki + 1])));
					remax = div(one, emax);
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vl.Column(ki));
					lapack.MultiplyInPlace(n, remax, (ArraySlice<A>)vl.Column(ki + 1));
				  }
				}
				col++;
				if (ip != 0) col++;
			  }
			}
			// For left vectors ip = 1 marks the first row of a pair, and -1 marks the following
			// row, which is skipped.
			if (ip == -1) ip = 0;
			if (ip == 1) ip = -1;
		  }
		}
	  }

        /// <summary>
        /// DGEBAK forms the right or left eigenvectors of a real general matrix
        /// by backward transformation on the computed eigenvectors of the
        /// balanced matrix.
        /// </summary>
        public static void DGEBAK( char a, MatrixOperationSide b, int c, int e, int f, Array1D<A> i, int k, Array2D<A> m, out int n)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            // n is the info result: a negative value gives the position of the first bad argument.
            n = 0;

            var ops = CoreImplementations<A>.Blas;
            bool leftSide = false;
            bool rightSide = false;
            int row = 0, index = 0, pivot = 0;
            A scale = zero;
            int ldV = m.LeadingDimension;
            rightSide = b == MatrixOperationSide.Right;
            leftSide = b == MatrixOperationSide.Left;
            n = 0;
            do
            {
                if (!((a == 'N') || (a == 'P') || (a == 'S') || (a == 'B'))) n = -1;
                else do
                    {
                        if (!rightSide && !leftSide) n = -2;
                        else do
                            {
                                if (c < 0) n = -3;
                                else do
                                    {
                                        // e and f are the one-based row range left by balancing.
                                        // They need 1 <= e <= f <= c. For c = 0, e must still be
                                        // 1, and f may be 0.
                                        if ((e < 1) || (e > Math.Max(1, c))) n = -4;
                                        else do
                                            {
                                                if ((f < Math.Min(e, c)) || (f > c)) n = -5;
                                                else do
                                                    {
                                                        if (k < 0) n = -7;
                                                        else do
                                                            {
                                                                if (ldV < Math.Max(1, c)) n = -9;
                                                            }
                                                            while (false) ;
                                                    }
                                                    while (false) ;
                                            }
                                            while (false) ;
                                    }
                                    while (false) ;
                            }
                            while (false) ;
                    }
                    while (false) ;
            }
            while (false) ;
            do
            {
                if (n != 0)
                {
                    ops.XERBLA("DGEBAK", -n);
                }
                else
                    do
                    {
                        do
                        {
                            if (c == 0) return;
                            do
                            {
                                // With no eigenvector columns, or with job 'N', nothing is
                                // transformed.
                                if (k == 0) return;
                                do
                                {
                                    if (a == 'N') return;
                                    do
                                    {
                                        // If the balanced range is a single row (e == f), scaling
                                        // is skipped, though the permutation part still runs.
                                        if (e == f)
                                        {
                                        }
                                        else
                                            do
                                            {
                                                do
                                                {
                                                    if ((a == 'S') || (a == 'B'))
                                                    {
                                                        do
                                                        {
                                                            if (rightSide)
                                                            {
                                                                // Right eigenvectors are transformed by D*V, so each
                                                                // row is multiplied by its scale factor. Left
                                                                // eigenvectors use inv(D), the reciprocal.
                                                                for (row = e - 1; row <= f - 1; row++)
                                                                {
                                                                    scale = i[row];
                                                                    ops.MultiplyInPlace(k, scale, m.Row(row));
                                                                }
                                                            }
                                                        }
                                                        while (false) ;
                                                        do
                                                        {
                                                            if (leftSide)
                                                            {
                                                                for (row = e - 1; row <= f - 1; row++)
                                                                {
                                                                    scale = div(Operations<A>.FromInt32((1)), i[row]);
                                                                    ops.MultiplyInPlace(k, scale, m.Row(row));
                                                                }
                                                            }
                                                        }
                                                        while (false) ;
                                                    }
                                                }
                                                while (false) ;
                                            }
                                            while (false) ;
                                    }
                                    while (false) ;
                                    do
                                    {
                                        if ((a == 'P') || (a == 'B'))
                                        {
                                            do
                                            {
                                                if (rightSide)
                                                {
                                                    // Rows outside the range e..f were permuted during
                                                    // balancing and are swapped back here. Rows inside
                                                    // the range are skipped, because i holds scale
                                                    // factors for them, not pivots.
                                                    for (index = 0; index <= c - 1; index++)
                                                    {
                                                        row = index;
                                                        do
                                                        {
                                                            if ((row + 1 >= e) && (row < f))
                                                            {
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    // Rows above the range are visited from e-2 down to
                                                                    // 0, undoing the balancing swaps in reverse order.
                                                                    // Rows below the range are visited upward from f.
                                                                    if (row + 1 < e) row = e - index - 2;
                                                                    // Outside the balanced range, i holds one-based row
                                                                    // indices stored as doubles, so the value is
                                                                    // truncated to an int and shifted to zero-based.
                                                                    pivot = Operations<A>.ToInt32(i[row]) - 1;
                                                                    do
                                                                    {
                                                                        if (pivot != row) ops.Swap(k, m.Row(row), m.Row(pivot));
                                                                    }
                                                                    while (false) ;
                                                                }
                                                                while (false) ;
                                                        }
                                                        while (false) ;
                                                    }
                                                }
                                            }
                                            while (false) ;
                                            do
                                            {
                                                if (leftSide)
                                                {
                                                    for (index = 0; index <= c - 1; index++)
                                                    {
                                                        row = index;
                                                        do
                                                        {
                                                            if ((row + 1 >= e) && (row < f))
                                                            {
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    if (row + 1 < e) row = e - index - 2;
                                                                    pivot = Operations<A>.ToInt32(i[row]) - 1;
                                                                    do
                                                                    {
                                                                        if (pivot != row) ops.Swap(k, m.Row(row), m.Row(pivot));
                                                                    }
                                                                    while (false) ;
                                                                }
                                                                while (false) ;
                                                        }
                                                        while (false) ;
                                                    }
                                                }
                                            }
                                            while (false) ;
                                        }
                                    }
                                    while (false) ;
                                }
                                while (false) ;
                            }
                            while (false) ;
                        }
                        while (false) ;
                    }
                    while (false) ;
            }
            while (false) ;
        }

        /// <summary>
        /// Standardized real Schur factorization of [a b; c d]. The matrix is overwritten by the
        /// Schur form and (cs, sn) define the rotation, with [a b; c d] = [cs -sn; sn cs][a' b'; c'
        /// d'][cs sn; -sn cs]. On return, either c == 0 with real eigenvalues a and d, or a == d
        /// and c != 0, giving the complex pair a ± i·sqrt(|b|)·sqrt(|c|).
        /// </summary>
        public static void V( ref A a, ref A b, ref A c, ref A d, out A rt1r, out A rt1i, out A rt2r, out A rt2i, out A cs, out A sn)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            rt1r = zero;
            rt1i = zero;
            rt2r = zero;
            rt2i = zero;
            cs = zero;
            sn = zero;
            A aa = zero;
            A bb = zero;
            A bcmax = zero;
            A bcmis = zero;
            A cc = zero;
            A cs1 = zero;
            A dd = zero;
            A eps = zero;
            A p = zero;
            A sab = zero;
            A sac = zero;
            A scale = zero;
            A sigma = zero;
            A sn1 = zero;
            A tau = zero;
            A temp = zero;
            A z = zero;
            eps = DLAMCH('P');
            // When c is already 0 the matrix is upper triangular, so the identity rotation is
            // used.
            if (!(Operations<A>.EqualTo(c, zero)))
            {
                // With b == 0 a quarter-turn swaps the diagonal and moves c above it. For example,
                // a=1, b=0, c=3, d=2 becomes a=2, b=-3, c=0, d=1 with cs=0, sn=1.
                if (Operations<A>.EqualTo(b, zero))
                {
                    cs = zero;
                    sn = one;
                    temp = d;
                    d = a;
                    a = temp;
                    b = Operations<A>.Negate(c);
                    c = zero;
                }
                else if (Operations<A>.EqualTo(sub(a, d), zero) && Operations<A>.NotEqualTo(ManagedLapack.CopySign<A>(one, b), ManagedLapack.CopySign<A>(one, c)))
                {
                    // Equal diagonal with differing CopySign results for b and c already satisfies the
                    // standard form, so no rotation is applied.
                    cs = one;
                    sn = zero;
                }
                else
                {
                    temp = sub(a, d);
                    p = mul(half, temp);
                    bcmax = Operations<A>.Max(Operations<A>.Abs(b), Operations<A>.Abs(c));
                    // bcmis carries the CopySign factors of both b and c, so the product bcmax·bcmis
                    // equals b·c.
                    bcmis = mul(mul(Operations<A>.Min(Operations<A>.Abs(b), Operations<A>.Abs(c)), ManagedLapack.CopySign(one, b)), ManagedLapack.CopySign(one, c));
                    scale = Operations<A>.Max(Operations<A>.Abs(p), bcmax);
                    // z is (p² + b·c)/scale. Dividing before multiplying keeps the terms near
                    // scale in size, so large entries do not overflow.
                    z = add(mul(div(p, scale), p), mul(div(bcmax, scale), bcmis));
                    // This branch gives real eigenvalues: the rotation moves the eigenvalue d + z
                    // into a and zeroes c.
                    if (ge(z, mul(Operations<A>.FromInt32(4), eps)))
                    {
                        // sqrt(scale)·sqrt(z) restores sqrt(p² + b·c) without forming the unscaled
                        // product.
                        z = add(p, ManagedLapack.CopySign(mul(Operations<A>.Sqrt(scale), Operations<A>.Sqrt(z)), p));
                        a = add(d, z);
                        // d - b·c/z yields the second eigenvalue. Written as bcmax/z·bcmis, it
                        // avoids forming b·c directly.
                        d = sub(d, mul(div(bcmax, z), bcmis));
                        tau = Operations<A>.Hypot(c, z);
                        cs = div(z, tau);
                        sn = div(c, tau);
                        b = sub(b, c);
                        c = zero;
                    }
                    else
                    {
                        // Otherwise the eigenvalues are complex or nearly equal. A rotation is
                        // chosen that makes the two diagonal entries equal.
                        sigma = add(b, c);
                        tau = Operations<A>.Hypot(sigma, temp);
                        cs = Operations<A>.Sqrt(mul(half, add(one, div(Operations<A>.Abs(sigma), tau))));
                        sn = mul(div(Operations<A>.Negate(p), mul(tau, cs)), ManagedLapack.CopySign<A>(one, sigma));
                        // First compute M·R, then Rᵀ·(M·R). Each of the four products must read
                        // the values from before this step, which is why aa..dd are temporaries.
                        aa = add(mul(a, cs), mul(b, sn));
                        bb = add(mul(Operations<A>.Negate(a), sn), mul(b, cs));
                        cc = add(mul(c, cs), mul(d, sn));
                        dd = add(mul(Operations<A>.Negate(c), sn), mul(d, cs));
                        a = add(mul(aa, cs), mul(cc, sn));
                        b = add(mul(bb, cs), mul(dd, sn));
                        c = add(mul(Operations<A>.Negate(aa), sn), mul(cc, cs));
                        d = add(mul(Operations<A>.Negate(bb), sn), mul(dd, cs));
                        // The rotated diagonals agree up to rounding, so both are set to their
                        // mean to enforce a == d exactly.
                        temp = mul(half, add(a, d));
                        a = temp;
                        d = temp;
                        if (!(Operations<A>.EqualTo(c, zero)))
                        {
                            if (!(Operations<A>.EqualTo(b, zero)))
                            {
                                // Equal CopySign results for b and c mean the pair is real after all. A
                                // second rotation (cs1, sn1) splits it into temp ± p and zeroes c.
                                if (Operations<A>.EqualTo(ManagedLapack.CopySign<A>(one, b), ManagedLapack.CopySign<A>(one, c)))
                                {
                                    sab = Operations<A>.Sqrt(Operations<A>.Abs(b));
                                    sac = Operations<A>.Sqrt(Operations<A>.Abs(c));
                                    p = (ManagedLapack.CopySign(mul(sab, sac), c));
                                    tau = div(one, Operations<A>.Sqrt(Operations<A>.Abs(add(b, c))));
                                    a = add(temp, p);
                                    d = sub(temp, p);
                                    b = sub(b, c);
                                    c = zero;
                                    cs1 = mul(sab, tau);
                                    sn1 = mul(sac, tau);
                                    // Compose the two rotations. cs is kept in temp until sn has
                                    // been computed from the old cs.
                                    temp = sub(mul(cs, cs1), mul(sn, sn1));
                                    sn = add(mul(cs, sn1), mul(sn, cs1));
                                    cs = temp;
                                }
                            }
                            else
                            {
                                // If b became 0, the quarter-turn from the b == 0 case is applied
                                // on top of the current rotation.
                                b = Operations<A>.Negate(c);
                                c = zero;
                                temp = cs;
                                cs = Operations<A>.Negate(sn);
                                sn = temp;
                            }
                        }
                    }
                }
            }
            else
            {
                cs = one;
                sn = zero;
            }
            rt1r = a;
            rt2r = d;
            if (!(Operations<A>.EqualTo(c, zero)))
            {
                // The square roots are taken separately so that |b·c| is never formed and cannot
                // overflow.
                rt1i = mul(Operations<A>.Sqrt(Operations<A>.Abs(b)), Operations<A>.Sqrt(Operations<A>.Abs(c)));
                rt2i = Operations<A>.Negate(rt1i);
            }
            else
            {
                rt1i = zero;
                rt2i = zero;
            }
        }
    }
}
