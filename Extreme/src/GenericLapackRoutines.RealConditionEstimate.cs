using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The triangular solve with scaling DLATRS and the condition estimates that GenericLapack calls
    /// as GenericLapackRoutines&lt;T&gt;.Gecon, Trcon and Pocon (DGECON, DTRCON, DPOCON), in the form of the double ones
    /// (LapackRoutines.ReflectorsAndScaledTriangularSolve, LapackRoutines.LUAndBidiagonalDivideAndConquer, LapackRoutines.TriangularCholesky).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DLATRS: solves one of the triangular systems
        ///
        ///    A *x = s*b  or  A**T *x = s*b
        ///
        /// with scaling to prevent overflow.  Here A is an upper or lower triangular matrix, A**T denotes the transpose of A, x and b are n-element vectors, and s is a scaling
        /// factor, usually less than or equal to 1, chosen so that the components of x will
        /// be less than the overflow threshold.  If the unscaled problem will not cause
        /// overflow, the Level 2 BLAS routine DTRSV is called.  If the matrix A is singular (A(j,j) = 0 for some j), then s is set to 0 and a non-trivial solution to A*x = 0 is
        /// returned.
        /// </summary>
        public static void DLATRS(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, Array2D<A> a, Array1D<A> x, out A scale, Array1D<A> cnorm, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            scale = zero;
            info = 0;
            var la = CoreImplementations<A>.Blas;
            bool notran = false;
            bool nounit = false;
            bool upper = false;
            bool underflow = false;
            int i = 0;
            int imax = 0;
            int j = 0;
            int jfirst = 0;
            int jinc = 0;
            int jlast = 0;
            A bignum = zero;
            A grow = zero;
            A rec = zero;
            A smlnum = zero;
            A sumj = zero;
            A tjj = zero;
            A tjjs = zero;
            A tmax = zero;
            A tscal = zero;
            A uscal = zero;
            A xbnd = zero;
            A xj = zero;
            A xmax = zero;

            int lda = a.LeadingDimension;

            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            notran = trans == TransposeOperation.None;
            nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            Array1D<A> column;
            bool cond = upper || uplo == MatrixTriangle.Lower;
            if (!cond)
            {
                info = -1;
            }
            else
            {

                cond = !(!notran && trans != TransposeOperation.Transpose) || trans == TransposeOperation.ConjugateTranspose;
                if (!cond)
                {
                    info = -2;
                }
                else
                {

                    cond = nounit || diag == MatrixDiagonal.UnitDiagonal;
                    if (!cond)
                    {
                        info = -3;
                    }
                    else
                    {

                        // OneNorm has the column norms computed here; any other MatrixNorm value
                        // keeps the ones the caller supplied in CNORM.
                        cond = Enum.IsDefined(typeof(MatrixNorm), normin);
                        if (!cond)
                        {
                            info = -4;
                        }
                        else
                        {

                            cond = n >= 0;
                            if (!cond)
                            {
                                info = -5;
                            }
                            else
                            {

                                cond = lda >= Math.Max(1, n);
                                if (!cond)
                                {
                                    info = -7;
                                }
                            }
                        }
                    }
                }
            }
            cond = info == 0;
            if (!cond)
            {
                // On a bad argument the error is reported with the position of the first failing
                // parameter, and x, scale and cnorm are left as they were on entry.
                la.XERBLA("DLATRS", -info);
                return;
            }

            cond = !(n == 0);
            // With n == 0 the routine returns before scale is set to 1, so scale stays 0 and
            // nothing else is touched.
            if (!cond) return;

            smlnum = div(DLAMCH('S'), DLAMCH('P'));
            bignum = div(one, smlnum);
            scale = one;

            cond = !(normin == MatrixNorm.OneNorm);
            if (!cond)
            {

                cond = !upper;
                if (!cond)
                {

                    for (j = 0; j < n; j++)
                    {
                        // For upper triangular A this takes rows 0..j-1 of column j, the part
                        // above the diagonal, so column 0 gets a norm of 0.
                        cnorm[j] = la.OneNorm(j, a.Column(j));
                    }

                }
                else
                {

                    for (j = 0; j <= n - 2; j++)
                    {
                        // For lower triangular A this takes rows j+1..n-1 of column j; the last
                        // column has nothing below its diagonal and gets 0.
                        cnorm[j] = la.OneNorm(n - j - 1, a.ColumnFrom(j + 1, j));
                    }
                    cnorm[n - 1] = zero;

                }

            }

            imax = la.AbsoluteMaxIndex(n, cnorm);
            tmax = cnorm[imax];

            cond = !(le(tmax, bignum));
            if (!cond) tscal = one;
            else
            {
                // If a column norm is above BIGNUM, every norm is scaled so that the largest
                // becomes 1/SMLNUM. The solve then works with A*TSCAL, and at the end scale is
                // divided by TSCAL to make up for it.
                tscal = div(one, mul(smlnum, tmax));
                la.MultiplyInPlace(n, tscal, cnorm);
            }

            j = la.AbsoluteMaxIndex(n, x);
            // XMAX starts as max|b(i)|. GROW is built as a lower bound on 1/max|x(i)| over the
            // whole solve.
            xmax = Operations<A>.Abs(x[j]);
            xbnd = xmax;

            cond = !notran;

            if (!cond)
            {

                cond = !upper;
                // Forward or backward order follows the triangle: upper A with no transpose is
                // solved from the last row up, lower A from the first row down.
                if (!cond)
                {
                    jfirst = n;
                    jlast = 1;
                    jinc = -1;
                }
                else
                {
                    jfirst = 1;
                    jlast = n;
                    jinc = 1;
                }
                cond = Operations<A>.EqualTo(tscal, one);
                if (!cond)
                {
                    // Once the norms have been rescaled the growth bound is not tracked. GROW is
                    // set to 0, which always selects the scaled solve below.
                    grow = zero;
                }
                else
                {
                    cond = !nounit;
                    if (!cond)
                    {

                        grow = div(one, Operations<A>.Max(xbnd, smlnum));
                        xbnd = grow;
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            underflow = le(grow, smlnum);
                            if (underflow) break;
                            tjj = Operations<A>.Abs(a[j, j]);
                            // XBND bounds the reciprocal of the x(j) already solved, and GROW
                            // bounds the reciprocal of the elements still to be updated. Each step
                            // multiplies GROW by |A(j,j)|/(|A(j,j)|+CNORM(j)).
                            xbnd = Operations<A>.Min(xbnd, mul(Operations<A>.Min(one, tjj), grow));
                            cond = !(ge(add(tjj, cnorm[j]), smlnum));
                            if (!cond)
                            {
                                grow = mul(grow, div(tjj, add(tjj, cnorm[j])));
                            }
                            else
                            {
                                // A diagonal element and column norm that together fall below
                                // SMLNUM make the bound useless, so GROW goes to 0 and the scaled
                                // path is taken.
                                grow = zero;
                            }
                        }
                        // If the loop ends without underflow, the final bound is the smaller
                        // per-element bound XBND.
                        if (!underflow) grow = xbnd;

                    }
                    else
                    {

                        grow = Operations<A>.Min(one, div(one, Operations<A>.Max(xbnd, smlnum)));
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            cond = !(le(grow, smlnum));
                            if (!cond) break;
                            // For a unit diagonal each column can raise |x| by a factor of at most
                            // (1 + CNORM(j)). For example, CNORM(j) = 3 divides GROW by 4.
                            grow = mul(grow, div(one, add(one, cnorm[j])));
                        }

                    }
                }

            }
            else
            {

                cond = !upper;
                if (!cond)
                {
                    // For the transposed system the order flips: upper A is solved from the first
                    // row down, and lower A from the last row up.
                    jfirst = 1;
                    jlast = n;
                    jinc = 1;
                }
                else
                {
                    jfirst = n;
                    jlast = 1;
                    jinc = -1;
                }

                cond = Operations<A>.EqualTo(tscal, one);
                if (!cond)
                {
                    grow = zero;
                }
                else
                {

                    cond = !nounit;
                    if (!cond)
                    {

                        grow = div(one, Operations<A>.Max(xbnd, smlnum));
                        xbnd = grow;
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            underflow = le(grow, smlnum);
                            if (underflow) break;
                            xj = add(one, cnorm[j]);
                            // In the transposed solve x(j) grows by at most (1+CNORM(j)) before
                            // the divide by A(j,j). XBND shrinks only when the divisor is smaller
                            // than that factor.
                            grow = Operations<A>.Min(grow, div(xbnd, xj));
                            tjj = Operations<A>.Abs(a[j, j]);
                            cond = !(gt(xj, tjj));
                            if (!cond) xbnd = mul(xbnd, div(tjj, xj));
                        }
                        if (!underflow) grow = Operations<A>.Min(grow, xbnd);

                    }
                    else
                    {

                        grow = Operations<A>.Min(one, div(one, Operations<A>.Max(xbnd, smlnum)));
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            cond = !(le(grow, smlnum));
                            if (!cond) break;
                            xj = add(one, cnorm[j]);
                            grow = div(grow, xj);
                        }

                    }
                }

            }

            // GROW*TSCAL above SMLNUM means no intermediate value can overflow, so the plain
            // triangular solve is used. At this point scale is still 1.
            cond = !(gt(mul(grow, tscal), smlnum));
            if (!cond)
            {

                la.TriangularSolveInPlace(uplo, trans, diag, n, a, x);
            }
            else
            {

                cond = !(gt(xmax, bignum));
                if (!cond)
                {
                    // If b is already near the threshold, x is scaled down first so that its
                    // largest element equals BIGNUM.
                    scale = div(bignum, xmax);
                    la.MultiplyInPlace(n, scale, x);
                    xmax = bignum;
                }

                cond = !notran;
                if (!cond)
                {

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {
                        xj = Operations<A>.Abs(x[j]);
                        cond = !nounit;
                        if (!cond) tjjs = mul(a[j, j], tscal);
                        else tjjs = tscal;
                        // With a unit diagonal and no column scaling the divisor would be exactly
                        // 1, so the divide and its checks are skipped.
                        cond = nounit || Operations<A>.NotEqualTo(tscal, one);
                        if (cond)
                        {
                            tjj = Operations<A>.Abs(tjjs);
                            cond = !(gt(tjj, smlnum));
                            if (!cond)
                            {

                                cond = !(lt(tjj, one));
                                if (!cond)
                                {
                                    // A divisor below 1 can push x(j) past BIGNUM. When that would
                                    // happen, the whole of x is scaled so that |x(j)| becomes 1
                                    // first.
                                    cond = !(gt(xj, mul(tjj, bignum)));
                                    if (!cond)
                                    {
                                        rec = div(one, xj);
                                        la.MultiplyInPlace(n, rec, x);
                                        scale = mul(scale, rec);
                                        xmax = mul(xmax, rec);
                                    }
                                }
                                x[j] = div(x[j], tjjs);
                                xj = Operations<A>.Abs(x[j]);
                            }
                            else
                            {
                                cond = !(gt(tjj, zero));
                                if (!cond)
                                {

                                    cond = !(gt(xj, mul(tjj, bignum)));
                                    if (!cond)
                                    {

                                        rec = div(mul(tjj, bignum), xj);
                                        // Scaling also by 1/CNORM(j) keeps the next column update
                                        // x(j)*A(:,j) below the threshold.
                                        cond = !(gt(cnorm[j], one));
                                        if (!cond)
                                        {

                                            rec = div(rec, cnorm[j]);
                                        }
                                        la.MultiplyInPlace(n, rec, x);
                                        scale = mul(scale, rec);
                                        xmax = mul(xmax, rec);
                                    }
                                    x[j] = div(x[j], tjjs);
                                    xj = Operations<A>.Abs(x[j]);
                                }
                                else
                                {

                                    ArrayKernels.O<A>(n, zero, x);
                                    i = n;
                                    x[j] = one;
                                    xj = one;
                                    scale = zero;
                                    xmax = zero;

                                }

                            }
                        }

                        cond = !(gt(xj, one));
                        if (!cond)
                        {
                            rec = div(one, xj);
                            // The update can add up to |x(j)|*CNORM(j) to an element already as
                            // large as XMAX. If that could go past BIGNUM, x is halved on top of
                            // the 1/|x(j)| scaling.
                            cond = !(gt(cnorm[j], mul(sub(bignum, xmax), rec)));
                            if (!cond)
                            {
                                // The extra factor of 0.5 leaves headroom so that the sum stays
                                // strictly below BIGNUM.
                                rec = mul(rec, half);
                                la.MultiplyInPlace(n, rec, x);
                                scale = mul(scale, rec);
                            }
                        }
                        else
                        {
                            cond = !(gt(mul(xj, cnorm[j]), sub(bignum, xmax)));
                            if (!cond)
                            {
                                la.MultiplyInPlace(n, half, x);
                                scale = mul(scale, half);
                            }
                        }
                        cond = !upper;

                        if (!cond)
                        {

                            cond = j + 1 <= 1;
                            if (!cond)
                            {
                                // The column is multiplied by TSCAL so that the update matches the
                                // scaled matrix whose norms are in CNORM.
                                la.MultiplyAndAddInPlace(j, mul(Operations<A>.Negate(x[j]), tscal), a.Column(j), x);
                                i = la.AbsoluteMaxIndex(j, x);
                                xmax = Operations<A>.Abs(x[i]);
                            }
                        }
                        else
                        {

                            cond = j + 1 >= n;
                            if (!cond)
                            {
                                la.MultiplyAndAddInPlace(n - j - 1, mul(Operations<A>.Negate(x[j]), tscal), a.ColumnFrom(j + 1, j), x.From(j + 1));
                                // The index returned is relative to the subvector starting at j+1,
                                // so it is shifted back into x's own indexing.
                                i = j + la.AbsoluteMaxIndex(n - j - 1, x.From(j + 1)) + 1;
                                xmax = Operations<A>.Abs(x[i]);
                            }
                        }
                    }

                }
                else
                {

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {
                        column = a.Column(j);
                        xj = Operations<A>.Abs(x[j]);
                        uscal = tscal;
                        // REC is 1/max(XMAX,1). If CNORM(j)*max(XMAX,1) could exceed
                        // BIGNUM-|x(j)|, the dot product for this row could overflow.
                        rec = div(one, Operations<A>.Max(xmax, one));
                        cond = !(gt(cnorm[j], mul(sub(bignum, xj), rec)));
                        if (!cond)
                        {

                            rec = mul(rec, half);
                            cond = !nounit;
                            if (!cond) tjjs = mul(a[j, j], tscal);
                            else tjjs = tscal;
                            tjj = Operations<A>.Abs(tjjs);
                            cond = !(gt(tjj, one));
                            if (!cond)
                            {

                                rec = Operations<A>.Min(one, mul(rec, tjj));
                                // When |A(j,j)| > 1 the divide is folded into USCAL. The dot
                                // product then comes out already divided, and a smaller scaling of
                                // x is enough.
                                uscal = div(uscal, tjjs);
                            }
                            cond = !(lt(rec, one));
                            if (!cond)
                            {
                                la.MultiplyInPlace(n, rec, x);
                                scale = mul(scale, rec);
                                xmax = mul(xmax, rec);
                            }
                        }

                        sumj = zero;
                        cond = !(Operations<A>.EqualTo(uscal, one));
                        if (!cond)
                        {
                            cond = !upper;
                            // When USCAL is 1 the dot product can be used directly. Otherwise the
                            // explicit loops below apply USCAL to each term before it is summed.
                            if (!cond) sumj = la.DotProduct(j, a.Column(j), x);
                            else
                            {
                                cond = j + 1 >= n;
                                if (!cond) sumj = la.DotProduct(n - j - 1, a.ColumnFrom(j + 1, j), x.From(j + 1));
                            }
                        }
                        else
                        {
                            cond = !upper;

                            if (!cond)
                            {
                                for (i = 0; i < j; i++)
                                {
                                    sumj = add(sumj, mul(mul(column[i], uscal), x[i]));
                                }
                            }
                            else
                            {
                                cond = j + 1 >= n;

                                if (!cond)
                                {
                                    for (i = j + 1; i < n; i++)
                                    {
                                        sumj = add(sumj, mul(mul(column[i], uscal), x[i]));
                                    }
                                }
                            }

                        }

                        // If USCAL still equals TSCAL, no divide was folded in, so x(j) is
                        // corrected by the sum and then divided by the diagonal with the usual
                        // overflow checks.
                        cond = !(Operations<A>.EqualTo(uscal, tscal));
                        if (!cond)
                        {

                            x[j] = sub(x[j], sumj);
                            xj = Operations<A>.Abs(x[j]);
                            cond = !nounit;
                            if (!cond) tjjs = mul(a[j, j], tscal);
                            else tjjs = tscal;
                            cond = nounit || Operations<A>.NotEqualTo(tscal, one);
                            if (cond)
                            {
                                tjj = Operations<A>.Abs(tjjs);
                                cond = !(gt(tjj, smlnum));
                                if (!cond)
                                {

                                    cond = !(lt(tjj, one));
                                    if (!cond)
                                    {
                                        cond = !(gt(xj, mul(tjj, bignum)));
                                        if (!cond)
                                        {
                                            rec = div(one, xj);
                                            la.MultiplyInPlace(n, rec, x);
                                            scale = mul(scale, rec);
                                            xmax = mul(xmax, rec);
                                        }
                                    }
                                    x[j] = div(x[j], tjjs);
                                }
                                else
                                {
                                    cond = !(gt(tjj, zero));
                                    if (!cond)
                                    {

                                        cond = !(gt(xj, mul(tjj, bignum)));
                                        if (!cond)
                                        {

                                            rec = div(mul(tjj, bignum), xj);
                                            la.MultiplyInPlace(n, rec, x);
                                            scale = mul(scale, rec);
                                            xmax = mul(xmax, rec);
                                        }
                                        x[j] = div(x[j], tjjs);
                                    }
                                    else
                                    {

                                        ArrayKernels.O<A>(n, zero, x);
                                        i = n;
                                        x[j] = one;
                                        scale = zero;
                                        xmax = zero;

                                    }

                                }
                            }
                        }
                        else
                        {

                            x[j] = sub(div(x[j], tjjs), sumj);
                        }
                        xmax = Operations<A>.Max(xmax, Operations<A>.Abs(x[j]));
                    }

                }
                // Dividing by TSCAL accounts for the column scaling applied to the matrix, so
                // scale applies to the original A.
                scale = div(scale, tscal);
            }

            cond = Operations<A>.EqualTo(tscal, one);
            // CNORM is returned on its original scale. This matters to callers that pass it back
            // in for another solve.
            if (!cond) la.MultiplyInPlace(n, div(one, tscal), cnorm);

        }

        /// <summary>
        /// DTRCON estimates the reciprocal condition number of a triangular matrix in the 1-norm
        /// or the infinity-norm. work needs 3*n elements, iwork n.
        /// </summary>
        public static void Trcon(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<A> a, out A rcond, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            var ops = CoreImplementations<A>.Blas;
            bool onenrm = norm == MatrixNorm.OneNorm;
            rcond = zero;
            info = 0;
            if (!onenrm && norm != MatrixNorm.InfinityNorm) info = -1;
            else if (n < 0) info = -4;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -6;
            if (info != 0)
            {
                ops.XERBLA("DTRCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = one;
                return;
            }
            A smlnum = mul(DLAMCH('S'), Operations<A>.FromInt32(Math.Max(1, n)));
            A anorm = ops.TriangularMatrixNorm(norm, uplo, diag, n, n, a);
            if (le(anorm, zero)) return;
            A ainvnm = zero;
            A scale;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase1 = onenrm ? 1 : 2;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                // Reverse communication: kase 1 or 2 asks for work to be multiplied by inv(A) or
                // inv(A'); kase 0 means ainvnm holds the estimate.
                O(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (kase == kase1)
                    DLATRS(uplo, TransposeOperation.None, diag, normin, n, a, work, out scale, work.From(2 * n), out info);
                else
                    DLATRS(uplo, TransposeOperation.Transpose, diag, normin, n, a, work, out scale, work.From(2 * n), out info);
                if (Operations<A>.NotEqualTo(scale, one))
                {
                    // Dividing by scale would overflow, or scale is zero: rcond stays 0.
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (lt(scale, mul(Operations<A>.Abs(work[ix]), smlnum)) || Operations<A>.EqualTo(scale, zero)) return;
                    O(n, scale, work);
                }
            }
            if (Operations<A>.NotEqualTo(ainvnm, zero))
                rcond = div(div(one, anorm), ainvnm);
        }

        /// <summary>
        /// DPOCON estimates the reciprocal condition number in the 1-norm of a symmetric positive
        /// definite matrix from its Cholesky factor and its norm anorm. work needs 3*n elements,
        /// iwork n.
        /// </summary>
        public static void Pocon(MatrixTriangle uplo, int n, Array2D<A> a, A anorm, out A rcond, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            var ops = CoreImplementations<A>.Blas;
            rcond = zero;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            else if (lt(anorm, zero)) info = -5;
            if (info != 0)
            {
                ops.XERBLA("DPOCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = one;
                return;
            }
            if (Operations<A>.EqualTo(anorm, zero)) return;
            A smlnum = DLAMCH('S');
            A ainvnm = zero;
            A scalel, scaleu;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                O(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (uplo == MatrixTriangle.Upper)
                {
                    // inv(U') then inv(U).
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, work.From(2 * n), out info);
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, work.From(2 * n), out info);
                }
                else
                {
                    // inv(L) then inv(L').
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, work.From(2 * n), out info);
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, work.From(2 * n), out info);
                }
                A scale = mul(scalel, scaleu);
                if (Operations<A>.NotEqualTo(scale, one))
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (lt(scale, mul(Operations<A>.Abs(work[ix]), smlnum)) || Operations<A>.EqualTo(scale, zero)) return;
                    O(n, scale, work);
                }
            }
            if (Operations<A>.NotEqualTo(ainvnm, zero))
                rcond = div(div(one, ainvnm), anorm);
        }

        /// <summary>
        /// DGECON: estimates the reciprocal of the condition number of a general matrix in the
        /// 1-norm or the infinity-norm, from its LU factors (DGETRF) in a and the norm anorm of the
        /// original matrix. work holds 4n entries, iwork n.
        /// </summary>
        public static void Gecon(MatrixNorm norm, int n, Array2D<A> a, A anorm, out A rcond, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            rcond = zero;
            info = 0;
            bool onenrm = norm == MatrixNorm.OneNorm;
            if (!onenrm && norm != MatrixNorm.InfinityNorm) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            else if (lt(anorm, zero)) info = -5;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGECON", -info);
                return;
            }
            // An empty matrix is perfectly conditioned; a zero norm leaves rcond at 0.
            if (n == 0)
            {
                rcond = one;
                return;
            }
            if (Operations<A>.IsZero(anorm)) return;
            A smlnum = DLAMCH('S');
            // Estimate the norm of inv(A) = inv(U) inv(L) (or its transpose).
            A ainvnm = zero;
            int kase = 0;
            int kase1 = onenrm ? 1 : 2;
            var isave = new Array1D<int>(3);
            while (true)
            {
                O(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                A sl, su;
                if (kase == kase1)
                {
                    // Multiply by inv(L), then by inv(U).
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, work.From(2 * n), out info);
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, work.From(3 * n), out info);
                }
                else
                {
                    // Multiply by inv(U'), then by inv(L').
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, work.From(3 * n), out info);
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, work.From(2 * n), out info);
                }
                // Divide x by 1/scale if that does not overflow; otherwise rcond stays 0.
                A scale = mul(sl, su);
                if (!Operations<A>.EqualTo(scale, one))
                {
                    int ix = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, work);
                    if (lt(scale, mul(Operations<A>.Abs(work[ix]), smlnum)) || Operations<A>.IsZero(scale)) return;
                    O(n, scale, work);
                }
            }
            if (!Operations<A>.IsZero(ainvnm))
                rcond = div(div(one, ainvnm), anorm);
        }
    }
}
