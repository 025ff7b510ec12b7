using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The routines that the generalized SVD (DGGSVD and its preprocessing DGGSVP in GenericLapackRoutines.MachineConstantsAndGeneralizedSvd) calls
    /// and no other part holds: DGEQR2, DGERQ2, DORMR2, DLAPMT, DGEQPF, DLASV2 (V, which GenericLapackRoutines.ComplexGeneralizedSvdRotations
    /// calls too), DLAGS2, DLAPLL and DTGSJA. Pivots are 1-based, as in the other parts.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DGEQR2: unblocked QR factorization A = Q*R; the reflectors stay below the diagonal of a
        /// with their scalars in tau. work holds n entries.
        /// </summary>
        public static void DGEQR2(int m, int n, Array2D<A> a, Array1D<A> tau, Array1D<A> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGEQR2", -info);
                return;
            }
            int k = Math.Min(m, n);
            for (int i = 0; i < k; i++)
            {
                A alpha = a[i, i];
                A t;
                GenericLapackRoutines<A>.O(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 1, m - 1), i), out t);
                a[i, i] = alpha;
                tau[i] = t;
                if (i < n - 1)
                {
                    A aii = a[i, i];
                    a[i, i] = Operations<A>.One;
                    GenericLapackRoutines<A>.O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), tau[i], a.From(i, i + 1), work);
                    a[i, i] = aii;
                }
            }
        }

        /// <summary>
        /// DGERQ2: unblocked RQ factorization A = R*Q; the reflectors stay in the rows of a left
        /// of the last k columns, with their scalars in tau. work holds m entries.
        /// </summary>
        public static void DGERQ2(int m, int n, Array2D<A> a, Array1D<A> tau, Array1D<A> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGERQ2", -info);
                return;
            }
            int k = Math.Min(m, n);
            for (int i = k - 1; i >= 0; i--)
            {
                // H(i) annihilates row m-k+i left of column n-k+i.
                int row = m - k + i, column = n - k + i;
                A alpha = a[row, column];
                A t;
                GenericLapackRoutines<A>.O(column + 1, ref alpha, a.RowFrom(row, 0), out t);
                a[row, column] = alpha;
                tau[i] = t;
                // Applied from the right to the rows above.
                A aii = a[row, column];
                a[row, column] = Operations<A>.One;
                GenericLapackRoutines<A>.O(MatrixOperationSide.Right, row, column + 1, a.RowFrom(row, 0), tau[i], a, work);
                a[row, column] = aii;
            }
        }

        /// <summary>
        /// DORMR2: C := op(Q)*C or C*op(Q), where Q = H(1)...H(k) is stored in the rows of a as
        /// DGERQ2 returns it. work holds n (left) or m (right) entries.
        /// </summary>
        public static void DORMR2(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<A> a, Array1D<A> tau, Array2D<A> c, Array1D<A> work, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right) info = -1;
            else if (!notran && trans != TransposeOperation.Transpose) info = -2;
            else if (m < 0) info = -3;
            else if (n < 0) info = -4;
            else if (k < 0 || k > nq) info = -5;
            else if (a.LeadingDimension < Math.Max(1, k)) info = -7;
            else if (c.LeadingDimension < Math.Max(1, m)) info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DORMR2", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;
            bool forward = (left && !notran) || (!left && notran);
            int mi = m, ni = n;
            for (int step = 0; step < k; step++)
            {
                int i = forward ? step : k - 1 - step;
                // H(i) works on the first m-k+i+1 rows (left) or n-k+i+1 columns (right) of C.
                if (left) mi = m - k + i + 1;
                else ni = n - k + i + 1;
                A aii = a[i, nq - k + i];
                a[i, nq - k + i] = Operations<A>.One;
                GenericLapackRoutines<A>.O(side, mi, ni, a.RowFrom(i, 0), tau[i], c, work);
                a[i, nq - k + i] = aii;
            }
        }

        /// <summary>
        /// DLAPMT: permutes the columns of the m by n matrix x by the 1-based permutation k,
        /// forward (column k[j] moves to j) or backward (column j moves to k[j]). k is restored.
        /// </summary>
        public static void DLAPMT(bool forwrd, int m, int n, Array2D<A> x, Array1D<int> k)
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
        /// DGEQPF: QR factorization with column pivoting, A*P = Q*R. Columns with jpvt[i] != 0 are
        /// moved to the front and factored first; on return jpvt[i] = j (1-based) means column i
        /// of A*P was column j of A. work holds 3n entries.
        /// </summary>
        public static void DGEQPF(int m, int n, Array2D<A> a, Array1D<int> jpvt, Array1D<A> tau, Array1D<A> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGEQPF", -info);
                return;
            }
            int mn = Math.Min(m, n);
            A tol3z = Operations<A>.Sqrt(GenericLapackRoutines<A>.DLAMCH('E'));
            // Move the initial (fixed) columns up front.
            int fixedCount = 0;
            for (int i = 0; i < n; i++)
            {
                if (jpvt[i] != 0)
                {
                    if (i != fixedCount)
                    {
                        CoreImplementations<A>.Blas.Swap(m, a.Column(i), a.Column(fixedCount));
                        jpvt[i] = jpvt[fixedCount];
                        jpvt[fixedCount] = i + 1;
                    }
                    else
                        jpvt[i] = i + 1;
                    fixedCount++;
                }
                else
                    jpvt[i] = i + 1;
            }
            int info2;
            if (fixedCount > 0)
            {
                int ma = Math.Min(fixedCount, m);
                GenericLapackRoutines<A>.DGEQR2(m, ma, a, tau, work, out info2);
                if (ma < n)
                    GenericLapackRoutines<A>.DORM2R(MatrixOperationSide.Left, TransposeOperation.Transpose, m, n - ma, ma, a, tau, a.From(0, ma), work, out info2);
            }
            if (fixedCount >= mn) return;
            // The partial column norms sit in work[i] and, as reference values, in work[n + i].
            for (int i = fixedCount; i < n; i++)
            {
                work[i] = CoreImplementations<A>.Blas.TwoNorm(m - fixedCount, a.ColumnFrom(fixedCount, i));
                work[n + i] = work[i];
            }
            for (int i = fixedCount; i < mn; i++)
            {
                int pvt = i + CoreImplementations<A>.Blas.AbsoluteMaxIndex(n - i, work.From(i));
                if (pvt != i)
                {
                    CoreImplementations<A>.Blas.Swap(m, a.Column(pvt), a.Column(i));
                    int itemp = jpvt[pvt];
                    jpvt[pvt] = jpvt[i];
                    jpvt[i] = itemp;
                    work[pvt] = work[i];
                    work[n + pvt] = work[n + i];
                }
                A alpha = a[i, i];
                A t;
                GenericLapackRoutines<A>.O(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 1, m - 1), i), out t);
                a[i, i] = alpha;
                tau[i] = t;
                if (i < n - 1)
                {
                    A aii = a[i, i];
                    a[i, i] = Operations<A>.One;
                    GenericLapackRoutines<A>.O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), tau[i], a.From(i, i + 1), work.From(2 * n));
                    a[i, i] = aii;
                }
                // Downdate the partial norms; recompute one when cancellation has eaten it.
                for (int j = i + 1; j < n; j++)
                {
                    if (Operations<A>.IsZero(work[j])) continue;
                    A ratio = Operations<A>.Divide(Operations<A>.Abs(a[i, j]), work[j]);
                    A temp = Operations<A>.Max(Operations<A>.Zero, Operations<A>.Subtract(Operations<A>.One, Operations<A>.Multiply(ratio, ratio)));
                    A scaled = Operations<A>.Divide(work[j], work[n + j]);
                    A temp2 = Operations<A>.Multiply(temp, Operations<A>.Multiply(scaled, scaled));
                    if (Operations<A>.LessThanOrEqual(temp2, tol3z))
                    {
                        if (m - i - 1 > 0)
                        {
                            work[j] = CoreImplementations<A>.Blas.TwoNorm(m - i - 1, a.ColumnFrom(i + 1, j));
                            work[n + j] = work[j];
                        }
                        else
                        {
                            work[j] = Operations<A>.Zero;
                            work[n + j] = Operations<A>.Zero;
                        }
                    }
                    else
                        work[j] = Operations<A>.Multiply(work[j], Operations<A>.Sqrt(temp));
                }
            }
        }

        // |x| + |y|, the size measure DLAGS2 compares rows by.
        private static A AbsSum(A x, A y)
        {
            return Operations<A>.Add(Operations<A>.Abs(x), Operations<A>.Abs(y));
        }

        // |c|*|x| + |s|*|y|.
        private static A AbsCombination(A c, A x, A s, A y)
        {
            return Operations<A>.Add(Operations<A>.Multiply(Operations<A>.Abs(c), Operations<A>.Abs(x)), Operations<A>.Multiply(Operations<A>.Abs(s), Operations<A>.Abs(y)));
        }

        /// <summary>
        /// DLAGS2: rotations U, V and Q for the 2 by 2 upper (or lower) triangular matrices
        /// A = [a1 a2; 0 a3] and B = [b1 b2; 0 b3] (lower: [a1 0; a2 a3]) such that U'*A*Q and
        /// V'*B*Q have a zero in the same off-diagonal place.
        /// </summary>
        public static void DLAGS2(bool upper, A a1, A a2, A a3, A b1, A b2, A b3, out A csu, out A snu, out A csv, out A snv, out A csq, out A snq)
        {
            A zero = Operations<A>.Zero;
            A s1, s2, snr, csr, snl, csl, r;
            A a = Operations<A>.Multiply(a1, b3);
            A d = Operations<A>.Multiply(a3, b1);
            if (upper)
            {
                A b = Operations<A>.Subtract(Operations<A>.Multiply(a2, b1), Operations<A>.Multiply(a1, b2));
                V(a, b, d, out s1, out s2, out snr, out csr, out snl, out csl);
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csl), Operations<A>.Abs(snl)) || Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csr), Operations<A>.Abs(snr)))
                {
                    A ua11r = Operations<A>.Multiply(csl, a1);
                    A ua12 = Operations<A>.Add(Operations<A>.Multiply(csl, a2), Operations<A>.Multiply(snl, a3));
                    A vb11r = Operations<A>.Multiply(csr, b1);
                    A vb12 = Operations<A>.Add(Operations<A>.Multiply(csr, b2), Operations<A>.Multiply(snr, b3));
                    A aua12 = AbsCombination(csl, a2, snl, a3);
                    A avb12 = AbsCombination(csr, b2, snr, b3);
                    if (Operations<A>.NotEqualTo(AbsSum(ua11r, ua12), zero)
                        && Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua12, AbsSum(ua11r, ua12)), Operations<A>.Divide(avb12, AbsSum(vb11r, vb12))))
                        GenericLapackRoutines<A>.V(Operations<A>.Negate(ua11r), ua12, out csq, out snq, out r);
                    else
                        GenericLapackRoutines<A>.V(Operations<A>.Negate(vb11r), vb12, out csq, out snq, out r);
                    csu = csl; snu = Operations<A>.Negate(snl);
                    csv = csr; snv = Operations<A>.Negate(snr);
                }
                else
                {
                    A ua21 = Operations<A>.Negate(Operations<A>.Multiply(snl, a1));
                    A ua22 = Operations<A>.Subtract(Operations<A>.Multiply(csl, a3), Operations<A>.Multiply(snl, a2));
                    A vb21 = Operations<A>.Negate(Operations<A>.Multiply(snr, b1));
                    A vb22 = Operations<A>.Subtract(Operations<A>.Multiply(csr, b3), Operations<A>.Multiply(snr, b2));
                    A aua22 = AbsCombination(snl, a2, csl, a3);
                    A avb22 = AbsCombination(snr, b2, csr, b3);
                    if (Operations<A>.NotEqualTo(AbsSum(ua21, ua22), zero)
                        && Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua22, AbsSum(ua21, ua22)), Operations<A>.Divide(avb22, AbsSum(vb21, vb22))))
                        GenericLapackRoutines<A>.V(Operations<A>.Negate(ua21), ua22, out csq, out snq, out r);
                    else
                        GenericLapackRoutines<A>.V(Operations<A>.Negate(vb21), vb22, out csq, out snq, out r);
                    csu = snl; snu = csl;
                    csv = snr; snv = csr;
                }
            }
            else
            {
                A c = Operations<A>.Subtract(Operations<A>.Multiply(a2, b3), Operations<A>.Multiply(a3, b2));
                V(a, c, d, out s1, out s2, out snr, out csr, out snl, out csl);
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csr), Operations<A>.Abs(snr)) || Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csl), Operations<A>.Abs(snl)))
                {
                    A ua21 = Operations<A>.Add(Operations<A>.Negate(Operations<A>.Multiply(snr, a1)), Operations<A>.Multiply(csr, a2));
                    A ua22r = Operations<A>.Multiply(csr, a3);
                    A vb21 = Operations<A>.Add(Operations<A>.Negate(Operations<A>.Multiply(snl, b1)), Operations<A>.Multiply(csl, b2));
                    A vb22r = Operations<A>.Multiply(csl, b3);
                    A aua21 = AbsCombination(snr, a1, csr, a2);
                    A avb21 = AbsCombination(snl, b1, csl, b2);
                    if (Operations<A>.NotEqualTo(AbsSum(ua21, ua22r), zero)
                        && Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua21, AbsSum(ua21, ua22r)), Operations<A>.Divide(avb21, AbsSum(vb21, vb22r))))
                        GenericLapackRoutines<A>.V(ua22r, ua21, out csq, out snq, out r);
                    else
                        GenericLapackRoutines<A>.V(vb22r, vb21, out csq, out snq, out r);
                    csu = csr; snu = Operations<A>.Negate(snr);
                    csv = csl; snv = Operations<A>.Negate(snl);
                }
                else
                {
                    A ua11 = Operations<A>.Add(Operations<A>.Multiply(csr, a1), Operations<A>.Multiply(snr, a2));
                    A ua12 = Operations<A>.Multiply(snr, a3);
                    A vb11 = Operations<A>.Add(Operations<A>.Multiply(csl, b1), Operations<A>.Multiply(snl, b2));
                    A vb12 = Operations<A>.Multiply(snl, b3);
                    A aua11 = AbsCombination(csr, a1, snr, a2);
                    A avb11 = AbsCombination(csl, b1, snl, b2);
                    if (Operations<A>.NotEqualTo(AbsSum(ua11, ua12), zero)
                        && Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua11, AbsSum(ua11, ua12)), Operations<A>.Divide(avb11, AbsSum(vb11, vb12))))
                        GenericLapackRoutines<A>.V(ua12, ua11, out csq, out snq, out r);
                    else
                        GenericLapackRoutines<A>.V(vb12, vb11, out csq, out snq, out r);
                    csu = snr; snu = csr;
                    csv = snl; snv = csl;
                }
            }
        }

        /// <summary>
        /// DLAPLL: the smallest singular value of the n by 2 matrix [x y], a measure of how far
        /// the two vectors are from parallel. x and y are overwritten.
        /// </summary>
        public static void DLAPLL(int n, Array1D<A> x, Array1D<A> y, out A ssmin)
        {
            if (n <= 1)
            {
                ssmin = Operations<A>.Zero;
                return;
            }
            A tau, ssmax;
            A x0 = x[0];
            GenericLapackRoutines<A>.O(n, ref x0, x.From(1), out tau);
            A a11 = x0;
            x[0] = Operations<A>.One;
            A c = Operations<A>.Negate(Operations<A>.Multiply(tau, CoreImplementations<A>.Blas.DotProduct(n, x, y)));
            CoreImplementations<A>.Blas.MultiplyAndAddInPlace(n, c, x, y);
            A y1 = y[1];
            GenericLapackRoutines<A>.O(n - 1, ref y1, y.From(2), out tau);
            y[1] = y1;
            GenericLapackRoutines<A>.DLAS2(a11, y[0], y[1], out ssmin, out ssmax);
        }

        /// <summary>
        /// DTGSJA: the generalized SVD of the upper triangular pair that DGGSVP leaves in a and b,
        /// by Jacobi-type rotations (at most 40 cycles; info = 1 when they don't converge). jobu,
        /// jobv, jobq: 'U'/'V'/'Q' update the given matrix, 'I' starts from the identity, 'N'
        /// leaves it. work holds 2n entries.
        /// </summary>
        public static void DTGSJA(char jobu, char jobv, char jobq, int m, int p, int n, int k, int l, Array2D<A> a, Array2D<A> b, A tola, A tolb, Array1D<A> alpha, Array1D<A> beta, Array2D<A> u, Array2D<A> v, Array2D<A> q, Array1D<A> work, out int ncycle, out int info)
        {
            const int maxit = 40;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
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
                CoreImplementations<A>.Blas.XERBLA("DTGSJA", -info);
                return;
            }
            if (initu) GenericLapackRoutines<A>.O(MatrixTriangle.Both, m, m, zero, one, u);
            if (initv) GenericLapackRoutines<A>.O(MatrixTriangle.Both, p, p, zero, one, v);
            if (initq) GenericLapackRoutines<A>.O(MatrixTriangle.Both, n, n, zero, one, q);
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<A, Complex<A>> blas = CoreImplementations<A>.Blas;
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
                        A a1 = zero, a2 = zero, a3 = zero;
                        bool rowI = k + i < m, rowJ = k + j < m;
                        if (rowI) a1 = a[k + i, c0 + i];
                        if (rowJ) a3 = a[k + j, c0 + j];
                        A b1 = b[i, c0 + i];
                        A b3 = b[j, c0 + j];
                        A b2;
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
                        A csu, snu, csv, snv, csq, snq;
                        DLAGS2(upper, a1, a2, a3, b1, b2, b3, out csu, out snu, out csv, out snv, out csq, out snq);
                        // Rows k+i, k+j of a and i, j of b, then columns n-l+i, n-l+j of both.
                        if (rowJ) blas.Rotate(l, a.RowFrom(k + j, c0), a.RowFrom(k + i, c0), csu, snu);
                        blas.Rotate(l, b.RowFrom(j, c0), b.RowFrom(i, c0), csv, snv);
                        blas.Rotate(Math.Min(k + l, m), a.Column(c0 + j), a.Column(c0 + i), csq, snq);
                        blas.Rotate(l, b.Column(c0 + j), b.Column(c0 + i), csq, snq);
                        if (upper)
                        {
                            if (rowI) a[k + i, c0 + j] = zero;
                            b[i, c0 + j] = zero;
                        }
                        else
                        {
                            if (rowJ) a[k + j, c0 + i] = zero;
                            b[j, c0 + i] = zero;
                        }
                        if (wantu && rowJ) blas.Rotate(m, u.Column(k + j), u.Column(k + i), csu, snu);
                        if (wantv) blas.Rotate(p, v.Column(j), v.Column(i), csv, snv);
                        if (wantq) blas.Rotate(n, q.Column(c0 + j), q.Column(c0 + i), csq, snq);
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
                        A ssmin;
                        DLAPLL(l - i, work, work.From(l), out ssmin);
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
                A a1 = a[k + i, c0 + i];
                A b1 = b[i, c0 + i];
                if (Operations<A>.NotEqualTo(a1, zero))
                {
                    A gamma = Operations<A>.Divide(b1, a1);
                    if (Operations<A>.LessThan(gamma, zero))
                    {
                        blas.MultiplyInPlace(l - i, Operations<A>.MinusOne, b.RowFrom(i, c0 + i));
                        if (wantv) blas.MultiplyInPlace(p, Operations<A>.MinusOne, v.Column(i));
                    }
                    A cs, sn, rwk;
                    GenericLapackRoutines<A>.V(Operations<A>.Abs(gamma), one, out cs, out sn, out rwk);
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
