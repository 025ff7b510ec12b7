namespace Extreme
{
    using Mathematics;
    using System;
    using Collections;

    /// <summary>
    /// LAPack functions.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {

        /// <summary>
        /// Norm of an n-by-n triangular band matrix with k off-diagonals, stored by columns in ab.
        /// In Upper storage, element (i,j) sits in band row k+i-j, so the diagonal is row k. In
        /// Lower storage, the diagonal is row 0 and the subdiagonals follow below it. When n is 0
        /// the result is zero.
        /// </summary>
        public static A V(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int n, int k, Array2D<A> ab, Array1D<A> work)
        {
            A @value = Operations<A>.Zero;
            bool unitDiag = false;
            int i = 0;
            int j = 0;
            int ldw = 0;
            A sum = Operations<A>.Zero;
            A scale = Operations<A>.Zero;
            A result = Operations<A>.Zero;

            int ldab = ab.LeadingDimension;
            Array1D<A> col;
            if (n == 0)
            {
                result = Operations<A>.Zero;
            }
            else if (norm == MatrixNorm.Maximum)
            {
                if (diag == MatrixDiagonal.UnitDiagonal)
                {
                    result = Operations<A>.One;
                    if (uplo == MatrixTriangle.Upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            col = ab.Column(j);
                            // For column j only band rows k-j..k-1 hold matrix entries. The top j
                            // rows of the band are outside the triangle. For example, with k=2 and
                            // j=0 no rows are read.
                            for (i = Math.Max(k - j + 1, 1) - 1; i < k; i++)
                            {
                                sum = Operations<A>.Abs(col[i]);
                                // A value for which O holds also replaces the running result, so
                                // it is not skipped by the comparison alone.
                                if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                                    result = sum;
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            col = ab.Column(j);
                            // Lower storage stops at n-j rows because the last columns have fewer
                            // subdiagonals than k.
                            for (i = 1; i < Math.Min(n - j, k + 1); i++)
                            {
                                sum = Operations<A>.Abs(col[i]);
                                if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                                    result = sum;
                            }
                        }
                    }
                }
                else
                {
                    result = Operations<A>.Zero;
                    if (uplo == MatrixTriangle.Upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            col = ab.Column(j);
                            for (i = Math.Max(k - j + 1, 1) - 1; i <= k; i++)
                            {
                                sum = Operations<A>.Abs(col[i]);
                                if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                                    result = sum;
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            col = ab.Column(j);
                            for (i = 0; i < Math.Min(n - j, k + 1); i++)
                            {
                                sum = Operations<A>.Abs(col[i]);
                                if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                                    result = sum;
                            }
                        }
                    }
                }
            }
            else if ((norm == MatrixNorm.OneNorm) || (norm == MatrixNorm.OneNorm))
            {
                result = Operations<A>.Zero;
                // One-norm: the largest column sum of magnitudes. With a unit diagonal, each
                // column sum starts at one in place of the stored diagonal.
                unitDiag = diag == MatrixDiagonal.UnitDiagonal;
                if (uplo == MatrixTriangle.Upper)
                {
                    for (j = 0; j < n; j++)
                    {
                        col = ab.Column(j);
                        if (unitDiag)
                        {
                            sum = Operations<A>.One;
                            for (i = Math.Max(k - j + 1, 1) - 1; i < k; i++)
                            {
                                sum = Operations<A>.Add(sum, Operations<A>.Abs(col[i]));
                            }
                        }
                        else
                        {
                            sum = Operations<A>.Zero;
                            for (i = Math.Max(k - j + 1, 1) - 1; i <= k; i++)
                            {
                                sum = Operations<A>.Add(sum, Operations<A>.Abs(col[i]));
                            }
                        }
                        if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                            result = sum;
                    }
                }
                else
                {
                    for (j = 0; j < n; j++)
                    {
                        col = ab.Column(j);
                        if (unitDiag)
                        {
                            sum = Operations<A>.One;
                            for (i = 1; i < Math.Min(n - j, k + 1); i++)
                            {
                                sum = Operations<A>.Add(sum, Operations<A>.Abs(col[i]));
                            }
                        }
                        else
                        {
                            sum = Operations<A>.Zero;
                            for (i = 0; i < Math.Min(n - j, k + 1); i++)
                            {
                                sum = Operations<A>.Add(sum, Operations<A>.Abs(col[i]));
                            }
                        }
                        if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                            result = sum;
                    }
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                result = Operations<A>.Zero;
                if (uplo == MatrixTriangle.Upper)
                {
                    if (diag == MatrixDiagonal.UnitDiagonal)
                    {
                        // Infinity norm: work accumulates row sums of magnitudes, so work must
                        // hold at least n elements. It is cleared first, or seeded with one for a
                        // unit diagonal.
                        ArrayKernels.O<A>(n, Operations<A>.One, work);
                        for (j = 0; j <= n - 1; j++)
                        {
                            col = ab.Column(j);
                            // ldw shifts matrix row i to its band row. In Upper storage, row i of
                            // column j is band row k-j+i. For example, with k=2 and j=3, row 1 is
                            // band row 0.
                            ldw = k - j;
                            for (i = Math.Max(1, j - k + 1) - 1; i <= j - 1; i++)
                            {
                                work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(col[ldw + i]));
                            }
                        }
                    }
                    else
                    {
                        ArrayKernels.O<A>(n, Operations<A>.Zero, work);
                        for (j = 0; j <= n - 1; j++)
                        {
                            col = ab.Column(j);
                            ldw = k - j;
                            for (i = Math.Max(1, j - k + 1) - 1; i <= j; i++)
                            {
                                work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(col[ldw + i]));
                            }
                        }
                    }
                }
                else if (diag == MatrixDiagonal.UnitDiagonal)
                {
                    ArrayKernels.O<A>(n, Operations<A>.One, work);
                    for (j = 0; j <= n - 1; j++)
                    {
                        col = ab.Column(j);
                        // In Lower storage, row i of column j is band row i-j, so ldw is -j.
                        ldw = 1 - j - 1;
                        for (i = j + 2 - 1; i <= Math.Min(n, j + k + 1) - 1; i++)
                        {
                            work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(col[ldw + i]));
                        }
                    }
                }
                else
                {
                    ArrayKernels.O<A>(n, Operations<A>.Zero, work);
                    for (j = 0; j <= n - 1; j++)
                    {
                        col = ab.Column(j);
                        ldw = 1 - j - 1;
                        for (i = j + 1 - 1; i < Math.Min(n, j + k + 1); i++)
                        {
                            work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(col[ldw + i]));
                        }
                    }
                }
                // The norm is the largest of the accumulated row sums.
                for (i = 0; i < n; i++)
                {
                    sum = work[i];
                    if (Operations<A>.LessThan(result, sum) || Operations<A>.IsNaN(sum))
                        result = sum;
                }
            }
            else if ((norm == default(MatrixNorm)) || (norm == MatrixNorm.Frobenius))
            {
                if (uplo == MatrixTriangle.Upper)
                {
                    if (diag == MatrixDiagonal.UnitDiagonal)
                    {
                        // Frobenius norm kept as scale*sqrt(sum). A unit diagonal contributes n
                        // ones, so the pair starts at scale 1 and sum n, and only off-diagonals
                        // are added.
                        scale = Operations<A>.One;
                        sum = Operations<A>.FromInt32(n);
                        if (k > 0)
                        {
                            // Column 0 of an upper triangle has no off-diagonal entries, so
                            // accumulation starts at column 1.
                            for (j = 1; j < n; j++)
                            {
                                GenericLapackRoutines<A>.V(Math.Min(j, k), (ArraySlice<A>)ab.ColumnFrom(Math.Max(k - j + 1, 1) - 1, j), ref scale, ref sum);
                            }
                        }
                    }
                    else
                    {
                        scale = Operations<A>.Zero;
                        // With no entries seen yet the pair is scale 0 and sum 1, which represents
                        // a norm of zero.
                        sum = Operations<A>.One;
                        for (j = 0; j < n; j++)
                        {
                            GenericLapackRoutines<A>.V(Math.Min(j + 1, k + 1), (ArraySlice<A>)ab.ColumnFrom(Math.Max(k - j + 1, 1) - 1, j), ref scale, ref sum);
                        }
                    }
                }
                else if (diag == MatrixDiagonal.UnitDiagonal)
                {
                    scale = Operations<A>.One;
                    sum = Operations<A>.FromInt32(n);
                    if (k > 0)
                    {
                        // The last column of a lower triangle has no subdiagonal entries, so it is
                        // skipped.
                        for (j = 0; j <= n - 2; j++)
                        {
                            GenericLapackRoutines<A>.V(Math.Min(n - j - 1, k), (ArraySlice<A>)ab.ColumnFrom(1, j), ref scale, ref sum);
                        }
                    }
                }
                else
                {
                    scale = Operations<A>.Zero;
                    sum = Operations<A>.One;
                    for (j = 0; j < n; j++)
                    {
                        GenericLapackRoutines<A>.V(Math.Min(n - j, k + 1), (ArraySlice<A>)ab.Column(j), ref scale, ref sum);
                    }
                }
                // Combining only at the end keeps the squares scaled, so large entries do not
                // overflow the sum of squares.
                result = Operations<A>.Multiply(scale, Operations<A>.Sqrt(sum));
            }
            @value = result;
            return @value;
        }

        /// <summary>
        /// Returns the one-based position of the first element with the largest value of f, and 0
        /// when n is below 1. Elements are read every Stride positions. For example, values 2, 5, 5
        /// give 2.
        /// </summary>
        public static int dny(int n, ArraySlice<Complex<A>> cx)
        {
            int IDAMAX = 0;
            int nincx = 0;
            int i = 0;
            A dmax = Operations<A>.Zero;
            Complex<A> zdum = Complex<A>.Zero;
            Array1D<Complex<A>> _cx = cx.AsArray1D();
            int incx = cx.Stride;

            // The delegate is created once and cached in a static field for later calls.
            if (GenericLapackRoutines<A>.acc == null)
                GenericLapackRoutines<A>.acc = new Func<Complex<A>, A>(GenericLapackRoutines<A>.Cabs1);
            var f = GenericLapackRoutines<A>.acc;

            IDAMAX = 0;
            if (n < 1)
                return IDAMAX;
            IDAMAX = 1;
            if (n == 1)
                return IDAMAX;
            if (incx != 1)
            {
                nincx = 0;
                dmax = f(_cx[0]);
                nincx = nincx + incx;
                for (i = 1; i < n; i++)
                {
                    // Only a strictly larger value moves the position, so ties keep the earliest
                    // index.
                    if (!Operations<A>.LessThanOrEqual(f(_cx[nincx]), dmax))
                    {
                        IDAMAX = i + 1;
                        dmax = f(_cx[nincx]);
                    }
                    nincx = nincx + incx;
                }
                return IDAMAX;
            }
            dmax = f(_cx[0]);
            for (i = 1; i < n; i++)
            {
                if (!Operations<A>.LessThanOrEqual(f(_cx[i]), dmax))
                {
                    IDAMAX = i + 1;
                    dmax = f(_cx[i]);
                }
            }
            return IDAMAX;
        }

        /// <summary>
        /// Sum of complex magnitudes of n elements taken every Stride positions. The result is zero
        /// when n is 0 or less. For example, 3+4i and 0+1i give 6.
        /// </summary>
        public static A dnz(int n, ArraySlice<Complex<A>> cx)
        {
            A retval = Operations<A>.Zero;
            int i = 0;
            int nincx = 0;
            A stemp = Operations<A>.Zero;
            Array1D<Complex<A>> _cx = cx.AsArray1D();
            int incx = cx.Stride;

            retval = Operations<A>.Zero;
            stemp = Operations<A>.Zero;
            if (n <= 0)
                return retval;
            if (incx != 1)
            {
                nincx = n * incx;
                // The comparison direction follows the sign of the stride, so the loop also ends
                // for a negative step.
                for (i = 0; incx > 0 ? i <= nincx - 1 : i > nincx; i += incx)
                {
                    stemp = Operations<A>.Add(stemp, Complex<A>.Abs(_cx[i]));
                }
                retval = stemp;
                return retval;
            }
            for (i = 0; i < n; i++)
            {
                stemp = Operations<A>.Add(stemp, Complex<A>.Abs(_cx[i]));
            }
            retval = stemp;
            return retval;
        }

        /// <summary>
        /// Returns the number of rows up to and including the last row with a non-zero entry, and 0
        /// for an all-zero matrix. For example, if row 2 (zero-based) is the last non-zero row, it
        /// returns 3.
        /// </summary>
        public static int O(int m, int n, Array2D<Complex<A>> a)
        {
            int retval = 0;
            int neldo = 0;
            int ldl = a.LeadingDimension;
            if (m == 0)
            {
                retval = m;
            }
            else if ((a[m - 1, 0] != Complex<A>.Zero) || (a[m - 1, n - 1] != Complex<A>.Zero))
            {
                retval = m;
            }
            else
            {
                retval = 0;
                for (int j = 0; j < n; j++)
                {
                    neldo = m;
                    // Counts each column down from the bottom until a non-zero is found.
                    // Max(neldo,1) keeps the index at 0 or above when the count reaches zero.
                    while ((a[Math.Max(neldo, 1) - 1, j] == Complex<A>.Zero) && (neldo >= 1))
                        neldo--;
                    retval = Math.Max(retval, neldo);
                }
            }
            return retval;
        }

        /// <summary>
        /// Returns the number of columns up to and including the last column with a non-zero entry,
        /// and 0 for an all-zero matrix or when n is 0.
        /// </summary>
        public static int V(int m, int n, Array2D<Complex<A>> a)
        {
            int retval = 0;
            int ldl = a.LeadingDimension;
            Array1D<Complex<A>> col;
            if (n == 0)
            {
                retval = n - 1;
            }
            else if ((a[0, n - 1] != Complex<A>.Zero) || (a[m - 1, n - 1] != Complex<A>.Zero))
            {
                retval = n - 1;
            }
            else
            {
                retval = n - 1;
                // Scans from the last column backwards and stops at the first column holding a
                // non-zero. retval+1 is then that column's count.
                for (int j = n - 1; j >= 0; j--)
                {
                    col = a.Column(j);
                    for (int i = 0; i < m; i++)
                    {
                        if (col[i] != Complex<A>.Zero)
                            return retval + 1;
                    }
                    retval--;
                }
            }
            return retval + 1;
        }

        /// <summary>
        /// Computes sqrt(scale^2+ssq^2+a^2) after dividing by the largest magnitude, so the squares
        /// cannot overflow. For example, 3, 4 and 12 give 13.
        /// </summary>
        public static A AB(A scale, A ssq, A a)
        {
            A retval = Operations<A>.Zero;
            A absan = Operations<A>.Zero;
            A absxi = Operations<A>.Zero;
            A scalei = Operations<A>.Zero;
            absan = Operations<A>.Abs(scale);
            absxi = Operations<A>.Abs(ssq);
            scalei = Operations<A>.Abs(a);
            scale = Operations<A>.Max(absan, Operations<A>.Max(absxi, scalei));
            // When all three values are zero, dividing by the largest would be 0/0, so the plain
            // sum of magnitudes is returned instead.
            if (Operations<A>.EqualTo(scale, Operations<A>.Zero))
            {
                retval = Operations<A>.Add(Operations<A>.Add(absan, absxi), scalei);
            }
            else
                retval = Operations<A>.Multiply(scale, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Add(Operations<A>.Pow(Operations<A>.Divide(absan, scale), 2), Operations<A>.Pow(Operations<A>.Divide(absxi, scale), 2)), Operations<A>.Pow(Operations<A>.Divide(scalei, scale), 2))));
            return retval;
        }
    }
}
