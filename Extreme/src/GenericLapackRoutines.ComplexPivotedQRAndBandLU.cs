using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using System;

#pragma warning disable 1591  // ignore missing comments for public members

namespace Extreme
{

internal partial class GenericLapackRoutines<A>
{
    /// <summary>
    /// Computes a QR factorization with column pivoting of a matrix A:
    /// A*P = Q*R
    /// </summary>
    public static void O(int m, int n, Array2D<Complex<A>> a, Array1D<int> jpvt,
        Array1D<Complex<A>> tau, Array1D<Complex<A>> work, Array1D<A> rwork, out int info)
    {
        info = 0;
        int i = 0;
        int itemp = 0;
        int j = 0;
        int ma = 0;
        int mn = 0;
        int pvt = 0;
        A temp = Operations<A>.Zero;
        A temp2 = Operations<A>.Zero;
        A tol3z = Operations<A>.Zero;
        Complex<A> aii = Complex<A>.Zero;

        int lda = a.LeadingDimension;
        info = 0;
        ArraySlice<Complex<A>> ai;
        if (m < 0)
        {
            info = -1;
        }
        else  if (n < 0)
        {
            info = -2;
        }
        else  if (lda < Math.Max(1, m))
        {
            info = -4;
        }
        if (info != 0)
        {
            CoreImplementations<A>.Blas.XERBLA("ZGEQPF", -info);
            return;
        }

        mn = Math.Min(m, n);
        tol3z = Operations<A>.Sqrt(GenericLapackRoutines<A>.DLAMCH('E'));

        //* Move initial columns up front
        itemp = 0;
        for (i = 0; i < n; i++)
        {
            // A nonzero jpvt entry on input marks a column that is moved to the front and
            // factorized before any pivoting; on return jpvt[i] holds the 1-based original index
            // of column i.
            if (jpvt[i] != 0)
            {
                if (i != itemp)
                {
                    CoreImplementations<A>.Blas.Swap(m, a.Column(i), a.Column(itemp));
                    jpvt[i] = jpvt[itemp];
                    jpvt[itemp] = i + 1;
                }
                else
                {
                    jpvt[i] = i + 1;
                }
                itemp = itemp + 1;
            }
            else
            {
                jpvt[i] = i + 1;
            }
        }
        // itemp becomes the index of the last fixed column, or -1 when no column was fixed.
        itemp = itemp - 1;

        //* Factorize fixed columns
        if (itemp >= 0)
        {
            ma = Math.Min(itemp + 1, m);
            GenericLapackRoutines<A>.ZGEQR2(m, ma, a, tau, work, out info);
            if (ma < n)
            {
                GenericLapackRoutines<A>.ZUNM2R(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose,
                    m, n - ma, ma, a, tau, a.From(0, ma), work, out info);
            }
        }

        //* Factorize free columns
        if (itemp + 1 < mn)
        {
            //* Initialize partial column norms. The first n elements of rwork
            //* store the exact column norms.
            for (i = itemp + 1; i < n; i++)
            {
                rwork[i] = CoreImplementations<A>.Blas.TwoNorm(m - itemp - 1, a.ColumnFrom(itemp + 1, i));
                // rwork[n + j] keeps the last exactly computed norm of column j, for use in the
                // accuracy test during later updates.
                rwork[n + i] = rwork[i];
            }

            //* Compute factorization
            for (i = itemp + 1; i < mn; i++)
            {
                ai = a.Row(i);

                //* Determine ith pivot column and swap if necessary
                pvt = i + CoreImplementations<A>.Blas.AbsoluteMaxIndex(n - i, rwork.From(i));
                if (pvt != i)
                {
                    CoreImplementations<A>.Blas.Swap(m, a.Column(pvt), a.Column(i));
                    itemp = jpvt[pvt] - 1;
                    jpvt[pvt] = jpvt[i];
                    jpvt[i] = itemp + 1;
                    rwork[pvt] = rwork[i];
                    rwork[n + pvt] = rwork[n + i];
                }

                //* Generate elementary reflector H(i)
                aii = a[i, i];
                GenericLapackRoutines<A>.V(m - i, ref aii, a.ColumnFrom(Math.Min(i + 2, m) - 1, i), out tau.Values[tau.GetIndex(i)]);
                a[i, i] = aii;

                if (i + 1 < n)
                {
                    //* Apply H(i)' to A(i:m,i+1:n) from the left
                    aii = a[i, i];
                    // The reflector's leading element is set to one temporarily so that column i
                    // holds the full vector v; the beta from the generator is put back afterwards.
                    a[i, i] = new Complex<A>(Operations<A>.One);
                    // tau is conjugated because H(i) conjugate-transposed is what gets applied
                    // from the left.
                    GenericLapackRoutines<A>.O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), Complex<A>.Conjugate(tau[i]), a.From(i, i + 1), work);
                    a[i, i] = aii;
                }

                //* Update partial column norms
                for (j = i + 1; j < n; j++)
                {
                    // A column norm already at zero stays zero and is never downdated, which
                    // avoids dividing by zero.
                    if (Operations<A>.NotEqualTo.Invoke(rwork[j], Operations<A>.Zero))
                    {
                        temp = Operations<A>.Divide.Invoke(Complex<A>.Abs(ai[j]), rwork[j]);
                        // The factor (1 + t)(1 - t) = 1 - t*t is clamped at zero so rounding can
                        // never give a negative square root below.
                        temp = Operations<A>.Max(Operations<A>.Zero,
                            Operations<A>.Multiply.Invoke(Operations<A>.Add.Invoke(Operations<A>.One, temp), Operations<A>.Subtract.Invoke(Operations<A>.One, temp)));
                        // temp2 compares the downdated norm with the last exactly computed one;
                        // when it falls below sqrt(eps), the cheap update has lost accuracy and
                        // the norm is recomputed from the remaining rows.
                        temp2 = Operations<A>.Multiply.Invoke(temp, Operations<A>.Pow(Operations<A>.Divide.Invoke(rwork[j], rwork[n + j]), 2));
                        if (Operations<A>.LessThanOrEqual.Invoke(temp2, tol3z))
                        {
                            if (m - i - 1 > 0)
                            {
                                rwork[j] = CoreImplementations<A>.Blas.TwoNorm(m - i - 1, a.ColumnFrom(i + 1, j));
                                rwork[n + j] = rwork[j];
                            }
                            else
                            {
                                rwork[j] = Operations<A>.Zero;
                                rwork[n + j] = Operations<A>.Zero;
                            }
                        }
                        else
                        {
                            rwork[j] = Operations<A>.Multiply.Invoke(rwork[j], Operations<A>.Sqrt(temp));
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Computes an RQ factorization of a complex m-by-n matrix A:
    /// A = R * Q.
    /// </summary>
    public static void AB(int m, int n, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, out int info)
    {
        info = 0;
        int k = 0;
        int i = 0;
        Extreme.Mathematics.Complex<A> alpha = Extreme.Mathematics.Complex<A>.Zero;

        int lda = a.LeadingDimension;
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
            CoreImplementations<A>.Blas.XERBLA("ZGERQ2", -info);
            return;
        }
        k = Math.Min(m, n);
        i = k - 1;
        // Rows are processed from the bottom up so that R ends up in the last k columns, upper
        // trapezoidal against the right edge.
        while (i >= 0)
        {
            //* Generate elementary reflector H(i) to annihilate A(m-k+i,1:n-k+i-1)
            GenericLapackRoutines<A>.O(n - k + i + 1, a.Row(m - k + i));
            alpha = a[m - k + i, n - k + i];
            GenericLapackRoutines<A>.V(n - k + i + 1, ref alpha, a.Row(m - k + i), out tau.Values[tau.GetIndex(i)]);

            //* Apply H(i) to A(1:m-k+i-1,1:n-k+i) from the right
            a[m - k + i, n - k + i] = Extreme.Mathematics.Complex<A>.One;
            GenericLapackRoutines<A>.O(Extreme.Mathematics.MatrixOperationSide.Right, m - k + i, n - k + i + 1, a.Row(m - k + i), tau[i], a, work);
            a[m - k + i, n - k + i] = alpha;
            // Only the first n - k + i elements are conjugated back, since the diagonal element
            // alpha was stored already conjugated by the generator.
            GenericLapackRoutines<A>.O(n - k + i, a.Row(m - k + i));
            i = i - 1;
        }
    }

    /// <summary>
    /// Estimates the reciprocal of the condition number of a complex band matrix
    /// from its LU factorization.
    /// </summary>
    public static void Gbcon(MatrixNorm norm, int n, int kl, int ku, Array2D<Complex<A>> ab, Array1D<int> ipiv,
        A anorm, out A rcond, Array1D<Complex<A>> work, Array1D<A> rwork, out int info)
    {
        rcond = Operations<A>.Zero;
        info = 0;
        bool lnoti = false;
        bool onenrm = false;
        MatrixNorm normin = MatrixNorm.OneNorm;
        int ix = 0;
        int j = 0;
        int jp = 0;
        int kase = 0;
        int kase1 = 0;
        int kd = 0;
        int lm = 0;
        A ainvnm = Operations<A>.Zero;
        A scale = Operations<A>.Zero;
        A smlnum = Operations<A>.Zero;
        Complex<A> t = Complex<A>.Zero;
        Array1D<int> isave = new Array1D<int>(3);

        int ldab = ab.LeadingDimension;
        // The modulus delegate is created on first use and cached in a shared field.
        if (abu == null)
        {
            abu = new Func<Complex<A>, A>(Cabs1);
        }
        Func<Complex<A>, A> cabs1 = abu;

        //* Test the input parameters.
        info = 0;
        onenrm = norm == MatrixNorm.OneNorm;
        if (!onenrm && norm != MatrixNorm.InfinityNorm)
        {
            info = -1;
        }
        else if (n < 0)
        {
            info = -2;
        }
        else if (kl < 0)
        {
            info = -3;
        }
        else if (ku < 0)
        {
            info = -4;
        }
        else if (ldab < 2 * kl + ku + 1)
        {
            info = -6;
        }
        else if (Operations<A>.LessThan.Invoke(anorm, Operations<A>.Zero))
        {
            info = -8;
        }
        if (info != 0)
        {
            CoreImplementations<A>.Blas.XERBLA("ZGBCON", -info);
            return;
        }

        //* Quick return if possible
        rcond = Operations<A>.Zero;
        // An empty matrix counts as perfectly conditioned (rcond = 1); a zero anorm leaves rcond
        // at zero.
        if (n == 0)
        {
            rcond = Operations<A>.One;
            return;
        }
        else if (Operations<A>.EqualTo.Invoke(anorm, Operations<A>.Zero))
        {
            return;
        }

        smlnum = GenericLapackRoutines<A>.DLAMCH('S');

        //* Estimate the norm of inv(A).
        ainvnm = Operations<A>.Zero;
        normin = MatrixNorm.OneNorm;
        if (onenrm)
        {
            kase1 = 1;
        }
        else
        {
            kase1 = 2;
        }
        kd = kl + ku + 1;
        lnoti = kl > 0;
        kase = 0;
        while (true)
        {
            // Reverse-communication loop: the estimator returns a kase asking for a product with
            // inv(A) or with its conjugate transpose, and it ends when kase is 0.
            GenericLapackRoutines<A>.O(n, work.From(n), work, ref ainvnm, ref kase, isave);
            if (kase == 0)
            {
                break;
            }
            // kase1 picks which solve is the inverse product for the chosen norm, so the infinity
            // norm uses the transposed solves.
            if (kase == kase1)
            {
                //* Multiply by inv(L).
                if (lnoti)
                {
                    for (j = 0; j <= n - 2; j++)
                    {
                        lm = Math.Min(kl, n - j - 1);
                        // The stored row interchanges are applied in the same forward order used
                        // by the factorization, before each column of L is eliminated.
                        jp = ipiv[j] - 1;
                        t = work[jp];
                        if (jp != j)
                        {
                            work[jp] = work[j];
                            work[j] = t;
                        }
                        // L's multipliers sit in column j just below the diagonal, at band row kd.
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(lm, Operations<Complex<A>>.Negate.Invoke(t), ab.ColumnFrom(kd, j), work.From(j + 1));
                    }
                }

                //* Multiply by inv(U).
                GenericLapackRoutines<A>.ZLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin,
                    n, kl + ku, ab, work, out scale, rwork, out info);
            }
            else
            {
                //* Multiply by inv(U**H).
                GenericLapackRoutines<A>.ZLATBS(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin,
                    n, kl + ku, ab, work, out scale, rwork, out info);

                //* Multiply by inv(L**H).
                if (lnoti)
                {
                    for (j = n - 2; j >= 0; j--)
                    {
                        lm = Math.Min(kl, n - j - 1);
                        work[j] = Operations<Complex<A>>.Subtract.Invoke(work[j],
                            CoreImplementations<A>.Blas.ConjugateDotProduct(lm, ab.ColumnFrom(kd, j), work.From(j + 1)));
                        jp = ipiv[j] - 1;
                        if (jp != j)
                        {
                            t = work[jp];
                            work[jp] = work[j];
                            work[j] = t;
                        }
                    }
                }
            }

            //* Divide X by 1/SCALE if doing so will not cause overflow.
            normin = MatrixNorm.OneNorm;
            if (Operations<A>.NotEqualTo.Invoke(scale, Operations<A>.One))
            {
                ix = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, work);
                // When the solve scaled to avoid overflow and the result is too large to unscale
                // safely, the routine returns with rcond left at zero.
                if (Operations<A>.LessThan.Invoke(scale, Operations<A>.Multiply.Invoke(cabs1(work[ix]), smlnum))
                    || Operations<A>.EqualTo.Invoke(scale, Operations<A>.Zero))
                {
                    return;
                }
                GenericLapackRoutines<A>.O(n, scale, work);
            }
        }

        //* Compute the estimate of the reciprocal condition number.
        if (Operations<A>.NotEqualTo.Invoke(ainvnm, Operations<A>.Zero))
        {
            // rcond = (1 / ||inv(A)||) / ||A||; for example, norms of 4 and 5 give 0.05.
            rcond = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(Operations<A>.One, ainvnm), anorm);
        }
    }

    /// <summary>
    /// Computes an LU factorization of a complex m-by-n band matrix A.
    /// 
    /// This is the unblocked version of the algorithm.
    /// </summary>
    public static void Gbtrf(int m, int n, int kl, int ku, Array2D<Complex<A>> ab, Array1D<int> ipiv, out int info)
    {
        info = 0;
        int j = 0;
        int jp = 0;
        int ju = 0;
        int kv = 0;
        int km = 0;

        int ldab = ab.LeadingDimension;
        //* Test the input parameters.
        kv = ku + kl - 1;
        info = 0;
        if (m < 0)
        {
            info = -1;
        }
        else if (n < 0)
        {
            info = -2;
        }
        else if (kl < 0)
        {
            info = -3;
        }
        else if (ku < 0)
        {
            info = -4;
        }
        else if (ldab < kl + kv + 2)
        {
            info = -6;
        }
        if (info != 0)
        {
            CoreImplementations<A>.Blas.XERBLA("ZGBTF2", -info);
            return;
        }

        //* Quick return if possible
        if (m == 0 || n == 0)
        {
            return;
        }

        //* Gaussian elimination with partial pivoting
        //*  Set fill-in elements in columns KU+2 to KV to zero.
        j = ku + 1;
        // Only columns ku + 1 up to kv carry stored fill-in rows that start inside the leading
        // triangle, so each clears kl - (kv - j) - 1 of them.
        while (j < Math.Min(kv + 1, n))
        {
            var abj = ab.Column(j);
            ArrayKernels.O<Complex<A>>(kl - (kv - j) - 1, Complex<A>.Zero, abj.From(kv - j + 1));
            j = j + 1;
        }
        //*  JU is the index of the last column affected by the current stage
        //*  of the factorization.
        ju = 1;
        j = 0;
        while (j < Math.Min(m, n))
        {
            //*  Set fill-in elements in column J+KV to zero.
            if (j + kv + 2 <= n)
            {
                // Column j + kv + 1 enters the band through fill-in in this step, so its kl extra
                // rows are cleared before any update writes into them.
                ArrayKernels.O<Complex<A>>(kl, Complex<A>.Zero, ab.Column(j + kv + 1));
            }
            //*  Find pivot and test for singularity. KM is the number of
            //*  subdiagonal elements in the current column.
            km = Math.Min(kl, m - j - 1);
            jp = CoreImplementations<A>.Blas.AbsoluteMaxIndex(km + 1, ab.ColumnFrom(kv + 1, j)) + 1;
            // ipiv stores 1-based row numbers: jp is the 1-based offset of the pivot within the
            // column window, so jp = 1 at j = 0 records row 1.
            ipiv[j] = jp + j;
            // A zero pivot does not stop the factorization; info keeps only the first zero pivot
            // as j + 1, and later columns are still processed without the interchange or
            // elimination.
            if (ab[kv + jp, j] != Complex<A>.Zero)
            {
                // ju only grows, since a pivot row from below can carry nonzeros up to ku + jp - 1
                // columns right of j; for example j = 2, ku = 1, jp = 3 extends the update to
                // column 6, clamped to n.
                ju = Math.Max(ju, Math.Min(j + ku + jp, n));
                //*        Apply interchange to columns J to JU.
                if (jp != 1)
                {
                    // Stride ldab - 1 walks one matrix row across band columns, because each step
                    // right moves the stored diagonal up by one position.
                    CoreImplementations<A>.Blas.Swap(ju - j, ab.VectorFrom(kv + jp, j, ldab - 1), ab.VectorFrom(kv + 1, j, ldab - 1));
                }
                if (km > 0)
                {
                    CoreImplementations<A>.Blas.MultiplyInPlace(km, Operations<Extreme.Mathematics.Complex<A>>.Divide.Invoke(Extreme.Mathematics.Complex<A>.One, ab[kv + 1, j]), ab.ColumnFrom(kv + 2, j));
                    if (ju > j + 1)
                    {
                        CoreImplementations<A>.Blas.RankUpdate(km, ju - j - 1, Operations<Extreme.Mathematics.Complex<A>>.Negate.Invoke(Extreme.Mathematics.Complex<A>.One), ab.ColumnFrom(kv + 2, j), ab.VectorFrom(kv, j + 1, ldab - 1), ab.From(kv + 1, j + 1, ldab - 1));
                    }
                }
            }
            else
            {
                if (info == 0)
                {
                    info = j + 1;
                }
            }
            j = j + 1;
        }
    }
}
}
