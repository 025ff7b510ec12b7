using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex eigenvalue driver that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Geev (ZGEEV), with the
    /// balancing ZGEBAL and ZGEBAK, ZUNGHR with ZUNGQR, and the eigenvectors of the Schur form ZTREVC, in
    /// the form of the double complex ones (LapackRoutines.ComplexDrivers, LapackRoutines.UnitaryFactors, LapackRoutines.ComplexDivideAndConquerTriangularInverseAndSchurVectors).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZGEEV: the eigenvalues w and, for jobvl or jobvr 'V', the left and right eigenvectors
        /// (normalized to unit norm with their largest component real) of the general complex
        /// matrix a, by balancing, Hessenberg reduction, the Hessenberg QR (ZHSEQR) and the
        /// eigenvectors of the Schur form (ZTREVC). lwork -1 only returns the workspace size in
        /// work[0]; rwork holds 2 n entries. info &gt; 0: the QR algorithm did not converge, and
        /// w(info+1..n) holds the eigenvalues that did.
        /// </summary>
        public static void Geev(char jobvl, char jobvr, int n, Array2D<Complex<A>> a, Array1D<Complex<A>> w, Array2D<Complex<A>> vl, Array2D<Complex<A>> vr, Array1D<Complex<A>> work, int lwork, Array1D<A> rwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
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
                work[0] = new Complex<A>(Operations<A>.FromInt32(maxwrk));
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGEEV", -info);
                return;
            }
            if (lquery) return;
            if (n == 0) return;
            var ops = CoreImplementations<A>.Blas;

            // Scale a if its largest entry lies outside the safe range.
            A eps = DLAMCH('P');
            A smlnum = DLAMCH('S');
            A bignum = div(one, smlnum);
            Ignore(ref smlnum, ref bignum);
            smlnum = div(Operations<A>.Sqrt(smlnum), eps);
            bignum = div(one, smlnum);
            A anrm = O(MatrixNorm.Maximum, n, n, a, rwork);
            bool scalea = false;
            A cscale = one;
            int ierr;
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
            if (scalea) O('G', 0, 0, anrm, cscale, n, n, a, out ierr);

            // Balance, then reduce to Hessenberg form.
            var scale = rwork.From(0);
            ZGEBAL('B', n, a, out int ilo, out int ihi, scale, out ierr);
            var tau = new Array1D<Complex<A>>(n);
            int lwrk = Math.Max(1, n * 64);
            var wrk = new Array1D<Complex<A>>(lwrk);
            ZGEHRD(n, ilo, ihi, a, tau, wrk, lwrk, out ierr);

            // The Schur vectors go to vl (left wanted) or vr (right only).
            if (wantvl || wantvr)
            {
                Array2D<Complex<A>> schur = wantvl ? vl : vr;
                O(MatrixTriangle.Lower, n, n, a, schur);
                CB(n, ilo, ihi, schur, tau, wrk, lwrk, out ierr);
                Z('S', 'V', n, ilo, ihi, a, w, schur, wrk, lwrk, out info);
                if (wantvl && wantvr)
                    O(MatrixTriangle.Both, n, n, vl, vr);
            }
            else
                Z('E', 'N', n, ilo, ihi, a, w, vr, wrk, lwrk, out info);

            if (info == 0 && (wantvl || wantvr))
            {
                // The eigenvectors of the Schur form, back-transformed by the Schur vectors. The
                // left side also computes the right vectors, so a right-hand array is supplied
                // when only the left vectors are wanted.
                var right = wantvr ? vr : wantvl ? new Array2D<Complex<A>>(n, n) : vr;
                if (wantvl && !wantvr)
                    O(MatrixTriangle.Both, n, n, vl, right);
                var trevcWork = new Array1D<Complex<A>>(2 * n);
                var trevcRwork = new Array1D<A>(n);
                    O(wantvl ? MatrixOperationSide.Left : MatrixOperationSide.Right, 'B', new Array1D<bool>(n), n, a, vl, right, n, out int nout, trevcWork, trevcRwork, out ierr);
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
                O('G', 0, 0, cscale, anrm, n - info, 1, w.From(info).AsArray2DFrom(0, Math.Max(n - info, 1)), out ierr);
                if (info > 0)
                    O('G', 0, 0, cscale, anrm, ilo - 1, 1, w.AsArray2DFrom(0, n), out ierr);
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(maxwrk));
        }

        /// <summary>
        /// ZGEBAL: balances the complex matrix a: job 'P' permutes rows and columns to isolate
        /// eigenvalues (ilo and ihi then bound the rest, one-based), 'S' scales rows and columns
        /// to make their norms comparable, 'B' does both, 'N' neither. scale records the
        /// permutations and the scaling factors.
        /// </summary>
        public static void ZGEBAL(char job, int n, Array2D<Complex<A>> a, out int ilo, out int ihi, Array1D<A> scale, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            A sclfac = two, factor = Operations<A>.FromDouble(0.95);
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
                CoreImplementations<A>.Blas.XERBLA("ZGEBAL", -info);
                return;
            }
            var ops = CoreImplementations<A>.Blas;
            int k = 1, l = n;
            if (n == 0) goto Done;
            if (job == 'N')
            {
                for (int i = 0; i < n; i++) scale[i] = one;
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
                            if (Operations<A>.NotEqualTo(a[j - 1, i - 1].Re, zero) || Operations<A>.NotEqualTo(a[j - 1, i - 1].Im, zero))
                            {
                            isolated = false;
                            break;
                            }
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
                            if (Operations<A>.NotEqualTo(a[i - 1, j - 1].Re, zero) || Operations<A>.NotEqualTo(a[i - 1, j - 1].Im, zero))
                            {
                            isolated = false;
                            break;
                            }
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
            for (int i = k; i <= l; i++) scale[i - 1] = one;
            if (job == 'P') goto Done;

            // Balance the submatrix in rows k to l, iterating until the norms stop improving.
            A sfmin1 = div(DLAMCH('S'), DLAMCH('P'));
            A sfmax1 = div(one, sfmin1);
            A sfmin2 = mul(sfmin1, sclfac);
            A sfmax2 = div(one, sfmin2);
            bool noconv = true;
            while (noconv)
            {
                noconv = false;
                for (int i = k; i <= l; i++)
                {
                    A c = ops.TwoNorm(l - k + 1, a.ColumnFrom(k - 1, i - 1));
                    A r = ops.TwoNorm(l - k + 1, a.RowFrom(i - 1, k - 1));
                    int ica = ops.AbsoluteMaxIndex(l, a.Column(i - 1));
                    A ca = Complex<A>.Abs(a[ica, i - 1]);
                    int ira = ops.AbsoluteMaxIndex(n - k + 1, a.RowFrom(i - 1, k - 1));
                    A ra = Complex<A>.Abs(a[i - 1, ira + k - 1]);

                    // Guard against zero c or r due to underflow.
                    if (Operations<A>.EqualTo(c, zero) || Operations<A>.EqualTo(r, zero)) continue;
                    A g = div(r, sclfac);
                    A f = one;
                    A s = add(c, r);
                    while (!(ge(c, g) || ge(Operations<A>.Max(f, Operations<A>.Max(c, ca)), sfmax2) || le(Operations<A>.Min(r, Operations<A>.Min(g, ra)), sfmin2)))
                    {
                        if (Operations<A>.IsNaN(add(add(add(add(add(c, f), ca), r), g), ra)))
                        {
                            // A NaN: give up.
                            info = -3;
                            CoreImplementations<A>.Blas.XERBLA("ZGEBAL", -info);
                            return;
                        }
                        f = mul(f, sclfac);
                        c = mul(c, sclfac);
                        ca = mul(ca, sclfac);
                        r = div(r, sclfac);
                        g = div(g, sclfac);
                        ra = div(ra, sclfac);
                    }
                    g = div(c, sclfac);
                    while (!(lt(g, r) || ge(Operations<A>.Max(r, ra), sfmax2) || le(Operations<A>.Min(Operations<A>.Min(f, c), Operations<A>.Min(g, ca)), sfmin2)))
                    {
                        f = div(f, sclfac);
                        c = div(c, sclfac);
                        g = div(g, sclfac);
                        ca = div(ca, sclfac);
                        r = mul(r, sclfac);
                        ra = mul(ra, sclfac);
                    }

                    // Now balance.
                    if (ge(add(c, r), mul(factor, s))) continue;
                    if (lt(f, one) && lt(scale[i - 1], one))
                    {
                        if (le(mul(f, scale[i - 1]), sfmin1)) continue;
                    }
                    if (gt(f, one) && gt(scale[i - 1], one))
                    {
                        if (ge(scale[i - 1], div(sfmax1, f))) continue;
                    }
                    g = div(one, f);
                    scale[i - 1] = mul(scale[i - 1], f);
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
        /// ZGEBAK: transforms the eigenvectors v (m columns) of the balanced matrix back to those
        /// of the original one (side 'R' right, 'L' left eigenvectors), undoing ZGEBAL.
        /// </summary>
        public static void ZGEBAK(char job, char side, int n, int ilo, int ihi, Array1D<A> scale, int m, Array2D<Complex<A>> v, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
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
                CoreImplementations<A>.Blas.XERBLA("ZGEBAK", -info);
                return;
            }
            if (n == 0 || m == 0 || job == 'N') return;
            var ops = CoreImplementations<A>.Blas;

            // Backward balance.
            if (ilo != ihi && (job == 'S' || job == 'B'))
            {
                for (int i = ilo; i <= ihi; i++)
                {
                    A s = rightv ? scale[i - 1] : div(one, scale[i - 1]);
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
                    int k = Operations<A>.ToInt32(scale[i - 1]);
                    if (k == i) continue;
                    ops.Swap(m, v.Row(i - 1), v.Row(k - 1));
                }
            }
        }

        /// <summary>
        /// Generates the <em>n</em>-by-<em>n</em> unitary matrix <em>q</em> defined as the product of
        /// <c>ihi</c>-<c>ilo</c> elementary reflectors returned by the reduction to upper Hessenberg form.
        /// </summary>
        /// <param name="n">The order of the matrix <em>q</em>.</param>
        /// <param name="ilo">The lower index of the reduced part (1-based).</param>
        /// <param name="ihi">The upper index of the reduced part (1-based).</param>
        /// <param name="a">On entry, the elementary reflectors returned by the reduction.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="workLength">Length of workspace.</param>
        /// <param name="info">Operation info.</param>
        public static void CB(int n, int ilo, int ihi, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int workLength, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool lquery = false;
            int j = 0;
            int nh = 0;
            int nb = 0;
            int lwkopt = 0;
            int iinfo = 0;
            int lda = a.LeadingDimension;
            Array1D<Complex<A>> column;

            info = 0;
            // nh is the number of reflectors and also the order of the block of Q that is not the
            // identity.
            nh = ihi - ilo;
            lquery = workLength == -1;
            if (n < 0)
            {
                info = -1;
            }
            else if ((ilo < 1) | (ilo > Math.Max(1, n)))
            {
                info = -2;
            }
            else if ((ihi < Math.Min(ilo, n)) | (ihi > n))
            {
                info = -3;
            }
            else if (lda < Math.Max(1, n))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, nh)) & !lquery)
            {
                info = -8;
            }

            if (info == 0)
            {
                // The optimal workspace comes from the block size of the inner QR-based generation
                // on an nh-by-nh problem.
                nb = Ilaenv(1, "ZUNGQR", " ", nh, nh, nh, -1);
                lwkopt = Math.Max(1, nh) * nb;
                work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
            }

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNGHR", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (n == 0)
            {
                work[0] = new Complex<A>(one);
                return;
            }

            // Shift the vectors which define the elementary reflectors one
            // column to the right, and set the first ilo and the last n-ihi
            // rows and columns to those of the unit matrix.
            for (j = ihi - 1; j >= ilo; j--)
            {
                column = a.Column(j);
                // Rows above j of the shifted column are cleared so that the column matches the
                // identity outside the reduced block.
                ArrayKernels.O<Complex<A>>(j, Complex<A>.Zero, column);
                // The reflector stored below the subdiagonal of column j-1 becomes the part below
                // the diagonal of column j.
                ArrayKernels.O<Complex<A>>(ihi - j - 1, a.ColumnFrom(j + 1, j - 1), column.From(j + 1));
                ArrayKernels.O<Complex<A>>(n - ihi, Complex<A>.Zero, column.From(ihi));
            }

            // The leading ilo columns become unit columns, because Q acts as the identity there.
            for (j = 0; j <= ilo - 1; j++)
            {
                column = a.Column(j);
                ArrayKernels.O<Complex<A>>(n, Complex<A>.Zero, column);
                a[j, j] = Complex<A>.One;
            }

            // Columns from ihi on become unit columns for the same reason.
            for (j = ihi; j <= n - 1; j++)
            {
                column = a.Column(j);
                ArrayKernels.O<Complex<A>>(n, Complex<A>.Zero, column);
                a[j, j] = Complex<A>.One;
            }

            // Generate Q(ilo+1:ihi,ilo+1:ihi)
            if (nh > 0)
            {
                // The tau offset is one less than the matrix offset, because reflector i was
                // stored one column to the left of where it now sits.
                BB(nh, nh, nh, a.From(ilo, ilo), tau.From(ilo - 1), work, workLength, out iinfo);
            }

            // The optimal size is reported even when the inner call used a reduced block size.
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
        }

        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal columns, defined as the
        /// first <em>n</em> columns of a product of <em>k</em> elementary reflectors returned by QR factorization.
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by QR factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">The workspace array.</param>
        /// <param name="workLength">Workspace length.</param>
        /// <param name="info">Operation info.</param>
        public static void BB(int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int workLength, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool lquery = false;
            int i = 0;
            int j = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            int ib = 0;
            int lwkopt = 0;
            int ki = 0;
            int kk = 0;
            int iws = 0;
            int ldwork = 0;
            int iinfo_ = 0;
            int lda = a.LeadingDimension;

            info = 0;
            // Z(1, ...) is the blocking-size lookup; the optimal workspace is n columns times that
            // block size and is reported in work[0] even if validation later fails.
            nb = Ilaenv(1, "ZUNGQR", " ", m, n, k, -1);
            lwkopt = Math.Max(1, n) * nb;
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
            // A workLength of -1 marks a workspace-size query: arguments are still checked, but
            // nothing is computed and only work[0] is written.
            lquery = workLength == -1;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0 | n > m)
            {
                info = -2;
            }
            else if (k < 0 | k > n)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, n)) & !lquery)
            {
                info = -8;
            }

            // Errors are reported through CoreImplementations<A>.Blas.XERBLA with the positive position of the
            // offending argument; info keeps the negative value.
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNGQR", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (n <= 0)
            {
                // With no columns to form, one element of workspace is reported as enough.
                work[0] = new Complex<A>(one);
                return;
            }

            nbmin = 2;
            nx = 0;
            // The unblocked path needs only n elements of workspace; iws grows to n*nb only if the
            // blocked path is chosen.
            iws = n;
            if ((nb > 1) & (nb < k))
            {

                // Determine when to cross over from blocked to unblocked code.
                nx = Math.Max(0, Ilaenv(3, "ZUNGQR", " ", m, n, k, -1));
                if (nx < k)
                {

                    // Determine if workspace is large enough for blocked code.
                    ldwork = n;
                    iws = ldwork * nb;
                    if (workLength < iws)
                    {
                        // Not enough workspace to use optimal NB: reduce NB and
                        // determine the minimum value of NB.
                        nb = workLength / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZUNGQR", " ", m, n, k, -1));
                    }
                }
            }

            // The blocked path needs a usable block size, at least two reflectors per block, and a
            // crossover point below k.
            if ((nb >= nbmin) & (nb < k) & (nx < k))
            {

                // The first kk columns are handled by the blocked method,
                // the last block by the unblocked one.
                ki = ((k - nx - 1) / nb) * nb;
                kk = Math.Min(k, ki + nb);

                // Set A(1:kk,kk+1:n) to zero.
                for (j = kk; j <= n - 1; j++)
                {
                    // The trailing columns are built by the unblocked call below from row kk down,
                    // so their upper kk rows must be zero first.
                    ArrayKernels.O<Complex<A>>(kk, Complex<A>.Zero, a.Column(j));
                }
            }
            else
            {
                kk = 0;
            }

            if (kk < n)
            {

                // Use unblocked code for the last or only block.
                ZUNG2R(m - kk, n - kk, k - kk, a.From(kk, kk), tau.From(kk), work, out iinfo_);
            }

            if (kk > 0)
            {

                // Use blocked code
                for (i = ki; i >= 0; i -= nb)
                {
                    ib = Math.Min(nb, k - i);
                    // When the block reaches the last column there are no trailing columns to
                    // update, so the triangular factor is not needed.
                    if ((i + ib) < n)
                    {

                        // Form the triangular factor of the block reflector
                        // H = H(i) H(i+1) . . . H(i+ib-1)
                        ZLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));

                        // Apply H to A(i:m,i+ib:n) from the left
                        ZLARFB(MatrixOperationSide.Left, TransposeOperation.None, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }

                    // Apply H to rows i:m of current block
                    ZUNG2R(m - i, ib, ib, a.From(i, i), tau.From(i), work, out iinfo_);

                    // Set rows 1:i-1 of current block to zero
                    for (j = i; j <= i + ib - 1; j++)
                    {
                        // The first i rows of the block's columns belong to Q's identity part
                        // above the diagonal block and must be zero.
                        ArrayKernels.O<Complex<A>>(i, Complex<A>.Zero, a.Column(j));
                    }
                }
            }

            // work[0] reports the workspace actually needed for the path taken, not the optimal
            // size.
            work[0] = new Complex<A>(Operations<A>.FromInt32(iws));
            return;
        }

        /// <summary>
        /// Computes some or all of the right and/or left eigenvectors of a complex
        /// upper triangular matrix T (ZTREVC).
        /// The right eigenvector x and the left eigenvector y of T corresponding to
        /// an eigenvalue w are defined by:
        ///
        ///                 T * x = w * x,     (y**H) * T = w * (y**H)
        ///
        /// where y**H denotes the conjugate transpose of the vector y.
        /// The routine may either return the matrices X and/or Y of right and left
        /// eigenvectors of T, or the products Q*X and/or Q*Y, where Q is an input
        /// matrix. Each eigenvector is normalized so that its element of largest
        /// magnitude has magnitude 1.
        /// </summary>
        public static void O(MatrixOperationSide side, char howmny, Array1D<bool> select, int n, Array2D<Complex<A>> t, Array2D<Complex<A>> vl, Array2D<Complex<A>> vr, int mm, out int m, Array1D<Complex<A>> work, Array1D<A> rwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            m = 0;
            info = 0;
            var operations = CoreImplementations<A>.Blas;
            bool allv = false;
            bool bothv = false;
            bool leftv = false;
            bool over = false;
            bool rightv = false;
            bool somev = false;
            int i = 0;
            int ii = 0;
            int ivec = 0;
            int j = 0;
            int k = 0;
            int ki = 0;
            A ovfl = zero;
            A remax = zero;
            A scale = zero;
            A smin = zero;
            A smlnum = zero;
            A ulp = zero;
            A unfl = zero;
            int ldt = t.LeadingDimension;
            int ldvl = vl.LeadingDimension;
            int ldvr = vr.LeadingDimension;
            // The magnitude function is built once into a cached delegate and reused on later
            // calls.
            Func<Complex<A>, A> cabs1 = Cabs1;
            Array1D<Complex<A>> column;
            ArraySlice<Complex<A>> row;
            bool test;

            // .. Decode and test the input parameters.
            bothv = side == MatrixOperationSide.Left;
            rightv = side == MatrixOperationSide.Right || bothv;
            leftv = side == 0 || bothv;
            allv = howmny == 'A';
            over = howmny == 'B';
            somev = howmny == 'S';

            // .. Count the number of eigenvectors to be computed.
            if (somev)
            {
                m = 0;
                for (j = 0; j < n; j++)
                {
                    if (select[j]) m = m + 1;
                }
            }
            else m = n;

            info = 0;
            test = rightv || leftv;
            if (!test) info = -1;
            else
            {
                test = allv || over || somev;
                if (!test) info = -2;
                else
                {
                    test = n >= 0;
                    if (!test) info = -4;
                    else
                    {
                        test = ldt >= Math.Max(1, n);
                        if (!test) info = -6;
                        else
                        {
                            test = ldvl >= 1 && (!leftv || !(ldvl < n));
                            if (!test) info = -8;
                            else
                            {
                                test = ldvr >= 1 && (!rightv || !(ldvr < n));
                                if (!test) info = -10;
                                else
                                {
                                    test = mm >= m;
                                    if (!test) info = -11;
                                }
                            }
                        }
                    }
                }
            }
            test = info == 0;
            if (!test)
            {
                operations.XERBLA("ZTREVC", -info);
                return;
            }

            // .. Quick return if possible.
            if (n == 0) return;

            // .. Set the constants to control overflow.
            unfl = DLAMCH('S');
            ovfl = div(one, unfl);
            Ignore(ref unfl, ref ovfl);
            ulp = DLAMCH('P');
            // smlnum grows with n and 1/ulp, so the perturbed pivots stay well above underflow.
            smlnum = mul(unfl, div(Operations<A>.FromInt32(n), ulp));

            // .. Store the diagonal elements of T in working array WORK.
            for (i = 0; i < n; i++)
            {
                // The diagonal of T is saved in work[n..2n-1] because the solves overwrite it, so
                // work must hold at least 2n entries. It is restored after each vector.
                work[i + n] = t[i, i];
            }

            // .. Compute 1-norm of each column of strictly upper triangular
            // part of T to control overflow in triangular solver.
            rwork[0] = zero;
            // rwork[j] holds the 1-norm of column j above the diagonal, which the scaled solver
            // uses to avoid overflow. rwork[0] is zero because column 0 has no such part.
            for (j = 1; j < n; j++)
            {
                rwork[j] = operations.RealOneNorm(j, t.Column(j));
            }

            if (rightv)
            {
                // .. Compute right eigenvectors.
                ivec = m - 1;
                // Right vectors are computed from the last eigenvalue back, with ivec counting
                // down from m-1, so the selected vectors fill columns in increasing order.
                for (ki = n - 1; ki >= 0; ki--)
                {
                    column = t.Column(ki);
                    if (somev && !select[ki]) continue;

                    smin = Operations<A>.Max(mul(ulp, cabs1(t[ki, ki])), smlnum);

                    work[0] = Complex<A>.One;

                    // .. Form right-hand side.
                    for (k = 0; k < ki; k++)
                    {
                        work[k] = (-column[k]);
                    }

                    // .. Solve the triangular system:
                    // (T(1:KI-1,1:KI-1) - T(KI,KI))*X = SCALE*WORK.
                    for (k = 0; k < ki; k++)
                    {
                        t[k, k] = (t[k, k] - column[ki]);
                        // A shifted diagonal entry smaller than smin is replaced by smin, so
                        // repeated or close eigenvalues do not give a zero pivot.
                        if (lt(cabs1(t[k, k]), smin)) t[k, k] = new Complex<A>(smin);
                    }

                    if (ki > 0)
                    {
                            O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, ki, t, work.From(0), out scale, rwork, out info);
                        // The solve may scale the right-hand side down, so the unit component at
                        // ki becomes scale to keep the vector consistent.
                        work[ki] = new Complex<A>(scale);
                    }

                    // .. Copy the vector x or Q*x to VR and normalize.
                    if (!over)
                    {
                        operations.Copy(ki + 1, work.From(0), vr.Column(ivec));
                        ii = operations.AbsoluteMaxIndex(ki + 1, vr.Column(ivec));
                        // Dividing by the largest entry's magnitude gives that entry magnitude 1.
                        remax = div(one, cabs1(vr[ii, ivec]));
                        operations.MultiplyInPlace(ki + 1, remax, vr.Column(ivec));
                        // Entries below ki are zero because T is upper triangular.
                        ArrayKernels.O<Complex<A>>(n - ki - 1, Complex<A>.Zero, vr.ColumnFrom(ki + 1, ivec));
                    }
                    else
                    {
                        if (ki > 0)
                        {
                            // In back-transform mode, column ki of vr is Q's column. It is
                            // combined as Q(:,0:ki-1)*x + scale*Q(:,ki), in place.
                                operations.MultiplyAndAddInPlace(TransposeOperation.None, n, ki, Complex<A>.One, vr, work.From(0), new Complex<A>(scale), vr.Column(ki));
                        }
                        ii = operations.AbsoluteMaxIndex(n, vr.Column(ki));
                        remax = div(one, cabs1(vr[ii, ki]));
                        operations.MultiplyInPlace(n, remax, vr.Column(ki));
                    }

                    // .. Set back the original diagonal elements of T.
                    for (k = 0; k < ki; k++)
                    {
                        t[k, k] = work[k + n];
                    }

                    ivec--;
                }
            }

            if (leftv)
            {
                // .. Compute left eigenvectors.
                ivec = 0;
                // Left vectors run forward with ivec counting up, so columns keep the order of the
                // selected eigenvalues.
                for (ki = 0; ki < n; ki++)
                {
                    row = t.Row(ki);
                    column = t.Column(ki);
                    if (somev && !select[ki]) continue;

                    smin = Operations<A>.Max(mul(ulp, cabs1(t[ki, ki])), smlnum);

                    work[n - 1] = Complex<A>.One;

                    // .. Form right-hand side.
                    for (k = ki + 1; k < n; k++)
                    {
                        // The left system uses the conjugated row of T, because y**H*T = w*y**H
                        // transposes to a conjugate-transpose solve.
                        work[k] = (-Complex<A>.Conjugate(row[k]));
                    }

                    // .. Solve the triangular system:
                    // (T(KI+1:N,KI+1:N) - T(KI,KI))**H*X = SCALE*WORK.
                    for (k = ki + 1; k < n; k++)
                    {
                        t[k, k] = (t[k, k] - column[ki]);
                        if (lt(cabs1(t[k, k]), smin)) t[k, k] = new Complex<A>(smin);
                    }

                    if (ki + 1 < n)
                    {
                            O(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n - ki - 1, t.From(ki + 1, ki + 1), work.From(ki + 1), out scale, rwork, out info);
                        work[ki] = new Complex<A>(scale);
                    }

                    // .. Copy the vector y or Q*y to VL and normalize.
                    if (!over)
                    {
                        operations.Copy(n - ki, work.From(ki), vl.ColumnFrom(ki, ivec));
                        // The index search starts at row ki, so ki is added back to get the row in
                        // vl.
                        ii = operations.AbsoluteMaxIndex(n - ki, vl.ColumnFrom(ki, ivec)) + ki;
                        remax = div(one, cabs1(vl[ii, ivec]));
                        operations.MultiplyInPlace(n - ki, remax, vl.ColumnFrom(ki, ivec));
                        // The leading ki entries of a left vector are zero.
                        ArrayKernels.O<Complex<A>>(ki, Complex<A>.Zero, vl.Column(ivec));
                    }
                    else
                    {
                        if (ki + 1 < n)
                        {
                                operations.MultiplyAndAddInPlace(TransposeOperation.None, n, n - ki - 1, Complex<A>.One, vl.From(0, ki + 1), work.From(ki + 1), new Complex<A>(scale), vl.Column(ki));
                        }
                        ii = operations.AbsoluteMaxIndex(n, vl.Column(ki));
                        remax = div(one, cabs1(vl[ii, ki]));
                        operations.MultiplyInPlace(n, remax, vl.Column(ki));
                    }

                    // .. Set back the original diagonal elements of T.
                    for (k = ki + 1; k < n; k++)
                    {
                        t[k, k] = work[k + n];
                    }

                    ivec++;
                }
            }
        }

        /// <summary>
        /// ZGEBAL's exchange of row and column j with m (one-based), recorded in scale(m).
        /// </summary>
        private static void ExchangeForBalance(Array1D<A> scale, int j, int m, int k, int l, int n, Array2D<Complex<A>> a, Extreme.Mathematics.Implementation.LinearAlgebraOperations<A, Complex<A>> ops)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            scale[m - 1] = Operations<A>.FromInt32(j);
            if (j == m) return;
            ops.Swap(l, a.Column(j - 1), a.Column(m - 1));
            ops.Swap(n - k + 1, a.RowFrom(j - 1, k - 1), a.RowFrom(m - 1, k - 1));
        }

        /// <summary>
        /// ZGEEV's normalization: each column of v gets unit norm and its largest component real.
        /// </summary>
        private static void NormalizeEigenvectors(int n, Array2D<Complex<A>> v, Extreme.Mathematics.Implementation.LinearAlgebraOperations<A, Complex<A>> ops)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            for (int i = 0; i < n; i++)
            {
                A scl = div(one, ops.TwoNorm(n, v.Column(i)));
                ops.MultiplyInPlace(n, scl, v.Column(i));
                int k = 0;
                A best = Operations<A>.Negate(one);
                for (int r = 0; r < n; r++)
                {
                    A m2 = add(mul(v[r, i].Re, v[r, i].Re), mul(v[r, i].Im, v[r, i].Im));
                    if (gt(m2, best))
                    {
                        best = m2;
                        k = r;
                    }
                }
                Complex<A> tmp = (Complex<A>.Conjugate(v[k, i]) / Operations<A>.Sqrt(best));
                ops.MultiplyInPlace(n, tmp, v.Column(i));
                v[k, i] = new Complex<A>(v[k, i].Re, zero);
            }
        }
    }
}
