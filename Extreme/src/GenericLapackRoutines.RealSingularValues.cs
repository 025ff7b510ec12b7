using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The real singular value driver that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Gesdd (DGESDD), with the
    /// bidiagonal reduction DGEBRD (DGEBD2, DLABRD), DGELQF (DGELQ2), DORGBR and the bidiagonal divide
    /// and conquer DBDSDC with DLASDA, in the form of the double ones (LapackRoutines.SingularValueDriver, LapackRoutines.BidiagonalReductionAndLQ,
    /// LapackRoutines.PivotedQRAndBidiagonal, LapackRoutines.LUAndBidiagonalDivideAndConquer, LapackRoutines.BidiagonalSingularValues).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DGESDD: the singular value decomposition A = U S V' of the m by n matrix a, through
        /// the bidiagonal reduction (DGEBRD), the divide and conquer SVD of the bidiagonal
        /// matrix (DBDSDC) and the back transformation by Q and P (DORGBR). jobz 'N' gives the
        /// singular values only; 'A' all m columns of U and n rows of V'; 'S' the first min(m, n)
        /// of each; 'O' the same, with U (m &gt;= n) or V' (m &lt; n) written over a. s returns
        /// the singular values in decreasing order. lwork -1 only returns the workspace size in
        /// work[0]; iwork holds 8 min(m, n) entries. info &gt; 0: DBDSDC did not converge.
        /// </summary>
        public static void Gesdd(char jobz, int m, int n, Array2D<A> a, Array1D<A> s, Array2D<A> u, Array2D<A> vt, Array1D<A> work, int lwork, Array1D<int> iwork, out int info)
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

            // Workspace: the reduction, the bidiagonal SVD and the generated Q and P'.
            int nb = Math.Max(1, Ilaenv(1, "DGEBRD", " ", m, n, -1, -1));
            int minwrk = wntqn ? 3 * minmn + Math.Max(Math.Max(m, n), 7 * minmn) : 3 * minmn + Math.Max(Math.Max(m, n), 4 * minmn * minmn + 4 * minmn);
            int maxwrk = Math.Max(minwrk, 3 * minmn + (m + n) * nb);
            if (info == 0)
            {
                work[0] = Operations<A>.FromInt32(maxwrk);
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGESDD", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            var ops = CoreImplementations<A>.Blas;
            var e = new Array1D<A>(Math.Max(1, minmn));
            var tauq = new Array1D<A>(Math.Max(1, minmn));
            var taup = new Array1D<A>(Math.Max(1, minmn));
            int lwrk = Math.Max(1, (m + n) * nb);
            var wrk = new Array1D<A>(lwrk);

            // Scale a when its largest entry lies outside the safe range.
            A eps = DLAMCH('P');
            A smlnum = div(Operations<A>.Sqrt(DLAMCH('S')), eps);
            A bignum = div(one, smlnum);
            A anrm = DLANGE(MatrixNorm.Maximum, m, n, a, wrk);
            int iscl = 0;
            if (gt(anrm, zero) && lt(anrm, smlnum))
            {
                iscl = 1;
                O('G', 0, 0, anrm, smlnum, m, n, a, out int ierr);
            }
            else if (gt(anrm, bignum))
            {
                iscl = 1;
                O('G', 0, 0, anrm, bignum, m, n, a, out int ierr);
            }

            // Reduce to bidiagonal form: upper for m &gt;= n, lower otherwise.
            O(m, n, a, s, e, tauq, taup, wrk, lwrk, out int iinfo);
            MatrixTriangle uplo = m >= n ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            var bdwork = new Array1D<A>(Math.Max(1, 3 * minmn * minmn + 4 * minmn));

            if (wntqn)
            {
                DBDSDC(uplo, 'N', minmn, s, e, new Array2D<A>(1, 1), new Array2D<A>(1, 1), new Array1D<A>(1), new Array1D<int>(1), bdwork, iwork, out info);
            }
            else
            {
                // The singular vectors of the bidiagonal matrix.
                var ub = new Array2D<A>(minmn, minmn);
                var vtb = new Array2D<A>(minmn, minmn);
                DBDSDC(uplo, 'I', minmn, s, e, ub, vtb, new Array1D<A>(1), new Array1D<int>(1), bdwork, iwork, out info);
                if (info == 0)
                {
                    int ucols = wntqa ? m : minmn;
                    int vtrows = wntqa ? n : minmn;

                    // Q (m by ucols) and P' (vtrows by n) from the reflectors left in a.
                    var q = new Array2D<A>(m, Math.Max(m, n));
                    O(MatrixTriangle.Both, m, n, a, q);
                    DORGBR('Q', m, ucols, n, q, tauq, wrk, lwrk, out iinfo);
                    var pt = new Array2D<A>(Math.Max(vtrows, m), n);
                    O(MatrixTriangle.Both, m, n, a, pt);
                    DORGBR('P', vtrows, n, m, pt, taup, wrk, lwrk, out iinfo);

                    // U = Q diag(Ub, I) and V' = diag(Vb', I) P'.
                    var uOut = wntqo && m >= n ? a : u;
                    var vtOut = wntqo && m < n ? a : vt;
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m, minmn, minmn, one, q, ub, zero, uOut);
                    for (int j = minmn; j < ucols; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = q[i, j];
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, minmn, n, minmn, one, vtb, pt, zero, vtOut);
                    for (int i = minmn; i < vtrows; i++)
                        for (int j = 0; j < n; j++)
                            vtOut[i, j] = pt[i, j];
                }
            }

            // Undo the scaling.
            if (iscl == 1)
            {
                if (gt(anrm, bignum))
                    O('G', 0, 0, bignum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out int ierr);
                if (lt(anrm, smlnum))
                    O('G', 0, 0, smlnum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out int ierr);
            }
            work[0] = Operations<A>.FromInt32(maxwrk);
        }

        /// <summary>
        /// DORGBR: generates the orthogonal matrix Q (vect 'Q', m by n, from the k reflectors of
        /// DGEBRD's columns) or P' (vect 'P', m by n, from its rows) of the bidiagonal reduction
        /// A = Q B P', overwriting a with it.
        /// </summary>
        public static void DORGBR(char vect, int m, int n, int k, Array2D<A> a, Array1D<A> tau, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool wantq = vect == 'Q';
            if (!wantq && vect != 'P')
                info = -1;
            else if (m < 0)
                info = -2;
            else if (n < 0 || (wantq && (n > m || n < Math.Min(m, k))) || (!wantq && (m > n || m < Math.Min(n, k))))
                info = -3;
            else if (k < 0)
                info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORGBR", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            if (wantq)
            {
                if (m >= k)
                    DORGQR(m, n, k, a, tau, work, lwork, out info);
                else
                {
                    // The reflectors move one column to the right, and the first row and column
                    // of Q become those of the identity.
                    for (int j = m - 1; j >= 1; j--)
                    {
                        a[0, j] = zero;
                        for (int i = j + 1; i < m; i++)
                            a[i, j] = a[i, j - 1];
                    }
                    a[0, 0] = one;
                    for (int i = 1; i < m; i++)
                        a[i, 0] = zero;
                    if (m > 1)
                        DORGQR(m - 1, m - 1, m - 1, a.From(1, 1), tau, work, lwork, out info);
                }
            }
            else
            {
                if (k < n)
                    DORGLQ(m, n, k, a, tau, work, lwork, out info);
                else
                {
                    // The reflectors move one row down, and the first row and column of P' become
                    // those of the identity.
                    a[0, 0] = one;
                    for (int i = 1; i < n; i++)
                        a[i, 0] = zero;
                    for (int j = 1; j < n; j++)
                    {
                        for (int i = j - 1; i >= 1; i--)
                            a[i, j] = a[i - 1, j];
                        a[0, j] = zero;
                    }
                    if (n > 1)
                        DORGLQ(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, lwork, out info);
                }
            }
        }

        /// <summary>
        /// DGEBD2 reduces a real general m by n matrix A to upper or lower
        /// bidiagonal form B by an orthogonal transformation: Q' * A * P = B.
        /// </summary>
        public static void DGEBD2(int m, int n, Array2D<A> a, Array1D<A> d, Array1D<A> e, Array1D<A> tauq, Array1D<A> taup, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            //*     .. Local Scalars ..
            int i = 0;
            //*
            //*     Test the input parameters
            //*
            int lda = a.LeadingDimension;
            info = 0;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0)
            {
                info = -2;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -4;
            }
            if (info < 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGEBD2", -info);
                return;
            }
            //*
            if (m >= n)
            {
                //*
                //*        Reduce to upper bidiagonal form
                //*
                for (i = 0; i < n; i++)
                {
                    //*
                    //*           Generate elementary reflector H(i) to annihilate A(i+1:m,i)
                    //*
                    int length = m - (i);
                    // The reflector's first element is passed by reference to the diagonal entry,
                    // and the vector part starts one row below. Min(i+2, m) keeps the start in
                    // range on the last row.
                    O(length, ref a.Values[a.GetIndex(i, i)], (ArraySlice<A>)a.ColumnFrom(Math.Min(i + 2, m) - 1, i), out tauq.Values[tauq.GetIndex(i)]);
                    d[i] = a[i, i];
                    // The diagonal is set to 1 temporarily so that column i holds the full
                    // Householder vector v with v(1) = 1 when it is applied. It is restored from
                    // d[i] afterwards.
                    a[i, i] = one;
                    //*
                    //*           Apply H(i) to A(i:m,i+1:n) from the left
                    //*
                    if ((i + 1) < n)
                    {
                        O(MatrixOperationSide.Left, (m - (i)), ((n - (i)) - 1), (ArraySlice<A>)a.ColumnFrom(i, i), tauq[i], a.From(i, i + 1), work);
                    }
                    a[i, i] = d[i];
                    if ((i + 1) < n)
                    {
                        //*
                        //*              Generate elementary reflector G(i) to annihilate A(i,i+2:n)
                        //*
                        int rowLength = (n - (i)) - 1;
                        O(rowLength, ref a.Values[a.GetIndex(i, i + 1)], a.RowFrom(i, Math.Min(i + 3, n) - 1), out taup.Values[taup.GetIndex(i)]);
                        e[i] = a[i, i + 1];
                        a[i, i + 1] = one;
                        //*
                        //*              Apply G(i) to A(i+1:m,i+1:n) from the right
                        //*
                        O(MatrixOperationSide.Right, (m - (i)) - 1, (n - (i)) - 1, a.RowFrom(i, i + 1), taup[i], a.From(i + 1, i + 1), work);
                        a[i, i + 1] = e[i];
                    }
                    else
                    {
                        // In the m >= n case there is no superdiagonal for the last column, so its
                        // right reflector is the identity, which a zero tau expresses.
                        taup[i] = zero;
                    }
                }
            }
            else
            {
                //*
                //*        Reduce to lower bidiagonal form
                //*
                for (i = 0; i < m; i++)
                {
                    //*
                    //*           Generate elementary reflector G(i) to annihilate A(i,i+1:n)
                    //*
                    O((n - (i)), ref a.Values[a.GetIndex(i, i)], a.RowFrom(i, Math.Min(i + 2, n) - 1), out taup.Values[taup.GetIndex(i)]);
                    d[i] = a[i, i];
                    a[i, i] = one;
                    //*
                    //*           Apply G(i) to A(i+1:m,i:n) from the right
                    //*
                    if ((i + 1) < m)
                    {
                        O(MatrixOperationSide.Right, (m - (i)) - 1, (n - (i)), a.RowFrom(i, i), taup[i], a.From(i + 1, i), work);
                    }
                    a[i, i] = d[i];
                    //*
                    if ((i + 1) < m)
                    {
                        //*
                        //*              Generate elementary reflector H(i) to annihilate A(i+2:m,i)
                        //*
                        int columnLength = m - (i) - 1;
                        O(columnLength, ref a.Values[a.GetIndex(i + 1, i)], (ArraySlice<A>)a.ColumnFrom(Math.Min(i + 3, m) - 1, i), out tauq.Values[tauq.GetIndex(i)]);
                        e[i] = a[i + 1, i];
                        a[i + 1, i] = one;
                        //*
                        //*              Apply H(i) to A(i+1:m,i+1:n) from the left
                        //*
                        O(MatrixOperationSide.Left, (m - (i)) - 1, ((n - (i)) - 1), (ArraySlice<A>)a.ColumnFrom(i + 1, i), tauq[i], a.From(i + 1, i + 1), work);
                        a[i + 1, i] = e[i];
                    }
                    else
                    {
                        // Likewise in the m < n case, the last row has no subdiagonal, so H(m-1)
                        // is the identity.
                        tauq[i] = zero;
                    }
                }
            }
            //*
            //*     End of DGEBD2
            //*
        }

        /// <summary>
        /// DGEBRD reduces a real general m by n matrix A to upper or lower
        /// bidiagonal form B by an orthogonal transformation: Q'* A * P = B.
        ///  If m >= n, B is upper bidiagonal; if m < n, B is lower bidiagonal.
        /// </summary>
        public static void O(int m, int n, Array2D<A> a, Array1D<A> d, Array1D<A> e, Array1D<A> tauq, Array1D<A> taup, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            var la = CoreImplementations<A>.Blas;
            //*     .. Local Scalars ..
            bool lquery = false;
            int i = 0;
            int iinfo = 0;
            int j = 0;
            int ldwrkx = 0;
            int ldwrky = 0;
            int lwkopt = 0;
            int minmn = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            A ws = zero;
            int lda = a.LeadingDimension;
            info = 0;
            //    Determine the block size.
            nb = Math.Max(1, Ilaenv(1, "DGEBRD", " ", m, n, -1, -1));
            // The first ldwrkx*nb entries of work hold X (m by nb) and the rest hold Y (n by nb),
            // which is why the optimal size is (m+n)*nb.
            lwkopt = (m + n) * nb;
            work[0] = Operations<A>.FromInt32(lwkopt);
            lquery = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (lda < Math.Max(1, m)) info = -4;
            else if (lwork < Math.Max(1, Math.Max(m, n)) && !lquery) info = -10;
            if (info < 0)
            {
                la.XERBLA("DGEBRD", -info);
                return;
            }
            else if (lquery) return;
            minmn = Math.Min(m, n);
            if (minmn == 0)
            {
                work[0] = one;
                return;
            }
            ws = Operations<A>.FromInt32(Math.Max(m, n));
            ldwrkx = m;
            ldwrky = n;
            if (nb > 1 && nb < minmn)
            {
                //    Set the crossover point NX.
                nx = Math.Max(nb, Ilaenv(3, "DGEBRD", " ", m, n, -1, -1));
                //*
                //*       Determine when to switch from blocked to unblocked code.
                //*
                if (nx < minmn)
                {
                    ws = Operations<A>.FromInt32((m + n) * nb);
                    if (lt(Operations<A>.FromInt32(lwork), ws))
                    {
                        //*
                        //*             Not enough work space for the optimal NB, consider using
                        //*             a smaller block size.
                        //*
                        nbmin = Ilaenv(2, "DGEBRD", " ", m, n, -1, -1);
                        if (lwork >= ((m + n) * nbmin))
                        {
                            // Uses as many columns as fit. For example, m+n = 300 and lwork = 2000
                            // give nb = 6.
                            nb = lwork / (m + n);
                        }
                        else
                        {
                            nb = 1;
                            // Setting nx = minmn means the blocked loop runs zero times and the
                            // whole matrix goes to the unblocked routine.
                            nx = minmn;
                        }
                    }
                }
            }
            else
            {
                nx = minmn;
            }
            i = 0;
            // The comparison flips with the sign of nb to mirror a Fortran DO loop with a signed
            // step. Here nb is at least 1, so the first branch always applies.
            while ((nb > 0) ? (i <= minmn - nx - 1) : (i >= minmn - nx - 1))
            {
                //*
                // Reduce rows and columns i:i+nb-1 to bidiagonal form and return
                // the matrices X and Y which are needed to update the unreduced
                // part of the matrix.
                DLABRD(m - i, n - i, nb, a.From(i, i), d.From(i), e.From(i), tauq.From(i), taup.From(i), work.AsArray2DFrom(0, ldwrkx), work.AsArray2DFrom(ldwrkx * nb, ldwrky));
                // Update the trailing submatrix A(i+nb:m,i+nb:n), using an update
                // of the form  A := A - V*Y' - X*U'
                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, (m - i) - nb, (n - i) - nb, nb, Operations<A>.MinusOne, a.From(i + nb, i), work.AsArray2DFrom(ldwrkx * nb + nb, ldwrky), Operations<A>.One, a.From(i + nb, i + nb));
                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, (m - i) - nb, (n - i) - nb, nb, Operations<A>.MinusOne, work.AsArray2DFrom(nb, ldwrkx), a.From(i, i + nb), Operations<A>.One, a.From(i + nb, i + nb));
                // Copy diagonal and off-diagonal elements of B back into A
                if (m >= n)
                {
                    j = i;
                    while (j < i + nb)
                    {
                        //    A(J,J) <- D(J)
                        //    A(J,J+1) <- E(J)
                        a[j, j] = d[j];
                        a[j, j + 1] = e[j];
                        j++;
                    }
                }
                else
                {
                    j = i;
                    while (j < i + nb)
                    {
                        //    A(J,J) <- D(J)
                        //    A(J+1,J) <- E(J)
                        a[j, j] = d[j];
                        a[j + 1, j] = e[j];
                        j++;
                    }
                }
                i += nb;
            }
            // Use unblocked code to reduce the remainder of the matrix.
            DGEBD2(m - i, n - i, a.From(i, i), d.From(i), e.From(i), tauq.From(i), taup.From(i), work, out iinfo);
            // The workspace actually used is reported back; it can be smaller than the lwkopt
            // returned by a query.
            work[0] = ws;
            //*
            //*     End of DGEBRD
            //*
        }

        /// <summary>
        /// DGELQ2 computes an LQ factorization of a real m by n matrix A:A = L * Q.
        /// </summary>
        public static void DGELQ2(int m, int n, Array2D<A> a, Array1D<A> tau, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            //*     .. Local Scalars ..
            int i = 0;
            int k = 0;
            A aii = zero;
            int lda = a.LeadingDimension;
            info = 0;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0)
            {
                info = -2;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -4;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGELQ2", -info);
                return;
            }
            k = Math.Min(m, n);
            for (i = 0; i < k; i++)
            {
                //*
                //*        Generate elementary reflector H(i) to annihilate A(i, i+1:n)
                //*
                int length = n - (i);
                O(length, ref a.Values[a.GetIndex(i, i)], a.RowFrom(i, Math.Min(i + 2, n) - 1), out tau.Values[tau.GetIndex(i)]);
                // The last row has no rows below it to update, so no application is needed there.
                if ((i + 1) < m)
                {
                    // The diagonal is saved and replaced by 1 so that row i forms the reflector
                    // vector with unit head. The saved value is the L entry restored afterwards.
                    aii = a[i, i];
                    a[i, i] = one;
                    //*
                    //*           Apply H(i) to A(i+1:m,i:n) from the right
                    //*
                    O(MatrixOperationSide.Right, (m - (i)) - 1, n - (i), a.RowFrom(i, i), tau[i], a.From(i + 1, i), work);
                    a[i, i] = aii;
                }
            }
        }

        /// <summary>
        /// DGELQF computes an LQ factorization of a real M-by-N matrix A: A = L * Q.
        /// </summary>
        public static void DGELQF(int m, int n, Array2D<A> a, Array1D<A> tau, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            //*     .. Local Scalars ..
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
            info = 0;
            nb = Ilaenv(1, "DGELQF", " ", m, n, -1, -1);
            // The blocked path keeps an ib-by-ib triangular factor in the first columns of an
            // m-row workspace and uses the remainder as scratch, hence m*nb.
            lwkopt = m * nb;
            work[0] = Operations<A>.FromInt32(lwkopt);
            lquery = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (lda < Math.Max(1, m)) info = -4;
            else if (lwork < Math.Max(1, m) && !lquery) info = -7;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGELQF", -info);
                return;
            }
            else if (lquery) return;
            k = Math.Min(m, n);
            if (k == 0)
            {
                work[0] = one;
                return;
            }
            nbmin = 2;
            nx = 0;
            iws = m;
            //	Decide the block size.
            if (nb > 1 && nb < k)
            {
                nx = Math.Max(0, Ilaenv(3, "DGELQF", " ", m, n, -1, -1));
                if (nx < k)
                {
                    //*
                    //*             Not enough workspace to use optimal NB:  determine the
                    //*             minimum value of NB, and reduce NB or force use of
                    //*             unblocked code.
                    //*
                    ldwork = m;
                    iws = ldwork * nb;
                    if (lwork < iws)
                    {
                        // nb is reduced to the number of m-length columns that fit in lwork. If
                        // that falls below nbmin, the blocked path is abandoned.
                        nb = lwork / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "DGELQF", " ", m, n, -1, -1));
                    }
                }
            }
            if (nb >= nbmin && nb < k && nx < k)
            {
                //*
                //*        Use blocked code initially
                //*
                for (i = 0; (nb > 0) ? (i <= k - nx - 1) : (i >= k - nx - 1); i += nb)
                {
                    ib = Math.Min(k - i, nb);
                    //*
                    //*           Compute the LQ factorization of the current block
                    //*           A(i:i+ib-1,i:n)
                    //*
                    DGELQ2(ib, (n - i), a.From(i, i), tau.From(i), work, out iinfo);
                    // The triangular factor is formed and applied only when rows remain below the
                    // current block.
                    if ((i + ib) < m)
                    {
                        //*
                        //*              Form the triangular factor of the block reflector
                        //*              H = H(i) H(i+1) . . . H(i+ib-1)
                        //*
                        DLARFT('F', 'R', (n - i), ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));
                        //*
                        //*              Apply H to A(i+ib:m,i:n) from the right
                        //*
                        V(MatrixOperationSide.Right, TransposeOperation.None, 'F', 'R', (m - (i)) - ib, (n - (i)), ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i + ib, i), work.AsArray2DFrom(ib, ldwork));
                    }
                }
            }
            else i = 0;
            // After the blocked loop, i is the first row left unfactored. The last block, of at
            // most nx + nb rows, is factored unblocked.
            if (i < k)
            {
                //*
                //*        Use unblocked code to factor the last or only block.
                //*
                DGELQ2(m - (i), n - (i), a.From(i, i), tau.From(i), work, out iinfo);
            }
            // The minimum workspace actually required is reported back, not the optimal size set
            // earlier.
            work[0] = Operations<A>.FromInt32(iws);
        }

        /// <summary>
        /// DBDSDC computes the singular value decomposition (SVD) of a real
        /// N-by-N (upper or lower) bidiagonal matrix B:  B = U * S * VT,
        /// using a divide and conquer method, where S is a diagonal matrix
        /// with non-negative diagonal elements (the singular values of B), and
        /// U and VT are orthogonal matrices of left and right singular vectors,
        /// respectively. DBDSDC can be used to compute all singular values,
        /// and optionally, singular vectors or singular vectors in compact form.
        /// </summary>
        public static void DBDSDC( MatrixTriangle a, char b, int c, Array1D<A> e, Array1D<A> f, Array2D<A> i, Array2D<A> k, Array1D<A> m, Array1D<int> n, Array1D<A> p, Array1D<int> q, out int r)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            // All outputs start cleared so an early return leaves r at 0; r is assigned again
            // below after the locals, which is where validation actually begins.
            r = 0;

            var ops = CoreImplementations<A>.Blas;
            int diflStart = 0, difrStart = 0, givcolStart = 0, givnumStart = 0, givptrStart = 0, index = 0, cStart = 0, compq = 0, scaleInfo = 0, outer = 0, sStart = 0, uStart = 0, uplo = 0, vtStart = 0, inner = 0, kStart = 0, maxIndex = 0, levelCount = 0, nMinus1 = 0, subSize = 0, permStart = 0, polesStart = 0, qStart = 0, smallSize = 0, smallSizePlusOne = 0, sqre = 0, start = 0, workStart = 0, zStart = 0;
            A cosine = zero, eps = zero, originalNorm = zero, maxValue = zero, radius = zero, sine = zero;
            // Leading dimensions are read once up front; the checks below compare them with c, so
            // a U or VT too short for N rows when full vectors are wanted is rejected with -7 or
            // -9.
            int ldU = i.LeadingDimension;
            int ldVT = k.LeadingDimension;
            r = 0;
            uplo = 0;
            do
            {
                // Any triangle value other than Upper or Lower leaves uplo at 0, which is reported
                // as argument error -1.
                if (a == MatrixTriangle.Upper) uplo = 1;
                if (a == MatrixTriangle.Lower) uplo = 2;
                do
                {
                    // compq selects the output mode: 0 for values only, 1 for the compact form
                    // packed into m and n, 2 for explicit U and VT. Any other character gives -1
                    // and is rejected as error -2.
                    if (b == 'N') compq = 0;
                    else
                        do
                        {
                            if (b == 'P') compq = 1;
                            else
                                do
                                {
                                    if (b == 'I') compq = 2;
                                    else compq = -1;
                                }
                                while (false) ;
                        }
                        while (false) ;
                }
                while (false) ;
                do
                {
                    // Checks run in argument order and stop at the first failure, so r holds the
                    // negated position of the first bad argument only.
                    if (uplo == 0) r = -1;
                    else
                        do
                        {
                            if (compq < 0) r = -2;
                            else
                                do
                                {
                                    if (c < 0) r = -3;
                                    else
                                        do
                                        {
                                            if ((ldU < 1) || ((compq == 2) && (ldU < c))) r = -7;
                                            else
                                                do
                                                {
                                                    if ((ldVT < 1) || ((compq == 2) && (ldVT < c))) r = -9;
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
                    if (r != 0)
                    {
                        // The error hook receives the positive argument position, so -r is passed;
                        // r stays negative for the caller.
                        ops.XERBLA("DBDSDC", -r);
                    }
                    else
                        do
                        {
                            // An empty matrix has no singular values; returning here skips the
                            // block-size query and leaves every array untouched.
                            if (c == 0) return;
                            // smallSize is the largest subproblem size handled directly rather
                            // than by further division; it also sets the stride of the
                            // compact-form storage used below.
                            smallSize = Ilaenv(9, "DBDSDC", " ", 0, 0, 0, 0);
                            do
                            {
                                // A 1-by-1 matrix only needs its sign moved into the singular
                                // vector. ManagedLapack.CopySign<A>(1, e[0]) carries the sign of e[0], so U or the
                                // compact U entry becomes +1 or -1 and the value becomes |e[0]|.
                                if (c == 1)
                                {
                                    do
                                    {
                                        if (compq == 1)
                                        {
                                            m[0] = ManagedLapack.CopySign<A>(one, e[0]);
                                            // In compact form the VT entry sits smallSize*c
                                            // entries past the U entry, matching the layout used
                                            // for the n > 1 case.
                                            m[smallSize * c] = one;
                                        }
                                        else
                                            do
                                            {
                                                if (compq == 2)
                                                {
                                                    i[0, 0] = ManagedLapack.CopySign<A>(one, e[0]);
                                                    k[0, 0] = one;
                                                }
                                            }
                                            while (false) ;
                                    }
                                    while (false) ;
                                    // The absolute value is taken after the sign is recorded
                                    // above; reversing these two steps would always store +1 in U.
                                    e[0] = Operations<A>.Abs(e[0]);
                                }
                                else
                                    do
                                    {
                                        // The work area starts at 0 and the rotation block at
                                        // column 3; lower bidiagonal input moves both further on
                                        // (to 2c-2 and 5) so the rotations saved below are not
                                        // overwritten.
                                        nMinus1 = c - 1;
                                        workStart = 0;
                                        qStart = 3;
                                        do
                                        {
                                            if (compq == 1)
                                            {
                                                // The compact form keeps a copy of the diagonal and
                                                // off-diagonal, so the input bidiagonal can be
                                                // recovered from m later.
                                                ops.Copy(c, e, m.From(0));
                                                ops.Copy(c - 1, f, m.From(c));
                                            }
                                        }
                                        while (false) ;
                                        do
                                        {
                                            // A lower bidiagonal matrix is made upper by a sweep
                                            // of n-1 Givens rotations applied from the left. Each
                                            // one folds f[index] into the diagonal and pushes a
                                            // fill-in onto the superdiagonal.
                                            if (uplo == 2)
                                            {
                                                qStart = 5;
                                                workStart = ((2 * c) - 2);
                                                for (index = 0; index <= c - 2; index++)
                                                {
                                                    // V returns cosine and sine with radius = sqrt(e^2 +
                                                    // f^2); for example e = 3, f = 4 gives radius 5,
                                                    // cosine 0.6 and sine 0.8.
                                                    V(e[index], f[index], out cosine, out sine, out radius);
                                                    e[index] = radius;
                                                    f[index] = mul(sine, e[index + 1]);
                                                    // e[index + 1] must be read for f[index] before it
                                                    // is scaled here; swapping the two lines would use
                                                    // the rotated value.
                                                    e[index + 1] = mul(cosine, e[index + 1]);
                                                    do
                                                    {
                                                        if (compq == 1)
                                                        {
                                                            // In compact form the rotations are kept in columns
                                                            // 2c and 3c of m so the caller can replay them.
                                                            m[index + (2 * c)] = cosine;
                                                            m[index + (3 * c)] = sine;
                                                        }
                                                        else
                                                            do
                                                            {
                                                                if (compq == 2)
                                                                {
                                                                    // For explicit vectors the cosines fill p[0..n-2]
                                                                    // and the negated sines fill p[n-1..], the layout
                                                                    // read by the final rotation step that updates U.
                                                                    p[index] = cosine;
                                                                    p[nMinus1 + index] = Operations<A>.Negate(sine);
                                                                }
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
                                            // Values only: the whole upper bidiagonal goes to the
                                            // implicit-QR style routine with no vector columns,
                                            // whatever the size.
                                            if (compq == 0)
                                            {
                                                O(MatrixTriangle.Upper, 0, c, 0, 0, 0, e, f, k, i, i, p.From(workStart), out r);
                                            }
                                            else
                                                do
                                                {
                                                    // Problems no larger than smallSize are solved
                                                    // directly, without divide and conquer.
                                                    if (c <= smallSize)
                                                    {
                                                        do
                                                        {
                                                            if (compq == 2)
                                                            {
                                                                // U and VT are set to the identity first so that the
                                                                // direct solver builds up the singular vectors by
                                                                // accumulating its rotations into them.
                                                                O(MatrixTriangle.Both, c, c, zero, one, i);
                                                                O(MatrixTriangle.Both, c, c, zero, one, k);
                                                                O(MatrixTriangle.Upper, 0, c, c, c, 0, e, f, k, i, i, p.From(workStart), out r);
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    if (compq == 1)
                                                                    {
                                                                        // In compact form a small problem stores U and VT as
                                                                        // c-by-c blocks inside m. vtStart is placed c
                                                                        // columns after uStart, and both are shifted by
                                                                        // qStart so they do not overlap the rotation
                                                                        // columns.
                                                                        uStart = 1;
                                                                        vtStart = (uStart + c);
                                                                        O(MatrixTriangle.Both, c, c, zero, one, m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c));
                                                                        O(MatrixTriangle.Both, c, c, zero, one, m.AsArray2DFrom(vtStart + ((qStart - 1) * c) - 1, c));
                                                                        O(MatrixTriangle.Upper, 0, c, c, c, 0, e, f, m.AsArray2DFrom(vtStart + ((qStart - 1) * c) - 1, c), m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c), m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c), p.From(workStart), out r);
                                                                    }
                                                                }
                                                                while (false) ;
                                                        }
                                                        while (false) ;
                                                    }
                                                    else
                                                        do
                                                        {
                                                            do
                                                            {
                                                                if (compq == 2)
                                                                {
                                                                    // Divide and conquer also accumulates into U and VT,
                                                                    // so they need to start as the identity.
                                                                    O(MatrixTriangle.Both, c, c, zero, one, i);
                                                                    O(MatrixTriangle.Both, c, c, zero, one, k);
                                                                }
                                                            }
                                                            while (false) ;
                                                            // The matrix is scaled to unit max-norm to keep the
                                                            // merge steps in a safe floating-point range. A zero
                                                            // norm means every singular value is 0, and the
                                                            // values are already in e, so the routine returns
                                                            // early.
                                                            originalNorm = DLANST(MatrixNorm.Maximum, c, e, f);
                                                            if (Operations<A>.EqualTo(originalNorm, zero)) return;
                                                            // The diagonal and off-diagonal are divided by
                                                            // originalNorm here; the diagonal alone is
                                                            // multiplied back after the sort loop's input is
                                                            // ready. Vectors do not depend on the scale.
                                                            O('G', 0, 0, originalNorm, one, c, 1, e.AsArray2DFrom(0, c), out scaleInfo);
                                                            O('G', 0, 0, originalNorm, one, nMinus1, 1, f.AsArray2DFrom(0, nMinus1), out scaleInfo);
                                                            // eps is just under the machine epsilon. Entries
                                                            // below it are treated as negligible, both for
                                                            // splitting and for lifting tiny diagonal entries.
                                                            eps = mul(Operations<A>.FromDouble(0.9), DLAMCH('E'));
                                                            // levelCount is the number of halvings needed to
                                                            // reach subproblems of at most smallSize+1. For
                                                            // example c = 100 and smallSize = 25 gives
                                                            // floor(log2(100/26)) + 1 = 1 + 1 = 2.
                                                            levelCount = (int)(Math.Log(Convert.ToDouble(c) / Convert.ToDouble(smallSize + 1)) / Math.Log(2.0)) + 1;
                                                            smallSizePlusOne = (smallSize + 1);
                                                            do
                                                            {
                                                                if (compq == 1)
                                                                {
                                                                    // These offsets lay the compact-form arrays (U, VT,
                                                                    // DIFL, DIFR, Z, C, S, POLES, GIVNUM) out in
                                                                    // consecutive column blocks of m, and the integer
                                                                    // arrays (K, GIVPTR, PERM, GIVCOL) in n. Each block
                                                                    // is c entries per column, so the order of these
                                                                    // sums fixes the layout the caller must decode.
                                                                    uStart = 1;
                                                                    vtStart = (smallSize + 1);
                                                                    diflStart = vtStart + smallSizePlusOne;
                                                                    difrStart = diflStart + levelCount;
                                                                    zStart = difrStart + (levelCount * 2);
                                                                    cStart = zStart + levelCount;
                                                                    sStart = cStart + 1;
                                                                    polesStart = sStart + 1;
                                                                    givnumStart = polesStart + (2 * levelCount);
                                                                    kStart = 1;
                                                                    givptrStart = 2;
                                                                    permStart = 3;
                                                                    givcolStart = permStart + levelCount;
                                                                }
                                                            }
                                                            while (false) ;
                                                            // A diagonal entry smaller than eps is replaced by
                                                            // eps with its own sign. This keeps each subproblem
                                                            // nonsingular at a cost below rounding level.
                                                            for (index = 0; index <= c - 1; index++)
                                                            {
                                                                if (lt(Operations<A>.Abs(e[index]), eps)) e[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(eps, e[index]);
                                                            }
                                                            start = 0;
                                                            sqre = 0;
                                                            // The matrix is split wherever an off-diagonal entry
                                                            // is negligible, and each independent block is
                                                            // solved on its own. start marks the first row of
                                                            // the current block.
                                                            for (index = 0; index <= nMinus1 - 1; index++)
                                                            {
                                                                if ((lt(Operations<A>.Abs(f[index]), eps)) || (index + 1 == nMinus1))
                                                                {
                                                                    // Before the last off-diagonal, a block ends just
                                                                    // after index.
                                                                    if (index + 1 < nMinus1)
                                                                    {
                                                                        subSize = index - start + 1;
                                                                    }
                                                                    else
                                                                        do
                                                                        {
                                                                            // At the last off-diagonal, a significant coupling
                                                                            // pulls the final row into the block, so it runs to
                                                                            // c.
                                                                            if (ge(Operations<A>.Abs(f[index]), eps))
                                                                            {
                                                                                subSize = c - start;
                                                                            }
                                                                            else
                                                                                do
                                                                                {
                                                                                    // When the last coupling is negligible, the final
                                                                                    // row is a 1-by-1 block. It is handled inline like
                                                                                    // the n = 1 case: the sign goes into U and the
                                                                                    // absolute value into e.
                                                                                    subSize = index - start + 1;
                                                                                    do
                                                                                    {
                                                                                        if (compq == 2)
                                                                                        {
                                                                                            i[c - 1, c - 1] = ManagedLapack.CopySign<A>(one, e[c - 1]);
                                                                                            k[c - 1, c - 1] = one;
                                                                                        }
                                                                                        else
                                                                                            do
                                                                                            {
                                                                                                if (compq == 1)
                                                                                                {
                                                                                                    m[c + ((qStart - 1) * c) - 1] = ManagedLapack.CopySign<A>(one, e[c - 1]);
                                                                                                    m[(c + ((smallSize + qStart - 1) * c)) - 1] = one;
                                                                                                }
                                                                                            }
                                                                                            while (false) ;
                                                                                    }
                                                                                    while (false) ;
                                                                                    e[c - 1] = Operations<A>.Abs(e[c - 1]);
                                                                                }
                                                                                while (false) ;
                                                                        }
                                                                        while (false) ;
                                                                    do
                                                                    {
                                                                        // sqre is always 0 here, so each block is square.
                                                                        // Explicit vectors go to V and the compact form to
                                                                        // DLASDA, with every output offset by start so that each
                                                                        // block writes into its own rows and columns.
                                                                        if (compq == 2) V(subSize, sqre, e.From(start), f.From(start), i.From(start, start), k.From(start, start), smallSize, q, p.From(workStart), out r);
                                                                        else
                                                                            DLASDA(compq, smallSize, subSize, sqre, e.From(start), f.From(start), m.AsArray2DFrom(start + ((uStart + qStart - 2) * c), c), m.AsArray2DFrom(start + ((vtStart + qStart - 2) * c), c), n.From(start + (kStart * c)), m.AsArray2DFrom(start + ((diflStart + qStart - 2) * c), c), m.AsArray2DFrom(start + ((difrStart + qStart - 2) * c), c), m.AsArray2DFrom(start + ((zStart + qStart - 2) * c), c), m.AsArray2DFrom(start + ((polesStart + qStart - 2) * c), c), n.From(start + (givptrStart * c)), n.AsArray2DFrom(start + (givcolStart * c), c), c, n.AsArray2DFrom(start + (permStart * c), c), m.AsArray2DFrom(start + ((givnumStart + qStart - 2) * c), c), m.From(start + ((cStart + qStart - 2) * c)), m.From(start + ((sStart + qStart - 2) * c)), p.From(workStart), q, out r);
                                                                    }
                                                                    while (false) ;
                                                                    // A failure in any block stops the whole routine,
                                                                    // leaving r set and the values unsorted and
                                                                    // unscaled.
                                                                    if (r != 0) return;
                                                                    // The next block begins right after the split point.
                                                                    start = index + 1;
                                                                }
                                                            }
                                                            // Only the diagonal is scaled back by originalNorm,
                                                            // because the singular values are all that e holds
                                                            // now.
                                                            O('G', 0, 0, one, originalNorm, c, 1, e.AsArray2DFrom(0, c), out scaleInfo);
                                                        }
                                                        while (false) ;
                                                }
                                                while (false) ;
                                            do
                                            {
                                                // Selection sort into decreasing order. For explicit
                                                // vectors the matching U columns and VT rows are
                                                // swapped as well, so that B = U*S*VT still holds.
                                                for (outer = 2; outer <= c; outer++)
                                                {
                                                    index = outer - 2;
                                                    maxIndex = index;
                                                    maxValue = e[index];
                                                    inner = outer - 1;
                                                    while (inner < c)
                                                    {
                                                        if (gt(e[inner], maxValue))
                                                        {
                                                            maxIndex = inner;
                                                            maxValue = e[inner];
                                                        }
                                                        inner = inner + 1;
                                                    }
                                                    do
                                                    {
                                                        if (maxIndex != index)
                                                        {
                                                            e[maxIndex] = e[index];
                                                            e[index] = maxValue;
                                                            do
                                                            {
                                                                // In compact form, swaps are not applied but
                                                                // recorded as a one-based permutation in n. An
                                                                // unchanged position records its own index plus one.
                                                                if (compq == 1) n[index] = maxIndex + 1;
                                                                else
                                                                    do
                                                                    {
                                                                        if (compq == 2)
                                                                        {
                                                                            ops.Swap(c, i.Column(index), i.Column(maxIndex));
                                                                            ops.Swap(c, k.Row(index), k.Row(maxIndex));
                                                                        }
                                                                    }
                                                                    while (false) ;
                                                            }
                                                            while (false) ;
                                                        }
                                                        else
                                                            do
                                                            {
                                                                if (compq == 1) n[index] = index + 1;
                                                            }
                                                            while (false) ;
                                                    }
                                                    while (false) ;
                                                }
                                            }
                                            while (false) ;
                                        }
                                        while (false) ;
                                        do
                                        {
                                            if (compq == 1)
                                            {
                                                do
                                                {
                                                    // The last entry of n records whether the input was
                                                    // upper (1) or lower (0), so the caller knows
                                                    // whether the initial rotations must be replayed.
                                                    if (uplo == 1) n[c - 1] = 1;
                                                    else n[c - 1] = 0;
                                                }
                                                while (false) ;
                                            }
                                        }
                                        while (false) ;
                                        do
                                        {
                                            // For lower input, the rotations saved in p are
                                            // applied to U last. They must come after the sort,
                                            // because the sort has already swapped U columns
                                            // within the rotated basis.
                                            if ((uplo == 2) && (compq == 2)) O(MatrixOperationSide.Left, 'V', 'B', c, c, p.From(0), p.From(c - 1), i);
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
        /// DLABRD: reduces the first nb rows and columns of the m by n matrix a to upper (m &gt;=
        /// n) or lower bidiagonal form by orthogonal transformations Q' A P, and returns the
        /// matrices x (m by nb) and y (n by nb) needed to update the rest as
        /// A := A - V Y' - X U'. d, e get the bidiagonal, tauq and taup the reflector scalars.
        /// </summary>
        public static void DLABRD(int m, int n, int nb, Array2D<A> a, Array1D<A> d, Array1D<A> e, Array1D<A> tauq, Array1D<A> taup, Array2D<A> x, Array2D<A> y)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            if (m <= 0 || n <= 0) return;
            var ops = CoreImplementations<A>.Blas;
            A alpha, t;
            // Indices below are one-based; PanelGemv takes zero-based starts.
            if (m >= n)
            {
                // Reduce to upper bidiagonal form.
                for (int i = 1; i <= nb; i++)
                {
                    // Update a(i:m, i).
                    PanelGemv(false, m - i + 1, i - 1, Operations<A>.Negate(one), a, i - 1, 0, y, i - 1, 0, true, one, a, i - 1, i - 1, false);
                    PanelGemv(false, m - i + 1, i - 1, Operations<A>.Negate(one), x, i - 1, 0, a, 0, i - 1, false, one, a, i - 1, i - 1, false);

                    // The reflector Q(i) that annihilates a(i+1:m, i).
                    alpha = a[i - 1, i - 1];
                    O(m - i + 1, ref alpha, a.ColumnFrom(Math.Min(i + 1, m) - 1, i - 1), out t);
                    a[i - 1, i - 1] = alpha;
                    tauq[i - 1] = t;
                    d[i - 1] = a[i - 1, i - 1];
                    if (i < n)
                    {
                        a[i - 1, i - 1] = one;

                        // y(i+1:n, i).
                        PanelGemv(true, m - i + 1, n - i, one, a, i - 1, i, a, i - 1, i - 1, false, zero, y, i, i - 1, false);
                        PanelGemv(true, m - i + 1, i - 1, one, a, i - 1, 0, a, i - 1, i - 1, false, zero, y, 0, i - 1, false);
                        PanelGemv(false, n - i, i - 1, Operations<A>.Negate(one), y, i, 0, y, 0, i - 1, false, one, y, i, i - 1, false);
                        PanelGemv(true, m - i + 1, i - 1, one, x, i - 1, 0, a, i - 1, i - 1, false, zero, y, 0, i - 1, false);
                        PanelGemv(true, i - 1, n - i, Operations<A>.Negate(one), a, 0, i, y, 0, i - 1, false, one, y, i, i - 1, false);
                        ops.MultiplyInPlace(n - i, tauq[i - 1], y.ColumnFrom(i, i - 1));

                        // Update a(i, i+1:n).
                        PanelGemv(false, n - i, i, Operations<A>.Negate(one), y, i, 0, a, i - 1, 0, true, one, a, i - 1, i, true);
                        PanelGemv(true, i - 1, n - i, Operations<A>.Negate(one), a, 0, i, x, i - 1, 0, true, one, a, i - 1, i, true);

                        // The reflector P(i) that annihilates a(i, i+2:n).
                        alpha = a[i - 1, i];
                        O(n - i, ref alpha, a.RowFrom(i - 1, Math.Min(i + 2, n) - 1), out t);
                        a[i - 1, i] = alpha;
                        taup[i - 1] = t;
                        e[i - 1] = a[i - 1, i];
                        a[i - 1, i] = one;

                        // x(i+1:m, i).
                        PanelGemv(false, m - i, n - i, one, a, i, i, a, i - 1, i, true, zero, x, i, i - 1, false);
                        PanelGemv(true, n - i, i, one, y, i, 0, a, i - 1, i, true, zero, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i, Operations<A>.Negate(one), a, i, 0, x, 0, i - 1, false, one, x, i, i - 1, false);
                        PanelGemv(false, i - 1, n - i, one, a, 0, i, a, i - 1, i, true, zero, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, Operations<A>.Negate(one), x, i, 0, x, 0, i - 1, false, one, x, i, i - 1, false);
                        ops.MultiplyInPlace(m - i, taup[i - 1], x.ColumnFrom(i, i - 1));
                    }
                }
            }
            else
            {
                // Reduce to lower bidiagonal form.
                for (int i = 1; i <= nb; i++)
                {
                    // Update a(i, i:n).
                    PanelGemv(false, n - i + 1, i - 1, Operations<A>.Negate(one), y, i - 1, 0, a, i - 1, 0, true, one, a, i - 1, i - 1, true);
                    PanelGemv(true, i - 1, n - i + 1, Operations<A>.Negate(one), a, 0, i - 1, x, i - 1, 0, true, one, a, i - 1, i - 1, true);

                    // The reflector P(i) that annihilates a(i, i+1:n).
                    alpha = a[i - 1, i - 1];
                    O(n - i + 1, ref alpha, a.RowFrom(i - 1, Math.Min(i + 1, n) - 1), out t);
                    a[i - 1, i - 1] = alpha;
                    taup[i - 1] = t;
                    d[i - 1] = a[i - 1, i - 1];
                    if (i < m)
                    {
                        a[i - 1, i - 1] = one;

                        // x(i+1:m, i).
                        PanelGemv(false, m - i, n - i + 1, one, a, i, i - 1, a, i - 1, i - 1, true, zero, x, i, i - 1, false);
                        PanelGemv(true, n - i + 1, i - 1, one, y, i - 1, 0, a, i - 1, i - 1, true, zero, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, Operations<A>.Negate(one), a, i, 0, x, 0, i - 1, false, one, x, i, i - 1, false);
                        PanelGemv(false, i - 1, n - i + 1, one, a, 0, i - 1, a, i - 1, i - 1, true, zero, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, Operations<A>.Negate(one), x, i, 0, x, 0, i - 1, false, one, x, i, i - 1, false);
                        ops.MultiplyInPlace(m - i, taup[i - 1], x.ColumnFrom(i, i - 1));

                        // Update a(i+1:m, i).
                        PanelGemv(false, m - i, i - 1, Operations<A>.Negate(one), a, i, 0, y, i - 1, 0, true, one, a, i, i - 1, false);
                        PanelGemv(false, m - i, i, Operations<A>.Negate(one), x, i, 0, a, 0, i - 1, false, one, a, i, i - 1, false);

                        // The reflector Q(i) that annihilates a(i+2:m, i).
                        alpha = a[i, i - 1];
                        O(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, m) - 1, i - 1), out t);
                        a[i, i - 1] = alpha;
                        tauq[i - 1] = t;
                        e[i - 1] = a[i, i - 1];
                        a[i, i - 1] = one;

                        // y(i+1:n, i).
                        PanelGemv(true, m - i, n - i, one, a, i, i, a, i, i - 1, false, zero, y, i, i - 1, false);
                        PanelGemv(true, m - i, i - 1, one, a, i, 0, a, i, i - 1, false, zero, y, 0, i - 1, false);
                        PanelGemv(false, n - i, i - 1, Operations<A>.Negate(one), y, i, 0, y, 0, i - 1, false, one, y, i, i - 1, false);
                        PanelGemv(true, m - i, i, one, x, i, 0, a, i, i - 1, false, zero, y, 0, i - 1, false);
                        PanelGemv(true, i, n - i, Operations<A>.Negate(one), a, 0, i, y, 0, i - 1, false, one, y, i, i - 1, false);
                        ops.MultiplyInPlace(n - i, tauq[i - 1], y.ColumnFrom(i, i - 1));
                    }
                }
            }
        }

        /// <summary>
        /// DLASDA: the divide and conquer SVD of an n by (n + sqre) upper bidiagonal matrix in
        /// compact form (icompq 1: u, vt, k, difl, difr, z, poles, givptr, givcol, perm, givnum,
        /// c and s keep what DLASD0's callers need to apply the vectors; icompq 0: singular
        /// values only). Leaves of at most smlsiz rows are solved by DLASDQ and merged bottom-up
        /// by DLASD6.
        /// </summary>
        public static void DLASDA(int icompq, int smlsiz, int n, int sqre, Array1D<A> d, Array1D<A> e, Array2D<A> u, Array2D<A> vt, Array1D<int> k, Array2D<A> difl, Array2D<A> difr, Array2D<A> z, Array2D<A> poles, Array1D<int> givptr, Array2D<int> givcol, int ldgcol, Array2D<int> perm, Array2D<A> givnum, Array1D<A> c, Array1D<A> s, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            int ldu = u.LeadingDimension;
            if (icompq < 0 || icompq > 1)
                info = -1;
            else if (smlsiz < 3)
                info = -2;
            else if (n < 0)
                info = -3;
            else if (sqre < 0 || sqre > 1)
                info = -4;
            else if (ldu < n + sqre)
                info = -8;
            else if (ldgcol < n)
                info = -17;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASDA", -info);
                return;
            }
            int m = n + sqre;

            // A small matrix goes to DLASDQ directly.
            if (n <= smlsiz)
            {
                if (icompq == 0)
                    O(MatrixTriangle.Upper, sqre, n, 0, 0, 0, d, e, vt, u, u, work, out info);
                else
                    O(MatrixTriangle.Upper, sqre, n, m, n, 0, d, e, vt, u, u, work, out info);
                return;
            }

            // Book-keeping and the computation tree; offsets below are one-based as in LAPACK.
            int inode = 1;
            int ndiml = inode + n;
            int ndimr = ndiml + n;
            int idxq = ndimr + n;
            int iwk = idxq + n;
            int ncc = 0;
            int nru = 0;
            int smlszp = smlsiz + 1;
            int vf = 1;
            int vl = vf + m;
            int nwork1 = vl + m;
            int nwork2 = nwork1 + smlszp * smlszp;
            O(n, out int nlvl, out int nd, iwork.From(inode - 1), iwork.From(ndiml - 1), iwork.From(ndimr - 1), smlsiz);

            // The leaves are solved by DLASDQ.
            int ndb1 = (nd + 1) / 2;
            for (int i = ndb1; i <= nd; i++)
            {
                // ic: centre row of the node; nl, nr: rows of the left and right subproblems;
                // nlf, nrf: their first rows.
                int i1 = i - 1;
                int ic = iwork[inode + i1 - 1];
                int nl = iwork[ndiml + i1 - 1];
                int nlp1 = nl + 1;
                int nr = iwork[ndimr + i1 - 1];
                int nlf = ic - nl;
                int nrf = ic + 1;
                int idxqi = idxq + nlf - 2;
                int vfi = vf + nlf - 1;
                int vli = vl + nlf - 1;
                int sqrei = 1;
                if (icompq == 0)
                {
                    O(MatrixTriangle.Both, nlp1, nlp1, zero, one, work.AsArray2DFrom(nwork1 - 1, smlszp));
                    O(MatrixTriangle.Upper, sqrei, nl, nlp1, nru, ncc, d.From(nlf - 1), e.From(nlf - 1), work.AsArray2DFrom(nwork1 - 1, smlszp), work.AsArray2DFrom(nwork2 - 1, nl), work.AsArray2DFrom(nwork2 - 1, nl), work.From(nwork2 - 1), out info);
                    int itemp = nwork1 + nl * smlszp;
                    for (int j = 0; j < nlp1; j++)
                    {
                        work[vfi - 1 + j] = work[nwork1 - 1 + j];
                        work[vli - 1 + j] = work[itemp - 1 + j];
                    }
                }
                else
                {
                    O(MatrixTriangle.Both, nl, nl, zero, one, u.From(nlf - 1, 0));
                    O(MatrixTriangle.Both, nlp1, nlp1, zero, one, vt.From(nlf - 1, 0));
                    O(MatrixTriangle.Upper, sqrei, nl, nlp1, nl, ncc, d.From(nlf - 1), e.From(nlf - 1), vt.From(nlf - 1, 0), u.From(nlf - 1, 0), u.From(nlf - 1, 0), work.From(nwork1 - 1), out info);
                    for (int j = 0; j < nlp1; j++)
                    {
                        work[vfi - 1 + j] = vt[nlf - 1 + j, 0];
                        work[vli - 1 + j] = vt[nlf - 1 + j, nlp1 - 1];
                    }
                }
                if (info != 0) return;
                for (int j = 1; j <= nl; j++)
                    iwork[idxqi + j - 1] = j;
                if (i == nd && sqre == 0)
                    sqrei = 0;
                else
                    sqrei = 1;
                idxqi = idxqi + nlp1;
                vfi = vfi + nlp1;
                vli = vli + nlp1;
                int nrp1 = nr + sqrei;
                if (icompq == 0)
                {
                    O(MatrixTriangle.Both, nrp1, nrp1, zero, one, work.AsArray2DFrom(nwork1 - 1, smlszp));
                    O(MatrixTriangle.Upper, sqrei, nr, nrp1, nru, ncc, d.From(nrf - 1), e.From(nrf - 1), work.AsArray2DFrom(nwork1 - 1, smlszp), work.AsArray2DFrom(nwork2 - 1, nr), work.AsArray2DFrom(nwork2 - 1, nr), work.From(nwork2 - 1), out info);
                    int itemp = nwork1 + (nrp1 - 1) * smlszp;
                    for (int j = 0; j < nrp1; j++)
                    {
                        work[vfi - 1 + j] = work[nwork1 - 1 + j];
                        work[vli - 1 + j] = work[itemp - 1 + j];
                    }
                }
                else
                {
                    O(MatrixTriangle.Both, nr, nr, zero, one, u.From(nrf - 1, 0));
                    O(MatrixTriangle.Both, nrp1, nrp1, zero, one, vt.From(nrf - 1, 0));
                    O(MatrixTriangle.Upper, sqrei, nr, nrp1, nr, ncc, d.From(nrf - 1), e.From(nrf - 1), vt.From(nrf - 1, 0), u.From(nrf - 1, 0), u.From(nrf - 1, 0), work.From(nwork1 - 1), out info);
                    for (int j = 0; j < nrp1; j++)
                    {
                        work[vfi - 1 + j] = vt[nrf - 1 + j, 0];
                        work[vli - 1 + j] = vt[nrf - 1 + j, nrp1 - 1];
                    }
                }
                if (info != 0) return;
                for (int j = 1; j <= nr; j++)
                    iwork[idxqi + j - 1] = j;
            }

            // Conquer each subproblem bottom-up.
            int jj = 1 << nlvl;
            for (int lvl = nlvl; lvl >= 1; lvl--)
            {
                int lvl2 = lvl * 2 - 1;
                // The first node lf and last node ll on level lvl.
                int lf, ll;
                if (lvl == 1)
                {
                    lf = 1;
                    ll = 1;
                }
                else
                {
                    lf = 1 << (lvl - 1);
                    ll = 2 * lf - 1;
                }
                for (int i = lf; i <= ll; i++)
                {
                    int im1 = i - 1;
                    int ic = iwork[inode + im1 - 1];
                    int nl = iwork[ndiml + im1 - 1];
                    int nr = iwork[ndimr + im1 - 1];
                    int nlf = ic - nl;
                    int sqrei = i == ll ? sqre : 1;
                    int vfi = vf + nlf - 1;
                    int vli = vl + nlf - 1;
                    int idxqi = idxq + nlf - 1;
                    A alpha = d[ic - 1];
                    A beta = e[ic - 1];
                    int gp, kk;
                    A cc, ss;
                    if (icompq == 0)
                    {
                        DLASD6(icompq, nl, nr, sqrei, d.From(nlf - 1), work.From(vfi - 1), work.From(vli - 1), ref alpha, ref beta, iwork.From(idxqi - 1), perm.Column(0), out gp, givcol, ldgcol, givnum, ldu, poles, difl.Column(0), difr.Column(0), z.Column(0), out kk, out cc, out ss, work.From(nwork1 - 1), iwork.From(iwk - 1), out info);
                        givptr[0] = gp;
                        k[0] = kk;
                        c[0] = cc;
                        s[0] = ss;
                    }
                    else
                    {
                        jj = jj - 1;
                        DLASD6(icompq, nl, nr, sqrei, d.From(nlf - 1), work.From(vfi - 1), work.From(vli - 1), ref alpha, ref beta, iwork.From(idxqi - 1), perm.ColumnFrom(nlf - 1, lvl - 1), out gp, givcol.From(nlf - 1, lvl2 - 1), ldgcol, givnum.From(nlf - 1, lvl2 - 1), ldu, poles.From(nlf - 1, lvl2 - 1), difl.ColumnFrom(nlf - 1, lvl - 1), difr.ColumnFrom(nlf - 1, lvl2 - 1), z.ColumnFrom(nlf - 1, lvl - 1), out kk, out cc, out ss, work.From(nwork1 - 1), iwork.From(iwk - 1), out info);
                        givptr[jj - 1] = gp;
                        k[jj - 1] = kk;
                        c[jj - 1] = cc;
                        s[jj - 1] = ss;
                    }
                    if (info != 0) return;
                }
            }
        }
    }
}
