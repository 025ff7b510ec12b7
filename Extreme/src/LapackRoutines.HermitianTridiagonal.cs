using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The pieces of the Hermitian tridiagonal reduction and its back transformation that
    /// ZHETRD and ZHEEVD call: the panel step ZLATRD and the multiply by Q (ZUNMTR, with the QL
    /// forms ZUNMQL and ZUNM2L).
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLATRD: reduces nb rows and columns of the Hermitian matrix a (the last ones for
        /// uplo Upper, the first ones for Lower) to real tridiagonal form by a unitary
        /// similarity, and returns the n by nb matrix w needed to update the rest as
        /// A := A - V W^H - W V^H. e gets the off-diagonal entries, tau the reflector scalars.
        /// </summary>
        public static void ZLATRD(MatrixTriangle uplo, int n, int nb, Array2D<DoubleComplex> a, Array1D<double> e,
            Array1D<DoubleComplex> tau, Array2D<DoubleComplex> w)
        {
            if (n <= 0) return;
            DoubleComplex alpha;
            if (uplo == MatrixTriangle.Upper)
            {
                // Reduce the last nb columns of the upper triangle. i is one-based.
                for (int i = n; i >= n - nb + 1; i--)
                {
                    int iw = i - n + nb;
                    int ci = i - 1;
                    int ciw = iw - 1;
                    if (i < n)
                    {
                        // Update a(1:i, i).
                        a[ci, ci] = new DoubleComplex(a[ci, ci].Re);
                        for (int r = 0; r < i; r++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int c = 0; c < n - i; c++)
                            {
                                sum += a[r, i + c] * DoubleComplex.Conjugate(w[ci, ciw + 1 + c]);
                                sum += w[r, ciw + 1 + c] * DoubleComplex.Conjugate(a[ci, i + c]);
                            }
                            a[r, ci] -= sum;
                        }
                        a[ci, ci] = new DoubleComplex(a[ci, ci].Re);
                    }
                    if (i > 1)
                    {
                        // The reflector H(i) that annihilates a(1:i-2, i).
                        alpha = a[ci - 1, ci];
                        ManagedLapack.ZLARFG(i - 1, ref alpha, a.ColumnFrom(0, ci), out DoubleComplex taui);
                        tau[ci - 1] = taui;
                        e[ci - 1] = alpha.Re;
                        a[ci - 1, ci] = DoubleComplex.One;

                        // w(1:i-1, iw) = A(1:i-1, 1:i-1) * v, A Hermitian from its upper triangle.
                        for (int r = 0; r < i - 1; r++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int c = 0; c < i - 1; c++)
                            {
                                DoubleComplex h = r < c ? a[r, c] : r > c ? DoubleComplex.Conjugate(a[c, r]) : new DoubleComplex(a[r, r].Re);
                                sum += h * a[c, ci];
                            }
                            w[r, ciw] = sum;
                        }
                        if (i < n)
                        {
                            // w(i+1:n, iw) = W(1:i-1, iw+1:nb)^H v, then w(1:i-1, iw) -= A(1:i-1, i+1:n) * that.
                            for (int c = 0; c < n - i; c++)
                            {
                                DoubleComplex sum = DoubleComplex.Zero;
                                for (int r = 0; r < i - 1; r++)
                                    sum += DoubleComplex.Conjugate(w[r, ciw + 1 + c]) * a[r, ci];
                                w[i + c, ciw] = sum;
                            }
                            for (int r = 0; r < i - 1; r++)
                            {
                                DoubleComplex sum = DoubleComplex.Zero;
                                for (int c = 0; c < n - i; c++)
                                    sum += a[r, i + c] * w[i + c, ciw];
                                w[r, ciw] -= sum;
                            }
                            // w(i+1:n, iw) = A(1:i-1, i+1:n)^H v, then w(1:i-1, iw) -= W(1:i-1, iw+1:nb) * that.
                            for (int c = 0; c < n - i; c++)
                            {
                                DoubleComplex sum = DoubleComplex.Zero;
                                for (int r = 0; r < i - 1; r++)
                                    sum += DoubleComplex.Conjugate(a[r, i + c]) * a[r, ci];
                                w[i + c, ciw] = sum;
                            }
                            for (int r = 0; r < i - 1; r++)
                            {
                                DoubleComplex sum = DoubleComplex.Zero;
                                for (int c = 0; c < n - i; c++)
                                    sum += w[r, ciw + 1 + c] * w[i + c, ciw];
                                w[r, ciw] -= sum;
                            }
                        }
                        DoubleComplex dot = DoubleComplex.Zero;
                        for (int r = 0; r < i - 1; r++)
                        {
                            w[r, ciw] = taui * w[r, ciw];
                            dot += DoubleComplex.Conjugate(w[r, ciw]) * a[r, ci];
                        }
                        alpha = -0.5 * taui * dot;
                        for (int r = 0; r < i - 1; r++)
                            w[r, ciw] += alpha * a[r, ci];
                    }
                }
            }
            else
            {
                // Reduce the first nb columns of the lower triangle. i is one-based.
                for (int i = 1; i <= nb; i++)
                {
                    int ci = i - 1;
                    // Update a(i:n, i).
                    a[ci, ci] = new DoubleComplex(a[ci, ci].Re);
                    for (int r = ci; r < n; r++)
                    {
                        DoubleComplex sum = DoubleComplex.Zero;
                        for (int c = 0; c < i - 1; c++)
                        {
                            sum += a[r, c] * DoubleComplex.Conjugate(w[ci, c]);
                            sum += w[r, c] * DoubleComplex.Conjugate(a[ci, c]);
                        }
                        a[r, ci] -= sum;
                    }
                    a[ci, ci] = new DoubleComplex(a[ci, ci].Re);
                    if (i < n)
                    {
                        // The reflector H(i) that annihilates a(i+2:n, i).
                        alpha = a[ci + 1, ci];
                        ManagedLapack.ZLARFG(n - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, n) - 1, ci), out DoubleComplex taui);
                        tau[ci] = taui;
                        e[ci] = alpha.Re;
                        a[ci + 1, ci] = DoubleComplex.One;

                        // w(i+1:n, i) = A(i+1:n, i+1:n) * v, A Hermitian from its lower triangle.
                        for (int r = i; r < n; r++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int c = i; c < n; c++)
                            {
                                DoubleComplex h = r > c ? a[r, c] : r < c ? DoubleComplex.Conjugate(a[c, r]) : new DoubleComplex(a[r, r].Re);
                                sum += h * a[c, ci];
                            }
                            w[r, ci] = sum;
                        }
                        // w(1:i-1, i) = W(i+1:n, 1:i-1)^H v, then w(i+1:n, i) -= A(i+1:n, 1:i-1) * that.
                        for (int c = 0; c < i - 1; c++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int r = i; r < n; r++)
                                sum += DoubleComplex.Conjugate(w[r, c]) * a[r, ci];
                            w[c, ci] = sum;
                        }
                        for (int r = i; r < n; r++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int c = 0; c < i - 1; c++)
                                sum += a[r, c] * w[c, ci];
                            w[r, ci] -= sum;
                        }
                        // w(1:i-1, i) = A(i+1:n, 1:i-1)^H v, then w(i+1:n, i) -= W(i+1:n, 1:i-1) * that.
                        for (int c = 0; c < i - 1; c++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int r = i; r < n; r++)
                                sum += DoubleComplex.Conjugate(a[r, c]) * a[r, ci];
                            w[c, ci] = sum;
                        }
                        for (int r = i; r < n; r++)
                        {
                            DoubleComplex sum = DoubleComplex.Zero;
                            for (int c = 0; c < i - 1; c++)
                                sum += w[r, c] * w[c, ci];
                            w[r, ci] -= sum;
                        }
                        DoubleComplex dot = DoubleComplex.Zero;
                        for (int r = i; r < n; r++)
                        {
                            w[r, ci] = taui * w[r, ci];
                            dot += DoubleComplex.Conjugate(w[r, ci]) * a[r, ci];
                        }
                        alpha = -0.5 * taui * dot;
                        for (int r = i; r < n; r++)
                            w[r, ci] += alpha * a[r, ci];
                    }
                }
            }
        }

        /// <summary>
        /// ZUNM2L: overwrites c by Q c, Q^H c, c Q or c Q^H, where Q = H(k) ... H(2) H(1) is the
        /// product of the k reflectors of a QL factorization (ZGEQLF), stored in the last rows of
        /// the columns of a. Unblocked; work holds n (side Left) or m (Right) entries.
        /// </summary>
        public static void ZUNM2L(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> c, Array1D<DoubleComplex> work, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZUNM2L", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;

            int i1, i2, i3;
            if (left && notran || !left && !notran)
            {
                i1 = 1; i2 = k; i3 = 1;
            }
            else
            {
                i1 = k; i2 = 1; i3 = -1;
            }
            int mi = m, ni = n;
            for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
            {
                // H(i) or H(i)^H is applied to c(1:m-k+i, 1:n) or c(1:m, 1:n-k+i).
                if (left)
                    mi = m - k + i;
                else
                    ni = n - k + i;
                DoubleComplex taui = notran ? tau[i - 1] : DoubleComplex.Conjugate(tau[i - 1]);
                DoubleComplex aii = a[nq - k + i - 1, i - 1];
                a[nq - k + i - 1, i - 1] = DoubleComplex.One;
                ManagedLapack.ZLARF(side, mi, ni, a.Column(i - 1), taui, c, work);
                a[nq - k + i - 1, i - 1] = aii;
            }
        }

        /// <summary>
        /// ZUNMQL: ZUNM2L blocked: the reflectors are applied nb at a time as block reflectors
        /// (ZLARFT and ZLARFB, backward and columnwise). lwork -1 only returns the optimal
        /// workspace size in work[0].
        /// </summary>
        public static void ZUNMQL(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> c, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            const int nbmax = 64;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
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
                    nb = Math.Min(nbmax, Ilaenv(1, "ZUNMQL", opts, m, n, k, -1));
                    lwkopt = nw * nb;
                }
                work[0] = new DoubleComplex(lwkopt);
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZUNMQL", -info);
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
                    nbmin = Math.Max(2, Ilaenv(2, "ZUNMQL", opts, m, n, k, -1));
                }
            }

            if (nb < nbmin || nb >= k)
            {
                ZUNM2L(side, trans, m, n, k, a, tau, c, work, out int iinfo);
            }
            else
            {
                var t = new Array2D<DoubleComplex>(nbmax, nbmax);
                int i1, i2, i3;
                if (left && notran || !left && !notran)
                {
                    i1 = 1; i2 = k; i3 = nb;
                }
                else
                {
                    i1 = ((k - 1) / nb) * nb + 1; i2 = 1; i3 = -nb;
                }
                int mi = m, ni = n;
                for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
                {
                    int ib = Math.Min(nb, k - i + 1);
                    // The triangular factor of the block reflector H = H(i+ib-1) ... H(i+1) H(i).
                    ZLARFT('B', 'C', nq - k + i + ib - 1, ib, a.From(0, i - 1), tau.From(i - 1), t);
                    // H or H^H is applied to c(1:m-k+i+ib-1, 1:n) or c(1:m, 1:n-k+i+ib-1).
                    if (left)
                        mi = m - k + i + ib - 1;
                    else
                        ni = n - k + i + ib - 1;
                    ZLARFB(side, trans, 'B', 'C', mi, ni, ib, a.From(0, i - 1), t, c, work.AsArray2DFrom(0, ldwork));
                }
            }
            work[0] = new DoubleComplex(lwkopt);
        }

        /// <summary>
        /// ZUNMTR: overwrites c by Q c, Q^H c, c Q or c Q^H, where Q is the unitary matrix of
        /// ZHETRD's reduction of a Hermitian matrix to tridiagonal form (uplo as given to ZHETRD:
        /// Upper means reflectors of a QL form, Lower of a QR form). lwork -1 only returns the
        /// optimal workspace size in work[0].
        /// </summary>
        public static void ZUNMTR(MatrixOperationSide side, MatrixTriangle uplo, TransposeOperation trans, int m, int n,
            Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> c, Array1D<DoubleComplex> work, int lwork, out int info)
        {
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
            else if (trans != TransposeOperation.None && trans != TransposeOperation.ConjugateTranspose)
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
                    nb = left ? Ilaenv(1, "ZUNMQL", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "ZUNMQL", opts, m, n - 1, n - 1, -1);
                else
                    nb = left ? Ilaenv(1, "ZUNMQR", opts, m - 1, n, m - 1, -1) : Ilaenv(1, "ZUNMQR", opts, m, n - 1, n - 1, -1);
                lwkopt = nw * nb;
                work[0] = new DoubleComplex(lwkopt);
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZUNMTR", -info);
                return;
            }
            if (lquery) return;

            if (m == 0 || n == 0 || nq == 1)
            {
                work[0] = DoubleComplex.One;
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
                ZUNMQL(side, trans, mi, ni, nq - 1, a.From(0, 1), tau, c, work, lwork, out iinfo);
            }
            else
            {
                // Q from ZHETRD with uplo Lower.
                int i1 = left ? 1 : 0;
                int i2 = left ? 0 : 1;
                Zunmqr(side, trans, mi, ni, nq - 1, a.From(1, 0), tau, c.From(i1, i2), work, lwork, out iinfo);
            }
            work[0] = new DoubleComplex(lwkopt);
        }
    }
}
