using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The steps of the complex generalized SVD ZGGSVD (GenericLapackRoutines.ComplexGeneralizedSvdAndHermitianFactorization): the preprocessing ZGGSVP and the
    /// Jacobi-type iteration ZTGSJA, with ZUNG2R, ZUNMR2 and ZLAPMT, in the form of the real ones
    /// (DGGSVP in GenericLapackRoutines.MachineConstantsAndGeneralizedSvd, DTGSJA and DORMR2 in GenericLapackRoutines.GeneralizedSvd) and of the double complex ZUNG2R
    /// (LapackRoutines.ComplexTriangularSolvesAndReflectorProducts), with the conjugations of the complex case.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZUNG2R: generates the m by n matrix Q with orthonormal columns, the first n columns of
        /// the product of the k reflectors that ZGEQR2 left in a and tau (unblocked).
        /// </summary>
        public static void ZUNG2R(int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0 || n > m) info = -2;
            else if (k < 0 || k > n) info = -3;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -5;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNG2R", -info);
                return;
            }
            if (n <= 0) return;
            // Columns k..n-1 start as columns of the unit matrix.
            for (int j = k; j < n; j++)
            {
                ArrayKernels.O(m, Complex<A>.Zero, a.Column(j));
                a[j, j] = Complex<A>.One;
            }
            for (int i = k - 1; i >= 0; i--)
            {
                // Apply H(i) to a(i:m, i:n) from the left.
                if (i + 1 < n)
                {
                    a[i, i] = Complex<A>.One;
                    O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), tau[i], a.From(i, i + 1), work);
                }
                if (i + 1 < m)
                    CoreImplementations<A>.Blas.MultiplyInPlace(m - i - 1, -tau[i], a.ColumnFrom(i + 1, i));
                a[i, i] = Complex<A>.One - tau[i];
                // a(0:i-1, i) is zero.
                ArrayKernels.O(i, Complex<A>.Zero, a.Column(i));
            }
        }

        /// <summary>
        /// ZUNMR2: c := op(Q) c or c op(Q), where Q = H(1)^H ... H(k)^H is stored in the rows of a
        /// as ZGERQ2 returns it. work holds n (left) or m (right) entries.
        /// </summary>
        public static void ZUNMR2(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array2D<Complex<A>> c, Array1D<Complex<A>> work, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right) info = -1;
            else if (!notran && trans != TransposeOperation.ConjugateTranspose) info = -2;
            else if (m < 0) info = -3;
            else if (n < 0) info = -4;
            else if (k < 0 || k > nq) info = -5;
            else if (a.LeadingDimension < Math.Max(1, k)) info = -7;
            else if (c.LeadingDimension < Math.Max(1, m)) info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNMR2", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;
            bool forward = (left && !notran) || (!left && notran);
            int mi = m, ni = n;
            for (int step = 0; step < k; step++)
            {
                int i = forward ? step : k - 1 - step;
                // H(i) or H(i)^H works on the first m-k+i+1 rows (left) or n-k+i+1 columns
                // (right) of c; the row of a holding it is conjugated for the product.
                if (left) mi = m - k + i + 1;
                else ni = n - k + i + 1;
                Complex<A> taui = notran ? Complex<A>.Conjugate(tau[i]) : tau[i];
                O(nq - k + i, a.RowFrom(i, 0));
                Complex<A> aii = a[i, nq - k + i];
                a[i, nq - k + i] = Complex<A>.One;
                O(side, mi, ni, a.RowFrom(i, 0), taui, c, work);
                a[i, nq - k + i] = aii;
                O(nq - k + i, a.RowFrom(i, 0));
            }
        }

        /// <summary>
        /// ZLAPMT: permutes the columns of the complex m by n matrix x by the 1-based permutation
        /// k, forward (column k[j] moves to j) or backward (column j moves to k[j]). k is restored.
        /// </summary>
        public static void ZLAPMT(bool forwrd, int m, int n, Array2D<Complex<A>> x, Array1D<int> k)
        {
            if (n <= 1) return;
            for (int i = 0; i < n; i++) k[i] = -k[i];
            if (forwrd)
            {
                for (int i = 0; i < n; i++)
                {
                    if (k[i] > 0) continue;
                    int j = i;
                    k[j] = -k[j];
                    int next = k[j] - 1;
                    while (k[next] <= 0)
                    {
                        CoreImplementations<A>.Blas.Swap(m, x.Column(j), x.Column(next));
                        k[next] = -k[next];
                        j = next;
                        next = k[next] - 1;
                    }
                }
            }
            else
            {
                for (int i = 0; i < n; i++)
                {
                    if (k[i] > 0) continue;
                    k[i] = -k[i];
                    int j = k[i] - 1;
                    while (j != i)
                    {
                        CoreImplementations<A>.Blas.Swap(m, x.Column(i), x.Column(j));
                        k[j] = -k[j];
                        j = k[j] - 1;
                    }
                }
            }
        }

        /// <summary>
        /// ZGGSVP: the preprocessing of the complex generalized SVD. It reduces a (m by n) and
        /// b (p by n) to the triangular forms that ZTGSJA takes and returns the ranks k and l,
        /// counted as diagonal entries larger than tola or tolb in modulus; u, v and q get the
        /// unitary transformations when jobu 'U', jobv 'V' and jobq 'Q'. rwork holds 2n entries;
        /// tau and work must not overlap.
        /// </summary>
        public static void ZGGSVP(char jobu, char jobv, char jobq, int m, int p, int n, Array2D<Complex<A>> a, Array2D<Complex<A>> b, A tola, A tolb,
            out int k, out int l, Array2D<Complex<A>> u, Array2D<Complex<A>> v, Array2D<Complex<A>> q, Array1D<int> iwork, Array1D<A> rwork,
            Array1D<Complex<A>> tau, Array1D<Complex<A>> work, out int info)
        {
            k = 0;
            l = 0;
            info = 0;
            Complex<A> czero = Complex<A>.Zero, cone = Complex<A>.One;
            bool wantu = jobu == 'U';
            bool wantv = jobv == 'V';
            bool wantq = jobq == 'Q';
            const bool forwrd = true;
            if (!wantu && jobu != 'N') info = -1;
            else if (!wantv && jobv != 'N') info = -2;
            else if (!wantq && jobq != 'N') info = -3;
            else if (m < 0) info = -4;
            else if (p < 0) info = -5;
            else if (n < 0) info = -6;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -8;
            else if (b.LeadingDimension < Math.Max(1, p)) info = -10;
            else if (u.LeadingDimension < 1 || (wantu && u.LeadingDimension < m)) info = -16;
            else if (v.LeadingDimension < 1 || (wantv && v.LeadingDimension < p)) info = -18;
            else if (q.LeadingDimension < 1 || (wantq && q.LeadingDimension < n)) info = -20;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGGSVP", -info);
                return;
            }

            // QR with column pivoting of b: b P = V [S11 S12; 0 0].
            ArrayKernels.O<int>(n, 0, iwork);
            O(p, n, b, iwork, tau, work, rwork, out info);
            // The same column order for a.
            ZLAPMT(forwrd, m, n, a, iwork);
            // The rank of b.
            for (int i = 0; i < Math.Min(p, n); i++)
                if (Operations<A>.GreaterThan(Complex<A>.Abs(b[i, i]), tolb))
                    l++;
            if (wantv)
            {
                // V from the reflectors below the diagonal of b.
                O(MatrixTriangle.Both, p, p, czero, czero, v);
                if (p > 1)
                    O(MatrixTriangle.Lower, p - 1, n, b.From(1, 0), v.From(1, 0));
                ZUNG2R(p, p, Math.Min(p, n), v, tau, work, out info);
            }
            // Clean up b.
            for (int j = 0; j <= l - 2; j++)
                ArrayKernels.O(l - j - 1, czero, b.Column(j).From(j + 1));
            if (p > l)
                O(MatrixTriangle.Both, p - l, n, czero, czero, b.From(l, 0));
            if (wantq)
            {
                // Q starts as the column permutation P.
                O(MatrixTriangle.Both, n, n, czero, cone, q);
                ZLAPMT(forwrd, n, n, q, iwork);
            }
            if (p >= l && n != l)
            {
                // RQ factorization of [S11 S12]: [S11 S12] = [0 S12] Z, applied to a and q.
                AB(l, n, b, tau, work, out info);
                ZUNMR2(MatrixOperationSide.Right, TransposeOperation.ConjugateTranspose, m, n, l, b, tau, a, work, out info);
                if (wantq)
                    ZUNMR2(MatrixOperationSide.Right, TransposeOperation.ConjugateTranspose, n, n, l, b, tau, q, work, out info);
                // Clean up b.
                O(MatrixTriangle.Both, l, n - l, czero, czero, b);
                for (int j = n - l; j < n; j++)
                    ArrayKernels.O(l - (j - n + l) - 1, czero, b.Column(j).From(j - n + l + 1));
            }

            // QR with column pivoting of the first n-l columns of a: A11 P = U [T11 T12; 0 0].
            ArrayKernels.O<int>(n - l, 0, iwork);
            O(m, n - l, a, iwork, tau, work, rwork, out info);
            // The rank of A11.
            for (int i = 0; i < Math.Min(m, n - l); i++)
                if (Operations<A>.GreaterThan(Complex<A>.Abs(a[i, i]), tola))
                    k++;
            // The same Q^H on the last l columns of a.
            ZUNM2R(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose, m, l, Math.Min(m, n - l), a, tau, a.From(0, n - l), work, out info);
            if (wantu)
            {
                O(MatrixTriangle.Both, m, m, czero, czero, u);
                if (m > 1)
                    O(MatrixTriangle.Lower, m - 1, n - l, a.From(1, 0), u.From(1, 0));
                ZUNG2R(m, m, Math.Min(m, n - l), u, tau, work, out info);
            }
            if (wantq)
                ZLAPMT(forwrd, n, n - l, q, iwork);
            // Clean up a.
            for (int j = 0; j <= k - 2; j++)
                ArrayKernels.O(k - j - 1, czero, a.Column(j).From(j + 1));
            if (m > k)
                O(MatrixTriangle.Both, m - k, n - l, czero, czero, a.From(k, 0));
            if (n - l > k)
            {
                // RQ factorization of [T11 T12] = [0 T12] Z1.
                AB(k, n - l, a, tau, work, out info);
                if (wantq)
                    ZUNMR2(MatrixOperationSide.Right, TransposeOperation.ConjugateTranspose, n, n - l, k, a, tau, q, work, out info);
                O(MatrixTriangle.Both, k, n - l - k, czero, czero, a);
                for (int j = n - l - k; j < n - l; j++)
                    ArrayKernels.O(k - (j - n + l + k) - 1, czero, a.Column(j).From(j - n + l + k + 1));
            }
            if (m > k)
            {
                // QR factorization of a(k:m, n-l:n), applied to u.
                ZGEQR2(m - k, l, a.From(k, n - l), tau, work, out info);
                if (wantu)
                    ZUNM2R(MatrixOperationSide.Right, TransposeOperation.None, m, m - k, Math.Min(m - k, l), a.From(k, n - l), tau, u.From(0, k), work, out info);
                // Clean up.
                for (int j = n - l; j < n; j++)
                    ArrayKernels.O(m - (j - n + k + l) - 1, czero, a.Column(j).From(j - n + k + l + 1));
            }
        }

        /// <summary>
        /// ZTGSJA: the generalized SVD of the upper triangular pair that ZGGSVP leaves in a and b,
        /// by Jacobi-type rotations (at most 40 cycles; info = 1 when they don't converge). jobu,
        /// jobv, jobq: 'U'/'V'/'Q' update the given matrix, 'I' starts from the identity, 'N'
        /// leaves it. The diagonals of the blocks are kept real. work holds 2n entries.
        /// </summary>
        public static void ZTGSJA(char jobu, char jobv, char jobq, int m, int p, int n, int k, int l, Array2D<Complex<A>> a, Array2D<Complex<A>> b,
            A tola, A tolb, Array1D<A> alpha, Array1D<A> beta, Array2D<Complex<A>> u, Array2D<Complex<A>> v, Array2D<Complex<A>> q,
            Array1D<Complex<A>> work, out int ncycle, out int info)
        {
            const int maxit = 40;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
            Complex<A> czero = Complex<A>.Zero, cone = Complex<A>.One;
            ncycle = 0;
            info = 0;
            bool initu = jobu == 'I', wantu = initu || jobu == 'U';
            bool initv = jobv == 'I', wantv = initv || jobv == 'V';
            bool initq = jobq == 'I', wantq = initq || jobq == 'Q';
            if (!wantu && jobu != 'N') info = -1;
            else if (!wantv && jobv != 'N') info = -2;
            else if (!wantq && jobq != 'N') info = -3;
            else if (m < 0) info = -4;
            else if (p < 0) info = -5;
            else if (n < 0) info = -6;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -10;
            else if (b.LeadingDimension < Math.Max(1, p)) info = -12;
            else if (u.LeadingDimension < 1 || (wantu && u.LeadingDimension < m)) info = -18;
            else if (v.LeadingDimension < 1 || (wantv && v.LeadingDimension < p)) info = -20;
            else if (q.LeadingDimension < 1 || (wantq && q.LeadingDimension < n)) info = -22;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZTGSJA", -info);
                return;
            }
            if (initu) O(MatrixTriangle.Both, m, m, czero, cone, u);
            if (initv) O(MatrixTriangle.Both, p, p, czero, cone, v);
            if (initq) O(MatrixTriangle.Both, n, n, czero, cone, q);
            var blas = CoreImplementations<A>.Blas;
            // Indices below are 0-based: row k+i of a and row i of b meet column n-l+i.
            int c0 = n - l;
            bool upper = false;
            bool converged = false;
            int kcycle;
            for (kcycle = 1; kcycle <= maxit; kcycle++)
            {
                upper = !upper;
                for (int i = 0; i < l - 1; i++)
                {
                    for (int j = i + 1; j < l; j++)
                    {
                        A a1 = zero, a3 = zero;
                        Complex<A> a2 = czero;
                        bool rowI = k + i < m, rowJ = k + j < m;
                        if (rowI) a1 = a[k + i, c0 + i].Re;
                        if (rowJ) a3 = a[k + j, c0 + j].Re;
                        A b1 = b[i, c0 + i].Re;
                        A b3 = b[j, c0 + j].Re;
                        Complex<A> b2;
                        if (upper)
                        {
                            if (rowI) a2 = a[k + i, c0 + j];
                            b2 = b[i, c0 + j];
                        }
                        else
                        {
                            if (rowJ) a2 = a[k + j, c0 + i];
                            b2 = b[j, c0 + i];
                        }
                        O(upper, a1, a2, a3, b1, b2, b3, out A csu, out Complex<A> snu, out A csv, out Complex<A> snv, out A csq, out Complex<A> snq);
                        // Rows k+i, k+j of a (U^H A) and i, j of b (V^H B), then columns n-l+i,
                        // n-l+j of both (A Q, B Q).
                        if (rowJ) ZROT(l, a.RowFrom(k + j, c0), a.RowFrom(k + i, c0), csu, Complex<A>.Conjugate(snu));
                        ZROT(l, b.RowFrom(j, c0), b.RowFrom(i, c0), csv, Complex<A>.Conjugate(snv));
                        ZROT(Math.Min(k + l, m), a.Column(c0 + j), a.Column(c0 + i), csq, snq);
                        ZROT(l, b.Column(c0 + j), b.Column(c0 + i), csq, snq);
                        if (upper)
                        {
                            if (rowI) a[k + i, c0 + j] = czero;
                            b[i, c0 + j] = czero;
                        }
                        else
                        {
                            if (rowJ) a[k + j, c0 + i] = czero;
                            b[j, c0 + i] = czero;
                        }
                        // The diagonal entries stay real.
                        if (rowI) a[k + i, c0 + i] = new Complex<A>(a[k + i, c0 + i].Re);
                        if (rowJ) a[k + j, c0 + j] = new Complex<A>(a[k + j, c0 + j].Re);
                        b[i, c0 + i] = new Complex<A>(b[i, c0 + i].Re);
                        b[j, c0 + j] = new Complex<A>(b[j, c0 + j].Re);
                        if (wantu && rowJ) ZROT(m, u.Column(k + j), u.Column(k + i), csu, snu);
                        if (wantv) ZROT(p, v.Column(j), v.Column(i), csv, snv);
                        if (wantq) ZROT(n, q.Column(c0 + j), q.Column(c0 + i), csq, snq);
                    }
                }
                if (!upper)
                {
                    // The blocks are upper triangular again: test the parallelism of the
                    // corresponding rows of a and b.
                    A error = zero;
                    for (int i = 0; i < Math.Min(l, m - k); i++)
                    {
                        blas.Copy(l - i, a.RowFrom(k + i, c0 + i), work);
                        blas.Copy(l - i, b.RowFrom(i, c0 + i), work.From(l));
                        O(l - i, work, work.From(l), out A ssmin);
                        error = Operations<A>.Max(error, ssmin);
                    }
                    if (Operations<A>.LessThanOrEqual(Operations<A>.Abs(error), Operations<A>.Min(tola, tolb)))
                    {
                        converged = true;
                        break;
                    }
                }
            }
            if (!converged)
            {
                info = 1;
                ncycle = maxit + 1;
                return;
            }
            ncycle = kcycle;
            // The pairs (alpha, beta) and the triangular R, which goes to a.
            for (int i = 0; i < k; i++)
            {
                alpha[i] = one;
                beta[i] = zero;
            }
            for (int i = 0; i < Math.Min(l, m - k); i++)
            {
                A a1 = a[k + i, c0 + i].Re;
                A b1 = b[i, c0 + i].Re;
                if (Operations<A>.NotEqualTo(a1, zero))
                {
                    A gamma = Operations<A>.Divide(b1, a1);
                    if (Operations<A>.LessThan(gamma, zero))
                    {
                        blas.MultiplyInPlace(l - i, Operations<A>.MinusOne, b.RowFrom(i, c0 + i));
                        if (wantv) blas.MultiplyInPlace(p, Operations<A>.MinusOne, v.Column(i));
                    }
                    V(Operations<A>.Abs(gamma), one, out A cs, out A sn, out A rwk);
                    beta[k + i] = cs;
                    alpha[k + i] = sn;
                    if (Operations<A>.GreaterThanOrEqual(alpha[k + i], beta[k + i]))
                        blas.MultiplyInPlace(l - i, Operations<A>.Divide(one, alpha[k + i]), a.RowFrom(k + i, c0 + i));
                    else
                    {
                        blas.MultiplyInPlace(l - i, Operations<A>.Divide(one, beta[k + i]), b.RowFrom(i, c0 + i));
                        blas.Copy(l - i, b.RowFrom(i, c0 + i), a.RowFrom(k + i, c0 + i));
                    }
                }
                else
                {
                    alpha[k + i] = zero;
                    beta[k + i] = one;
                    blas.Copy(l - i, b.RowFrom(i, c0 + i), a.RowFrom(k + i, c0 + i));
                }
            }
            for (int i = m; i < k + l; i++)
            {
                alpha[i] = zero;
                beta[i] = one;
            }
            for (int i = k + l; i < n; i++)
            {
                alpha[i] = zero;
                beta[i] = zero;
            }
        }
    }
}
