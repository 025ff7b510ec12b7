using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The complex unblocked QR factorization and the product with its Q (ZGEQR2, ZUNM2R) that
    /// the pivoted QR ZGEQPF (GenericLapackRoutines.ComplexPivotedQRAndBandLU) calls, in the form of the double complex ones
    /// (LapackRoutines.ComplexReflectors, LapackRoutines.ComplexTriangularSolvesAndReflectorProducts).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZGEQR2: QR factorization A = Q * R of the complex m by n matrix a, unblocked. R is left
        /// in the upper triangle; Q is the product of the reflectors stored below the diagonal
        /// with scalars tau. work needs n entries.
        /// </summary>
        public static void ZGEQR2(int m, int n, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGEQR2", -info);
                return;
            }
            int k = Math.Min(m, n);
            for (int i = 0; i < k; i++)
            {
                // Generate H(i) to annihilate a(i+1:m, i).
                Complex<A> beta = a[i, i];
                Complex<A> t;
                V(m - i, ref beta, a.ColumnFrom(Math.Min(i + 1, m - 1), i), out t);
                tau[i] = t;
                a[i, i] = beta;
                if (i < n - 1)
                {
                    // Apply H(i)^H to a(i:m, i+1:n) from the left.
                    Complex<A> alpha = a[i, i];
                    a[i, i] = Complex<A>.One;
                    O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), Complex<A>.Conjugate(tau[i]), a.From(i, i + 1), work);
                    a[i, i] = alpha;
                }
            }
        }

        /// <summary>
        /// ZUNM2R: overwrites c with Q*c, Q^H*c, c*Q or c*Q^H, where Q is the product of the k
        /// reflectors that ZGEQR2 left in a and tau (unblocked).
        /// </summary>
        public static void ZUNM2R(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau,
            Array2D<Complex<A>> c, Array1D<Complex<A>> work, out int info)
        {
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!(left || side == MatrixOperationSide.Right)) info = -1;
            else if (!(notran || trans == TransposeOperation.ConjugateTranspose)) info = -2;
            else if (m < 0) info = -3;
            else if (n < 0) info = -4;
            else if (k < 0 || k > nq) info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq)) info = -7;
            else if (c.LeadingDimension < Math.Max(1, m)) info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNM2R", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;

            // Q = H(1) H(2) ... H(k): Q^H from the left and Q from the right take the reflectors
            // in forward order, the other two in reverse.
            int first, last, step;
            if (left != notran)
            {
                first = 0; last = k - 1; step = 1;
            }
            else
            {
                first = k - 1; last = 0; step = -1;
            }
            int mi = m, ni = n, ic = 0, jc = 0;
            for (int i = first; step > 0 ? i <= last : i >= last; i += step)
            {
                if (left)
                {
                    // H(i) or H(i)^H applies to c(i:m, 1:n).
                    mi = m - i;
                    ic = i;
                }
                else
                {
                    // H(i) or H(i)^H applies to c(1:m, i:n).
                    ni = n - i;
                    jc = i;
                }
                Complex<A> taui = notran ? tau[i] : Complex<A>.Conjugate(tau[i]);
                Complex<A> aii = a[i, i];
                a[i, i] = Complex<A>.One;
                O(side, mi, ni, a.ColumnFrom(i, i), taui, c.From(ic, jc), work);
                a[i, i] = aii;
            }
        }
    }
}
