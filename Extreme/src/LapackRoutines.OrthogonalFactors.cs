using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The double forms of the orthogonal-factor routines DORM2R, DORMQR, DORG2R, DORGQR and
    /// DORGHR that the LapackRoutines drivers call by name (DGEQP3, DGEEV, the QR multiply).
    /// </summary>
    internal partial class LapackRoutines
    {
        #region DORM2R
        /// <summary>
        /// DORM2R overwrites the general real m by n matrix C with
        ///
        ///       Q *  C  if SIDE = 'L' and TRANS = 'N', or
        ///
        ///       Q' * C  if SIDE = 'L' and TRANS = 'T', or
        ///
        ///       C * Q   if SIDE = 'R' and TRANS = 'N', or
        ///
        ///       C * Q'  if SIDE = 'R' and TRANS = 'T',
        ///
        /// where Q is a real orthogonal matrix defined as the product of k
        /// elementary reflectors
        ///
        ///       Q = H(1) H(2) . . . H(k)
        ///
        /// as returned by DGEQRF. Q is of order m if SIDE = 'L' and of order n
        /// if SIDE = 'R'.
        /// </summary>
        /// <param name="SIDE">
        /// = 'L': apply Q or Q' from the Left
        /// = 'R': apply Q or Q' from the Right
        /// </param>
        /// <param name="TRANS">
        /// = 'N': apply Q  (No transpose)
        /// = 'T': apply Q' (Transpose)
        /// </param>
        /// <param name="M">
        /// The number of rows of the matrix C. M >= 0.
        /// </param>
        /// <param name="N">
        /// The number of columns of the matrix C. N >= 0.
        /// </param>
        /// <param name="K">
        /// The number of elementary reflectors whose product defines
        /// the matrix Q.
        /// If SIDE = 'L', M >= K >= 0;
        /// if SIDE = 'R', N >= K >= 0.
        /// </param>
        /// <param name="A">
        /// The i-th column must contain the vector which defines the
        /// elementary reflector H(i), for i = 1,2,...,k, as returned by
        /// DGEQRF in the first k columns of its array argument A.
        /// </param>
        /// <param name="TAU">
        /// TAU(i) must contain the scalar factor of the elementary
        /// reflector H(i), as returned by DGEQRF.
        /// </param>
        /// <param name="C">
        /// On entry, the m by n matrix C.
        /// On exit, C is overwritten by Q*C or Q'*C or C*Q' or C*Q.
        /// </param>
        /// <param name="WORK">
        /// The dimension of array WORK must be at least
        /// max(1,N) if SIDE = 'L', and at least max(1,M) if SIDE = 'R'.
        /// </param>
        /// <param name="INFO">
        /// = 0: successful exit
        /// </param>
        public static void DORM2R(MatrixOperationSide SIDE, TransposeOperation TRANS, int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array2D<double> C, Array1D<double> WORK, out int INFO)
        {
            // INFO is zero on every exit that does not report a bad argument; the INFO = 0 further
            // down repeats this.
            INFO = 0;
            bool NOTRAN;
            bool LEFT;
            int I;
            int I1;
            int I2;
            int I3;
            int IC = 0;
            int JC = 0;
            int MI = 0;
            int NI = 0;
            int NQ;
            double AII = 0.0;
            int LDA = A.LeadingDimension;
            int LDC = C.LeadingDimension;
            INFO = 0;

            // Test the input arguments
            LEFT = SIDE == MatrixOperationSide.Left;
            NOTRAN = TRANS == TransposeOperation.None;

            // NQ is the order of Q
            if (LEFT == true)
                NQ = M;
            else
                NQ = N;
            // Argument checks are nested so that only the first failing argument is reported. Its
            // negated position is the error code; A is argument 7 and C is argument 10.
            if ((LEFT != true) && (SIDE != MatrixOperationSide.Right))
                INFO = -1;
            else
            {
                if ((NOTRAN != true) && (TRANS != TransposeOperation.Transpose))
                    INFO = -2;
                else
                {
                    if (M < 0)
                        INFO = -3;
                    else
                    {
                        if (N < 0)
                            INFO = -4;
                        else
                        {
                            // K may not exceed the order of Q, because each reflector H(i) starts
                            // at row or column i of C.
                            if ((K < 0) || (K > NQ))
                                INFO = -5;
                            else
                            {
                                if (LDA < Math.Max(1, NQ))
                                    INFO = -7;
                                else
                                {
                                    if (LDC < Math.Max(1, M))
                                        INFO = -10;
                                }
                            }
                        }
                    }
                }
            }
            if (INFO != 0)
            {
                // The error is reported with a positive argument index, and the routine then
                // returns with C left unchanged.
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORM2R", -INFO);
                return;
            }

            // Quick return if possible

            if (((M == 0) || (N == 0)) || (K == 0))
            {
                return;
            }

            // Q*C and C*Q' apply the reflectors backward from H(k); Q'*C and C*Q apply them
            // forward from H(1). With K = 3, the forward order is I = 0,1,2 and the backward order
            // is I = 2,1,0.
            if (LEFT != NOTRAN)
            {
                I1 = 0;
                I2 = K;
                I3 = 1;
            }
            else
            {
                I1 = K - 1;
                // I2 = 1 makes the loop stop after I = 0, because the loop test uses I2 - 1.
                I2 = 1;
                I3 = -1;
            }

            // Only one of the two sizes changes per reflector. The other is set once here: all N
            // columns when applying from the left, all M rows when applying from the right.
            if (LEFT == true)
            {
                NI = N;
                JC = 0;
            }
            else
            {
                MI = M;
                IC = 0;
            }

            for (I = I1; I3 > 0 ? I <= I2 - 1 : I >= I2 - 1; I += I3)
            {
                if (LEFT == true)
                {
                    // H(i) is applied to C(i:m,1:n)
                    MI = M - I;
                    IC = I;
                }
                else
                {
                    // H(i) is applied to C(1:m,i:n)
                    NI = N - I;
                    JC = I;
                }

                // Apply H(i)
                AII = A[I, I];
                // The reflector vector has an implicit unit leading entry, but A(I,I) holds the R
                // diagonal. The entry is set to one for the call and then restored.
                A[I, I] = 1.0;

                // WORK takes N entries when applying from the left and M when applying from the
                // right. That is the minimum size stated for WORK.
                DLARF(SIDE, MI, NI, (ArraySlice<double>)A.ColumnFrom(I, I), TAU[I], C.From(IC, JC), WORK);

                // This restore must follow the call, or the R factor stored in A would be
                // corrupted.
                A[I, I] = AII; // Restore A(I,I) to AII
            }
        }
        #endregion

        #region DORMQR
        /// <summary>
        /// DORMQR overwrites the general real M-by-N matrix C with
        ///
        /// SIDE = 'L'     SIDE = 'R'
        /// TRANS = 'N':      Q * C          C * Q
        /// TRANS = 'T':      Q**T * C       C * Q**T
        /// 
        /// where Q is a real orthogonal matrix defined as the product of k
        /// elementary reflectors
        /// 
        /// Q = H(1) H(2) . . . H(k)
        /// 
        /// as returned by DGEQRF. Q is of order M if SIDE = 'L' and of order N
        /// if SIDE = 'R'.
        /// </summary>
        /// <param name="SIDE">
        /// = 'L': apply Q or Q**T from the Left
        /// = 'R': apply Q or Q**T from the Right
        /// </param>
        /// <param name="TRANS">
        /// = 'N':  No transpose, apply Q;
        /// = 'T':  Transpose, apply Q**T.
        /// </param>
        /// <param name="M">
        /// The number of rows of the matrix C. M >= 0.
        /// </param>
        /// <param name="N">
        /// The number of columns of the matrix C. N >= 0.
        /// </param>
        /// <param name="K">
        /// The number of elementary reflectors whose product defines
        /// the matrix Q.
        /// If SIDE = 'L', M >= K >= 0;
        /// if SIDE = 'R', N >= K >= 0.
        /// </param>
        /// <param name="A">
        /// The i-th column must contain the vector which defines the
        /// elementary reflector H(i), for i = 1,2,...,k, as returned by
        /// DGEQRF in the first k columns of its array argument A.
        /// </param>
        /// <param name="TAU">
        /// TAU(i) must contain the scalar factor of the elementary
        /// reflector H(i), as returned by DGEQRF.
        /// </param>
        /// <param name="C">
        /// On entry, the M-by-N matrix C.
        /// On exit, C is overwritten by Q*C or Q**T*C or C*Q**T or C*Q.
        /// </param>
        /// <param name="WORK">
        /// On exit, if INFO = 0, WORK(1) returns the optimal LWORK.
        /// </param>
        /// <param name="LWORK">
        /// The dimension of the array WORK.
        /// If SIDE = 'L', LWORK >= max(1,N);
        /// if SIDE = 'R', LWORK >= max(1,M).
        /// For optimum performance LWORK >= N*NB if SIDE = 'L', and
        /// LWORK >= M*NB if SIDE = 'R', where NB is the optimal
        /// blocksize.
        /// 
        /// If LWORK = -1, then a workspace query is assumed; the routine
        /// only calculates the optimal size of the WORK array, returns
        /// this value as the first entry of the WORK array, and no error
        /// message related to LWORK is issued.
        /// </param>
        /// <param name="INFO">
        /// = 0:  successful exit
        /// </param>
        public static void DORMQR(MatrixOperationSide SIDE, TransposeOperation TRANS, int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array2D<double> C, Array1D<double> WORK, int LWORK, out int INFO)
        {
            INFO = 0;
            bool APPLYLEFT;
            bool NOTRAN;
            bool LQUERY;
            int NQ;
            int NW;
            int I;
            int I1;
            int I2;
            int I3;
            int IB;
            int NB = 0;
            int NBMIN;
            int IINFO = 0;
            int IWS;
            int LDWORK;
            int LWKOPT = 0;
            int NI = 0;
            int IC = 0, JC = 0;
            int MI = 0;
            // The T factor buffer is 65 by 64. NB is capped at 64 below, so an IB-by-IB triangular
            // factor always fits.
            Array2D<double> TMATRIX = new Array2D<double>(65, 64);

            int LDA = A.LeadingDimension;
            int LDC = C.LeadingDimension;

            INFO = 0;
            APPLYLEFT = SIDE == MatrixOperationSide.Left;
            NOTRAN = TRANS == TransposeOperation.None;
            // LWORK = -1 is a workspace query: only WORK[0] is set, and the LWORK size check is
            // skipped.
            LQUERY = LWORK == -1;

            // NQ is the order of Q and NW is the minimum dimension of WORK
            if (APPLYLEFT == true)
            {
                NQ = M;
                NW = N;
            }
            else
            {
                NQ = N;
                NW = M;
            }
            if ((APPLYLEFT != true) && (SIDE != MatrixOperationSide.Right))
                INFO = -1;
            else
            {
                if ((NOTRAN != true) && (TRANS != TransposeOperation.Transpose))
                    INFO = -2;
                else
                {
                    if (M < 0)
                        INFO = -3;
                    else
                    {
                        if (N < 0)
                            INFO = -4;
                        else
                        {
                            if ((K < 0) || (K > NQ))
                                INFO = -5;
                            else
                            {
                                if (LDA < Math.Max(1, NQ))
                                    INFO = -7;
                                else
                                {
                                    if (LDC < Math.Max(1, M))
                                        INFO = -10;
                                    else
                                    {
                                        // A short LWORK counts as an error only when this is not a
                                        // workspace query.
                                        if ((LWORK < Math.Max(1, NW)) && (LQUERY == false))
                                            INFO = -12;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // The optimal size is written to WORK[0] before the error return and before the query
            // return. For example, with NW = 100 and NB = 32, WORK[0] becomes 3200.
            if (INFO == 0)
            {
                // Determine the block size.
                NB = Math.Min(64, Ilaenv(1, "DORMQR",
                          ManagedLapack.ToLapackChar(SIDE).ToString() +
                          ManagedLapack.ToLapackChar(TRANS).ToString(), M, N, K, -1));
                LWKOPT = Math.Max(1, NW) * NB;
                WORK[0] = (double)(LWKOPT);
            }

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORMQR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if ((M == 0) || (N == 0) || (K == 0))
            {
                // Nothing is applied on empty input, so the reported workspace size is 1.
                WORK[0] = (double)(1);
                return;
            }
            else
            {
                NBMIN = 2;
                LDWORK = NW;

                if ((NB > 1) && (NB < K))
                {
                    // The blocked path needs NW*NB workspace. When the workspace is smaller, NB
                    // shrinks to what fits; if that falls below NBMIN, the unblocked code is used
                    // instead.
                    IWS = NW * NB;
                    if (LWORK < IWS)
                    {
                        // Integer division rounds down. For example, LWORK = 250 with LDWORK = 100
                        // gives NB = 2.
                        NB = LWORK / LDWORK;
                        NBMIN = Math.Max(2, Ilaenv(2, "DORMQR",
                                        ManagedLapack.ToLapackChar(SIDE).ToString() +
                                        ManagedLapack.ToLapackChar(TRANS).ToString(), M, N, K, -1));
                    }
                }
                else
                {
                    IWS = NW;
                }

                // When NB >= K there is a single block, so the unblocked loop is used.
                if ((NB < NBMIN) || (NB >= K))
                {
                    // Use unblocked code
                    DORM2R(SIDE, TRANS, M, N, K, A, TAU, C, WORK, out IINFO);
                }
                else
                {
                    // Use blocked code
                    if (APPLYLEFT != NOTRAN)
                    {
                        I1 = 0;
                        I2 = K;
                        I3 = NB;
                    }
                    else
                    {
                        // The backward start is the first index of the last block. For example, K
                        // = 10 with NB = 4 gives I1 = 8, and the blocks are 8, 4, 0.
                        I1 = (K - 1) / NB * NB;
                        I2 = 1;
                        I3 = -NB;
                    }

                    if (APPLYLEFT == true)
                    {
                        NI = N;
                        JC = 0;
                    }
                    else
                    {
                        MI = M;
                        IC = 0;
                    }

                    for (I = I1; I3 > 0 ? I <= I2 - 1 : I >= I2 - 1; I += I3)
                    {
                        // The last forward block, or the first backward one, may be short. For
                        // example, K = 10 with NB = 4 gives IB = 2 at I = 8.
                        IB = Math.Min(NB, K - I);

                        // Form the triangular factor of the block reflector
                        // H = H(i) H(i+1) . . . H(i+ib-1)
                        DLARFT('F', 'C', NQ - I, IB, A.From(I, I), TAU.From(I), TMATRIX);

                        if (APPLYLEFT == true)
                        {
                            // H or H' is applied to C(i:m,1:n)
                            MI = M - I;
                            IC = I;
                        }
                        else
                        {
                            // H or H' is applied to C(1:m,i:n)
                            NI = N - I;
                            JC = I;
                        }

                        // Apply H or H'
                        V(SIDE, TRANS, 'F', 'C', MI, NI, IB, A.From(I, I),
                           TMATRIX, C.From(IC, JC), WORK.AsArray2DFrom(0, LDWORK));
                    }
                }
                // WORK[0] is written again at the end, because the workspace it shares with the
                // lower-level calls may have been overwritten.
                WORK[0] = (double)(LWKOPT);
            }
        }
        #endregion

        #region DORG2R
        /// <summary>
        /// DORG2R generates an m by n real matrix Q with orthonormal columns,
        /// defined as the first n columns of a product of k elementary
        /// reflectors of order m, as returned by DGEQRF (unblocked code).
        /// </summary>
        public static void DORG2R(int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array1D<double> WORK, out int INFO)
        {
            INFO = 0;
            int I;
            int J;
            int LDA = A.LeadingDimension;
            Array1D<double> COLUMN;

            // Test the input arguments
            if (M < 0)
                INFO = -1;
            else if ((N < 0) || (N > M))
                INFO = -2;
            else if ((K < 0) || (K > N))
                INFO = -3;
            else if (LDA < Math.Max(1, M))
                INFO = -5;

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORG2R", -INFO);
                return;
            }

            // Quick return if possible
            if (N <= 0)
                return;

            // Initialise columns k+1:n to columns of the unit matrix
            for (J = K; J < N; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<double>(M, 0.0, COLUMN);
                A[J, J] = 1.0;
            }

            // The reflectors are applied backward, so each H(i) only touches the columns to its
            // right that have already been formed.
            for (I = K - 1; I >= 0; I--)
            {
                COLUMN = A.Column(I);

                // Apply H(i) to A(i:m,i+1:n) from the left
                if (I + 1 < N)
                {
                    // A[I,I] is set to one as the implicit leading reflector entry. Unlike the
                    // multiply routine, there is no restore, because line 777 overwrites the
                    // entry.
                    A[I, I] = 1.0;
                    DLARF(MatrixOperationSide.Left, M - I, N - I - 1, (ArraySlice<double>)A.ColumnFrom(I, I), TAU[I], A.From(I, I + 1), WORK);
                }
                if (I + 1 < M)
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(M - I - 1, -TAU[I], (ArraySlice<double>)A.ColumnFrom(I + 1, I));
                A[I, I] = 1.0 - TAU[I];

                // Set A(1:i-1,i) to zero
                ArrayKernels.O<double>(I, 0.0, COLUMN);
            }
        }
        #endregion

        #region DORGQR
        /// <summary>
        /// DORGQR generates an M-by-N real matrix Q with orthonormal columns,
        /// defined as the first N columns of a product of K elementary
        /// reflectors of order M, as returned by DGEQRF.
        /// </summary>
        public static void DORGQR(int M, int N, int K, Array2D<double> A, Array1D<double> TAU, Array1D<double> WORK, int LWORK, out int INFO)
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

            // The block size is looked up before the arguments are checked, so WORK[0] is written
            // even on the error paths.
            NB = Ilaenv(1, "DORGQR", " ", M, N, K, -1);
            LWKOPT = Math.Max(1, N) * NB;
            WORK[0] = (double)(LWKOPT);
            LQUERY = LWORK == -1;

            // Test the input arguments
            if (M < 0)
                INFO = -1;
            else if ((N < 0) || (N > M))
                INFO = -2;
            else if ((K < 0) || (K > N))
                INFO = -3;
            else if (LDA < Math.Max(1, M))
                INFO = -5;
            else if ((LWORK < Math.Max(1, N)) && !LQUERY)
                INFO = -8;

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORGQR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (N <= 0)
            {
                WORK[0] = (double)(1);
                return;
            }

            NBMIN = 2;
            NX = 0;
            IWS = N;
            if ((NB > 1) && (NB < K))
            {
                // Determine when to cross over from blocked to unblocked code.
                NX = Math.Max(0, Ilaenv(3, "DORGQR", " ", M, N, K, -1));
                // NX is the crossover point. Blocking is used only when more than NX reflectors
                // remain for it.
                if (NX < K)
                {
                    // Determine if workspace is large enough for blocked code.
                    LDWORK = N;
                    IWS = LDWORK * NB;
                    if (LWORK < IWS)
                    {
                        // Reduce NB and determine the minimum value of NB.
                        NB = LWORK / LDWORK;
                        NBMIN = Math.Max(2, Ilaenv(2, "DORGQR", " ", M, N, K, -1));
                    }
                }
            }

            if ((NB >= NBMIN) && (NB < K) && (NX < K))
            {
                // Use blocked code after the last block.
                // The first kk columns are handled by the block method.
                KI = (K - NX - 1) / NB * NB;
                KK = Math.Min(K, KI + NB);

                // Set A(1:kk,kk+1:n) to zero.
                for (J = KK; J < N; J++)
                {
                    COLUMN = A.Column(J);
                    ArrayKernels.O<double>(KK, 0.0, COLUMN);
                }
            }
            else
            {
                KK = 0;
            }

            // Use unblocked code for the last or only block.
            if (KK < N)
                DORG2R(M - KK, N - KK, K - KK, A.From(KK, KK), TAU.From(KK), WORK, out IINFO);

            if (KK > 0)
            {
                // Use blocked code
                for (I = KI; I >= 0; I -= NB)
                {
                    IB = Math.Min(NB, K - I);
                    if (I + IB < N)
                    {
                        // Form the triangular factor of the block reflector
                        DLARFT('F', 'C', M - I, IB, A.From(I, I), TAU.From(I), WORK.AsArray2DFrom(0, LDWORK));

                        // Apply H to A(i:m,i+ib:n) from the left
                        V(MatrixOperationSide.Left, TransposeOperation.None, 'F', 'C', M - I, N - I - IB, IB, A.From(I, I),
                            WORK.AsArray2DFrom(0, LDWORK), A.From(I, I + IB), WORK.AsArray2DFrom(IB, LDWORK));
                    }

                    // Apply H to rows i:m of current block
                    DORG2R(M - I, IB, IB, A.From(I, I), TAU.From(I), WORK, out IINFO);

                    // Set rows 1:i-1 of current block to zero
                    for (J = I; J < I + IB; J++)
                    {
                        COLUMN = A.Column(J);
                        ArrayKernels.O<double>(I, 0.0, COLUMN);
                    }
                }
            }

            // IWS is the size actually needed here, which may differ from the LWKOPT estimate
            // reported on a query.
            WORK[0] = (double)(IWS);
        }
        #endregion

        #region DORGHR
        /// <summary>
        /// DORGHR generates a real orthogonal matrix Q which is defined as the
        /// product of IHI-ILO elementary reflectors of order N, as returned by
        /// DGEHRD.
        /// </summary>
        public static void DORGHR(int N, int ILO, int IHI, Array2D<double> A, Array1D<double> TAU, Array1D<double> WORK, int LWORK, out int INFO)
        {
            INFO = 0;
            bool LQUERY;
            int IINFO;
            int J;
            int LWKOPT = 0;
            int NB;
            int NH;
            int LDA = A.LeadingDimension;
            Array1D<double> COLUMN;

            // NH is the order of the trailing block to form. TAU is read from index ILO-1 for NH
            // entries.
            NH = IHI - ILO;
            LQUERY = LWORK == -1;

            // Test the input arguments
            if (N < 0)
                INFO = -1;
            else if ((ILO < 1) || (ILO > Math.Max(1, N)))
                INFO = -2;
            else if ((IHI < Math.Min(ILO, N)) || (IHI > N))
                INFO = -3;
            else if (LDA < Math.Max(1, N))
                INFO = -5;
            else if ((LWORK < Math.Max(1, NH)) && !LQUERY)
                INFO = -8;

            if (INFO == 0)
            {
                NB = Ilaenv(1, "DORGQR", " ", NH, NH, NH, -1);
                LWKOPT = Math.Max(1, NH) * NB;
                WORK[0] = (double)(LWKOPT);
            }

            if (INFO != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DORGHR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (N == 0)
            {
                WORK[0] = (double)(1);
                return;
            }

            // Shift the vectors which define the elementary reflectors one
            // column to the right, and set the first ilo and the last n-ihi
            // rows and columns to those of the unit matrix
            for (J = IHI - 1; J >= ILO; J--)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<double>(J, 0.0, COLUMN);
                // Column J takes reflector entries J+1..IHI-1 from column J-1. With IHI = J+1 the
                // count is zero.
                ArrayKernels.O<double>(IHI - J - 1, A.ColumnFrom(J + 1, J - 1), COLUMN.From(J + 1));
                ArrayKernels.O<double>(N - IHI, 0.0, COLUMN.From(IHI));
            }

            // Rows and columns outside ILO..IHI-1 become identity, because Q acts there as the
            // identity.
            for (J = 0; J < ILO; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<double>(N, 0.0, COLUMN);
                A[J, J] = 1.0;
            }

            for (J = IHI; J < N; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<double>(N, 0.0, COLUMN);
                A[J, J] = 1.0;
            }

            if (NH > 0)
            {
                // Generate Q(ilo+1:ihi,ilo+1:ihi)
                DORGQR(NH, NH, NH, A.From(ILO, ILO), TAU.From(ILO - 1), WORK, LWORK, out IINFO);
            }

            // WORK[0] is reset to the value from the query, replacing the IWS that the inner call
            // wrote.
            WORK[0] = (double)(LWKOPT);
        }
        #endregion
    }
}
