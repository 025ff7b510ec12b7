using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        #region DLAMCH
        /// <summary>
        /// DLAMCH determines machine parameters for the element type.
        /// </summary>
        public static A DLAMCH(char CMACH)
        {
            // RMACH keeps zero for any CMACH letter not matched below, so an unknown query returns
            // zero rather than throwing.
            A RMACH = Operations<A>.Zero;

            // When abc is set it answers every query, and none of the computations below run.
            if (abc != null) return abc(CMACH);

            // Determine machine epsilon
            A PositiveOne = Operations<A>.One;
            A eps = Operations<A>.Zero;
            // PositiveOne is assigned from Operations<T>.One just above, so this comparison is
            // false for any type whose equality is reflexive and the halved-epsilon branch is the
            // one taken.
            bool WasChanged = !Operations<A>.EqualTo(Operations<A>.One, PositiveOne);
            if (!WasChanged)
            {
                // Half of Operations<T>.Epsilon is the value returned for 'E'; 'P' doubles it
                // back, so the two queries always differ by a factor of two.
                eps = Operations<A>.Multiply(Operations<A>.Epsilon, Operations<A>.FromDouble(0.5));
            }
            else
            {
                eps = Operations<A>.Epsilon;
            }

            if (CMACH == 'E')
            {
                RMACH = eps;
            }
            else if (CMACH == 'S')
            {
                A MinPositiveValue = Operations<A>.MinPositiveValue;
                A MaxValue = Operations<A>.MaxValue;
                // sfmin is the reciprocal of the largest value; it is compared with the smallest
                // positive value so that 'S' never returns a number whose reciprocal overflows.
                A sfmin = Operations<A>.Divide(Operations<A>.One, MaxValue);
                if (Operations<A>.Compare(sfmin, MinPositiveValue) >= 0)
                {
                    // Scaling by (1 + eps) lifts the result just above 1/MaxValue, so that its
                    // reciprocal stays below MaxValue.
                    MinPositiveValue = Operations<A>.Multiply(sfmin, Operations<A>.Add(Operations<A>.One, eps));
                }
                RMACH = MinPositiveValue;
            }
            else if (CMACH == 'B')
            {
                // The base is fixed at 2 for every T and is not derived from the type.
                RMACH = Operations<A>.FromInt32(2);
            }
            else if (CMACH == 'P')
            {
                RMACH = Operations<A>.Multiply(eps, Operations<A>.FromInt32(2));
            }
            else if (CMACH == 'N')
            {
                // The mantissa digit count is fixed at 53 for every T and is not derived from the
                // type.
                RMACH = Operations<A>.FromInt32(53);
            }
            else if (CMACH == 'R')
            {
                // 'R' returns one for every T; no rounding test is made.
                RMACH = PositiveOne;
            }
            else if (CMACH == 'M')
            {
                // 'M' and 'L' (exponent limits) are not supported and throw, so callers must avoid
                // those letters.
                throw new NotSupportedException();
            }
            else if (CMACH == 'U')
            {
                RMACH = Operations<A>.MinPositiveValue;
            }
            else if (CMACH == 'L')
            {
                throw new NotSupportedException();
            }
            else if (CMACH == 'O')
            {
                RMACH = Operations<A>.MaxValue;
            }
            else
            {
                RMACH = Operations<A>.Zero;
            }
            return RMACH;
        }
        #endregion

        #region Helpers
        /// <summary>
        /// Returns the sum of two values.
        /// </summary>
        public static A Add(A X, A Y)
        {
            // R starts at zero but is always replaced by X + Y on the next line.
            A R = Operations<A>.Zero;
            R = Operations<A>.Add(X, Y);
            return R;
        }

        /// <summary>
        /// Leaves both arguments unchanged.
        /// </summary>
        public static void Ignore(ref A X, ref A Y)
        {
        }
        #endregion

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
        public static void DORM2R(MatrixOperationSide SIDE, TransposeOperation TRANS, int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array2D<A> C, Array1D<A> WORK, out int INFO)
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
            A AII = Operations<A>.Zero;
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
                CoreImplementations<A>.Blas.XERBLA("DORM2R", -INFO);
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
                A[I, I] = Operations<A>.One;

                // WORK takes N entries when applying from the left and M when applying from the
                // right. That is the minimum size stated for WORK.
                O(SIDE, MI, NI, (ArraySlice<A>)A.ColumnFrom(I, I), TAU[I], C.From(IC, JC), WORK);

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
        public static void DORMQR(MatrixOperationSide SIDE, TransposeOperation TRANS, int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array2D<A> C, Array1D<A> WORK, int LWORK, out int INFO)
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
            Array2D<A> TMATRIX = new Array2D<A>(65, 64);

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
                WORK[0] = Operations<A>.FromInt32(LWKOPT);
            }

            if (INFO != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORMQR", -INFO);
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
                WORK[0] = Operations<A>.FromInt32(1);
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
                WORK[0] = Operations<A>.FromInt32(LWKOPT);
            }
        }
        #endregion

        #region DORMHR
        /// <summary>
        /// DORMHR overwrites the general real M-by-N matrix C with
        /// 
        ///                 SIDE = 'L'     SIDE = 'R'
        /// TRANS = 'N':      Q * C          C * Q
        /// TRANS = 'T':      Q**T * C       C * Q**T
        /// 
        /// where Q is a real orthogonal matrix of order nq, with nq = m if
        /// SIDE = 'L' and nq = n if SIDE = 'R'. Q is defined as the product of
        /// IHI-ILO elementary reflectors, as returned by DGEHRD:
        /// 
        /// Q = H(ilo) H(ilo+1) . . . H(ihi-1).
        /// </summary>
        /// <param name="SIDE">
        /// = 'L': apply Q or Q**T from the Left;
        /// = 'R': apply Q or Q**T from the Right.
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
        /// <param name="ILO">
        /// ILO and IHI must have the same values as in the previous call
        /// of DGEHRD. 1 &lt;= ILO &lt;= IHI &lt;= nq if nq &gt; 0.
        /// </param>
        /// <param name="IHI">
        /// See ILO.
        /// </param>
        /// <param name="A">
        /// The vectors which define the elementary reflectors,
        /// as returned by DGEHRD.
        /// </param>
        /// <param name="TAU">
        /// TAU[i] must contain the scalar factor of the elementary
        /// reflector H[i], as returned by DGEHRD.
        /// </param>
        /// <param name="C">
        /// On entry, the M-by-N matrix C.
        /// On exit, C is overwritten by Q*C or Q**T*C or C*Q**T or C*Q.
        /// </param>
        /// <param name="WORK">
        /// On exit, if INFO = 0, WORK[0] returns the optimal LWORK.
        /// </param>
        /// <param name="LWORK">
        /// The dimension of the array WORK.
        /// If SIDE = 'L', LWORK >= max(1,N);
        /// if SIDE = 'R', LWORK >= max(1,M).
        /// 
        /// If LWORK = -1, then a workspace query is assumed; the routine
        /// only calculates the optimal size of the WORK array, returns
        /// this value as the first entry of the WORK array, and no error
        /// message related to LWORK is issued.
        /// </param>
        /// <param name="INFO">
        /// = 0:  successful exit
        /// </param>
        public static void DORMHR(MatrixOperationSide SIDE, TransposeOperation TRANS, int M, int N, int ILO, int IHI,
                Array2D<A> A, Array1D<A> TAU, Array2D<A> C, Array1D<A> WORK, int LWORK, out int INFO)
        {
            INFO = 0;
            bool LQUERY;
            bool LEFT;
            int I1 = 0;
            int I2 = 0;
            int IINFO;
            int LWKOPT = 0;
            int NB = 0;
            int NH;
            int NI = 0;
            int MI = 0;

            int NQ;
            int NW;

            int LDA = A.LeadingDimension;
            int LDC = C.LeadingDimension;

            INFO = 0;
            // NH counts the reflectors, IHI - ILO. When ILO equals IHI, Q is the identity and the
            // quick return below applies.
            NH = IHI - ILO;
            LEFT = (SIDE == MatrixOperationSide.Left);
            LQUERY = LWORK == -1;
            if (LEFT == true)
            {
                NQ = M;
                NW = N;
            }
            else
            {
                NQ = N;
                NW = M;
            }
            if ((!LEFT) && (SIDE != MatrixOperationSide.Right))
                INFO = -1;
            else if ((TRANS != TransposeOperation.None) && (TRANS != TransposeOperation.Transpose))
                INFO = -2;
            else if (M < 0)
                INFO = -3;
            else if (N < 0)
                INFO = -4;
            else if (((ILO < 1) || (ILO > Math.Max(1, NQ))))
                INFO = -5;
            else if ((IHI < Math.Min(ILO, NQ)) || (IHI > NQ))
                INFO = -6;
            else if (LDA < Math.Max(1, NQ))
                INFO = -8;
            else if (LDC < Math.Max(1, M))
                INFO = -11;
            else if (LWORK < Math.Max(1, NW) && !LQUERY)
                INFO = -13;

            if (INFO == 0)
            {
                if (LEFT)
                {
                    // The block size is chosen as for the QR variant, on the NH-order submatrix
                    // that Q actually acts on.
                    NB = Ilaenv(1, "DORMQR", ManagedLapack.ToLapackChar(SIDE).ToString() + ManagedLapack.ToLapackChar(TRANS).ToString(), NH, N, NH, -1);
                }
                else
                {
                    NB = Ilaenv(1, "DORMQR", ManagedLapack.ToLapackChar(SIDE).ToString() + ManagedLapack.ToLapackChar(TRANS).ToString(), M, NH, NH, -1);
                }
                LWKOPT = Math.Max(1, NW) * NB;
                WORK[0] = Operations<A>.FromInt32(LWKOPT);
            }

            if (INFO != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORMHR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible

            if ((M == 0) || (N == 0) || (NH == 0))
            {
                WORK[0] = Operations<A>.FromInt32(1);
                return;
            }

            if (LEFT)
            {
                MI = NH;
                NI = N;
                I1 = ILO;
                I2 = 0;
            }
            else
            {
                MI = M;
                NI = NH;
                I1 = 0;
                I2 = ILO;
            }

            // The reflectors are stored one column left of their rows: they start at row ILO,
            // 0-based, in column ILO-1. C is offset by ILO rows when applying from the left, or
            // ILO columns when applying from the right.
            DORMQR(SIDE, TRANS, MI, NI, NH, A.From(ILO, ILO - 1), TAU.From(ILO - 1), C.From(I1, I2), WORK, LWORK, out IINFO);

            // The code returned by the inner call is ignored. WORK[0] is reset to this routine's
            // own optimal size, which replaces the value the inner call wrote.
            WORK[0] = Operations<A>.FromInt32(LWKOPT);
        }
        #endregion

        #region DORG2R
        /// <summary>
        /// DORG2R generates an m by n real matrix Q with orthonormal columns,
        /// defined as the first n columns of a product of k elementary
        /// reflectors of order m, as returned by DGEQRF (unblocked code).
        /// </summary>
        public static void DORG2R(int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array1D<A> WORK, out int INFO)
        {
            INFO = 0;
            int I;
            int J;
            int LDA = A.LeadingDimension;
            Array1D<A> COLUMN;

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
                CoreImplementations<A>.Blas.XERBLA("DORG2R", -INFO);
                return;
            }

            // Quick return if possible
            if (N <= 0)
                return;

            // Initialise columns k+1:n to columns of the unit matrix
            for (J = K; J < N; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<A>(M, Operations<A>.Zero, COLUMN);
                A[J, J] = Operations<A>.One;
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
                    A[I, I] = Operations<A>.One;
                    O(MatrixOperationSide.Left, M - I, N - I - 1, (ArraySlice<A>)A.ColumnFrom(I, I), TAU[I], A.From(I, I + 1), WORK);
                }
                if (I + 1 < M)
                    CoreImplementations<A>.Blas.MultiplyInPlace(M - I - 1, Operations<A>.Negate(TAU[I]), (ArraySlice<A>)A.ColumnFrom(I + 1, I));
                A[I, I] = Operations<A>.Subtract(Operations<A>.One, TAU[I]);

                // Set A(1:i-1,i) to zero
                ArrayKernels.O<A>(I, Operations<A>.Zero, COLUMN);
            }
        }
        #endregion

        #region DORGQR
        /// <summary>
        /// DORGQR generates an M-by-N real matrix Q with orthonormal columns,
        /// defined as the first N columns of a product of K elementary
        /// reflectors of order M, as returned by DGEQRF.
        /// </summary>
        public static void DORGQR(int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array1D<A> WORK, int LWORK, out int INFO)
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
            Array1D<A> COLUMN;

            // The block size is looked up before the arguments are checked, so WORK[0] is written
            // even on the error paths.
            NB = Ilaenv(1, "DORGQR", " ", M, N, K, -1);
            LWKOPT = Math.Max(1, N) * NB;
            WORK[0] = Operations<A>.FromInt32(LWKOPT);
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
                CoreImplementations<A>.Blas.XERBLA("DORGQR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (N <= 0)
            {
                WORK[0] = Operations<A>.FromInt32(1);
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
                    ArrayKernels.O<A>(KK, Operations<A>.Zero, COLUMN);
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
                        ArrayKernels.O<A>(I, Operations<A>.Zero, COLUMN);
                    }
                }
            }

            // IWS is the size actually needed here, which may differ from the LWKOPT estimate
            // reported on a query.
            WORK[0] = Operations<A>.FromInt32(IWS);
        }
        #endregion

        #region DORGHR
        /// <summary>
        /// DORGHR generates a real orthogonal matrix Q which is defined as the
        /// product of IHI-ILO elementary reflectors of order N, as returned by
        /// DGEHRD.
        /// </summary>
        public static void DORGHR(int N, int ILO, int IHI, Array2D<A> A, Array1D<A> TAU, Array1D<A> WORK, int LWORK, out int INFO)
        {
            INFO = 0;
            bool LQUERY;
            int IINFO;
            int J;
            int LWKOPT = 0;
            int NB;
            int NH;
            int LDA = A.LeadingDimension;
            Array1D<A> COLUMN;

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
                WORK[0] = Operations<A>.FromInt32(LWKOPT);
            }

            if (INFO != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORGHR", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (N == 0)
            {
                WORK[0] = Operations<A>.FromInt32(1);
                return;
            }

            // Shift the vectors which define the elementary reflectors one
            // column to the right, and set the first ilo and the last n-ihi
            // rows and columns to those of the unit matrix
            for (J = IHI - 1; J >= ILO; J--)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<A>(J, Operations<A>.Zero, COLUMN);
                // Column J takes reflector entries J+1..IHI-1 from column J-1. With IHI = J+1 the
                // count is zero.
                ArrayKernels.O<A>(IHI - J - 1, A.ColumnFrom(J + 1, J - 1), COLUMN.From(J + 1));
                ArrayKernels.O<A>(N - IHI, Operations<A>.Zero, COLUMN.From(IHI));
            }

            // Rows and columns outside ILO..IHI-1 become identity, because Q acts there as the
            // identity.
            for (J = 0; J < ILO; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<A>(N, Operations<A>.Zero, COLUMN);
                A[J, J] = Operations<A>.One;
            }

            for (J = IHI; J < N; J++)
            {
                COLUMN = A.Column(J);
                ArrayKernels.O<A>(N, Operations<A>.Zero, COLUMN);
                A[J, J] = Operations<A>.One;
            }

            if (NH > 0)
            {
                // Generate Q(ilo+1:ihi,ilo+1:ihi)
                DORGQR(NH, NH, NH, A.From(ILO, ILO), TAU.From(ILO - 1), WORK, LWORK, out IINFO);
            }

            // WORK[0] is reset to the value from the query, replacing the IWS that the inner call
            // wrote.
            WORK[0] = Operations<A>.FromInt32(LWKOPT);
        }
        #endregion

        #region DORGL2
        /// <summary>
        /// DORGL2 generates an m by n real matrix Q with orthonormal rows,
        /// defined as the first m rows of a product of k elementary
        /// reflectors of order n, as returned by DGELQF (unblocked code).
        /// </summary>
        public static void DORGL2(int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array1D<A> WORK, out int INFO)
        {
            INFO = 0;
            int I;
            int J;
            int LDA = A.LeadingDimension;
            Array1D<A> COLUMN;
            ArraySlice<A> ROW;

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
                CoreImplementations<A>.Blas.XERBLA("DORGL2", -INFO);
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
                    ArrayKernels.O<A>(M - K, Operations<A>.Zero, COLUMN.From(K));
                    if ((J + 1 > K) && (J < M))
                        A[J, J] = Operations<A>.One;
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
                        A[I, I] = Operations<A>.One;
                        O(MatrixOperationSide.Right, M - I - 1, N - I, A.RowFrom(I, I), TAU[I], A.From(I + 1, I), WORK);
                    }
                    CoreImplementations<A>.Blas.MultiplyInPlace(N - I - 1, Operations<A>.Negate(TAU[I]), A.RowFrom(I, I + 1));
                }
                A[I, I] = Operations<A>.Subtract(Operations<A>.One, TAU[I]);

                // Set A(i,1:i-1) to zero
                ArrayKernels.O<A>(I, Operations<A>.Zero, ROW);
            }
        }
        #endregion

        #region DORGLQ
        /// <summary>
        /// DORGLQ generates an M-by-N real matrix Q with orthonormal rows,
        /// defined as the first M rows of a product of K elementary
        /// reflectors of order N, as returned by DGELQF.
        /// </summary>
        public static void DORGLQ(int M, int N, int K, Array2D<A> A, Array1D<A> TAU, Array1D<A> WORK, int LWORK, out int INFO)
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
            Array1D<A> COLUMN;

            // Workspace scales with M here, not N, because the reflectors are applied from the
            // right to M rows.
            NB = Ilaenv(1, "DORGLQ", " ", M, N, K, -1);
            LWKOPT = Math.Max(1, M) * NB;
            WORK[0] = Operations<A>.FromInt32(LWKOPT);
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
                CoreImplementations<A>.Blas.XERBLA("DORGLQ", -INFO);
                return;
            }
            else if (LQUERY)
            {
                return;
            }

            // Quick return if possible
            if (M <= 0)
            {
                WORK[0] = Operations<A>.FromInt32(1);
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
                    ArrayKernels.O<A>(M - KK, Operations<A>.Zero, COLUMN.From(KK));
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
                        ArrayKernels.O<A>(IB, Operations<A>.Zero, COLUMN.From(I));
                    }
                }
            }

            // IWS is the size actually used; it differs from LWKOPT when blocking is skipped or NB
            // was reduced.
            WORK[0] = Operations<A>.FromInt32(IWS);
        }
        #endregion
    }
}
