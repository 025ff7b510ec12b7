using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The product with the orthogonal matrix of the symmetric tridiagonal reduction that DSYEVD
    /// (GenericLapackRoutines.SymmetricTridiagonalAndEigenvalues) calls: DORMTR, with DORMQL and DORM2L, in the form of the double ones
    /// (LapackRoutines.SymmetricTridiagonal).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DORM2L: overwrites c by Q c, Q' c, c Q or c Q', where Q = H(k) ... H(2) H(1) is the
        /// product of the k reflectors of a QL factorization (DGEQLF), stored in the last rows of
        /// the columns of a. Unblocked; work holds n (side Left) or m (Right) entries.
        /// </summary>
        public static void DORM2L(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<A> a, Array1D<A> tau, Array2D<A> c, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.Transpose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORM2L", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;

            int i1, i2, i3;
            if (left && notran || !left && !notran)
            {
                i1 = 1;
                i2 = k;
                i3 = 1;
            }
            else
            {
                i1 = k;
                i2 = 1;
                i3 = -1;
            }
            int mi = m, ni = n;
            for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
            {
                // H(i) or H(i)^H is applied to c(1:m-k+i, 1:n) or c(1:m, 1:n-k+i).
                if (left)
                    mi = m - k + i;
                else
                    ni = n - k + i;
                A taui = notran ? tau[i - 1] : tau[i - 1];
                A aii = a[nq - k + i - 1, i - 1];
                a[nq - k + i - 1, i - 1] = one;
                O(side, mi, ni, (ArraySlice<A>)a.Column(i - 1), taui, c, work);
                a[nq - k + i - 1, i - 1] = aii;
            }
        }

        /// <summary>
        /// DORMQL: DORM2L blocked: the reflectors are applied nb at a time as block reflectors
        /// (DLARFT and DLARFB, backward and columnwise). lwork -1 only returns the optimal
        /// workspace size in work[0].
        /// </summary>
        public static void DORMQL(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<A> a, Array1D<A> tau, Array2D<A> c, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
            const int nbmax = 64;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.Transpose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            else if (lwork < nw && !lquery)
                info = -12;

            int nb = 1, lwkopt = 1;
            string opts = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
            if (info == 0)
            {
                if (m == 0 || n == 0)
                    lwkopt = 1;
                else
                {
                    nb = Math.Min(nbmax, Ilaenv(1, "DORMQL", opts, m, n, k, -1));
                    lwkopt = nw * nb;
                }
                work[0] = Operations<A>.FromInt32(lwkopt);
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORMQL", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            int nbmin = 2;
            int ldwork = nw;
            if (nb > 1 && nb < k)
            {
                if (lwork < lwkopt)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "DORMQL", opts, m, n, k, -1));
                }
            }

            if (nb < nbmin || nb >= k)
            {
                DORM2L(side, trans, m, n, k, a, tau, c, work, out int iinfo);
            }
            else
            {
                var t = new Array2D<A>(nbmax, nbmax);
                int i1, i2, i3;
                if (left && notran || !left && !notran)
                {
                    i1 = 1;
                    i2 = k;
                    i3 = nb;
                }
                else
                {
                    i1 = ((k - 1) / nb) * nb + 1;
                    i2 = 1;
                    i3 = -nb;
                }
                int mi = m, ni = n;
                for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
                {
                    int ib = Math.Min(nb, k - i + 1);
                    // The triangular factor of the block reflector H = H(i+ib-1) ... H(i+1) H(i).
                    DLARFT('B', 'C', nq - k + i + ib - 1, ib, a.From(0, i - 1), tau.From(i - 1), t);
                    // H or H^H is applied to c(1:m-k+i+ib-1, 1:n) or c(1:m, 1:n-k+i+ib-1).
                    if (left)
                        mi = m - k + i + ib - 1;
                    else
                        ni = n - k + i + ib - 1;
                    V(side, trans, 'B', 'C', mi, ni, ib, a.From(0, i - 1), t, c, work.AsArray2DFrom(0, ldwork));
                }
            }
            work[0] = Operations<A>.FromInt32(lwkopt);
        }

        /// <summary>
        /// DORMTR: overwrites c by Q c, Q' c, c Q or c Q', where Q is the orthogonal matrix of
        /// DSYTRD's reduction of a symmetric matrix to tridiagonal form (uplo as given to DSYTRD:
        /// Upper means reflectors of a QL form, Lower of a QR form). lwork -1 only returns the
        /// optimal workspace size in work[0].
        /// </summary>
        public static void DORMTR(MatrixOperationSide side, MatrixTriangle uplo, TransposeOperation trans, int m, int n, Array2D<A> a, Array1D<A> tau, Array2D<A> c, Array1D<A> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool upper = uplo == MatrixTriangle.Upper;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!upper && uplo != MatrixTriangle.Lower)
                info = -2;
            else if (trans != TransposeOperation.None && trans != TransposeOperation.Transpose)
                info = -3;
            else if (m < 0)
                info = -4;
            else if (n < 0)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            else if (lwork < nw && !lquery)
                info = -12;

            int lwkopt = 1;
            if (info == 0)
            {
                string opts = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
                int nb;
                if (upper)
                    nb = left ? Ilaenv(1, "DORMQL", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "DORMQL", opts, m, n - 1, n - 1, -1);
                else
                    nb = left ? Ilaenv(1, "DORMQR", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "DORMQR", opts, m, n - 1, n - 1, -1);
                lwkopt = nw * nb;
                work[0] = Operations<A>.FromInt32(lwkopt);
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORMTR", -info);
                return;
            }
            if (lquery) return;

            if (m == 0 || n == 0 || nq == 1)
            {
                work[0] = one;
                return;
            }
            int mi, ni;
            if (left)
            {
                mi = m - 1;
                ni = n;
            }
            else
            {
                mi = m;
                ni = n - 1;
            }
            int iinfo;
            if (upper)
            {
                // Q from ZHETRD with uplo Upper.
                DORMQL(side, trans, mi, ni, nq - 1, a.From(0, 1), tau, c, work, lwork, out iinfo);
            }
            else
            {
                // Q from ZHETRD with uplo Lower.
                int i1 = left ? 1 : 0;
                int i2 = left ? 0 : 1;
                DORMQR(side, trans, mi, ni, nq - 1, a.From(1, 0), tau, c.From(i1, i2), work, lwork, out iinfo);
            }
            work[0] = Operations<A>.FromInt32(lwkopt);
        }
    }
}
