using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    /// <summary>
    /// Provides methods for matrix computations.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Balances a general matrix (DGEBAL).
        /// </summary>
        public static void O(char job, int n, Array2D<double> a, out int ilo, out int ihi, Array1D<double> scale, out int info)
        {
            ilo = 0;
            ihi = 0;
            info = 0;
            LinearAlgebraOperations<double, DoubleComplex> ops = CoreImplementations.LinearAlgebra;
            bool noconv = false;
            int i = 0;
            int j = 0;
            int k = 0;
            int l = 0;
            int m = 0;
            int ica = 0;
            int ira = 0;
            double c = 0;
            double ca = 0;
            double f = 0;
            double g = 0;
            double r = 0;
            double ra = 0;
            double s = 0;
            double sfmin1 = 0;
            double sfmax1 = 0;
            double sfmin2 = 0;
            double sfmax2 = 0;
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
                ArrayKernels.O<double>(n, 1, scale);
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
                        ArraySlice<double> row = a.Row(j);
                        found = true;

                        for (i = 0; i < l; i++)
                        {
                            if (i != j && row[i] != 0.0)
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
                    scale[m] = j + 1;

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
                        Array1D<double> column = a.Column(j);
                        found = true;

                        for (i = k; i < l; i++)
                        {
                            if (i != j && column[i] != 0.0)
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
                    scale[m] = j + 1;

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
            ArrayKernels.O<double>(l - k, 1, scale.From(k));

            // Job 'P' stops after permuting, and no diagonal scaling is applied.
            if (job == 'P')
            {
                ilo = k + 1;
                ihi = l;

                return;
            }

            // Compute the scaling bounds.
            sfmin1 = DLAMCH('S') / DLAMCH('P');
            // sfmin1 is the safe minimum divided by the precision, and its reciprocal is sfmax1.
            // The doubled pair sfmin2 and sfmax2 is used as the stop limit inside the power-of-two
            // loops below, so f, c and r stay clear of overflow and underflow.
            sfmax1 = 1 / sfmin1;
            sfmin2 = sfmin1 * 2.0;
            sfmax2 = 1 / sfmin2;

            // Iterate until the norms of the rows and columns are balanced.
            do
            {
                // Each sweep clears noconv. Any rescaling during the sweep sets it again, so the
                // loop repeats until a full sweep leaves every scale factor unchanged.
                noconv = false;

                for (i = k; i < l; i++)
                {
                    Array1D<double> column = a.Column(i);
                    ArraySlice<double> row = a.Row(i);

                    c = 0.0;
                    r = 0.0;

                    for (j = k; j < l; j++)
                    {
                        // The diagonal entry is left out of both norms because a similarity
                        // scaling by f leaves it unchanged.
                        if (j == i)
                            continue;

                        c += Math.Abs(column[j]);
                        r += Math.Abs(row[j]);
                    }

                    // ica indexes the column across rows 0..l-1, and ira is a 1-based offset
                    // within the row starting at column k. That is why ra reads column ira + k -
                    // 1.
                    ica = ops.AbsoluteMaxIndex(l, column);
                    ca = Math.Abs(a[ica, i]);
                    ira = ops.AbsoluteMaxIndex(n - k, a.RowFrom(i, k)) + 1;
                    ra = Math.Abs(a[i, ira + k - 1]);

                    // Guard against zero norms.
                    if (c == 0.0 || r == 0.0)
                        continue;

                    // Comparisons are made against half of the other norm, and f moves only by
                    // powers of two, so the scaling introduces no rounding error.
                    g = r / 2.0;
                    f = 1.0;
                    s = c + r;

                    while (true)
                    {
                        if (c >= g || Math.Max(f, Math.Max(c, ca)) >= sfmax2 || Math.Min(r, Math.Min(g, ra)) <= sfmin2)
                            break;

                        // If any of the running quantities becomes NaN, the routine reports
                        // argument 3 (the matrix) and returns. The scale factors written so far
                        // stay in place.
                        if (O(c + f + ca + r + g + ra))
                        {
                            info = -3;
                            ops.XERBLA("DGEBAL", -info);

                            return;
                        }

                        // Doubling the column and halving the row keeps the product c * r fixed.
                        // For example, c = 1 and r = 16 become c = 2, r = 8, then c = 4, r = 4,
                        // and the loop stops once c >= r / 2.
                        f *= 2.0;
                        c *= 2.0;
                        ca *= 2.0;
                        r /= 2.0;
                        g /= 2.0;
                        ra /= 2.0;
                    }

                    // This second loop shrinks the column when it is more than twice the row. It
                    // is the mirror of the loop above, with the same bounds guarding against
                    // underflow and overflow.
                    g = c / 2.0;
                    while (true)
                    {
                        if (g < r || Math.Max(r, ra) >= sfmax2 || Math.Min(f, Math.Min(c, Math.Min(g, ca))) <= sfmin2)
                            break;

                        f /= 2.0;
                        c /= 2.0;
                        g /= 2.0;
                        ca /= 2.0;
                        r *= 2.0;
                        ra *= 2.0;
                    }

                    // Balance the row and column.
                    if (c + r >= 0.95 * s)
                        continue;

                    // These checks refuse any factor that would push the accumulated scale[i] past
                    // sfmin1 or sfmax1, so the stored scale factors stay representable.
                    if (f < 1.0 && scale[i] < 1.0)
                    {
                        if (f * scale[i] <= sfmin1)
                            continue;
                    }

                    if (f > 1.0 && scale[i] > 1)
                    {
                        if (scale[i] >= sfmax1 / f)
                            continue;
                    }

                    g = 1.0 / f;
                    scale[i] *= f;
                    noconv = true;

                    // Row i is divided by f from column k on, and column i is multiplied by f in
                    // rows 0..l-1. This is a diagonal similarity transform, so the eigenvalues are
                    // unchanged.
                    ops.MultiplyInPlace(n - k, g, a.RowFrom(i, k));
                    ops.MultiplyInPlace(l, f, a.Column(i));
                }
            } while (noconv);

            ilo = k + 1;
            ihi = l;
        }

        /// <summary>
        /// Reduces a general matrix to upper Hessenberg form using unblocked code (DGEHD2).
        /// </summary>
        public static void O(int n, int ilo, int ihi, Array2D<double> a, Array1D<double> tau, Array1D<double> work, out int info)
        {
            info = 0;

            int i = 0;
            double aii = 0;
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
                CoreImplementations.LinearAlgebra.XERBLA("DGEHD2", -info);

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
                a[i + 1, i] = 1.0;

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
        public static void O(int n, int ilo, int ihi, Array2D<double> a, Array1D<double> tau, Array1D<double> work, int lwork, out int info)
        {
            info = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = CoreImplementations.LinearAlgebra;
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
            double ei = 0;
            int lda = a.LeadingDimension;

            // t is a fixed 65-by-64 buffer for the block reflector's triangular factor. This is
            // why nb is capped at 64 on the next lines.
            Array2D<double> t = new Array2D<double>(65, 64);

            lquery = lwork == -1;
            // Compute the optimal workspace size.
            nb = Math.Min(64, Ilaenv(1, "DGEHRD", " ", n, ilo, ihi, -1));
            lwkopt = n * nb;
            // work[0] reports n * nb even on a workspace query, so a caller can size work before
            // any argument check succeeds.
            work[0] = lwkopt;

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
            ArrayKernels.O<double>(ilo - 1, 0, tau);
            ArrayKernels.O<double>(n - Math.Max(1, ihi), 0, tau.From(Math.Max(1, ihi) - 1));

            nh = ihi - ilo + 1;

            // Quick return if possible.
            if (nh <= 1)
            {
                // An active block of one row or fewer is already Hessenberg, so only the minimal
                // workspace of 1 is reported.
                work[0] = 1;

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
                    DLAHR2(ihi, i + 1, ib, a.From(0, i), tau.From(i), t, work.AsArray2DFrom(0, ldwork));

                    // The subdiagonal entry is overwritten with 1 so the stored reflectors form a
                    // unit lower-trapezoidal V for the product below, and it is restored straight
                    // afterwards. ei holds the beta value that is put back.
                    ei = a[i + ib, i + ib - 1];

                    a[i + ib, i + ib - 1] = 1;

                    // Apply the block reflector to the trailing columns from the right.
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, ihi, ihi - i - ib, ib, -1, work.AsArray2DFrom(0, ldwork), a.From(i + ib, i), 1, a.From(0, i + ib));
                    a[i + ib, i + ib - 1] = ei;

                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, i + 1, ib - 1, 1, a.From(i + 1, i), work.AsArray2DFrom(0, ldwork));

                    // These rank-one updates finish applying the block to columns i+1..i+ib-1 in
                    // rows 0..i. The multiply above left these out.
                    for (j = 0; j <= ib - 2; j++)
                        ops.MultiplyAndAddInPlace(i + 1, -1d, work.From(ldwork * j), a.Column(i + j + 1));

                    // Apply the block reflector to the rest of the matrix from the left.
                    V(MatrixOperationSide.Left, TransposeOperation.Transpose, 'F', 'C', ihi - i - 1, n - i - ib, ib, a.From(i + 1, i), t, a.From(i + 1, i + ib), work.AsArray2DFrom(0, ldwork));
                }
            }

            // Use unblocked code to reduce the last or only block
            O(n, i + 1, ihi, a, tau, work, out iinfo);
            // work[0] reports the workspace the chosen path actually needed. This is 1 when
            // unblocked code ran, or n * nb when blocked code ran.
            work[0] = iws;
        }

        /// <summary>
        /// Computes the eigenvalues and, optionally, the left and right eigenvectors
        /// of a general matrix (DGEEV).
        /// </summary>
        public static void Dgeev(char jobvl, char jobvr, int n, Array2D<double> a, Array1D<double> wr, Array1D<double> wi, Array2D<double> vl, Array2D<double> vr, Array1D<double> work, int lwork, out int info)
        {
            info = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = CoreImplementations.LinearAlgebra;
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
            double anrm = 0;
            double bignum = 0;
            double cs = 0;
            double cscale = 0;
            double eps = 0;
            double r = 0;
            double scl = 0;
            double smlnum = 0;
            double sn = 0;
            // select and dum are single-element placeholders. The eigenvector routine is called
            // with 'B', so select is not consulted to choose vectors, and the max norm needs no
            // work array.
            Array1D<bool> select = new Array1D<bool>(1);
            Array1D<double> dum = new Array1D<double>(1);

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

                        hswork = (int)work[0];

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                        maxwrk = Math.Max(maxwrk, 4 * n);
                    }
                    // Only right eigenvectors wanted.
                    else if (wantvr)
                    {
                        minwrk = 4 * n;
                        maxwrk = Math.Max(maxwrk, 2 * n + (n - 1) * Ilaenv(1, "DORGHR", " ", n, 1, n, -1));

                        DHSEQR('S', 'V', n, 1, n, a, wr, wi, vr, work, -1, out info);

                        hswork = (int)work[0];

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                        maxwrk = Math.Max(maxwrk, 4 * n);
                    }
                    // Eigenvalues only.
                    else
                    {
                        minwrk = 3 * n;

                        DHSEQR('E', 'N', n, 1, n, a, wr, wi, vr, work, -1, out info);

                        hswork = (int)work[0];

                        maxwrk = Math.Max(maxwrk, Math.Max(n + 1, n + hswork));
                    }
                    maxwrk = Math.Max(maxwrk, minwrk);
                }

                work[0] = maxwrk;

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
            bignum = 1 / smlnum;
            Ignore(ref smlnum, ref bignum);

            // Thresholds near the square root of the safe range keep the norms squared during the
            // iteration from overflowing or underflowing.
            smlnum = Math.Sqrt(smlnum) / eps;
            bignum = 1 / smlnum;

            // Scale A if its largest element is outside the range [SMLNUM,BIGNUM].
            anrm = DLANGE(MatrixNorm.Maximum, n, n, a, dum);
            scalea = false;

            // A zero matrix (anrm = 0) is never scaled. Otherwise, entries are rescaled into
            // [smlnum, bignum], and the eigenvalues are scaled back at the end.
            if (anrm > 0 && anrm < smlnum)
            {
                scalea = true;
                cscale = smlnum;
            }
            else if (anrm > bignum)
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
                V(MatrixTriangle.Lower, n, n, a, vl);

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
                    V(MatrixTriangle.Both, n, n, vl, vr);
                }
            }
            else if (wantvr)
            {
                // Want right eigenvectors
                // Copy Householder vectors to VR
                side = MatrixOperationSide.Right;
                V(MatrixTriangle.Lower, n, n, a, vr);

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
                    var right = wantvr ? vr : new Array2D<double>(n, n);
                    if (!wantvr)
                        V(MatrixTriangle.Both, n, n, vl, right);
                    O(side, 'B', select, n, a, vl, right, n, out nout, work.From(iwrk), out ierr);
                }

                if (wantvl)
                {
                    // Undo balancing of the left eigenvectors
                    DGEBAK('B', MatrixOperationSide.Left, n, ilo, ihi, work.From(ibal), n, vl, out ierr);

                    // Normalize left eigenvectors and make largest component real
                    for (i = 0; i < n; i++)
                    {
                        Array1D<double> column = vl.Column(i);

                        if (wi[i] == 0.0)
                        {
                            scl = 1.0 / ops.TwoNorm(n, vl.Column(i));
                            ops.MultiplyInPlace(n, scl, vl.Column(i));
                        }
                        else if (wi[i] > 0.0)
                        {
                            // For a complex pair, columns i and i+1 hold the real and imaginary
                            // parts. Both are scaled by the combined norm so the complex vector
                            // gets unit 2-norm, and the loop passes over i+1 through its negative
                            // wi.
                            scl = 1.0 / V(ops.TwoNorm(n, vl.Column(i)), ops.TwoNorm(n, vl.Column(i + 1)));
                            ops.MultiplyInPlace(n, scl, vl.Column(i));
                            ops.MultiplyInPlace(n, scl, vl.Column(i + 1));

                            // The squared modulus of each complex component goes into work, and
                            // the largest gives the row k to rotate on.
                            for (k = 0; k < n; k++)
                                work[iwrk + k] = Elementary.Pow(column[k], 2) + Elementary.Pow(vl[k, i + 1], 2);

                            k = ops.AbsoluteMaxIndex(n, work.From(iwrk));

                            // The plane rotation of the two columns turns component k into a real
                            // number. The imaginary part at k is then set to exactly zero to
                            // remove rounding residue.
                            V(vl[k, i], vl[k, i + 1], out cs, out sn, out r);

                            ops.Rotate(n, vl.Column(i), vl.Column(i + 1), cs, sn);

                            vl[k, i + 1] = 0;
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
                        Array1D<double> column = vr.Column(i);

                        if (wi[i] == 0.0)
                        {
                            scl = 1.0 / ops.TwoNorm(n, vr.Column(i));
                            ops.MultiplyInPlace(n, scl, vr.Column(i));
                        }
                        else if (wi[i] > 0.0)
                        {
                            scl = 1.0 / V(ops.TwoNorm(n, vr.Column(i)), ops.TwoNorm(n, vr.Column(i + 1)));
                            ops.MultiplyInPlace(n, scl, vr.Column(i));
                            ops.MultiplyInPlace(n, scl, vr.Column(i + 1));

                            for (k = 0; k < n; k++)
                                work[iwrk + k] = Elementary.Pow(column[k], 2) + Elementary.Pow(vr[k, i + 1], 2);

                            k = ops.AbsoluteMaxIndex(n, work.From(iwrk));

                            V(vr[k, i], vr[k, i + 1], out cs, out sn, out r);

                            ops.Rotate(n, vr.Column(i), vr.Column(i + 1), cs, sn);

                            vr[k, i + 1] = 0;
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
            work[0] = maxwrk;
        }

        /// <summary>
        /// Computes a QR factorization of a general matrix using unblocked code (DGEQR2).
        /// </summary>
        public static void V(int m, int n, Array2D<double> a, Array1D<double> tau, Array1D<double> work, out int info)
        {
            info = 0;

            int i = 0;
            int k = 0;
            double aii = 0;
            int lda = a.LeadingDimension;

            // Test the input arguments
            if (m < 0)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (lda < Math.Max(1, m))
                info = -4;

            if (info != 0)
            {
                CoreImplementations.LinearAlgebra.XERBLA("DGEQR2", -info);

                return;
            }

            k = Math.Min(m, n);

            for (i = 0; i < k; i++)
            {
                int length = m - i;

                // Generate elementary reflector H(i) to annihilate A(i+1:m, i)
                O(length, ref a.Values[a.GetIndex(i, i)], a.ColumnFrom(Math.Min(i + 2, m) - 1, i), out tau.Values[tau.GetIndex(i)]);

                // The last column has no trailing columns to update, so the application is
                // skipped.
                if (i + 1 < n)
                {
                    // Apply H(i)' to A(i:m,i+1:n) from the left
                    aii = a[i, i];
                    // The diagonal is set to 1.0 for a while so that column i holds v with v[0] =
                    // 1. R's diagonal entry is saved in aii and put back afterwards.
                    a[i, i] = 1.0;

                    O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), tau[i], a.From(i, i + 1), work);

                    a[i, i] = aii;
                }
            }

            return;
        }

        /// <summary>
        /// Computes a QR factorization of a general matrix (DGEQRF).
        /// </summary>
        public static void Dgeqrf(int m, int n, Array2D<double> a, Array1D<double> tau, Array1D<double> work, int lwork, out int info)
        {
            info = 0;

            bool lquery = false;
            int i = 0;
            int ib = 0;
            int iinfo = 0;
            int iws = 0;
            int k = 0;
            int ldwork = 0;
            int lwkopt = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            int lda = a.LeadingDimension;

            // This block size is used for the reported optimum n * nb before any argument check.
            nb = Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
            lwkopt = n * nb;
            work[0] = lwkopt;
            lquery = lwork == -1;

            // Test the input arguments
            if (m < 0)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (lda < Math.Max(1, m))
                info = -4;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -7;

            if (info != 0)
            {
                CoreImplementations.LinearAlgebra.XERBLA("DGEQRF", -info);

                return;
            }

            // Quick return if possible
            if (lquery)
                return;

            k = Math.Min(m, n);

            if (k == 0)
            {
                work[0] = 1;

                return;
            }

            nbmin = 2;
            nx = 0;
            iws = n;
            if (nb > 1 && nb < k)
            {
                // Determine when to cross over from blocked to unblocked code.
                nx = Math.Max(0, Ilaenv(3, "DGEQRF", " ", m, n, -1, -1));
                if (nx < k)
                {
                    // Determine if workspace is large enough for blocked code.
                    ldwork = n;
                    iws = ldwork * nb;
                    if (lwork < iws)
                    {
                        // Not enough workspace to use the optimal block size:
                        // reduce it and determine its minimum value.
                        nb = lwork / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "DGEQRF", " ", m, n, -1, -1));
                    }
                }
            }

            if (nb >= nbmin && nb < k && nx < k)
            {
                // Use blocked code initially
                for (i = 0; i <= k - nx - 1; i += nb)
                {
                    ib = Math.Min(k - i, nb);

                    // Compute the QR factorization of the current block
                    V(m - i, ib, a.From(i, i), tau.From(i), work, out iinfo);

                    // The last block has no trailing columns, so forming and applying its factor
                    // is skipped.
                    if (i + ib < n)
                    {
                        // Form the triangular factor of the block reflector
                        DLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));

                        // Apply the block reflector to the rest of the matrix from the left
                        V(MatrixOperationSide.Left, TransposeOperation.Transpose, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }
                }
            }
            else
            {
                i = 0;
            }

            // Use unblocked code to factor the last or only block
            if (i < k)
                V(m - i, n - i, a.From(i, i), tau.From(i), work, out iinfo);

            // work[0] reports the workspace the chosen path needs: n when unblocked, or n * nb
            // when blocked.
            work[0] = iws;
        }
    }
}
