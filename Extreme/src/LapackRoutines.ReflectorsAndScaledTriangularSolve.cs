#region Using directives

using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;

#endregion

namespace Extreme
{
    /// <summary>
    /// Managed implementations of LAPACK auxiliary routines.
    /// </summary>
    internal partial class LapackRoutines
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
        public static void DLATRS(Mathematics.MatrixTriangle uplo, Mathematics.TransposeOperation trans, Mathematics.MatrixDiagonal diag, Mathematics.MatrixNorm normin, int n, Collections.Array2D<double> a, Collections.Array1D<double> x, out double scale, Collections.Array1D<double> cnorm, out int info)
        {
            scale = 0;
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Mathematics.CoreImplementations.LinearAlgebra;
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
            double bignum = 0;
            double grow = 0;
            double rec = 0;
            double smlnum = 0;
            double sumj = 0;
            double tjj = 0;
            double tjjs = 0;
            double tmax = 0;
            double tscal = 0;
            double uscal = 0;
            double xbnd = 0;
            double xj = 0;
            double xmax = 0;

            /* Test the input parameters. */
            int lda = a.LeadingDimension;

            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            notran = trans == TransposeOperation.None;
            nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            Collections.Array1D<double> column;
            bool cond = upper || uplo == Mathematics.MatrixTriangle.Lower;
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

                    cond = nounit || diag == Mathematics.MatrixDiagonal.UnitDiagonal;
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

            /* Quick return if possible */

            cond = !(n == 0);
            // With n == 0 the routine returns before scale is set to 1, so scale stays 0 and
            // nothing else is touched.
            if (!cond) return;

            /* Determine machine dependent parameters to control overflow. */

            smlnum = DLAMCH('S') / DLAMCH('P');
            bignum = 1 / smlnum;
            scale = 1;

            cond = !(normin == MatrixNorm.OneNorm);
            if (!cond)
            {

                /* Compute the 1-norm of each column, not including the diagonal. */

                cond = !upper;
                if (!cond)
                {

                    /* A is upper triangular. */

                    for (j = 0; j < n; j++)
                    {
                        // For upper triangular A this takes rows 0..j-1 of column j, the part
                        // above the diagonal, so column 0 gets a norm of 0.
                        cnorm[j] = la.OneNorm(j, a.Column(j));
                    }

                }
                else
                {

                    /* A is lower triangular. */

                    for (j = 0; j <= n - 2; j++)
                    {
                        // For lower triangular A this takes rows j+1..n-1 of column j; the last
                        // column has nothing below its diagonal and gets 0.
                        cnorm[j] = la.OneNorm(n - j - 1, a.ColumnFrom(j + 1, j));
                    }
                    cnorm[n - 1] = 0;

                }

            }

            /* Scale the column norms by TSCAL if the maximum element in CNORM is */
            /* greater than BIGNUM. */

            imax = la.AbsoluteMaxIndex(n, cnorm);
            tmax = cnorm[imax];

            cond = !(tmax <= bignum);
            if (!cond) tscal = 1;
            else
            {
                // If a column norm is above BIGNUM, every norm is scaled so that the largest
                // becomes 1/SMLNUM. The solve then works with A*TSCAL, and at the end scale is
                // divided by TSCAL to make up for it.
                tscal = 1 / (smlnum * tmax);
                la.MultiplyInPlace(n, tscal, cnorm);
            }

            /* Compute a bound on the computed solution vector to see if the */
            /* Level 2 BLAS routine DTRSV can be used. */

            j = la.AbsoluteMaxIndex(n, x);
            // XMAX starts as max|b(i)|. GROW is built as a lower bound on 1/max|x(i)| over the
            // whole solve.
            xmax = Math.Abs(x[j]);
            xbnd = xmax;

            cond = !notran;

            if (!cond)
            {

                /* Compute the growth in A * x = b. */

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
                cond = tscal == 1;
                if (!cond)
                {
                    // Once the norms have been rescaled the growth bound is not tracked. GROW is
                    // set to 0, which always selects the scaled solve below.
                    grow = 0;
                }
                else
                {
                    cond = !nounit;
                    if (!cond)
                    {

                        /* A is non-unit triangular. */

                        grow = 1 / Math.Max(xbnd, smlnum);
                        xbnd = grow;
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            underflow = grow <= smlnum;
                            if (underflow) break;
                            tjj = Math.Abs(a[j, j]);
                            // XBND bounds the reciprocal of the x(j) already solved, and GROW
                            // bounds the reciprocal of the elements still to be updated. Each step
                            // multiplies GROW by |A(j,j)|/(|A(j,j)|+CNORM(j)).
                            xbnd = Math.Min(xbnd, Math.Min(1, tjj) * grow);
                            cond = !(tjj + cnorm[j] >= smlnum);
                            if (!cond)
                            {
                                grow *= tjj / (tjj + cnorm[j]);
                            }
                            else
                            {
                                // A diagonal element and column norm that together fall below
                                // SMLNUM make the bound useless, so GROW goes to 0 and the scaled
                                // path is taken.
                                grow = 0;
                            }
                        }
                        // If the loop ends without underflow, the final bound is the smaller
                        // per-element bound XBND.
                        if (!underflow) grow = xbnd;

                    }
                    else
                    {

                        /* A is unit triangular. */
                        /* G(j) = G(j-1)*( 1 + CNORM(j) ) */

                        grow = Math.Min(1, 1 / Math.Max(xbnd, smlnum));
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            cond = !(grow <= smlnum);
                            if (!cond) break;
                            // For a unit diagonal each column can raise |x| by a factor of at most
                            // (1 + CNORM(j)). For example, CNORM(j) = 3 divides GROW by 4.
                            grow *= 1 / (1 + cnorm[j]);
                        }

                    }
                }

            }
            else
            {

                /* Compute the growth in A' * x = b. */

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

                cond = tscal == 1;
                if (!cond)
                {
                    grow = 0;
                }
                else
                {

                    cond = !nounit;
                    if (!cond)
                    {

                        /* A is non-unit triangular. */

                        grow = 1 / Math.Max(xbnd, smlnum);
                        xbnd = grow;
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            underflow = grow <= smlnum;
                            if (underflow) break;
                            xj = 1 + cnorm[j];
                            // In the transposed solve x(j) grows by at most (1+CNORM(j)) before
                            // the divide by A(j,j). XBND shrinks only when the divisor is smaller
                            // than that factor.
                            grow = Math.Min(grow, xbnd / xj);
                            tjj = Math.Abs(a[j, j]);
                            cond = !(xj > tjj);
                            if (!cond) xbnd *= tjj / xj;
                        }
                        if (!underflow) grow = Math.Min(grow, xbnd);

                    }
                    else
                    {

                        /* A is unit triangular. */
                        /* G(j) = G(j-1)*( 1 + CNORM(j) ) */

                        grow = Math.Min(1, 1 / Math.Max(xbnd, smlnum));
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            cond = !(grow <= smlnum);
                            if (!cond) break;
                            xj = 1 + cnorm[j];
                            grow = grow / xj;
                        }

                    }
                }

            }

            // GROW*TSCAL above SMLNUM means no intermediate value can overflow, so the plain
            // triangular solve is used. At this point scale is still 1.
            cond = !(grow * tscal > smlnum);
            if (!cond)
            {

                /* Use the Level 2 BLAS solve if the reciprocal of the bound on */
                /* the elements of x is not too small. */

                la.TriangularSolveInPlace(uplo, trans, diag, n, a, x);
            }
            else
            {

                /* Scale X so that the components are less than overflow threshold. */

                cond = !(xmax > bignum);
                if (!cond)
                {
                    // If b is already near the threshold, x is scaled down first so that its
                    // largest element equals BIGNUM.
                    scale = bignum / xmax;
                    la.MultiplyInPlace(n, scale, x);
                    xmax = bignum;
                }

                cond = !notran;
                if (!cond)
                {

                    /* Solve A * x = b */

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {
                        xj = Math.Abs(x[j]);
                        cond = !nounit;
                        if (!cond) tjjs = a[j, j] * tscal;
                        else tjjs = tscal;
                        // With a unit diagonal and no column scaling the divisor would be exactly
                        // 1, so the divide and its checks are skipped.
                        cond = nounit || tscal != 1;
                        if (cond)
                        {
                            tjj = Math.Abs(tjjs);
                            cond = !(tjj > smlnum);
                            if (!cond)
                            {

                                /* Scale x by 1/abs(x(j)). */

                                cond = !(tjj < 1);
                                if (!cond)
                                {
                                    // A divisor below 1 can push x(j) past BIGNUM. When that would
                                    // happen, the whole of x is scaled so that |x(j)| becomes 1
                                    // first.
                                    cond = !(xj > tjj * bignum);
                                    if (!cond)
                                    {
                                        rec = 1 / xj;
                                        la.MultiplyInPlace(n, rec, x);
                                        scale = scale * rec;
                                        xmax *= rec;
                                    }
                                }
                                x[j] /= tjjs;
                                xj = Math.Abs(x[j]);
                            }
                            else
                            {
                                cond = !(tjj > 0);
                                if (!cond)
                                {

                                    /* 0 < abs(A(j,j)) <= SMLNUM: */

                                    cond = !(xj > tjj * bignum);
                                    if (!cond)
                                    {

                                        /* Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM */
                                        /* to avoid overflow when dividing by A(j,j). */

                                        rec = tjj * bignum / xj;
                                        // Scaling also by 1/CNORM(j) keeps the next column update
                                        // x(j)*A(:,j) below the threshold.
                                        cond = !(cnorm[j] > 1);
                                        if (!cond)
                                        {
                                            /* Scale by 1/CNORM(j) to avoid overflow when */
                                            /* multiplying x(j) times column j. */

                                            rec /= cnorm[j];
                                        }
                                        la.MultiplyInPlace(n, rec, x);
                                        scale = scale * rec;
                                        xmax *= rec;
                                    }
                                    x[j] /= tjjs;
                                    xj = Math.Abs(x[j]);
                                }
                                else
                                {

                                    /* A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and */
                                    /* scale = 0, and compute a solution to A*x = 0. */

                                    ArrayKernels.O<double>(n, 0, x);
                                    i = n;
                                    x[j] = 1;
                                    xj = 1;
                                    scale = 0;
                                    xmax = 0;

                                }

                            }
                        }

                        /* Scale x if necessary to avoid overflow when adding a */
                        /* multiple of column j of A. */

                        cond = !(xj > 1);
                        if (!cond)
                        {
                            rec = 1 / xj;
                            // The update can add up to |x(j)|*CNORM(j) to an element already as
                            // large as XMAX. If that could go past BIGNUM, x is halved on top of
                            // the 1/|x(j)| scaling.
                            cond = !(cnorm[j] > (bignum - xmax) * rec);
                            if (!cond)
                            {
                                // The extra factor of 0.5 leaves headroom so that the sum stays
                                // strictly below BIGNUM.
                                rec *= 0.5;
                                la.MultiplyInPlace(n, rec, x);
                                scale = scale * rec;
                            }
                        }
                        else
                        {
                            cond = !(xj * cnorm[j] > bignum - xmax);
                            if (!cond)
                            {
                                la.MultiplyInPlace(n, 0.5, x);
                                scale = scale * 0.5;
                            }
                        }
                        cond = !upper;

                        if (!cond)
                        {

                            /* Compute the update x(1:j-1) := x(1:j-1) - x(j) * A(1:j-1,j) */
                            /* and the index of the max element of x. */

                            cond = j + 1 <= 1;
                            if (!cond)
                            {
                                // The column is multiplied by TSCAL so that the update matches the
                                // scaled matrix whose norms are in CNORM.
                                la.MultiplyAndAddInPlace(j, -x[j] * tscal, a.Column(j), x);
                                i = la.AbsoluteMaxIndex(j, x);
                                xmax = Math.Abs(x[i]);
                            }
                        }
                        else
                        {

                            /* Compute the update x(j+1:n) := x(j+1:n) - x(j) * A(j+1:n,j) */
                            /* and the index of the max element of x. */

                            cond = j + 1 >= n;
                            if (!cond)
                            {
                                la.MultiplyAndAddInPlace(n - j - 1, -x[j] * tscal, a.ColumnFrom(j + 1, j), x.From(j + 1));
                                // The index returned is relative to the subvector starting at j+1,
                                // so it is shifted back into x's own indexing.
                                i = j + la.AbsoluteMaxIndex(n - j - 1, x.From(j + 1)) + 1;
                                xmax = Math.Abs(x[i]);
                            }
                        }
                    }

                }
                else
                {

                    /* Solve A' * x = b */

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {
                        column = a.Column(j);
                        xj = Math.Abs(x[j]);
                        uscal = tscal;
                        // REC is 1/max(XMAX,1). If CNORM(j)*max(XMAX,1) could exceed
                        // BIGNUM-|x(j)|, the dot product for this row could overflow.
                        rec = 1 / Math.Max(xmax, 1);
                        cond = !(cnorm[j] > (bignum - xj) * rec);
                        if (!cond)
                        {

                            /* If x(j) could overflow, scale x by 1/(2*XMAX). */

                            rec *= 0.5;
                            cond = !nounit;
                            if (!cond) tjjs = a[j, j] * tscal;
                            else tjjs = tscal;
                            tjj = Math.Abs(tjjs);
                            cond = !(tjj > 1);
                            if (!cond)
                            {

                                /* Divide by A(j,j) when scaling x if A(j,j) > 1. */

                                rec = Math.Min(1, rec * tjj);
                                // When |A(j,j)| > 1 the divide is folded into USCAL. The dot
                                // product then comes out already divided, and a smaller scaling of
                                // x is enough.
                                uscal /= tjjs;
                            }
                            cond = !(rec < 1);
                            if (!cond)
                            {
                                la.MultiplyInPlace(n, rec, x);
                                scale = scale * rec;
                                xmax *= rec;
                            }
                        }

                        /* Compute the sum of the off-diagonal elements of column j times x. */

                        sumj = 0;
                        cond = !(uscal == 1);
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
                                    sumj += column[i] * uscal * x[i];
                                }
                            }
                            else
                            {
                                cond = j + 1 >= n;

                                if (!cond)
                                {
                                    for (i = j + 1; i < n; i++)
                                    {
                                        sumj += column[i] * uscal * x[i];
                                    }
                                }
                            }

                        }

                        // If USCAL still equals TSCAL, no divide was folded in, so x(j) is
                        // corrected by the sum and then divided by the diagonal with the usual
                        // overflow checks.
                        cond = !(uscal == tscal);
                        if (!cond)
                        {

                            /* Compute x(j) := ( x(j) - sumj ) / A(j,j). */

                            x[j] -= sumj;
                            xj = Math.Abs(x[j]);
                            cond = !nounit;
                            if (!cond) tjjs = a[j, j] * tscal;
                            else tjjs = tscal;
                            cond = nounit || tscal != 1;
                            if (cond)
                            {
                                tjj = Math.Abs(tjjs);
                                cond = !(tjj > smlnum);
                                if (!cond)
                                {

                                    /* Scale x by 1/abs(x(j)). */

                                    cond = !(tjj < 1);
                                    if (!cond)
                                    {
                                        cond = !(xj > tjj * bignum);
                                        if (!cond)
                                        {
                                            rec = 1 / xj;
                                            la.MultiplyInPlace(n, rec, x);
                                            scale = scale * rec;
                                            xmax *= rec;
                                        }
                                    }
                                    x[j] /= tjjs;
                                }
                                else
                                {
                                    cond = !(tjj > 0);
                                    if (!cond)
                                    {

                                        /* 0 < abs(A(j,j)) <= SMLNUM: */

                                        cond = !(xj > tjj * bignum);
                                        if (!cond)
                                        {

                                            /* Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM. */

                                            rec = tjj * bignum / xj;
                                            la.MultiplyInPlace(n, rec, x);
                                            scale = scale * rec;
                                            xmax *= rec;
                                        }
                                        x[j] /= tjjs;
                                    }
                                    else
                                    {

                                        /* A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and */
                                        /* scale = 0, and compute a solution to A*x = 0. */

                                        ArrayKernels.O<double>(n, 0, x);
                                        i = n;
                                        x[j] = 1;
                                        scale = 0;
                                        xmax = 0;

                                    }

                                }
                            }
                        }
                        else
                        {

                            /* The dot product has already been divided by A(j,j). */

                            x[j] = x[j] / tjjs - sumj;
                        }
                        xmax = Math.Max(xmax, Math.Abs(x[j]));
                    }

                }
                // Dividing by TSCAL accounts for the column scaling applied to the matrix, so
                // scale applies to the original A.
                scale = scale / tscal;
            }

            /* Scale the column norms by 1/TSCAL for return. */

            cond = tscal == 1;
            // CNORM is returned on its original scale. This matters to callers that pass it back
            // in for another solve.
            if (!cond) la.MultiplyInPlace(n, 1.0 / tscal, cnorm);

        }      /* DLATRS */

        public static bool dpc(double x, double y)
        {
            bool result = false;
            // This is true only when x and y compare unequal. With x equal to y this is true only
            // for NaN.
            result = !(x == y);
            return result;
        }

        public static bool O(double value)
        {
            bool result = false;
            // A value is unequal to itself only when it is NaN, so this returns true exactly for
            // NaN.
            result = dpc(value, value);
            return result;
        }

        /// <summary>
        /// DLARF: applies an elementary reflector H = I - tau * v * v' to a matrix C,
        /// from either the left or the right.
        /// </summary>
        public static void DLARF(MatrixOperationSide side, int m, int n, Collections.ArraySlice<double> v, double tau, Collections.Array2D<double> c, Collections.Array1D<double> work)
        {
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Mathematics.CoreImplementations.LinearAlgebra;
            bool applyLeft = false;
            int index = 0;
            int lastv = 0;
            int lastc = 0;
            Collections.Array1D<double> values = v.AsArray1D();
            int incv = v.Stride;

            applyLeft = side == MatrixOperationSide.Left;
            lastv = 0;
            lastc = 0;
            // When tau is zero, H is the identity. LASTV stays 0 and C is left unchanged.
            bool cond = tau == 0;
            if (!cond)
            {

                /* Set up variables for scanning V. LASTV begins pointing to the end of V. */

                cond = !applyLeft;
                if (!cond) lastv = m;
                else lastv = n;
                cond = incv <= 0;
                // With a negative stride the vector is stored back to front, so its logical end is
                // at offset 0.
                if (!cond) index = (lastv - 1) * incv;
                else index = 0;

                /* Look for the last non-zero element in V. */

                while (lastv > 0 && values[index] == 0)
                {
                    lastv--;
                    index -= incv;
                }
                cond = !applyLeft;

                if (!cond)
                {
                    /* Scan for the last non-zero column in C(1:lastv,:). */

                    lastc = V(lastv, n, c);
                }
                else
                {
                    /* Scan for the last non-zero row in C(:,1:lastv). */

                    lastc = O(m, lastv, c);
                }
            }
            cond = !applyLeft;

            if (!cond)
            {

                /* Form H * C */

                cond = lastv <= 0;
                if (!cond)
                {

                    /* w(1:lastc) := C(1:lastv,1:lastc)' * v(1:lastv) */

                    la.MultiplyAndAddInPlace(TransposeOperation.Transpose, lastv, lastc, 1, c, v, 0, work);

                    /* C(1:lastv,1:lastc) := C(1:lastv,1:lastc) - tau * v(1:lastv) * w(1:lastc)' */

                    la.RankUpdate(lastv, lastc, -tau, v, work, c);
                }
            }
            else
            {

                /* Form C * H */

                cond = lastv <= 0;
                if (!cond)
                {

                    /* w(1:lastc) := C(1:lastc,1:lastv) * v(1:lastv) */

                    la.MultiplyAndAddInPlace(TransposeOperation.None, lastc, lastv, 1, c, v, 0, work);

                    /* C(1:lastc,1:lastv) := C(1:lastc,1:lastv) - tau * w(1:lastc) * v(1:lastv)' */

                    la.RankUpdate(lastc, lastv, -tau, work, v, c);
                }
            }

        }      /* DLARF */

        public static double V(double x, double y)
        {
            double result = 0;
            double w = 0d;
            double xabs = 0d;
            double yabs = 0d;
            double z = 0d;

            xabs = Math.Abs(x);
            yabs = Math.Abs(y);
            w = Math.Max(xabs, yabs);
            z = Math.Min(xabs, yabs);
            // A zero smaller magnitude returns the larger one unchanged. This also avoids 0/0 when
            // both arguments are zero.
            if (z == 0) result = w;
            else result = w * Math.Sqrt(1d + Extreme.Mathematics.Elementary.Pow(z / w, 2));
            return (result);
        }      /* DLAPY2 */

        /// <summary>
        /// DLARFG: generates a real elementary reflector H of order n, such that
        /// H * ( alpha, x )' = ( beta, 0 )' and H' * H = I.
        /// </summary>
        public static void O(int n, ref double alpha, Collections.ArraySlice<double> x, out double tau)
        {
            tau = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Mathematics.CoreImplementations.LinearAlgebra;
            int j = 0;
            int knt = 0;
            double beta = 0d;
            double rsafmn = 0d;
            double safmin = 0d;
            double xnorm = 0d;

            bool cond = n > 1;
            if (!cond)
            {
                // With n <= 1, or with x all zero, tau = 0 makes H the identity, and alpha and x
                // are left as they are.
                tau = 0;
            }
            else
            {

                xnorm = la.TwoNorm(n - 1, x);
                cond = !(xnorm == 0);
                if (!cond)
                {
                    tau = 0;
                }
                else
                {

                    /* General case */

                    beta = -ManagedLapack.CopySign(V(alpha, xnorm), alpha);
                    safmin = DLAMCH('S') / DLAMCH('E');
                    knt = 0;
                    cond = !(Math.Abs(beta) < safmin);
                    if (!cond)
                    {
                        /* XNORM and BETA may be inaccurate; scale X and recompute them. */

                        rsafmn = 1 / safmin;
                        // A tiny beta would make 1/(alpha-beta) inaccurate or overflow. So x and
                        // alpha are scaled up until |beta| reaches SAFMIN, and KNT counts the
                        // passes.
                        do
                        {
                            knt++;
                            la.MultiplyInPlace(n - 1, rsafmn, x);
                            beta *= rsafmn;
                            alpha = alpha * rsafmn;
                            cond = !(Math.Abs(beta) < safmin);
                        } while (!cond);
                        xnorm = la.TwoNorm(n - 1, x);
                        beta = -ManagedLapack.CopySign(V(alpha, xnorm), alpha);
                    }
                    // tau lies in [1,2]. The reflector vector is (1, x/(alpha-beta)), and its
                    // leading 1 is implied and not stored.
                    tau = (beta - alpha) / beta;
                    la.MultiplyInPlace(n - 1, 1 / (alpha - beta), x);
                    // Each pass of up-scaling is undone on beta, so that alpha returns the true
                    // first element of H*(alpha,x).
                    for (j = 0; j < knt; j++)
                    {
                        beta *= safmin;
                    }
                    alpha = beta;
                }
            }
        }      /* DLARFG */

        /// <summary>
        /// DLACPY: copies all or part of an m-by-n matrix A to a matrix B.
        /// </summary>
        public static void V(MatrixTriangle uplo, int m, int n, Collections.Array2D<double> a, Collections.Array2D<double> b)
        {
            int j = 0;
            Collections.Array1D<double> target, source;

            bool cond = !(uplo == MatrixTriangle.Upper);
            if (!cond)
            {

                /* Copy the upper triangular or trapezoidal part. */

                for (j = 0; j < n; j++)
                {
                    target = b.Column(j);
                    source = a.Column(j);
                    // In the upper part, column j holds at most j+1 rows, cut off at m for wide
                    // matrices.
                    ArrayKernels.O<double>(Math.Min(j + 1, m), source, target);
                }
            }
            else
            {
                cond = !(uplo == MatrixTriangle.Lower);
                if (!cond)
                {

                    /* Copy the lower triangular or trapezoidal part. */

                    for (j = 0; j < n; j++)
                    {
                        target = b.Column(j);
                        source = a.Column(j);
                        // In the lower part, column j copies rows j..m-1. If n > m, later columns
                        // get a count of m - j that is zero or negative.
                        ArrayKernels.O<double>(m - j, source.From(j), target.From(j));
                    }

                }
                else
                {

                    /* Copy the whole m-by-n matrix. */

                    for (j = 0; j < n; j++)
                    {
                        target = b.Column(j);
                        source = a.Column(j);
                        ArrayKernels.O<double>(m, source, target);
                    }
                }
            }
        }      /* DLACPY */

        /// <summary>
        /// DLAHR2: reduces the first NB columns of a general n-by-(n-k+1) matrix A so that
        /// the elements below the k-th subdiagonal are zero, and returns the matrices
        /// T and Y needed to apply the transformation to the unreduced part of A.
        /// </summary>
        public static void DLAHR2(int n, int k, int nb, Collections.Array2D<double> a, Collections.Array1D<double> tau, Collections.Array2D<double> t, Collections.Array2D<double> y)
        {
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Mathematics.CoreImplementations.LinearAlgebra;
            int i = 0;
            double ei = 0d;

            /* Quick return if possible */

            bool cond = n > 1;
            if (!cond) return;

            for (i = 0; i < nb; i++)
            {
                cond = i + 1 <= 1;
                if (!cond)
                {

                    /* Update A(K+1:N,I): subtract Y * V' from the I-th column of A. */

                    la.MultiplyAndAddInPlace(TransposeOperation.None, n - k, i, -1d, y.From(k, 0), a.Row(k + i - 1), 1d, a.ColumnFrom(k, i));

                    /* Apply I - V * T' * V' to this column (call it b) from the left, */
                    /* using the last column of T as workspace. */

                    /* w := V1' * b1 */

                    la.Copy(i, a.ColumnFrom(k, i), t.Column(nb - 1));
                    la.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, i, a.From(k, 0), t.Column(nb - 1));

                    /* w := w + V2' * b2 */

                    la.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - k - i, i, 1d, a.From(k + i, 0), a.ColumnFrom(k + i, i), 1d, t.Column(nb - 1));

                    /* w := T' * w */

                    la.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(nb - 1));

                    /* b2 := b2 - V2 * w */

                    la.MultiplyAndAddInPlace(TransposeOperation.None, n - k - i, i, -1d, a.From(k + i, 0), t.Column(nb - 1), 1d, a.ColumnFrom(k + i, i));

                    /* b1 := b1 - V1 * w */

                    la.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, i, a.From(k, 0), t.Column(nb - 1));
                    la.MultiplyAndAddInPlace(i, -1d, t.Column(nb - 1), a.ColumnFrom(k, i));

                    // The subdiagonal entry of the previous column was set to 1 to act as the
                    // reflector's implied leading element. It is restored here now that column i
                    // has been updated.
                    a[k + i - 1, i - 1] = ei;
                }

                /* Generate the elementary reflector H(I) to annihilate A(K+I+1:N,I). */

                O(n - k - i, ref a.Values[a.GetIndex(k + i, i)], a.ColumnFrom(Math.Min(k + i + 2, n) - 1, i), out tau.Values[tau.GetIndex(i)]);
                ei = a[k + i, i];
                // A 1 is stored temporarily so the column can be used directly as the full
                // reflector vector v in the products below. EI keeps the real value.
                a[k + i, i] = 1d;

                /* Compute Y(K+1:N,I). */

                la.MultiplyAndAddInPlace(TransposeOperation.None, n - k, n - k - i, 1d, a.From(k, i + 1), a.ColumnFrom(k + i, i), 0d, y.ColumnFrom(k, i));
                la.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - k - i, i, 1d, a.From(k + i, 0), a.ColumnFrom(k + i, i), 0d, t.Column(i));
                la.MultiplyAndAddInPlace(TransposeOperation.None, n - k, i, -1d, y.From(k, 0), t.Column(i), 1d, y.ColumnFrom(k, i));
                la.MultiplyInPlace(n - k, tau[i], y.ColumnFrom(k, i));

                /* Compute T(1:I,I). */

                la.MultiplyInPlace(i, -tau[i], t.Column(i));
                // T(0:i-1,i) = -tau(i) * T(0:i-1,0:i-1) * V' * v_i, which extends the upper
                // triangular T of the block reflector.
                la.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(i));
                t[i, i] = tau[i];
            }
            // The last column's subdiagonal entry was never restored inside the loop, so it is put
            // back here.
            a[k + nb - 1, nb - 1] = ei;

            /* Compute Y(1:K,1:NB). */

            V(MatrixTriangle.Both, k, nb, a.From(0, 1), y);
            la.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, k, nb, 1d, a.From(k, 0), y);
            cond = n <= k + nb;
            if (!cond) la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, k, nb, n - k - nb, 1d, a.From(0, nb + 1), a.From(k + nb, 0), 1d, y);
            la.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, k, nb, 1d, t, y);
        }      /* DLAHR2 */
    }
}
