using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The real singular value decomposition driver DGESDD, with DORGBR and (GenericLapackRoutines' generic forms
    /// for double) DORGL2 and DORGLQ.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DORGBR: generates the orthogonal matrix Q (vect 'Q', m by n, from the k reflectors of
        /// DGEBRD's columns) or P' (vect 'P', m by n, from its rows) of the bidiagonal reduction
        /// A = Q B P', overwriting a with it.
        /// </summary>
        public static void DORGBR(char vect, int m, int n, int k, Array2D<double> a, Array1D<double> tau, Array1D<double> work,
            int lwork, out int info)
        {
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORGBR", -info);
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
                        a[0, j] = 0.0;
                        for (int i = j + 1; i < m; i++)
                            a[i, j] = a[i, j - 1];
                    }
                    a[0, 0] = 1.0;
                    for (int i = 1; i < m; i++)
                        a[i, 0] = 0.0;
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
                    a[0, 0] = 1.0;
                    for (int i = 1; i < n; i++)
                        a[i, 0] = 0.0;
                    for (int j = 1; j < n; j++)
                    {
                        for (int i = j - 1; i >= 1; i--)
                            a[i, j] = a[i - 1, j];
                        a[0, j] = 0.0;
                    }
                    if (n > 1)
                        DORGLQ(n - 1, n - 1, n - 1, a.From(1, 1), tau, work, lwork, out info);
                }
            }
        }

        /// <summary>
        /// DGESDD: the singular value decomposition A = U S V' of the m by n matrix a, through
        /// the bidiagonal reduction (DGEBRD), the divide and conquer SVD of the bidiagonal
        /// matrix (DBDSDC) and the back transformation by Q and P (DORGBR). jobz 'N' gives the
        /// singular values only; 'A' all m columns of U and n rows of V'; 'S' the first min(m, n)
        /// of each; 'O' the same, with U (m &gt;= n) or V' (m &lt; n) written over a. s returns
        /// the singular values in decreasing order. lwork -1 only returns the workspace size in
        /// work[0]; iwork holds 8 min(m, n) entries. info &gt; 0: DBDSDC did not converge.
        /// </summary>
        public static void Dgesdd(char jobz, int m, int n, Array2D<double> a, Array1D<double> s, Array2D<double> u,
            Array2D<double> vt, Array1D<double> work, int lwork, Array1D<int> iwork, out int info)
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

            // Workspace: the reduction, the bidiagonal SVD and the generated Q and P'.
            int nb = Math.Max(1, Ilaenv(1, "DGEBRD", " ", m, n, -1, -1));
            int minwrk = wntqn ? 3 * minmn + Math.Max(Math.Max(m, n), 7 * minmn) : 3 * minmn + Math.Max(Math.Max(m, n), 4 * minmn * minmn + 4 * minmn);
            int maxwrk = Math.Max(minwrk, 3 * minmn + (m + n) * nb);
            if (info == 0)
            {
                work[0] = maxwrk;
                if (lwork < minwrk && !lquery)
                    info = -12;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DGESDD", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            var e = new Array1D<double>(Math.Max(1, minmn));
            var tauq = new Array1D<double>(Math.Max(1, minmn));
            var taup = new Array1D<double>(Math.Max(1, minmn));
            int lwrk = Math.Max(1, (m + n) * nb);
            var wrk = new Array1D<double>(lwrk);

            // Scale a when its largest entry lies outside the safe range.
            double eps = DLAMCH('P');
            double smlnum = Math.Sqrt(DLAMCH('S')) / eps;
            double bignum = 1.0 / smlnum;
            double anrm = DLANGE(MatrixNorm.Maximum, m, n, a, wrk);
            int iscl = 0;
            if (anrm > 0.0 && anrm < smlnum)
            {
                iscl = 1;
                O('G', 0, 0, anrm, smlnum, m, n, a, out int ierr);
            }
            else if (anrm > bignum)
            {
                iscl = 1;
                O('G', 0, 0, anrm, bignum, m, n, a, out int ierr);
            }

            // Reduce to bidiagonal form: upper for m &gt;= n, lower otherwise.
            O(m, n, a, s, e, tauq, taup, wrk, lwrk, out int iinfo);
            MatrixTriangle uplo = m >= n ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            var bdwork = new Array1D<double>(Math.Max(1, 3 * minmn * minmn + 4 * minmn));

            if (wntqn)
            {
                DBDSDC(uplo, 'N', minmn, s, e, new Array2D<double>(1, 1), new Array2D<double>(1, 1), new Array1D<double>(1),
                    new Array1D<int>(1), bdwork, iwork, out info);
            }
            else
            {
                // The singular vectors of the bidiagonal matrix.
                var ub = new Array2D<double>(minmn, minmn);
                var vtb = new Array2D<double>(minmn, minmn);
                DBDSDC(uplo, 'I', minmn, s, e, ub, vtb, new Array1D<double>(1), new Array1D<int>(1), bdwork, iwork, out info);
                if (info == 0)
                {
                    int ucols = wntqa ? m : minmn;
                    int vtrows = wntqa ? n : minmn;

                    // Q (m by ucols) and P' (vtrows by n) from the reflectors left in a.
                    var q = new Array2D<double>(m, Math.Max(m, n));
                    V(MatrixTriangle.Both, m, n, a, q);
                    DORGBR('Q', m, ucols, n, q, tauq, wrk, lwrk, out iinfo);
                    var pt = new Array2D<double>(Math.Max(vtrows, m), n);
                    V(MatrixTriangle.Both, m, n, a, pt);
                    DORGBR('P', vtrows, n, m, pt, taup, wrk, lwrk, out iinfo);

                    // U = Q diag(Ub, I) and V' = diag(Vb', I) P'.
                    var uOut = wntqo && m >= n ? a : u;
                    var vtOut = wntqo && m < n ? a : vt;
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m, minmn, minmn, 1.0, q, ub, 0.0, uOut);
                    for (int j = minmn; j < ucols; j++)
                        for (int i = 0; i < m; i++)
                            uOut[i, j] = q[i, j];
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, minmn, n, minmn, 1.0, vtb, pt, 0.0, vtOut);
                    for (int i = minmn; i < vtrows; i++)
                        for (int j = 0; j < n; j++)
                            vtOut[i, j] = pt[i, j];
                }
            }

            // Undo the scaling.
            if (iscl == 1)
            {
                if (anrm > bignum)
                    O('G', 0, 0, bignum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out int ierr);
                if (anrm < smlnum)
                    O('G', 0, 0, smlnum, anrm, minmn, 1, s.AsArray2DFrom(0, minmn), out int ierr);
            }
            work[0] = maxwrk;
        }

        /// <summary>
        /// DORGL2 generates an m by n real matrix Q with orthonormal rows,
        /// defined as the first m rows of a product of k elementary
        /// reflectors of order n, as returned by DGELQF (unblocked code).
        /// </summary>
        public static void DORGL2(int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array1D<double> WORK, out int INFO)
        {
            INFO = 0;
            int I;
            int J;
            int LDA = A.LeadingDimension;
            Array1D<double> COLUMN;
            ArraySlice<double> ROW;

            // Test the input arguments
            if (M < 0)
                INFO = -1;
            else if (N < M)
                INFO = -2;
            else if ((K < 0) || (K > M))
                INFO = -3;
            else if (LDA < Math.Max(1, M))
                INFO = -5;

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORGL2", -INFO);
                return;
            }

            // Quick return if possible
            if (M <= 0)
                return;

            // Rows K..M-1 have no reflector, so they start as unit rows. The diagonal one is
            // placed only where column J lies in that row range.
            if (K < M)
            {
                // Initialise rows k+1:m to rows of the unit matrix
                for (J = 0; J < N; J++)
                {
                    COLUMN = A.Column(J);
                    ArrayKernels.O<double>(M - K, 0.0, COLUMN.From(K));
                    if ((J + 1 > K) && (J < M))
                        A[J, J] = 1.0;
                }
            }

            for (I = K - 1; I >= 0; I--)
            {
                ROW = A.Row(I);

                // Apply H(i) to A(i:m,i:n) from the right
                if (I + 1 < N)
                {
                    if (I + 1 < M)
                    {
                        A[I, I] = 1.0;
                        DLARF(MatrixOperationSide.Right, M - I - 1, N - I, A.RowFrom(I, I), TAU[I], A.From(I + 1, I), WORK);
                    }
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(N - I - 1, (-TAU[I]), A.RowFrom(I, I + 1));
                }
                A[I, I] = (1.0 - TAU[I]);

                // Set A(i,1:i-1) to zero
                ArrayKernels.O<double>(I, 0.0, ROW);
            }
        }

        /// <summary>
        /// DORGLQ generates an M-by-N real matrix Q with orthonormal rows,
        /// defined as the first M rows of a product of K elementary
        /// reflectors of order N, as returned by DGELQF.
        /// </summary>
        public static void DORGLQ(int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array1D<double> WORK, int LWORK, out int INFO)
        {
            INFO = 0;
            bool LQUERY;
            int I;
            int IB;
            int IINFO;
            int IWS;
            int J;
            int KI = 0;
            int KK;
            int LDWORK = 0;
            int LWKOPT;
            int NB;
            int NBMIN;
            int NX;
            int LDA = A.LeadingDimension;
            Array1D<double> COLUMN;

            // Workspace scales with M here, not N, because the reflectors are applied from the
            // right to M rows.
            NB = Ilaenv(1, "DORGLQ", " ", M, N, K, -1);
            LWKOPT = Math.Max(1, M) * NB;
            WORK[0] = ((double)(LWKOPT));
            LQUERY = LWORK == -1;

            // Test the input arguments
            if (M < 0)
                INFO = -1;
            else if (N < M)
                INFO = -2;
            else if ((K < 0) || (K > M))
                INFO = -3;
            else if (LDA < Math.Max(1, M))
                INFO = -5;
            else if ((LWORK < Math.Max(1, M)) && !LQUERY)
                INFO = -8;

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORGLQ", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (M <= 0)
            {
                WORK[0] = ((double)(1));
                return;
            }

            NBMIN = 2;
            NX = 0;
            IWS = M;
            if ((NB > 1) && (NB < K))
            {
                // Determine when to cross over from blocked to unblocked code.
                NX = Math.Max(0, Ilaenv(3, "DORGLQ", " ", M, N, K, -1));
                if (NX < K)
                {
                    // Determine if workspace is large enough for blocked code.
                    LDWORK = M;
                    IWS = LDWORK * NB;
                    if (LWORK < IWS)
                    {
                        // Reduce NB and determine the minimum value of NB.
                        NB = LWORK / LDWORK;
                        NBMIN = Math.Max(2, Ilaenv(2, "DORGLQ", " ", M, N, K, -1));
                    }
                }
            }

            // The same crossover rule as the QR variant. For example, K = 10, NX = 2 and NB = 4
            // give KI = 4 and KK = 8.
            if ((NB >= NBMIN) && (NB < K) && (NX < K))
            {
                // Use blocked code after the last block.
                // The first kk rows are handled by the block method.
                KI = (K - NX - 1) / NB * NB;
                KK = Math.Min(K, KI + NB);

                // Set A(kk+1:m,1:kk) to zero.
                for (J = 0; J < KK; J++)
                {
                    COLUMN = A.Column(J);
                    ArrayKernels.O<double>(M - KK, 0.0, COLUMN.From(KK));
                }
            }
            else
            {
                KK = 0;
            }

            // Use unblocked code for the last or only block.
            if (KK < M)
                DORGL2(M - KK, N - KK, K - KK, A.From(KK, KK), TAU.From(KK), WORK, out IINFO);

            if (KK > 0)
            {
                // Use blocked code
                for (I = KI; I >= 0; I -= NB)
                {
                    IB = Math.Min(NB, K - I);
                    if (I + IB < M)
                    {
                        // Form the triangular factor of the block reflector
                        DLARFT('F', 'R', N - I, IB, A.From(I, I), TAU.From(I), WORK.AsArray2DFrom(0, LDWORK));

                        // Apply H' to A(i+ib:m,i:n) from the right
                        V(MatrixOperationSide.Right, TransposeOperation.Transpose, 'F', 'R', M - I - IB, N - I, IB, A.From(I, I),
                            WORK.AsArray2DFrom(0, LDWORK), A.From(I + IB, I), WORK.AsArray2DFrom(IB, LDWORK));
                    }

                    // Apply H' to columns i:n of current block
                    DORGL2(IB, N - I, IB, A.From(I, I), TAU.From(I), WORK, out IINFO);

                    // Set columns 1:i-1 of current block to zero
                    for (J = 0; J < I; J++)
                    {
                        COLUMN = A.Column(J);
                        ArrayKernels.O<double>(IB, 0.0, COLUMN.From(I));
                    }
                }
            }

            // IWS is the size actually used; it differs from LWKOPT when blocking is skipped or NB
            // was reduced.
            WORK[0] = ((double)(IWS));
        }
    }
}
