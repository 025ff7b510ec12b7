using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    partial class LapackRoutines
    {
        /// <summary>
        /// FORTRAN ZGERQ2 computes an RQ factorization of a complex m by n matrix A: A = R * Q.
        /// </summary>
        /// <param name="m">The number of rows to be operated on; m &gt;= 0.</param>
        /// <param name="n">The number of columns to be operated on; n &gt;= 0.</param>
        /// <param name="a">a is COMPLEX*16 array, dimension (LDA,N). On entry, the m by n matrix A. On exit, if m.le.n, the
        /// upper triangle of the subarray A(1:m,n-m+1:n) contains the m by m upper
        /// triangular matrix R; if m.gt.n, the elements on and above the (m-n)-th
        /// subdiagonal contain the m by n upper trapezoidal matrix R; the remaining
        /// elements, with the array TAU, represent the unitary matrix Q as a
        /// product of elementary reflectors (see Further Details).</param>
        /// <param name="tau">tau is COMPLEX*16 array, dimension (min(M,N)). The scalar factors of the elementary reflectors (see Further Details).</param>
        /// <param name="work">work is COMPLEX*16 array, dimension (M). </param>
        /// <param name="info">= 0: successful exit; &lt; 0: if info = -i, the i-th argument had an illegal value.</param>
        public static void ZGERQ2(int m, int n, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array1D<DoubleComplex> work, out int info)
        {
            int i, k;
            DoubleComplex alpha;
            int lda = a.LeadingDimension;

            //
            //  Test the input arguments
            //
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
                CoreImplementations.LinearAlgebra.XERBLA("ZGERQ2", -info);
                return;
            }

            // Only min(m, n) reflectors exist; they work upward from the last row so that R ends
            // in the bottom-right of A.
            k = Math.Min(m, n);
            for (i = k - 1; i >= 0; i--)
            {
                //
                //  Generate elementary reflector H(i) to annihilate
                //  A(m-k+i,1:n-k+i)
                //
                ZLACGV(n - k + i + 1, a.Row(m - k + i));
                alpha = a[m - k + i, n - k + i];
                ZLARFG(n - k + i + 1, ref alpha, a.Row(m - k + i), out tau.Values[tau.GetIndex(i)]);
                //
                //  Apply H(i) to A(1:m-k+i-1,1:n-k+i) from the right
                //
                a[m - k + i, n - k + i] = DoubleComplex.One;
                // Only the m - k + i rows above the current row are updated, and only over its
                // first n - k + i + 1 columns.
                ZLARF(MatrixOperationSide.Right, m - k + i, n - k + i + 1, a.Row(m - k + i), tau[i], a, work);
                a[m - k + i, n - k + i] = alpha;
                // Restores conjugation on the reflector part only; the diagonal entry at n - k + i
                // already holds the final beta and must stay as it is.
                ZLACGV(n - k + i, a.Row(m - k + i));
            }
        }

    }
}
