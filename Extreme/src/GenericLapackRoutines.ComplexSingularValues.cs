using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex singular value driver that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Gesdd (ZGESDD), with the
    /// bidiagonal reduction ZGEBRD (ZGEBD2, ZLABRD), ZUNGBR with ZUNGLQ and ZUNGL2, and the product
    /// ZLARCM, in the form of the double complex ones (LapackRoutines.ComplexDrivers, LapackRoutines.UnitaryFactors, LapackRoutines.ComplexPanelReductions, LapackRoutines.ComplexGeneralizedSvdHelpers).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZGESDD: the singular value decomposition A = U S V^H of the complex m by n matrix a,
        /// through the bidiagonal reduction (ZGEBRD), the divide and conquer SVD of the real
        /// bidiagonal matrix (DBDSDC) and the back transformation by Q and P^H (ZUNGBR). jobz as
        /// in DGESDD. lwork -1 only returns the workspace size in work[0]; rwork and iwork are
        /// the caller's. info &gt; 0: DBDSDC did not converge.
        /// </summary>
        public static void Gesdd(char jobz, int m, int n, Array2D<Complex<A>> a, Array1D<A> s, Array2D<Complex<A>> u, Array2D<Complex<A>> vt, Array1D<Complex<A>> work, int lwork, Array1D<A> rwork, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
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
            else if (vt.LeadingDimension < 1 || (wntqa && vt.LeadingDimension < n) || (wntqs && vt.LeadingDimension < minmn) || (wntqo && m >= n && vt.LeadingDimension < n))
                info = -10;
            int nb = Math.Max(1, Ilaenv(1, "ZGEBRD", " ", m, n, -1, -1));
            int minwrk = 2 * minmn + Math.Max(m, n);
            int maxwrk = Math.Max(minwrk, 2 * minmn + (m + n) * nb);
            if (info == 0)
            {
                work[0] = new Complex<A>(Operations<A>.FromInt32(maxwrk));
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGESDD", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            var e = new Array1D<A>(Math.Max(1, minmn));
            var tauq = new Array1D<Complex<A>>(Math.Max(1, minmn));
            var taup = new Array1D<Complex<A>>(Math.Max(1, minmn));
            int lwrk = Math.Max(1, (m + n) * nb);
            var wrk = new Array1D<Complex<A>>(lwrk);

            // Scale a when its largest entry lies outside the safe range.
            A eps = DLAMCH('P');
            A smlnum = div(Operations<A>.Sqrt(DLAMCH('S')), eps);
            A bignum = div(one, smlnum);
            A anrm = O(MatrixNorm.Maximum, m, n, a, new Array1D<A>(1));
            int iscl = 0, ierr;
            if (gt(anrm, zero) && lt(anrm, smlnum))
            {
                iscl = 1;
                O('G', 0, 0, anrm, smlnum, m, n, a, out ierr);
            }
            else if (gt(anrm, bignum))
            {
                iscl = 1;
                O('G', 0, 0, anrm, bignum, m, n, a, out ierr);
            }

            // Reduce to real bidiagonal form: upper for m &gt;= n, lower otherwise.
            ZGEBRD(m, n, a, s, e, tauq, taup, wrk, lwrk, out ierr);
            MatrixTriangle uplo = m >= n ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            var bdwork = new Array1D<A>(Math.Max(1, 3 * minmn * minmn + 4 * minmn));

            if (wntqn)
            {
                DBDSDC(uplo, 'N', minmn, s, e, new Array2D<A>(1, 1), new Array2D<A>(1, 1), new Array1D<A>(1), new Array1D<int>(1), bdwork, iwork, out info);
            }
            else
            {
                // The real singular vectors of the bidiagonal matrix.
                var ub = new Array2D<A>(minmn, minmn);
                var vtb = new Array2D<A>(minmn, minmn);
                DBDSDC(uplo, 'I', minmn, s, e, ub, vtb, new Array1D<A>(1), new Array1D<int>(1), bdwork, iwork, out info);
                if (info == 0)
                {
                    int ucols = wntqa ? m : minmn;
                    int vtrows = wntqa ? n : minmn;

                    // Q (m by ucols) and P^H (vtrows by n) from the reflectors left in a.
                    var q = new Array2D<Complex<A>>(m, Math.Max(m, n));
                    O(MatrixTriangle.Both, m, n, a, q);
                    V('Q', m, ucols, n, q, tauq, wrk, lwrk, out ierr);
                    var pt = new Array2D<Complex<A>>(Math.Max(vtrows, m), n);
                    O(MatrixTriangle.Both, m, n, a, pt);
                    V('P', vtrows, n, m, pt, taup, wrk, lwrk, out ierr);

                    // U = Q diag(Ub, I) and V^H = diag(Vb', I) P^H.
                    var uOut = wntqo && m >= n ? a : u;
                    var vtOut = wntqo && m < n ? a : vt;
                    var prod = new Array1D<A>(2 * Math.Max(m, n)* minmn);
                    var uPart = new Array2D<Complex<A>>(m, minmn);
                    O(m, minmn, q, ub, uPart, prod);
                    for (int j = 0; j < minmn; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = uPart[i, j];
                    for (int j = minmn; j < ucols; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = q[i, j];
                    var vPart = new Array2D<Complex<A>>(minmn, n);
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
                if (gt(anrm, bignum))
                    O('G', 0, 0, bignum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out ierr);
                if (lt(anrm, smlnum))
                    O('G', 0, 0, smlnum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out ierr);
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(maxwrk));
        }

        /// <summary>
        /// ZGEBRD: reduces the m by n complex matrix a to real bidiagonal form Q^H A P (upper for
        /// m &gt;= n, lower otherwise), d and e the bidiagonal, Q and P stored as reflectors in
        /// a with tauq and taup. Panels of nb rows and columns go through ZLABRD, the rest through
        /// ZGEBD2. lwork -1 only returns the workspace size in work[0].
        /// </summary>
        public static void ZGEBRD(int m, int n, Array2D<Complex<A>> a, Array1D<A> d, Array1D<A> e, Array1D<Complex<A>> tauq, Array1D<Complex<A>> taup, Array1D<Complex<A>> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            int nb = Math.Max(1, Ilaenv(1, "ZGEBRD", " ", m, n, -1, -1));
            int lwkopt = (m + n) * nb;
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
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
                CoreImplementations<A>.Blas.XERBLA("ZGEBRD", -info);
                return;
            }
            if (lquery) return;
            int minmn = Math.Min(m, n);
            if (minmn == 0)
            {
                work[0] = Complex<A>.One;
                return;
            }
            var ops = CoreImplementations<A>.Blas;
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
                Z(m - i + 1, n - i + 1, nb, a.From(i - 1, i - 1), d.From(i - 1), e.From(i - 1), tauq.From(i - 1), taup.From(i - 1), work.AsArray2DFrom(0, ldwrkx), work.AsArray2DFrom(ldwrkx * nb, ldwrky));
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, m - nb - i + 1, n - nb - i + 1, nb, (-Complex<A>.One), a.From(i + nb - 1, i - 1), work.AsArray2DFrom(ldwrkx * nb + nb, ldwrky), Complex<A>.One, a.From(i + nb - 1, i + nb - 1));
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - nb - i + 1, n - nb - i + 1, nb, (-Complex<A>.One), work.AsArray2DFrom(nb, ldwrkx), a.From(i - 1, i + nb - 1), Complex<A>.One, a.From(i + nb - 1, i + nb - 1));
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
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
        }

        /// <summary>
        /// ZGEBD2: ZGEBRD unblocked.
        /// </summary>
        public static void ZGEBD2(int m, int n, Array2D<Complex<A>> a, Array1D<A> d, Array1D<A> e, Array1D<Complex<A>> tauq, Array1D<Complex<A>> taup, Array1D<Complex<A>> work)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            Complex<A> alpha, t;
            if (m >= n)
            {
                // Reduce to upper bidiagonal form. i is one-based.
                for (int i = 1; i <= n; i++)
                {
                    // H(i) annihilates a(i+1:m, i).
                    alpha = a[i - 1, i - 1];
                    V(m - i + 1, ref alpha, a.ColumnFrom(Math.Min(i + 1, m) - 1, i - 1), out t);
                    tauq[i - 1] = t;
                    d[i - 1] = alpha.Re;
                    a[i - 1, i - 1] = Complex<A>.One;
                    // Apply H(i)^H to a(i:m, i+1:n) from the left.
                    if (i < n)
                        O(MatrixOperationSide.Left, m - i + 1, n - i, a.ColumnFrom(i - 1, i - 1), Complex<A>.Conjugate(t), a.From(i - 1, i), work);
                    a[i - 1, i - 1] = d[i - 1];
                    if (i < n)
                    {
                        // G(i) annihilates a(i, i+2:n).
                        O(n - i, a.RowFrom(i - 1, i));
                        alpha = a[i - 1, i];
                        V(n - i, ref alpha, a.RowFrom(i - 1, Math.Min(i + 2, n) - 1), out t);
                        taup[i - 1] = t;
                        e[i - 1] = alpha.Re;
                        a[i - 1, i] = Complex<A>.One;
                        // Apply G(i) to a(i+1:m, i+1:n) from the right.
                        O(MatrixOperationSide.Right, m - i, n - i, a.RowFrom(i - 1, i), t, a.From(i, i), work);
                        O(n - i, a.RowFrom(i - 1, i));
                        a[i - 1, i] = e[i - 1];
                    }
                    else
                        taup[i - 1] = Complex<A>.Zero;
                }
            }
            else
            {
                // Reduce to lower bidiagonal form.
                for (int i = 1; i <= m; i++)
                {
                    // G(i) annihilates a(i, i+1:n).
                    O(n - i + 1, a.RowFrom(i - 1, i - 1));
                    alpha = a[i - 1, i - 1];
                    V(n - i + 1, ref alpha, a.RowFrom(i - 1, Math.Min(i + 1, n) - 1), out t);
                    taup[i - 1] = t;
                    d[i - 1] = alpha.Re;
                    a[i - 1, i - 1] = Complex<A>.One;
                    // Apply G(i) to a(i+1:m, i:n) from the right.
                    if (i < m)
                        O(MatrixOperationSide.Right, m - i, n - i + 1, a.RowFrom(i - 1, i - 1), t, a.From(i, i - 1), work);
                    O(n - i + 1, a.RowFrom(i - 1, i - 1));
                    a[i - 1, i - 1] = d[i - 1];
                    if (i < m)
                    {
                        // H(i) annihilates a(i+2:m, i).
                        alpha = a[i, i - 1];
                        V(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, m) - 1, i - 1), out t);
                        tauq[i - 1] = t;
                        e[i - 1] = alpha.Re;
                        a[i, i - 1] = Complex<A>.One;
                        // Apply H(i)^H to a(i+1:m, i+1:n) from the left.
                        O(MatrixOperationSide.Left, m - i, n - i, a.ColumnFrom(i, i - 1), Complex<A>.Conjugate(t), a.From(i, i), work);
                        a[i, i - 1] = e[i - 1];
                    }
                    else
                        tauq[i - 1] = Complex<A>.Zero;
                }
            }
        }

        /// <summary>
        /// Generates one of the unitary matrices <em>q</em> or <em>p</em>' determined by the
        /// reduction of a matrix to bidiagonal form.
        /// </summary>
        /// <param name="uplo">If <c>uplo</c> = 'Q', <em>q</em> is generated.
        /// If <c>uplo</c> = 'P', <em>p</em>' is generated.</param>
        /// <param name="m">The number of rows of the result matrix.</param>
        /// <param name="n">The number of columns of the result matrix.</param>
        /// <param name="k">The number of columns (for 'Q') or rows (for 'P') of the original
        /// matrix that was reduced.</param>
        /// <param name="a">On entry, the elementary reflectors returned by the reduction.
        /// On exit, the result matrix.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">The array used to carry out computations.
        /// On exit, contains the optimal workspace length.</param>
        /// <param name="workLength">The length of the array <c>work</c>.</param>
        /// <param name="info">Operation info.</param>
        public static void V( char uplo, int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int workLength, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool lquery = false;
            bool wantq = false;
            int j = 0;
            int lwkopt = 0;
            int iinfo_ = 0;
            int mn = Math.Min(m, n);
            int lda = a.LeadingDimension;

            info = 0;
            wantq = uplo == 'Q';
            lquery = workLength == -1;

            // Only 'Q' and 'P' are accepted; any other character is reported as argument 1.
            if (!wantq && uplo != 'P')
            {
                info = -1;
            }
            else if (m < 0)
            {
                info = -2;
            }
            else if ((n < 0) | (wantq && (n > m || n < Math.Min(m, k))) | (!wantq && (m > n || m < Math.Min(n, k))))
            {
                info = -3;
            }
            else if (k < 0)
            {
                info = -4;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -6;
            }
            else if (workLength < Math.Max(1, mn) & !lquery)
            {
                info = -9;
            }

            if (info == 0)
            {
                // The workspace queries of the inner calls must match the shape that the real call
                // will use, including the shifted (m-1) or (n-1) case.
                work[0] = new Complex<A>(one);
                if (wantq)
                {
                    if (m >= k)
                    {
                        BB(m, n, k, a, tau, work, -1, out iinfo_);
                    }
                    else
                    {
                        if (m > 1)
                        {
                            BB(m - 1, m - 1, m - 1, a.From(1, 1), tau, work, -1, out iinfo_);
                        }
                    }
                }
                else
                {
                    if (k < n)
                    {
                        DB(m, n, k, a, tau, work, -1, out iinfo_);
                    }
                    else
                    {
                        if (n > 1)
                        {
                            DB(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, -1, out iinfo_);
                        }
                    }
                }

                // The inner query writes its optimum into work[0], which is read back here and
                // raised to at least min(m,n).
                lwkopt = Operations<A>.ToInt32(work[0].Re);
                lwkopt = Math.Max(lwkopt, mn);
            }

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNGBR", -info);
                return;
            }
            else if (lquery)
            {
                work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
                return;
            }

            // Quick return if possible
            if (m == 0 | n == 0)
            {
                work[0] = new Complex<A>(one);
                return;
            }

            if (wantq)
            {
                // Form Q, determined by the reduction of an m-by-k matrix.
                if (m >= k)
                {

                    // If m >= k, Q is formed from all k reflectors.
                    BB(m, n, k, a, tau, work, workLength, out iinfo_);
                }
                else
                {

                    // If m < k, shift the vectors which define the reflectors
                    // one column to the right.
                    for (j = m - 1; j >= 1; j--)
                    {
                        // Row 0 of each shifted column must be zero, because Q has the unit matrix
                        // in its first row and column.
                        a[0, j] = Complex<A>.Zero;
                        ArrayKernels.O<Complex<A>>(m - j - 1, a.ColumnFrom(j + 1, j - 1), a.Column(j).From(j + 1));
                    }

                    // Set the first row and column of Q to those of the unit matrix.
                    a[0, 0] = Complex<A>.One;
                    for (var i = 1; i < m; i++)
                    {
                        a[i, 0] = Complex<A>.Zero;
                    }
                    if (m > 1)
                    {
                        // tau is passed unshifted, because reflector j now starts at column j+1 of
                        // the submatrix that begins at (1,1).
                        BB(m - 1, m - 1, m - 1, a.From(1, 1), tau, work, workLength, out iinfo_);
                    }
                }
            }
            else
            {
                // Form P', determined by the reduction of a k-by-n matrix.
                if (k < n)
                {
                    // If k < n, P' is formed from all k reflectors.
                    DB(m, n, k, a, tau, work, workLength, out iinfo_);
                }
                else
                {

                    // If k >= n, shift the vectors which define the reflectors
                    // one row downward and set the first row and column of P'
                    // to those of the unit matrix.
                    a[0, 0] = Complex<A>.One;
                    for (var i = 1; i < n; i++)
                    {
                        a[i, 0] = Complex<A>.Zero;
                    }

                    for (j = 1; j < n; j++)
                    {
                        // Only rows 1 to j-1 are shifted; the value on the diagonal of column j is
                        // not part of a reflector in this layout.
                        for (var i = j - 1; i >= 1; i--)
                        {
                            a[i, j] = a[i - 1, j];
                        }

                        a[0, j] = Complex<A>.Zero;
                    }

                    if (n > 1)
                    {
                        DB(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, workLength, out iinfo_);
                    }
                }
            }

            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
            return;
        }

        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal rows, defined as the
        /// first <em>m</em> rows of a product of <em>k</em> elementary reflectors returned by LQ factorization.
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by LQ factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="workLength">Length of workspace.</param>
        /// <param name="info">Operation info.</param>
        public static void DB(int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int workLength, out int info)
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
            // As in the column version, the optimal workspace is m rows times the block size and
            // is published before validation.
            nb = Ilaenv(1, "ZUNGLQ", " ", m, n, k, -1);
            lwkopt = Math.Max(1, m) * nb;
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
            lquery = workLength == -1;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < m)
            {
                info = -2;
            }
            else if (k < 0 | k > m)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }
            else if ((workLength < Math.Max(1, m)) & !lquery)
            {
                info = -8;
            }

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNGLQ", -info);
                return;
            }
            else if (lquery)
            {
                return;
            }

            // Quick return if possible
            if (m <= 0)
            {
                work[0] = new Complex<A>(one);
                return;
            }

            nbmin = 2;
            nx = 0;
            // The unblocked path needs m elements; the blocked path needs m*nb.
            iws = m;
            if ((nb > 1) & (nb < k))
            {

                // Determine when to cross over from blocked to unblocked code.
                nx = Math.Max(0, Ilaenv(3, "ZUNGLQ", " ", m, n, k, -1));
                if (nx < k)
                {

                    // Determine if workspace is large enough for blocked code.
                    ldwork = m;
                    iws = ldwork * nb;
                    if (workLength < iws)
                    {
                        // Not enough workspace to use optimal NB: reduce NB and determine the
                        // minimum value of NB.
                        nb = workLength / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZUNGLQ", " ", m, n, k, -1));
                    }
                }
            }

            if ((nb >= nbmin) & (nb < k) & (nx < k))
            {

                // The first kk rows are handled by the blocked method,
                // the last block by the unblocked one.
                ki = ((k - nx - 1) / nb) * nb;
                kk = Math.Min(k, ki + nb);

                // Set A(kk+1:m,1:kk) to zero
                for (j = 0; j <= kk - 1; j++)
                {
                    // The lower-left part is cleared because the unblocked call builds rows from
                    // kk on only in columns from kk on.
                    ArrayKernels.O<Complex<A>>(m - kk, Complex<A>.Zero, a.Column(j).From(kk));
                }
            }
            else
            {
                kk = 0;
            }

            if (kk < m)
            {

                // Use unblocked code for the last or only block.
                BB(m - kk, n - kk, k - kk, a.From(kk, kk), tau.From(kk), work, out iinfo_);
            }

            if (kk > 0)
            {

                // Use blocked code
                for (i = ki; i >= 0; i -= nb)
                {
                    ib = Math.Min(nb, k - i);
                    if ((i + ib) < m)
                    {

                        // Form the triangular factor of the block reflector H = H(i) H(i+1) . . . H(i+ib-1)
                        ZLARFT('F', 'R', n - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));

                        // Apply H' to A(i+ib:m,i:n) from the right
                        ZLARFB(MatrixOperationSide.Right, TransposeOperation.ConjugateTranspose, 'F', 'R', m - i - ib, n - i, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i + ib, i), work.AsArray2DFrom(ib, ldwork));
                    }

                    // Apply H' to columns i:n of current block
                    BB(ib, n - i, ib, a.From(i, i), tau.From(i), work, out iinfo_);

                    // Set columns 1:i-1 of current block to zero
                    for (j = 0; j <= i - 1; j++)
                    {
                        // The columns to the left of the block within rows i..i+ib-1 are zero in
                        // Q.
                        ArrayKernels.O<Complex<A>>(ib, Complex<A>.Zero, a.Column(j).From(i));
                    }
                }
            }

            work[0] = new Complex<A>(Operations<A>.FromInt32(iws));
            return;
        }

        /// <summary>
        /// Generates an <em>m</em>-by-<em>n</em> matrix <em>q</em> with orthonormal rows, defined as the
        /// first <em>m</em> rows of a product of <em>k</em> elementary reflectors returned by LQ factorization
        /// (unblocked version).
        /// </summary>
        /// <param name="m">The number of rows of <em>q</em>.</param>
        /// <param name="n">The number of columns of <em>q</em>.</param>
        /// <param name="k">The number of elementary reflectors.</param>
        /// <param name="a">On entry, the elementary reflectors returned by LQ factorization.
        /// On exit, the matrix <em>q</em>.</param>
        /// <param name="tau">The scalars that define the elementary reflectors.</param>
        /// <param name="work">Workspace array.</param>
        /// <param name="info">Operation info.</param>
        public static void BB(int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            int i = 0;
            int j = 0;
            int lda = a.LeadingDimension;
            ArraySlice<Complex<A>> row;

            info = 0;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < m)
            {
                info = -2;
            }
            else if (k < 0 | k > m)
            {
                info = -3;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -5;
            }

            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNGL2", -info);
                return;
            }

            // Quick return if possible
            if (m <= 0)
            {
                return;
            }

            // Rows k and beyond do not come from reflectors, so they start as rows of the unit
            // matrix before the reflectors are applied.
            if (k < m)
            {

                // Initialise rows k+1:m to rows of the unit matrix
                for (j = 0; j <= n - 1; j++)
                {
                    ArrayKernels.O<Complex<A>>(m - k, Complex<A>.Zero, a.Column(j).From(k));
                    if ((j >= k) & (j < m))
                    {
                        a[j, j] = Complex<A>.One;
                    }
                }
            }

            // Reflectors are applied last-to-first, so each row i is built on top of the rows
            // below it that have already been formed.
            for (i = k - 1; i >= 0; i--)
            {
                row = a.Row(i);

                // Apply H(i)' to A(i:m,i:n) from the right
                if (i + 1 < n)
                {
                    // The row holds the reflector vector, which is conjugated in place because the
                    // LQ reflector is applied as H(i)'; it is conjugated back afterwards.
                    O(n - i - 1, a.RowFrom(i, i + 1));
                    if (i + 1 < m)
                    {
                        // The implicit unit leading element of the vector is stored before the
                        // reflector is applied; the diagonal is overwritten below anyway.
                        a[i, i] = Complex<A>.One;
                        O(MatrixOperationSide.Right, m - i - 1, n - i, a.RowFrom(i, i), Complex<A>.Conjugate(tau[i]), a.From(i + 1, i), work);
                    }

                    // Scaling by -tau turns the stored vector into the trailing part of row i of
                    // Q.
                    CoreImplementations<A>.Blas.MultiplyInPlace(n - i - 1, (-tau[i]), a.RowFrom(i, i + 1));
                    O(n - i - 1, a.RowFrom(i, i + 1));
                }

                // The diagonal of row i of H(i)' is 1 - conj(tau).
                a[i, i] = (Complex<A>.One - Complex<A>.Conjugate(tau[i]));

                // Set A(i,1:i-1) to zero
                ArrayKernels.O<Complex<A>>(i, Complex<A>.Zero, row);
            }
        }

        /// <summary>
        /// Forms C = A*B for a real rows-by-rows A and a complex rows-by-columns B by running two
        /// real products, one on the real parts and one on the imaginary parts. Work must hold at
        /// least 2*rows*columns doubles: the first half is the real copy of B, the second half
        /// receives the product.
        /// </summary>
        public static void V(int rows, int columns, Array2D<A> a, Array2D<Complex<A>> b, Array2D<Complex<A>> c, Array1D<A> work)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            var operations = CoreImplementations<A>.Blas;
            if (rows == 0 || columns == 0) return;

            for (int j = 0; j < columns; j++)
            {
                Array1D<Complex<A>> column = b.Column(j);
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = column[i].Re;
            }

            // The product goes to the second half of work so it does not overlap the input copy
            // held in the first half.
            int offset = rows * columns;
            operations.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, rows, one, a, work.AsArray2DFrom(0, rows), zero, work.AsArray2DFrom(offset, rows));
            // This pass writes only real parts into C; the imaginary parts are filled in by the
            // second pass below.
            for (int j = 0; j < columns; j++)
            {
                Array1D<Complex<A>> column = c.Column(j);
                for (int i = 0; i < rows; i++)
                    column[i] = new Complex<A>(work[offset + j * rows + i]);
            }

            // Overwrites the first half of work with the imaginary parts. The real result has
            // already been copied into C, so reusing the buffer loses nothing.
            for (int j = 0; j < columns; j++)
            {
                Array1D<Complex<A>> column = b.Column(j);
                for (int i = 0; i < rows; i++)
                    work[j * rows + i] = column[i].Im;
            }

            operations.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, rows, one, a, work.AsArray2DFrom(0, rows), zero, work.AsArray2DFrom(offset, rows));
            for (int j = 0; j < columns; j++)
            {
                Array1D<Complex<A>> column = c.Column(j);
                for (int i = 0; i < rows; i++)
                    column[i] = new Complex<A>(column[i].Re, work[offset + j * rows + i]);
            }
        }

    /// <summary>
    /// Reduces the first rows and columns of a complex matrix to bidiagonal form.
    /// </summary>
    /// <param name="rows">Number of rows of the matrix.</param>
    /// <param name="columns">Number of columns of the matrix.</param>
    /// <param name="blockSize">Number of rows and columns to reduce.</param>
    /// <param name="a">The matrix to reduce.</param>
    /// <param name="diagonal">The diagonal elements of the bidiagonal matrix.</param>
    /// <param name="offDiagonal">The off-diagonal elements of the bidiagonal matrix.</param>
    /// <param name="tauQ">The scalar factors of the reflectors that make up Q.</param>
    /// <param name="tauP">The scalar factors of the reflectors that make up P.</param>
    /// <param name="x">The matrix X used to update the unreduced part of the matrix.</param>
    /// <param name="y">The matrix Y used to update the unreduced part of the matrix.</param>
    public static void Z( int rows, int columns, int blockSize, Array2D<Complex<A>> a, Array1D<A> diagonal, Array1D<A> offDiagonal, Array1D<Complex<A>> tauQ, Array1D<Complex<A>> tauP, Array2D<Complex<A>> x, Array2D<Complex<A>> y )
    {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
      var linearAlgebra = CoreImplementations<A>.Blas;
      // Local scalars
      int i;
      Complex<A> alpha = Complex<A>.Zero;

      // Quick return if possible
      if (rows <= 0 || columns <= 0) return;

      // A tall or square matrix is reduced to upper bidiagonal form and a wide one to lower,
      // following the convention for bidiagonal reduction.
      if (rows >= columns)
      {
        // Reduce to upper bidiagonal form
        for (i = 0; i < blockSize; i++)
        {
          // Update A(i:m, i)
          O(i, y.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i, i, (-Complex<A>.One), a.From(i, 0), y.Row(i), Complex<A>.One, a.ColumnFrom(i, i));
          O(i, y.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i, i, (-Complex<A>.One), x.From(i, 0), a.Column(i), Complex<A>.One, a.ColumnFrom(i, i));

          // Generate the reflector Q(i)
          alpha = a[i, i];
          // The starting row is capped at rows - 1 so that the view stays inside the matrix when i
          // is the last row. The vector length passed in then limits what is actually used.
          V(rows - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, rows) - 1, i), out tauQ.Values[tauQ.GetIndex(i)]);
          // Only the real part is stored, because the reflector leaves a real value in alpha.
          diagonal[i] = alpha.Re;
          // When this is the last column there is no P(i) reflector to build and no Y or X column
          // to compute.
          if (!(i + 1 >= columns))
          {
            a[i, i] = Complex<A>.One;

            // Compute Y(i+1:n, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, columns - i - 1, Complex<A>.One, a.From(i, i + 1), a.ColumnFrom(i, i), Complex<A>.Zero, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, i, Complex<A>.One, a.From(i, 0), a.ColumnFrom(i, i), Complex<A>.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i, (-Complex<A>.One), y.From(i + 1, 0), y.Column(i), Complex<A>.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, i, Complex<A>.One, x.From(i, 0), a.ColumnFrom(i, i), Complex<A>.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i - 1, (-Complex<A>.One), a.From(0, i + 1), y.Column(i), Complex<A>.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(columns - i - 1, tauQ[i], y.ColumnFrom(i + 1, i));

            // Update A(i, i+1:n)
            O(columns - i - 1, a.RowFrom(i, i + 1));
            O(i + 1, a.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i + 1, (-Complex<A>.One), y.From(i + 1, 0), a.Row(i), Complex<A>.One, a.RowFrom(i, i + 1));
            O(i + 1, a.Row(i));
            O(i, x.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i - 1, (-Complex<A>.One), a.From(0, i + 1), x.Row(i), Complex<A>.One, a.RowFrom(i, i + 1));
            O(i, x.Row(i));

            // Generate the reflector P(i)
            alpha = a[i, i + 1];
            // The row view is capped at columns - 1 in the same way, for the case where only one
            // entry remains to the right.
            V(columns - i - 1, ref alpha, a.RowFrom(i, Math.Min(i + 3, columns) - 1), out tauP.Values[tauP.GetIndex(i)]);
            offDiagonal[i] = alpha.Re;
            // The unit value stands in so that the row is the full reflector vector for the X
            // products. On this path it is left in place, as in the standard blocked routine,
            // because the caller reads offDiagonal instead.
            a[i, i + 1] = Complex<A>.One;

            // Compute X(i+1:m, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, columns - i - 1, Complex<A>.One, a.From(i + 1, i + 1), a.RowFrom(i, i + 1), Complex<A>.Zero, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, columns - i - 1, i + 1, Complex<A>.One, y.From(i + 1, 0), a.RowFrom(i, i + 1), Complex<A>.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i + 1, (-Complex<A>.One), a.From(i + 1, 0), x.Column(i), Complex<A>.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, columns - i - 1, Complex<A>.One, a.From(0, i + 1), a.RowFrom(i, i + 1), Complex<A>.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, (-Complex<A>.One), x.From(i + 1, 0), x.Column(i), Complex<A>.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(rows - i - 1, tauP[i], x.ColumnFrom(i + 1, i));
            // This matches the dpd call that opened the A(i, i+1:n) update, so the stored row
            // returns to its convention.
            O(columns - i - 1, a.RowFrom(i, i + 1));
          }
        }
      }
      else
      {
        // Reduce to lower bidiagonal form
        for (i = 0; i < blockSize; i++)
        {
          // Update A(i, i:n)
          O(columns - i, a.RowFrom(i, i));
          O(i, a.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i, i, (-Complex<A>.One), y.From(i, 0), a.Row(i), Complex<A>.One, a.RowFrom(i, i));
          O(i, a.Row(i));
          O(i, x.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i, (-Complex<A>.One), a.From(0, i), x.Row(i), Complex<A>.One, a.RowFrom(i, i));
          O(i, x.Row(i));

          // Generate the reflector P(i)
          alpha = a[i, i];
          V(columns - i, ref alpha, a.RowFrom(i, Math.Min(i + 2, columns) - 1), out tauP.Values[tauP.GetIndex(i)]);
          diagonal[i] = alpha.Re;
          if (!(i + 1 >= rows))
          {
            a[i, i] = Complex<A>.One;

            // Compute X(i+1:m, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, columns - i, Complex<A>.One, a.From(i + 1, i), a.RowFrom(i, i), Complex<A>.Zero, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, columns - i, i, Complex<A>.One, y.From(i, 0), a.RowFrom(i, i), Complex<A>.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, (-Complex<A>.One), a.From(i + 1, 0), x.Column(i), Complex<A>.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, columns - i, Complex<A>.One, a.From(0, i), a.RowFrom(i, i), Complex<A>.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, (-Complex<A>.One), x.From(i + 1, 0), x.Column(i), Complex<A>.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(rows - i - 1, tauP[i], x.ColumnFrom(i + 1, i));
            O(columns - i, a.RowFrom(i, i));

            // Update A(i+1:m, i)
            O(i, y.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, (-Complex<A>.One), a.From(i + 1, 0), y.Row(i), Complex<A>.One, a.ColumnFrom(i + 1, i));
            O(i, y.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i + 1, (-Complex<A>.One), x.From(i + 1, 0), a.Column(i), Complex<A>.One, a.ColumnFrom(i + 1, i));

            // Generate the reflector Q(i)
            alpha = a[i + 1, i];
            V(rows - i - 1, ref alpha, a.ColumnFrom(Math.Min(i + 3, rows) - 1, i), out tauQ.Values[tauQ.GetIndex(i)]);
            offDiagonal[i] = alpha.Re;
            a[i + 1, i] = Complex<A>.One;

            // Compute Y(i+1:n, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, columns - i - 1, Complex<A>.One, a.From(i + 1, i + 1), a.ColumnFrom(i + 1, i), Complex<A>.Zero, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, i, Complex<A>.One, a.From(i + 1, 0), a.ColumnFrom(i + 1, i), Complex<A>.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i, (-Complex<A>.One), y.From(i + 1, 0), y.Column(i), Complex<A>.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, i + 1, Complex<A>.One, x.From(i + 1, 0), a.ColumnFrom(i + 1, i), Complex<A>.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i + 1, columns - i - 1, (-Complex<A>.One), a.From(0, i + 1), y.Column(i), Complex<A>.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(columns - i - 1, tauQ[i], y.ColumnFrom(i + 1, i));
          }
          else
            O(columns - i, a.RowFrom(i, i));
        }
      }
    }
    }
}
