using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real QR factorization that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Geqrf (DGEQRF), in the
    /// form of LapackRoutines' double one.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DGEQRF: A = Q*R in blocks of the size ILAENV gives (DGEQR2 for each panel, DLARFT and
        /// DLARFB for the trailing columns). lwork = -1 asks for the optimal size in work[0].
        /// </summary>
        public static void Geqrf(int m, int n, Array2D<A> a, Array1D<A> tau, Array1D<A> work, int lwork, out int info)
        {
            info = 0;
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
            work[0] = Operations<A>.FromInt32(n * nb);
            bool query = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            else if (lwork < Math.Max(1, n) && !query) info = -7;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGEQRF", -info);
                return;
            }
            if (query) return;
            int k = Math.Min(m, n);
            if (k == 0)
            {
                work[0] = Operations<A>.One;
                return;
            }
            int nbmin = 2, nx = 0, iws = n, ldwork = n, iinfo;
            if (nb > 1 && nb < k)
            {
                nx = Math.Max(0, GenericLapackRoutines<A>.Ilaenv(3, "DGEQRF", " ", m, n, -1, -1));
                if (nx < k)
                {
                    iws = ldwork * nb;
                    if (lwork < iws)
                    {
                        nb = lwork / ldwork;
                        nbmin = Math.Max(2, GenericLapackRoutines<A>.Ilaenv(2, "DGEQRF", " ", m, n, -1, -1));
                    }
                }
            }
            int i = 0;
            if (nb >= nbmin && nb < k && nx < k)
            {
                for (i = 0; i <= k - nx - 1; i += nb)
                {
                    int ib = Math.Min(k - i, nb);
                    GenericLapackRoutines<A>.DGEQR2(m - i, ib, a.From(i, i), tau.From(i), work, out iinfo);
                    if (i + ib < n)
                    {
                        GenericLapackRoutines<A>.DLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));
                        GenericLapackRoutines<A>.V(MatrixOperationSide.Left, TransposeOperation.Transpose, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }
                }
            }
            if (i < k)
                GenericLapackRoutines<A>.DGEQR2(m - i, n - i, a.From(i, i), tau.From(i), work, out iinfo);
            work[0] = Operations<A>.FromInt32(iws);
        }
    }
}
