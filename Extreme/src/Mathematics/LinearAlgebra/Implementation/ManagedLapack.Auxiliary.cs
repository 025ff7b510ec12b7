using System;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    public sealed partial class ManagedLapack
    {
        /// <summary>
        /// CABS1: |Re z| + |Im z|.
        /// </summary>
        private static double Cabs1(DoubleComplex z)
        {
            return Math.Abs(z.Re) + Math.Abs(z.Im);
        }

        /// <summary>
        /// CABS2: |Re z / 2| + |Im z / 2|, which cannot overflow where CABS1 might.
        /// </summary>
        private static double Cabs2(DoubleComplex z)
        {
            return Math.Abs(z.Re / 2.0) + Math.Abs(z.Im / 2.0);
        }

        /// <summary>
        /// ILAZLR: the number of rows up to and including the last row of the m by n matrix a
        /// with a non-zero entry.
        /// </summary>
        private static int ILAZLR(int m, int n, Extreme.Collections.Array2D<DoubleComplex> a)
        {
            if (m == 0) return m;
            if (a[m - 1, 0] != DoubleComplex.Zero || a[m - 1, n - 1] != DoubleComplex.Zero) return m;
            int result = 0;
            for (int j = 0; j < n; j++)
            {
                int i = m;
                while (i >= 1 && a[i - 1, j] == DoubleComplex.Zero) i--;
                result = Math.Max(result, i);
            }
            return result;
        }

        /// <summary>
        /// ILAZLC: the number of columns up to and including the last column of the m by n matrix
        /// a with a non-zero entry.
        /// </summary>
        private static int ILAZLC(int m, int n, Extreme.Collections.Array2D<DoubleComplex> a)
        {
            if (n == 0) return n;
            if (a[0, n - 1] != DoubleComplex.Zero || a[m - 1, n - 1] != DoubleComplex.Zero) return n;
            for (int j = n; j >= 1; j--)
                for (int i = 0; i < m; i++)
                    if (a[i, j - 1] != DoubleComplex.Zero) return j;
            return 0;
        }
    }
}
