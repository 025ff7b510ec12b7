using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex routines that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Getri, Gecon, Geqrf, Trcon, Potrf,
    /// Potri, Pocon, Pbtrf and Pbcon (ZGETRI, ZGECON, ZGEQRF, ZTRCON, ZPOTRF, ZPOTRI, ZPOCON, ZPBTRF,
    /// ZPBCON), with ZLATRS, ZPOTF2 and ZPBTF2, in the form of the double complex ones (ManagedLapack.RQ,
    /// LapackRoutines.ComplexLU, LapackRoutines.ComplexTriangularSolvesAndReflectorProducts, LapackRoutines.ComplexCholeskyAndTridiagonalQL, LapackRoutines.HermitianEigenvaluesAndBandCholesky, LapackRoutines.ComplexReflectors).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZLATRS solves one of the triangular systems
        ///
        /// A * x = s*b,  A**T * x = s*b  or  A**H * x = s*b,
        ///
        /// with scaling to prevent overflow, where A is an upper or lower
        /// triangular matrix, A**T denotes the transpose of A, A**H the
        /// conjugate transpose. x and b are n-element vectors, and s is a
        /// scaling factor of the size used to avoid overflow.
        /// </summary>
        public static void O(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, Array2D<Complex<A>> a, Array1D<Complex<A>> x, out A scale, Array1D<A> cnorm, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));

            //  Purpose
            //  =======
            //
            //
            //     ZLATRS solves one of the triangular systems
            //
            //     A * x = s*b,  A**T * x = s*b  or  A**H * x = s*b,
            //
            //     with scaling to prevent overflow, where A is an upper or lower
            //     triangular matrix, A**T denotes the transpose of A, A**H the
            //     conjugate transpose. x and b are n-element vectors, and s is a
            //     scaling factor of the size used to avoid overflow.
            //

            //  Arguments
            //  =========
            //
            // UPLO    (input) CHARACTER*1
            //          Specifies whether the matrix A is upper or lower triangular.
            //          = 'U':  Upper triangular
            //          = 'L':  Lower triangular
            //
            // TRANS   (input) CHARACTER*1
            //          Specifies the operation applied to A.
            //          = 'N':  Solve A * x = s*b        (No transpose)
            //          = 'T':  Solve A**T * x = s*b     (Transpose)
            //          = 'C':  Solve A**H * x = s*b     (Conjugate transpose)
            //
            // DIAG    (input) CHARACTER*1
            //          Specifies whether or not the matrix A is unit triangular.
            //          = 'N':  Non-unit triangular
            //          = 'U':  Unit triangular
            //
            // NORMIN  (input) CHARACTER*1
            //          Specifies whether CNORM has been set or not.
            //          = 'Y':  CNORM contains the column norms on entry
            //          = 'N':  CNORM is not set on entry.  On exit, the norms will
            //                  be computed and stored in CNORM.
            //
            // N       (input) INTEGER
            //          The order of the matrix A.  N >= 0.
            //
            // A       (input) COMPLEX*16 array, dimension (LDA,N)
            //          The triangular matrix A.  If UPLO = 'U', the leading n by n
            //          upper triangular part of the array A contains the upper
            //          triangular matrix, and the strictly lower triangular part of
            //          A is not referenced.  If UPLO = 'L', the leading n by n
            //          lower triangular part of the array A contains the lower
            //          triangular matrix, and the strictly upper triangular part of
            //          A is not referenced.  If DIAG = 'U', the diagonal elements of
            //          A are also not referenced and are assumed to be 1.
            //
            // LDA     (input) INTEGER
            //          The leading dimension of the array A.  LDA >= max (1,N).
            //
            // X       (input/output) COMPLEX*16 array, dimension (N)
            //          On entry, the right hand side b of the triangular system.
            //          On exit, X is overwritten by the solution vector x.
            //
            // SCALE   (output) DOUBLE PRECISION
            //          The scaling factor s for the triangular system
            //             A * x = s*b  or  A**T * x = s*b.
            //          If SCALE = 0, the matrix A is singular or badly scaled, and
            //          the vector x is an exact or approximate solution to A*x = 0.
            //
            // CNORM   (input or output) DOUBLE PRECISION array, dimension (N)
            //
            //          If NORMIN = 'Y', CNORM is an input argument and CNORM(j)
            //          contains the norm of the off-diagonal part of the j-th column
            //          of A.  If TRANS = 'N', CNORM(j) must be greater than or equal
            //          to the infinity-norm, and if TRANS = 'T' or 'C', CNORM(j)
            //          must be greater than or equal to the 1-norm.
            //
            //          If NORMIN = 'N', CNORM is an output argument and CNORM(j)
            //          returns the 1-norm of the offdiagonal part of the j-th column
            //          of A.
            //
            // INFO    (output) INTEGER
            //          = 0:  successful exit
            //          < 0:  if INFO = -k, the k-th argument had an illegal value

            //  Further Details
            //  ======= =======
            //
            //  A rough bound on x is computed; if that is less than overflow, ZTRSV
            //  is called, otherwise, specific code is used which checks for possible
            //  overflow or divide-by-zero at every operation.
            //
            //  A columnwise scheme is used for solving A*x = b.  The basic algorithm
            //  if A is lower triangular is
            //
            //       x[1:n] := b[1:n]
            //       for j = 1, ..., n
            //            x(j) := x(j) / A(j,j)
            //            x[j+1:n] := x[j+1:n] - x(j) * A[j+1:n,j]
            //       end
            //
            //  Define bounds on the components of x after j iterations of the loop:
            //     M(j) = bound on x[1:j]
            //     G(j) = bound on x[j+1:n]
            //  Initially, let M(0) = 0 and G(0) = max{x(i), i=1,...,n}.
            //
            //  Then for iteration j+1 we have
            //     M(j+1) <= G(j) / | A(j+1,j+1) |
            //     G(j+1) <= G(j) + M(j+1) * | A[j+2:n,j+1] |
            //            <= G(j) ( 1 + CNORM(j+1) / | A(j+1,j+1) | )
            //
            //  where CNORM(j+1) is greater than or equal to the infinity-norm of
            //  column j+1 of A, not counting the diagonal.  Hence
            //
            //     G(j) <= G(0) product ( 1 + CNORM(i) / | A(i,i) | )
            //                  1<=i<=j
            //  and
            //
            //     |x(j)| <= ( G(0) / |A(j,j)| ) product ( 1 + CNORM(i) / |A(i,i)| )
            //                                   1<=i< j
            //
            //  Since |x(j)| <= M(j), we use the Level 2 BLAS routine ZTRSV if the
            //  reciprocal of the largest M(j), j=1,..,n, is larger than
            //  max(underflow, 1/overflow).
            //
            //  The bound on x(j) is also used to determine when a step in the
            //  columnwise method can be performed without fear of overflow.  If
            //  the computed bound is greater than a large constant, x is scaled to
            //  prevent overflow, but if the bound overflows, x is set to 0, x(j) to
            //  1, and scale to 0, and a non-trivial solution to A*x = 0 is found.
            //
            //  Similarly, a row-wise scheme is used to solve A**T *x = b.  The basic
            //  algorithm for A upper triangular is
            //
            //       for j = 1, ..., n
            //            x(j) := ( b(j) - A[1:j-1,j]' * x[1:j-1] ) / A(j,j)
            //       end
            //
            //  We simultaneously compute two bounds
            //       G(j) = bound on ( b(i) - A[1:i-1,i]' * x[1:i-1] ), 1<=i<=j
            //       M(j) = bound on x(i), 1<=i<=j
            //
            //  The initial values are G(0) = 0, M(0) = max{b(i), i=1,..,n}, and we
            //  add the constraint G(j) >= G(j-1) and M(j) >= M(j-1) for j >= 1.
            //  Then the bound on x(j) is
            //
            //       M(j) <= M(j-1) * ( 1 + CNORM(j) ) / | A(j,j) |
            //
            //            <= M(0) * product ( ( 1 + CNORM(i) ) / |A(i,i)| )
            //                      1<=i<=j
            //
            //  and we can safely call ZTRSV if 1/M(n) and 1/G(n) are both greater
            //  than max(underflow, 1/overflow).
            //

            //  =====================================================================

            scale = zero;
            var LinearAlgebra = CoreImplementations<A>.Blas;

            //     .. Local Scalars ..

            int i = 0;

            A tjj = zero;
            int j = 0;
            int jfirst = 0;
            int jlast = 0;
            int jinc = 0;
            A xj = zero;
            A grow = zero;
            A rec = zero;
            A tscal = zero;
            A xmax = zero;
            A xbnd = zero;
            A smlnum = zero;
            A bignum = zero;

            Complex<A> tjjs = default(Complex<A>);
            Complex<A> uscal = default(Complex<A>);
            Complex<A> csumj = default(Complex<A>);

            int lda = a.LeadingDimension;

            Func<Complex<A>, A> abs1 = Cabs1;

            Func<Complex<A>, A> abs2 = z => Operations<A>.Add(Operations<A>.Abs(Operations<A>.Divide(z.Re, Operations<A>.FromInt32(2))), Operations<A>.Abs(Operations<A>.Divide(z.Im, Operations<A>.FromInt32(2))));

            // Function Body

            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            bool notran = trans == TransposeOperation.None;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;

            //     Test the input parameters.

            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else if (!(notran || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose))
            {
                info = -2;
            }
            else if (!(nounit || diag == MatrixDiagonal.UnitDiagonal))
            {
                info = -3;
            }
            else if (!Enum.IsDefined(typeof(MatrixNorm), normin))
            {
                info = -4;
            }
            else if (n < 0)
            {
                info = -5;
            }
            else if (lda < Math.Max(1, n))
            {
                info = -7;
            }
            if (info != 0)
            {
                // The error is reported with the positive position of the offending argument, and
                // the routine returns with x and scale unchanged except for scale = 0.
                LinearAlgebra.XERBLA("ZLATRS", -info);
                return;
            }

            //     Quick return if possible

            if (n == 0) return;

            //     Determine machine dependent parameters to control overflow.

            smlnum = DLAMCH('S');
            // bignum is kept as the exact reciprocal of smlnum after each adjustment, so the two
            // thresholds always bracket the same range.
            bignum = div(one, smlnum);
            Ignore(ref smlnum, ref bignum);
            smlnum = div(smlnum, DLAMCH('P'));
            bignum = div(one, smlnum);
            // scale starts at 1 and is only ever multiplied by factors at most 1, or set to 0 on a
            // zero pivot.
            scale = one;

            if (normin == MatrixNorm.OneNorm)
            {

                //        Compute the 1-norm of each column, not including the diagonal.

                if (upper)
                {

                    //           A is upper triangular.

                    for (j = 0; j < n; j++)
                    {
                        // In the upper case the off-diagonal part of column j is its first j
                        // entries. Column 0 therefore gets the norm of an empty vector.
                        cnorm[j] = LinearAlgebra.RealOneNorm(j, a.Column(j));
                    }
                }
                else
                {

                    //           A is lower triangular.

                    for (j = 0; j < (n - 1); j++)
                    {
                        // In the lower case the off-diagonal part is the n - j - 1 entries below
                        // the diagonal. The last column has none, so it is set to 0 directly.
                        cnorm[j] = LinearAlgebra.RealOneNorm(n - j - 1, a.ColumnFrom(j + 1, j));
                    }
                    cnorm[(n - 1)] = zero;
                }
            }

            //     Scale the column norms by TSCAL if the maximum element in CNORM is
            //     greater than BIGNUM/2.

            int imax = LinearAlgebra.AbsoluteMaxIndex(n, (ArraySlice<A>)cnorm);
            // cnorm entries are nonnegative, so the entry at the largest-magnitude index is also
            // the largest norm.
            xmax = cnorm[imax];
            if (le(xmax, mul(bignum, half)))
            {
                tscal = one;
            }
            else
            {
                // This makes tscal * xmax exactly 0.5 / smlnum, which is bignum / 2. Every scaled
                // column norm then stays at or below bignum / 2, leaving a factor of 2 of headroom
                // when norms are added to |x| values.
                tscal = div(half, mul(smlnum, xmax));
                LinearAlgebra.MultiplyInPlace(n, tscal, cnorm);
            }

            //     Compute a bound on the computed solution vector to see if the
            //     Level 2 BLAS routine ZTRSV can be used.

            xmax = zero;
            for (j = 0; j < n; j++)
            {
                xmax = Operations<A>.Max(xmax, abs2(x[j]));
            }
            xbnd = xmax;
            if (notran)
            {

                //        Compute the growth in A * x = b.

                if (upper)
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
                // If the norms had to be rescaled, grow = 0 always sends the solve to the careful
                // scaled path below, because grow * tscal can then never exceed smlnum.
                if (Operations<A>.NotEqualTo(tscal, one))
                {
                    grow = zero;
                }
                else if (nounit)
                {

                    //           A is non-unit triangular.

                    //           Compute GROW = 1/G(j) and XBND = 1/M(j).
                    //           Initially, G(0) = max{x(i), i=1,...,n}.

                    grow = div(half, Operations<A>.Max(xbnd, smlnum));
                    xbnd = grow;
                    bool tooSmall = false;
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {

                        //              Exit the loop if the growth factor is too small.

                        if (le(grow, smlnum))
                        {
                            tooSmall = true;
                            break;
                        }

                        //              M(j) = G(j-1) / abs(A(j,j))

                        tjj = abs1(a[j, j]);
                        if (ge(tjj, smlnum))
                        {
                            // min(1, tjj) stops a large diagonal from making the bound more
                            // optimistic than G(j-1). Only small diagonals tighten xbnd.
                            xbnd = Operations<A>.Min(xbnd, mul(Operations<A>.Min(one, tjj), grow));
                        }
                        else
                        {
                            xbnd = zero;
                        }

                        //              G(j) = G(j-1)*( 1 + CNORM(j) / abs(A(j,j)) )

                        if (ge(add(tjj, cnorm[j]), smlnum))
                        {
                            // The factor tjj / (tjj + cnorm) is at most 1, so grow can only
                            // shrink. With tjj = 1 and cnorm = 3, grow is quartered.
                            grow = mul(grow, div(tjj, add(tjj, cnorm[j])));
                        }
                        else
                        {
                            grow = zero;
                        }
                    }
                    // After a full pass, 1/M is the quantity checked against smlnum. After an
                    // early exit, grow is already at or below smlnum and is left that way so the
                    // careful path is taken.
                    if (!tooSmall) grow = xbnd;

                }
                else
                {
                    //           A is unit triangular.
                    //
                    //           Compute GROW = 1/G(j), where G(0) = max{x(i), i=1,...,n}.
                    //
                    // Computing MIN
                    grow = Operations<A>.Min(one, div(half, Operations<A>.Max(xbnd, smlnum)));
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {

                        //              Exit the loop if the growth factor is too small.

                        if (le(grow, smlnum)) break;

                        //              G(j) = G(j-1)*( 1 + CNORM(j) )

                        grow = mul(grow, div(one, add(one, cnorm[j])));
                    }

                }
            }
            else
            {

                //        Compute the growth in A**T * x = b.

                if (upper)
                {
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
                if (Operations<A>.NotEqualTo(tscal, one))
                {
                    grow = zero;
                }
                else if (nounit)
                {

                    //           A is non-unit triangular.

                    //           Compute GROW = 1/G(j) and XBND = 1/M(j).
                    //           Initially, M(0) = max{x(i), i=1,...,n}.

                    grow = div(half, Operations<A>.Max(xbnd, smlnum));
                    xbnd = grow;
                    bool tooSmall = false;
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {

                        //              Exit the loop if the growth factor is too small.

                        if (le(grow, smlnum))
                        {
                            tooSmall = true;
                            break;
                        }

                        //              G(j) = max( G(j-1), M(j-1)*( 1 + CNORM(j) ) )

                        xj = add(one, cnorm[j]);
                        // G(j) is the larger of G(j-1) and M(j-1)(1 + cnorm). In reciprocal form
                        // that is the smaller of grow and xbnd / xj.
                        grow = Operations<A>.Min(grow, div(xbnd, xj));

                        //              M(j) = M(j-1)*( 1 + CNORM(j) ) / abs(A(j,j))

                        tjj = abs1(a[j, j]);
                        if (ge(tjj, smlnum))
                        {
                            // xbnd only shrinks when the step can enlarge x, which happens when xj
                            // exceeds the diagonal magnitude.
                            if (gt(xj, tjj)) xbnd = mul(xbnd, div(tjj, xj));
                        }
                        else
                        {
                            xbnd = zero;
                        }
                    }
                    // Both reciprocal bounds must stay above smlnum, so the smaller of the two
                    // decides.
                    if (!tooSmall) grow = Operations<A>.Min(grow, xbnd);
                }
                else
                {

                    //           A is unit triangular.

                    //           Compute GROW = 1/G(j), where G(0) = max{x(i), i=1,...,n}.
                    //
                    grow = Operations<A>.Min(one, div(half, Operations<A>.Max(xbnd, smlnum)));
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {

                        //              Exit the loop if the growth factor is too small.

                        if (le(grow, smlnum)) break;

                        //              G(j) = ( 1 + CNORM(j) )*G(j-1)

                        xj = add(one, cnorm[j]);
                        grow = div(grow, xj);
                    }
                }
            }

            // The unscaled triangular solve is used only when the reciprocal of the growth bound,
            // adjusted for tscal, stays above smlnum. Otherwise every step below checks for
            // overflow and rescales x as needed.
            if (gt(mul(grow, tscal), smlnum))
            {

                //        Use the Level 2 BLAS solve if the reciprocal of the bound on
                //        elements of X is not too small.

                LinearAlgebra.TriangularSolveInPlace(uplo, trans, diag, n, a, x);
            }
            else
            {
                if (gt(xmax, mul(bignum, half)))
                {

                    //           Scale X by 1/2.

                    scale = div(mul(bignum, half), xmax);
                    LinearAlgebra.MultiplyInPlace(n, scale, x);
                    xmax = bignum;
                }
                else
                {

                    //           Scale X by (1/2)*(1/TSCAL)

                    xmax = mul(xmax, two);
                }
                if (notran)
                {

                    //           Solve A * x = b

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                    {

                        //              Compute x(j) = b(j) / A(j,j), scaling x if necessary.

                        xj = abs1(x[j]);
                        if (nounit)
                        {
                            tjjs = (a[j, j] * tscal);
                        }
                        else
                        {
                            tjjs = new Complex<A>(tscal);
                        }
                        if (nounit || Operations<A>.NotEqualTo(tscal, one))
                        {
                            tjj = abs1(tjjs);
                            if (gt(tjj, smlnum))
                            {

                                //                    abs(A(j,j)) > SMLNUM:

                                if (lt(tjj, one))
                                {
                                    // Dividing by a diagonal smaller than 1 enlarges x(j) by up to
                                    // 1/tjj. If xj > tjj * bignum the quotient would pass bignum,
                                    // so all of x is first scaled to make |x(j)| equal to 1.
                                    if (gt(xj, mul(tjj, bignum)))
                                    {

                                        //                          Scale x by 1/b(j).

                                        rec = div(one, xj);
                                        LinearAlgebra.MultiplyInPlace(n, rec, x);
                                        scale = mul(scale, rec);
                                        xmax = mul(xmax, rec);
                                    }
                                }
                                // Each rescale of x is multiplied into scale, so on return A * x =
                                // scale * b still holds for the original b.
                                x[j] = (x[j] / tjjs);
                                xj = abs1(x[j]);
                            }
                            else if (gt(tjj, zero))
                            {

                                //                    0 < abs(A(j,j)) <= SMLNUM:

                                if (gt(xj, mul(tjj, bignum)))
                                {

                                    //                       Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.

                                    rec = div(mul(tjj, bignum), xj);
                                    // Dividing by cnorm(j) as well keeps x(j) times column j
                                    // within range in the update that follows the division.
                                    if (gt(cnorm[j], one))
                                    {

                                        //                          Scale by 1/CNORM(j) to avoid overflow when
                                        //                          multiplying x(j) times column j.

                                        rec = div(rec, cnorm[j]);
                                    }
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = mul(scale, rec);
                                    xmax = mul(xmax, rec);
                                }
                                x[j] = (x[j] / tjjs);

                                xj = abs1(x[j]);
                            }
                            else
                            {

                                //                    A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                //                    scale = 0, and compute a solution to A*x = 0.

                                for (i = 0; i < n; i++)
                                {
                                    x[i] = Complex<A>.Zero;
                                }
                                x[j] = Complex<A>.One;
                                xj = one;
                                scale = zero;
                                xmax = zero;
                            }
                        }

                        //              Scale x if necessary to avoid overflow when adding a
                        //              multiple of column j of A.

                        if (gt(xj, one))
                        {
                            rec = div(one, xj);
                            // The column update can add up to |x(j)| * cnorm(j) to entries already
                            // as large as xmax. The check keeps that sum at or below bignum;
                            // halving x then also covers the case xj > 1.
                            if (gt(cnorm[j], mul(sub(bignum, xmax), rec)))
                            {

                                //                    Scale x by 1/(2*abs(x(j))).

                                rec = mul(rec, half);
                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                scale = mul(scale, rec);
                            }
                        }
                        else if (gt(mul(xj, cnorm[j]), sub(bignum, xmax)))
                        {

                            //                 Scale x by 1/2.

                            LinearAlgebra.MultiplyInPlace(n, half, x);
                            scale = mul(scale, half);
                        }
                        if (upper)
                        {
                            if (j > 0)
                            {

                                //                    Compute the update
                                //                       x(1:j-1) := x(1:j-1) - x(j) * A(1:j-1,j)

                                LinearAlgebra.MultiplyAndAddInPlace(j, (-(x[j] * tscal)), a.Column(j), x);
                                // Only x(0..j-1) is still unsolved in the upper case, so xmax is
                                // recomputed over that part alone. Entries already solved no
                                // longer receive updates.
                                i = LinearAlgebra.AbsoluteMaxIndex(j, x);
                                xmax = abs1(x[i]);
                            }
                        }
                        else
                        {
                            if (j < n - 1)
                            {

                                //                    Compute the update
                                //                       x(j+1:n) := x(j+1:n) - x(j) * A(j+1:n,j)

                                LinearAlgebra.MultiplyAndAddInPlace(n - j - 1, (-(x[j] * tscal)), a.ColumnFrom(j + 1, j), x.From(j + 1));
                                // The index is relative to the slice that starts at j + 1, so j +
                                // 1 is added back to address x directly.
                                i = j + LinearAlgebra.AbsoluteMaxIndex(n - j - 1, x.From(j + 1)) + 1;
                                xmax = abs1(x[i]);
                            }
                        }
                    }
                }
                else
                {
                    //
                    //           Solve A**T * x = b
                    //
                    if (trans == TransposeOperation.Transpose)
                    {
                        //
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            //
                            //              Compute x(j) = b(j) - sum A(k,j)*x(k).
                            //                                    k<>j
                            //
                            var aj = a.Column(j);
                            xj = abs1(x[j]);
                            uscal = new Complex<A>(tscal);
                            // The dot product is bounded by cnorm(j) * max(xmax, 1). rec turns the
                            // headroom check into a comparison against cnorm(j) without forming a
                            // product that could overflow.
                            rec = div(one, Operations<A>.Max(xmax, one));
                            if (gt(cnorm[j], mul(sub(bignum, xj), rec)))
                            {
                                //
                                //                    Scale x by 1/(2*abs(x(j))).
                                //
                                rec = mul(rec, half);
                                if (nounit)
                                {
                                    tjjs = (a[j, j] * tscal);
                                }
                                else
                                {
                                    tjjs = new Complex<A>(tscal);
                                }
                                tjj = abs1(tjjs);
                                if (gt(tjj, one))
                                {
                                    //
                                    //                             Divide by A(j,j) when scaling x if A(j,j) > 1.
                                    //
                                    // Computing MIN
                                    rec = Operations<A>.Min(one, mul(rec, tjj));
                                    // Once uscal changes, the dot product is formed inline with
                                    // the scaled column, and x(j) is later computed by the branch
                                    // for an already divided sum instead of the pivot checks.
                                    uscal = (uscal / tjjs);
                                }
                                if (lt(rec, one))
                                {
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = mul(scale, rec);
                                    xmax = mul(xmax, rec);
                                }
                            }
                            //
                            csumj = new Complex<A>(zero);
                            // The library dot product has no scaling argument, so it is used only
                            // when uscal is exactly 1. That requires tscal = 1 and no division
                            // above.
                            if (uscal == Complex<A>.One)
                            {
                                //
                                //                 If the scaling needed for A in the dot product is 1,
                                //                 call ZDOTU to perform the dot product.
                                //
                                if (upper)
                                {

                                    csumj = LinearAlgebra.DotProduct(j, a.Column(j), x);
                                }
                                else if (j < n - 1)
                                {
                                    csumj = LinearAlgebra.DotProduct(n - j - 1, a.ColumnFrom(j + 1, j), x.From(j + 1));
                                }
                            }
                            else
                            {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper)
                                {
                                    for (i = 0; i < j; i++)
                                    {
                                        csumj += ((aj[i] * uscal) * x[i]);
                                    }
                                }
                                else if (j < n - 1)
                                {
                                    for (i = j + 1; i < n; i++)
                                    {
                                        csumj += ((aj[i] * uscal) * x[i]);
                                    }
                                }
                            }
                            // If uscal still equals tscal, x(j) has not been divided yet, and the
                            // division gets the same overflow checks as in the A * x = b loop.
                            if (uscal == new Complex<A>(tscal))
                            {
                                //
                                //                    If x(j) had to be scaled, prevent overflow in
                                //                    the division by A(j,j).
                                //
                                x[j] = (x[j] - csumj);
                                xj = abs1(x[j]);
                                if (nounit)
                                {
                                    tjjs = (a[j, j] * tscal);
                                }
                                else
                                {
                                    tjjs = new Complex<A>(tscal);
                                }
                                if (nounit || Operations<A>.NotEqualTo(tscal, one))
                                {
                                    //
                                    //                       Compute x(j) = x(j) / A(j,j), scaling if necessary.
                                    //
                                    tjj = abs1(tjjs);
                                    if (gt(tjj, smlnum))
                                    {
                                        //
                                        //                             abs(A(j,j)) > SMLNUM:
                                        //
                                        if (lt(tjj, one))
                                        {
                                            if (gt(xj, mul(tjj, bignum)))
                                            {
                                                //
                                                //                                Scale X by 1/abs(x(j)).
                                                //
                                                rec = div(one, xj);
                                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                                scale = mul(scale, rec);
                                                xmax = mul(xmax, rec);
                                            }
                                        }
                                        x[j] = (x[j] / tjjs);
                                    }
                                    else if (gt(tjj, zero))
                                    {
                                        //
                                        //                             0 < abs(A(j,j)) <= SMLNUM:
                                        //
                                        if (gt(xj, mul(tjj, bignum)))
                                        {
                                            //
                                            //                                Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.
                                            //
                                            rec = div(mul(tjj, bignum), xj);
                                            LinearAlgebra.MultiplyInPlace(n, rec, x);
                                            scale = mul(scale, rec);
                                            xmax = mul(xmax, rec);
                                        }
                                        x[j] = (x[j] / tjjs);
                                    }
                                    else
                                    {
                                        //
                                        //                             A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                        //                             scale = 0, and compute a solution to A**T*x = 0.
                                        //
                                        ArrayKernels.O<Complex<A>>(n, Complex<A>.Zero, x);
                                        i = n;
                                        x[j] = Complex<A>.One;
                                        scale = zero;
                                        xmax = zero;
                                    }
                                }
                            }
                            else
                            {
                                //
                                //              Compute x(j) := x(j) / A(j,j)  - CSUMJ if the dot
                                //              product has already been divided by 1/A(j,j).
                                //
                                x[j] = ((x[j] / tjjs) - csumj);
                            }
                            // Computing MAX
                            xmax = Operations<A>.Max(xmax, abs1(x[j]));
                        }
                    }
                    else
                    {
                        //
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc)
                        {
                            //
                            //              Compute x(j) = b(j) - sum A(k,j)*x(k).
                            //                                    k<>j
                            //
                            var aj = a.Column(j);
                            xj = abs1(x[j]);
                            uscal = new Complex<A>(tscal);
                            rec = div(one, Operations<A>.Max(xmax, one));
                            if (gt(cnorm[j], mul(sub(bignum, xj), rec)))
                            {
                                //
                                //                    Scale x by 1/(2*abs(x(j))).
                                //
                                rec = mul(rec, half);
                                if (nounit)
                                {
                                    // For A**H the diagonal enters conjugated, both in the scaling
                                    // test and in the division.
                                    tjjs = (Complex<A>.Conjugate(a[j, j]) * tscal);
                                }
                                else
                                {
                                    tjjs = new Complex<A>(tscal);
                                }
                                tjj = abs1(tjjs);
                                if (gt(tjj, one))
                                {
                                    //
                                    //                             Divide by A(j,j) when scaling x if A(j,j) > 1.
                                    //
                                    // Computing MIN
                                    rec = Operations<A>.Min(one, mul(rec, tjj));
                                    uscal = (uscal / tjjs);
                                }
                                if (lt(rec, one))
                                {
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = mul(scale, rec);
                                    xmax = mul(xmax, rec);
                                }
                            }
                            //
                            csumj = new Complex<A>(zero);
                            if (uscal == Complex<A>.One)
                            {
                                //
                                //                 If the scaling needed for A in the dot product is 1,
                                //                 call ZDOTC to perform the dot product.
                                //
                                if (upper)
                                {
                                    csumj = LinearAlgebra.ConjugateDotProduct(j, a.Column(j), x);
                                }
                                else if (j < n - 1)
                                {
                                    csumj = LinearAlgebra.ConjugateDotProduct(n - j - 1, a.ColumnFrom(j + 1, j), x.From(j + 1));
                                }
                            }
                            else
                            {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper)
                                {

                                    for (i = 0; i < j; i++)
                                    {
                                        // The conjugate of the column entry is taken before
                                        // multiplying by x, matching the conjugate transpose.
                                        csumj += ((Complex<A>.Conjugate(aj[i]) * uscal) * x[i]);
                                    }
                                }
                                else if (j < n - 1)
                                {

                                    for (i = j + 1; i < n; i++)
                                    {
                                        csumj += ((Complex<A>.Conjugate(aj[i]) * uscal) * x[i]);
                                    }
                                }
                            }
                            if (uscal == new Complex<A>(tscal))
                            {
                                //
                                //                    If x(j) had to be scaled, prevent overflow in
                                //                    the division by A(j,j).
                                //
                                x[j] = (x[j] - csumj);
                                xj = abs1(x[j]);
                                if (nounit)
                                {
                                    tjjs = (Complex<A>.Conjugate(a[j, j]) * tscal);
                                }
                                else
                                {
                                    tjjs = new Complex<A>(tscal);
                                }
                                if (nounit || Operations<A>.NotEqualTo(tscal, one))
                                {
                                    //
                                    //                       Compute x(j) = x(j) / A(j,j), scaling if necessary.
                                    //
                                    tjj = abs1(tjjs);
                                    if (gt(tjj, smlnum))
                                    {
                                        //
                                        //                             abs(A(j,j)) > SMLNUM:
                                        //
                                        if (lt(tjj, one))
                                        {
                                            if (gt(xj, mul(tjj, bignum)))
                                            {
                                                //
                                                //                                Scale X by 1/abs(x(j)).
                                                //
                                                rec = div(one, xj);
                                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                                scale = mul(scale, rec);
                                                xmax = mul(xmax, rec);
                                            }
                                        }
                                        x[j] = (x[j] / tjjs);
                                    }
                                    else if (gt(tjj, zero))
                                    {
                                        //
                                        //                             0 < abs(A(j,j)) <= SMLNUM:
                                        //
                                        if (gt(xj, mul(tjj, bignum)))
                                        {
                                            //
                                            //                                Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.
                                            //
                                            rec = div(mul(tjj, bignum), xj);
                                            LinearAlgebra.MultiplyInPlace(n, rec, x);
                                            scale = mul(scale, rec);
                                            xmax = mul(xmax, rec);
                                        }
                                        x[j] = (x[j] / tjjs);
                                    }
                                    else
                                    {
                                        //
                                        //                             A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                        //                             scale = 0, and compute a solution to A**H*x = 0.
                                        //
                                        ArrayKernels.O<Complex<A>>(n, Complex<A>.Zero, x);
                                        i = n;
                                        x[j] = Complex<A>.One;
                                        scale = zero;
                                        xmax = zero;
                                    }
                                }
                            }
                            else
                            {
                                //
                                //              Compute x(j) := x(j) / A(j,j)  - CSUMJ if the dot
                                //              product has already been divided by 1/A(j,j).
                                //
                                x[j] = ((x[j] / tjjs) - csumj);
                            }
                            // Computing MAX
                            xmax = Operations<A>.Max(xmax, abs1(x[j]));
                        }
                    }
                }
                // Dividing by tscal cancels the factor carried into every use of A, so scale
                // refers to the original, unscaled system.
                scale = div(scale, tscal);
            }
            //
            //        Scale the column norms by 1/TSCAL for return.
            //
            if (Operations<A>.NotEqualTo(tscal, one)) LinearAlgebra.MultiplyInPlace(n, div(one, tscal), (ArraySlice<A>)cnorm);
            return;
            //
            //     End of ZLATRS
            //
        }

        /// <summary>
        /// ZGECON: estimates the reciprocal condition number, in the one or infinity norm, of the
        /// matrix whose factorization from ZGETRF is in a and whose norm is anorm. work needs 2n
        /// entries and rwork 2n.
        /// </summary>
        public static void Gecon(MatrixNorm norm, int n, Array2D<Complex<A>> a, A anorm, out A rcond, Array1D<Complex<A>> work, Array1D<A> rwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            var ops = CoreImplementations<A>.Blas;
            bool onenrm = norm == MatrixNorm.OneNorm;
            rcond = zero;
            info = 0;
            if (!onenrm && norm != MatrixNorm.InfinityNorm) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            else if (lt(anorm, zero)) info = -5;
            if (info != 0)
            {
                ops.XERBLA("ZGECON", -info);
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
            int kase1 = onenrm ? 1 : 2;
            int kase = 0;
            var isave = new Array1D<int>(3);
            while (true)
            {
                O(n, work.From(n), work, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                A sl, su;
                if (kase == kase1)
                {
                    // Multiply by inv(L), then by inv(U).
                    O(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, rwork, out info);
                    O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, rwork.From(n), out info);
                }
                else
                {
                    // Multiply by inv(U^H), then by inv(L^H).
                    O(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, MatrixNorm.OneNorm, n, a, work, out su, rwork.From(n), out info);
                    O(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.UnitDiagonal, MatrixNorm.OneNorm, n, a, work, out sl, rwork, out info);
                }
                A scale = mul(sl, su);
                if (Operations<A>.NotEqualTo(scale, one))
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (lt(scale, mul(Cabs1(work[ix]), smlnum)) || Operations<A>.EqualTo(scale, zero)) return;
                    O(n, scale, work);
                }
            }
            if (Operations<A>.NotEqualTo(ainvnm, zero))
                rcond = div(div(one, ainvnm), anorm);
        }

        /// <summary>
        /// ZGETRI: replaces the factorization from ZGETRF in a by the inverse of the matrix.
        /// work needs lwork &gt;= n entries (n * block size for the blocked form); lwork = -1 only
        /// returns the optimal size in work[0].
        /// </summary>
        public static void Getri(int n, Array2D<Complex<A>> a, Array1D<int> ipiv, Array1D<Complex<A>> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            var ops = CoreImplementations<A>.Blas;
            info = 0;
            int nb = Ilaenv(1, "ZGETRI", " ", n, -1, -1, -1);
            work[0] = new Complex<A>(Operations<A>.FromInt32(n * nb), zero);
            bool query = lwork == -1;
            if (n < 0) info = -1;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -3;
            else if (lwork < Math.Max(1, n) && !query) info = -6;
            if (info != 0)
            {
                ops.XERBLA("ZGETRI", -info);
                return;
            }
            if (query || n == 0) return;
            // Invert U; a singular U leaves info > 0 and nothing more is done.
            Trtri(MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
            if (info > 0) return;
            int nbmin = 2;
            int ldwork = n;
            int iws;
            if (nb > 1 && nb < n)
            {
                iws = Math.Max(ldwork * nb, 1);
                if (lwork < iws)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "ZGETRI", " ", n, -1, -1, -1));
                }
            }
            else
            {
                iws = n;
            }
            // Solve inv(A) * L = inv(U) for inv(A).
            if (nb < nbmin || nb >= n)
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    for (int i = j + 1; i < n; i++)
                    {
                        work[i] = a[i, j];
                        a[i, j] = Complex<A>.Zero;
                    }
                    if (j < n - 1)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, n, n - j - 1, (-Complex<A>.One), a.From(0, j + 1), work.From(j + 1), Complex<A>.One, a.Column(j));
                }
            }
            else
            {
                int nn = ((n - 1) / nb) * nb;
                for (int j = nn; j >= 0; j -= nb)
                {
                    int jb = Math.Min(nb, n - j);
                    for (int jj = j; jj < j + jb; jj++)
                    {
                        for (int i = jj + 1; i < n; i++)
                        {
                            work[i + (jj - j) * ldwork] = a[i, jj];
                            a[i, jj] = Complex<A>.Zero;
                        }
                    }
                    if (j + jb < n)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n, jb, n - j - jb, (-Complex<A>.One), a.From(0, j + jb), work.AsArray2DFrom(j + jb, ldwork), Complex<A>.One, a.From(0, j));
                    ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, jb, Complex<A>.One, work.AsArray2DFrom(j, ldwork), a.From(0, j));
                }
            }
            // Undo the row interchanges of the factorization as column interchanges.
            for (int j = n - 2; j >= 0; j--)
            {
                int jp = ipiv[j] - 1;
                if (jp != j) ops.Swap(n, a.Column(j), a.Column(jp));
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(iws), zero);
        }

		/// <summary>
		/// Computes the reciprocal of the condition number
		/// (in the 1-norm) of a DOUBLE COMPLEX Hermitian positive
		/// definite matrix using the Cholesky factorization A =
		/// U**H*U or A = L*L**H computed by ZPOTRF.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="anorm">
		/// anorm
		/// </param>
		/// <param name="rcond">
		/// rcond
		/// </param>
		/// <param name="work">
		/// work
		/// </param>
		/// <param name="rwork">
		/// rwork
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Pocon(MatrixTriangle uplo, int n, Array2D<Complex<A>> a, A anorm, out A rcond, Array1D<Complex<A>> work, Array1D<A> rwork, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			rcond = zero;
			info = 0;
			bool upper = false;
			MatrixNorm normin = MatrixNorm.OneNorm;
			int ix = 0;
			int kase = 0;
			A scale = zero;
			A ainvnm = zero;
			A scalel = zero;
			A scaleu = zero;
			A smlnum = zero;
			Complex<A> cdum = Complex<A>.Zero;
			Array1D<int> isave = new Array1D<int>(3);
			int lda = a.LeadingDimension;
			Func<Complex<A>, A> cabs1 = Cabs1;

			// Test the input parameters.
			info = 0;
			upper = uplo == MatrixTriangle.Upper;

			if (!upper && uplo != MatrixTriangle.Lower)
			{
				info = -1;
			}
			else if (n < 0)
			{
				info = -2;
			}
			else if (lda < Math.Max(1, n))
			{
				info = -4;
			}
			else if (lt(anorm, zero))
			{
				info = -5;
			}

			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZPOCON", -info);
				return;
			}

			// Quick return if possible
			rcond = zero;

			// An empty matrix is treated as perfectly conditioned; a zero anorm returns rcond = 0.
			if (n == 0)
			{
				rcond = one;
				return;
			}
			else if (Operations<A>.EqualTo(anorm, zero))
			{
				return;
			}

			smlnum = DLAMCH('S');

			// Estimate the 1-norm of inv(A).
			kase = 0;
			normin = MatrixNorm.OneNorm;
			while (true)
			{
				// Reverse-communication loop: the estimator sets kase to request a product with
				// inv(A) applied to work, and sets kase to 0 once ainvnm is final.
				O(n, work.From(n), work, ref ainvnm, ref kase, isave);
				if (kase == 0)
				{
					break;
				}

				if (upper)
				{
					// Multiply by inv(U**H).
					O(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, rwork, out info);
					// The second solve is given OneNorm too, so it computes the column norms in
					// rwork again.
					normin = MatrixNorm.OneNorm;

					// Multiply by inv(U).
					O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, rwork, out info);
				}
				else
				{
					// Multiply by inv(L).
					O(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, rwork, out info);
					normin = MatrixNorm.OneNorm;

					// Multiply by inv(L**H).
					O(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, rwork, out info);
				}

				// Multiply by 1/SCALE if doing so will not cause overflow.
				scale = mul(scalel, scaleu);
				if (Operations<A>.NotEqualTo(scale, one))
				{
					ix = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, work);
					// If undoing the scale would overflow, or the scale is zero, the routine
					// returns with rcond still 0, which signals an effectively singular matrix.
					if (lt(scale, mul(cabs1(work[ix]), smlnum)) || Operations<A>.EqualTo(scale, zero))
					{
						return;
					}

					O(n, scale, work);
				}
			}

			// Compute the estimate of the reciprocal condition number.
			if (Operations<A>.NotEqualTo(ainvnm, zero))
				rcond = div(div(one, ainvnm), anorm);
		}

		/// <summary>
		/// Computes the Cholesky factorization of a DOUBLE COMPLEX Hermitian positive definite
		/// matrix A.
		/// The factorization has the form
		/// A = U**H * U,  if UPLO = 'U', or
		/// A = L  * L**H,  if UPLO = 'L',
		/// where U is an upper triangular matrix and L is lower triangular.
		/// This is the block version of the algorithm, calling Level 3 BLAS.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Potrf(MatrixTriangle uplo, int n, Array2D<Complex<A>> a, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			var kernel = CoreImplementations<A>.Blas;
			bool upper = false;
			int j = 0;
			int jb = 0;
			int nb = 0;
			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;

			if (!upper && uplo != MatrixTriangle.Lower)
			{
				info = -1;
			}
			else if (n < 0)
			{
				info = -2;
			}
			else if (lda < Math.Max(1, n))
			{
				info = -4;
			}

			if (info != 0)
			{
				kernel.XERBLA("ZPOTRF", -info);
				return;
			}

			// Quick return if possible
			if (n == 0)
			{
				return;
			}

			// Determine the block size for this environment.
			nb = Ilaenv(1, "ZPOTRF", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);

			// The unblocked routine is used when the block size is trivial or at least n, since
			// blocking would then give no gain.
			if (nb <= 1 || nb >= n)
			{
				// Use unblocked code
				Z(uplo, n, a, out info);
			}
			else if (upper)
			{
				// Compute the Cholesky factorization A = U'*U.
				j = 0;
				while ((nb > 0) ? j <= (n - 1) : j >= (n - 1))
				{
					// Update and factorize the current diagonal block and test
					// for non-positive-definiteness.
					// Computing MIN
					jb = Math.Min(nb, n - j);
					// The rank-jb update subtracts the already-factored rows above the block from
					// the diagonal block before that block is factored.
					kernel.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, jb, j, Operations<A>.Negate(one), a.From(0, j), one, a.From(j, j));

					Z(MatrixTriangle.Upper, jb, a.From(j, j), out info);
					if (info != 0)
					{
						// The unblocked factorization reports a position relative to its block,
						// and adding j converts it to the global column index of the failing
						// leading minor.
						info = info + j;
						return;
					}

					if ((j + jb) < n)
					{
						// Compute the current block row.
						kernel.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, jb, n - j - jb, j, (-Complex<A>.One), a.From(0, j), a.From(0, j + jb), Complex<A>.One, a.From(j, j + jb));
						// The panel to the right of the block is updated, then solved against
						// U_jj^H, giving the next rows of U.
						kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, jb, n - j - jb, Complex<A>.One, a.From(j, j), a.From(j, j + jb));
					}
					j = j + nb;
				}
			}
			else
			{
				// Compute the Cholesky factorization A = L*L'.
				j = 0;
				while ((nb > 0) ? j <= (n - 1) : j >= (n - 1))
				{
					// Update and factorize the current diagonal block and test
					// for non-positive-definiteness.
					// Computing MIN
					jb = Math.Min(nb, n - j);
					kernel.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, jb, j, Operations<A>.Negate(one), a.From(j, 0), one, a.From(j, j));

					Z(MatrixTriangle.Lower, jb, a.From(j, j), out info);
					if (info != 0)
					{
						info = info + j;
						return;
					}

					if ((j + jb) < n)
					{
						// Compute the current block column.
						kernel.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, n - j - jb, jb, j, (-Complex<A>.One), a.From(j + jb, 0), a.From(j, 0), Complex<A>.One, a.From(j + jb, j));
						// For the lower case, the panel below the block is updated and then solved
						// on the right by L_jj^H.
						kernel.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, n - j - jb, jb, Complex<A>.One, a.From(j, j), a.From(j + jb, j));
					}
					j = j + nb;
				}
			}
		}

        public static void Z(MatrixTriangle uplo, int order, Array2D<Complex<A>> matrix, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
                var operations = CoreImplementations<A>.Blas;

            bool upper = false;
            int column = 0;
            A diagonal = zero;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (leadingDimension < Math.Max(1, order))
                    {
                        info = -4;
                    }
            if (info != 0)
            {
                operations.XERBLA("ZPOTF2", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            if (upper)
            {
                //
                //        Compute the Cholesky factorization A = U'*U.
                //
                for (column = 0; column < order; column++)
                {
                    // The pivot is the diagonal minus the squared norm of the already-factored
                    // part of the column. Only the real part is kept, since the Hermitian diagonal
                    // is real.
                        diagonal = (matrix[column, column].Re - operations.ConjugateDotProduct(column, matrix.Column(column), matrix.Column(column))).Re;
                    // The pivot is rejected when it is non-positive or when the LapackRoutines.O(double) check
                    // on it returns true. In either case the failing value is stored and info is
                    // set to the 1-based column.
                    if (le(diagonal, zero) || Operations<A>.IsNaN(diagonal))
                    {
                        matrix[column, column] = new Complex<A>(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Operations<A>.Sqrt(diagonal);
                    matrix[column, column] = new Complex<A>(diagonal);
                    //
                    //        Compute elements K+1:N of row K.
                    //
                    if (column + 1 < order)
                    {
                        // Conjugation before the product and undoing it afterwards gives the
                        // conjugated column needed for the row update without a separate copy.
                        O(column, matrix.Column(column));
                           operations.MultiplyAndAddInPlace(TransposeOperation.Transpose, column, order - column - 1, (-Complex<A>.One), matrix.From(0, column + 1), matrix.Column(column), Complex<A>.One, matrix.RowFrom(column, column + 1));
                        O(column, matrix.Column(column));
                        // Divide the updated row by the new diagonal to finish row k of U.
                            operations.MultiplyInPlace(order - column - 1, div(one, diagonal), matrix.RowFrom(column, column + 1));
                    }
                }
            }
            else
            {
                //
                //        Compute the Cholesky factorization A = L*L'.
                //
                for (column = 0; column < order; column++)
                {
                        diagonal = (matrix[column, column].Re - operations.ConjugateDotProduct(column, matrix.Row(column), matrix.Row(column))).Re;
                    if (le(diagonal, zero) || Operations<A>.IsNaN(diagonal))
                    {
                        matrix[column, column] = new Complex<A>(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Operations<A>.Sqrt(diagonal);
                    matrix[column, column] = new Complex<A>(diagonal);
                    //
                    //        Compute elements K+1:N of column K.
                    //
                    if (column + 1 < order)
                    {
                        O(column, matrix.Row(column));
                           operations.MultiplyAndAddInPlace(TransposeOperation.None, order - column - 1, column, (-Complex<A>.One), matrix.From(column + 1, 0), matrix.Row(column), Complex<A>.One, matrix.ColumnFrom(column + 1, column));
                        O(column, matrix.Row(column));
                        // Divide the updated column by the new diagonal to finish column k of L.
                            operations.MultiplyInPlace(order - column - 1, div(one, diagonal), matrix.ColumnFrom(column + 1, column));
                    }
                }
            }
        }

		/// <summary>
		/// Computes the inverse of a DOUBLE COMPLEX Hermitian positive definite matrix A using
		/// the Cholesky factorization A = U**H*U or A = L*L**H computed by
		/// ZPOTRF.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Potri(MatrixTriangle uplo, int n, Array2D<Complex<A>> a, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			int lda = a.LeadingDimension;
			info = 0;

			if (!((uplo == MatrixTriangle.Upper) || uplo == MatrixTriangle.Lower))
			{
				info = -1;
			}
			else if (n < 0)
			{
				info = -2;
			}
			else if (lda < Math.Max(1, n))
			{
				info = -4;
			}

			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZPOTRI", -info);
				return;
			}

			// Quick return if possible
			if (n == 0)
			{
				return;
			}

			// Invert the triangular Cholesky factor U or L.
			Trtri(uplo, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
			// A positive info means the triangular factor has a zero diagonal entry, so A is
			// singular and the product step is skipped.
			if (info > 0)
			{
				return;
			}

			// Form inv(U)*inv(U)^H or inv(L)^H*inv(L).
			TriangularProduct(uplo, n, a, out info);
			return;
		}

        public static void Pbcon(MatrixTriangle uplo, int order, int bandwidth, Array2D<Complex<A>> matrix, A norm, out A reciprocalCondition, Array1D<Complex<A>> work, Array1D<A> realWork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            reciprocalCondition = zero;
            info = 0;
            bool upper = false;
            MatrixNorm normType = MatrixNorm.OneNorm;
            int maxIndex = 0;
            int estimateStep = 0;
            A inverseNorm = zero;
            A scale = zero;
            A scaleL = zero;
            A scaleU = zero;
            A safeMinimum = zero;
            Complex<A> dummy = Complex<A>.Zero;
            Array1D<int> estimateState = new Array1D<int>(3);
            int leadingDimension = matrix.LeadingDimension;
            // The absolute-value delegate is created once and cached in a shared field.
            Func<Complex<A>, A> cabs1 = Cabs1;
            //
            // Test the input parameters.
            //
            info = 0;
            upper = (uplo == MatrixTriangle.Upper);
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
                        else
                            if (lt(norm, zero))
                            {
                                info = -6;
                            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZPBCON", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            reciprocalCondition = zero;
            if (order == 0)
            {
                // An empty matrix is treated as perfectly conditioned. A zero norm leaves the
                // estimate at 0.
                reciprocalCondition = one;
                return;
            }
            else
                if (Operations<A>.EqualTo(norm, zero))
                {
                    return;
                }
            //
            //     Estimate the 1-norm of the inverse.
            //
            safeMinimum = DLAMCH('S');
            estimateStep = 0;
            normType = MatrixNorm.OneNorm;
            while (true)
            {
                // Reverse-communication estimator: each call sets estimateStep to request another
                // solve on work, and 0 means inverseNorm is final. The work entries from order
                // onward are its private scratch and must not be touched by the solves.
                O(order, work.From(order), work, ref inverseNorm, ref estimateStep, estimateState);
                if (estimateStep == 0)
                    break;
                // Each pass solves with A = U'*U (or L*L') by two scaled triangular solves, so
                // that the estimator sees A^{-1}·x.
                if (upper)
                {
                        ZLATBS(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normType, order, bandwidth, matrix, work, out scaleL, realWork, out info);
                    // Every solve is given OneNorm, so each computes the column norms in realWork
                    // again.
                    normType = MatrixNorm.OneNorm;
                        ZLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normType, order, bandwidth, matrix, work, out scaleU, realWork, out info);
                }
                else
                {
                        ZLATBS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normType, order, bandwidth, matrix, work, out scaleL, realWork, out info);
                    normType = MatrixNorm.OneNorm;
                        ZLATBS(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normType, order, bandwidth, matrix, work, out scaleU, realWork, out info);
                }
                scale = mul(scaleL, scaleU);
                if (Operations<A>.NotEqualTo(scale, one))
                {
                    maxIndex = CoreImplementations<A>.Blas.AbsoluteMaxIndex(order, work);
                    // If rescaling by 1/scale would overflow the largest entry, or the scale is
                    // zero, stop and report reciprocalCondition 0, which means numerically
                    // singular.
                    if (lt(scale, mul(cabs1(work[maxIndex]), safeMinimum)) || Operations<A>.EqualTo(scale, zero))
                    {
                        return;
                    }
                    O(order, scale, work);
                }
            }
            //
            //     Compute the estimate of the reciprocal condition number.
            //
            if (Operations<A>.NotEqualTo(inverseNorm, zero))
                reciprocalCondition = div(div(one, inverseNorm), norm);
        }

        public static void V(MatrixTriangle uplo, int order, int bandwidth, Array2D<Complex<A>> matrix, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
                var operations = CoreImplementations<A>.Blas;

            bool upper = false;
            int column = 0;
            int stride = 0;
            int count = 0;
            A diagonal = zero;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower))
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
            if (info != 0)
            {
                operations.XERBLA("ZPBTF2", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            // In band storage, stepping one column right and one row up reaches the next diagonal
            // element, so a stride of leadingDimension-1 walks a row of the full matrix through
            // the band.
            stride = Math.Max(1, leadingDimension - 1);
            if (upper)
            {
                // Compute the Cholesky factorization A = U'*U.
                for (column = 0; column < order; column++)
                {
                    // Upper band storage keeps the diagonal in row bandwidth. Lower storage keeps
                    // it in row 0.
                    diagonal = matrix[bandwidth, column].Re;
                    // A non-positive pivot means the matrix is not positive definite. The value is
                    // written back and info is set to the 1-based column at which this happened.
                    if (le(diagonal, zero))
                    {
                        matrix[bandwidth, column] = new Complex<A>(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Operations<A>.Sqrt(diagonal);
                    matrix[bandwidth, column] = new Complex<A>(diagonal);
                    // The update reaches only as many following columns as lie inside the band,
                    // and fewer near the last column. For example, bandwidth 3 at column order-2
                    // gives 1.
                    count = Math.Min(bandwidth, order - column - 1);
                    if (count > 0)
                    {
                            operations.MultiplyInPlace(count, div(one, diagonal), matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                        // The row is conjugated around the rank-one update so that the update uses
                        // the conjugate-transpose row. It is then conjugated back to restore the
                        // stored values.
                        O(count, matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                            operations.HermitianRankUpdate(MatrixTriangle.Upper, count, Operations<A>.MinusOne, matrix.VectorFrom(bandwidth - 1, column + 1, stride), matrix.From(bandwidth, column + 1, stride));
                        O(count, matrix.VectorFrom(bandwidth - 1, column + 1, stride));
                    }
                }
            }
            else
            {
                // Compute the Cholesky factorization A = L*L'.
                for (column = 0; column < order; column++)
                {
                    diagonal = matrix[0, column].Re;
                    if (le(diagonal, zero))
                    {
                        matrix[0, column] = new Complex<A>(diagonal);
                        info = column + 1;
                        return;
                    }
                    diagonal = Operations<A>.Sqrt(diagonal);
                    matrix[0, column] = new Complex<A>(diagonal);
                    count = Math.Min(bandwidth, order - column - 1);
                    if (count > 0)
                    {
                        operations.MultiplyInPlace(count, div(one, diagonal), matrix.ColumnFrom(1, column));
                        operations.HermitianRankUpdate(MatrixTriangle.Lower, count, Operations<A>.MinusOne, matrix.ColumnFrom(1, column), matrix.From(0, column + 1, stride));
                    }
                }
            }
        }

        public static void Pbtrf(MatrixTriangle uplo, int order, int bandwidth, Array2D<Complex<A>> matrix, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
                var operations = CoreImplementations<A>.Blas;
            int column = 0;
            int rows2 = 0;
            int rows3 = 0;
            int blockWidth = 0;
            int index = 0;
            int workColumn = 0;
            int blockColumn = 0;
            int blockSize = 0;
                Array2D<Complex<A>> workMatrix = new Array2D<Complex<A>>(33, 32);
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            if (uplo != MatrixTriangle.Upper && uplo != MatrixTriangle.Lower)
            {
                info = -1;
            }
            else
                if (order < 0)
                {
                    info = -2;
                }
                else
                    if (bandwidth < 0)
                    {
                        info = -3;
                    }
                    else
                        if (leadingDimension < bandwidth + 1)
                        {
                            info = -5;
                        }
            if (info != 0)
            {
                operations.XERBLA("ZPBTRF", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (order == 0)
                return;
            //
            //     Determine the block size for this environment.
            //
            blockSize = Ilaenv(1, "ZPBTRF", ManagedLapack.ToLapackChar(uplo).ToString(), order, bandwidth, -1, -1);
            // The workspace is a fixed 33x32 array, so the block size is capped at 32.
            blockSize = Math.Min(blockSize, 32);
            // Blocking pays off only when a block fits inside the band. Otherwise, and when no
            // block size is suggested, the unblocked code is used.
            if (blockSize <= 1 || blockSize > bandwidth)
            {
                //
                //        Use unblocked code.
                //
                V(uplo, order, bandwidth, matrix, out info);
            }
            else
            {
                //
                //        Use blocked code.
                //
                if (uplo == MatrixTriangle.Upper)
                {
                    //
                    //           Compute the Cholesky factorization A = U'*U.
                    //
                    //           Zero the upper triangle of WORK.
                    //
                    for (workColumn = 0; workColumn <= blockSize - 1; workColumn++)
                    {
                        Array1D<Complex<A>> x;
                        x = workMatrix.Column(workColumn);
                        // Entries the copy below never fills must be zero, because the triangular
                        // solve and rank update read the whole blockWidth-by-rows3 block.
                        ArrayKernels.O(workColumn, Complex<A>.Zero, x);
                    }
                    for (column = 0; blockSize > 0 && column <= order - 1 || blockSize < 0 && column >= order - 1; column = column + blockSize)
                    {
                        blockWidth = Math.Min(blockSize, order - column);
                        // Factor the diagonal block with the dense routine, treating the band
                        // storage with stride leadingDimension-1 as a full matrix. A failure index
                        // from that block is offset by column to give the global 1-based failing
                        // column.
                        Z(uplo, blockWidth, matrix.From(bandwidth, column, leadingDimension - 1), out index);
                        if (index != 0)
                        {
                            info = column + index;
                            return;
                        }
                        if (column + blockWidth < order)
                        {
                            // rows2 is the number of columns coupled to this block that lie inside
                            // the band's stored triangle. rows3 is the number that reach the
                            // corner outside it. For example, with bandwidth 5, blockWidth 2 and
                            // plenty of rows, rows2=3 and rows3=2.
                            rows2 = Math.Min(bandwidth - blockWidth, order - column - blockWidth);
                            rows3 = Math.Min(blockWidth, order - column - bandwidth);
                            if (rows2 > 0)
                            {
                                //
                                //              Update S21.
                                //
                                    operations.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, blockWidth, rows2, Complex<A>.One, matrix.From(bandwidth, column, leadingDimension - 1), matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1));
                                //
                                //              Update S22.
                                //
                                    operations.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, rows2, blockWidth, Operations<A>.MinusOne, matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1), Operations<A>.One, matrix.From(bandwidth, column + blockWidth, leadingDimension - 1));
                            }
                            // The A13 corner is only triangularly present in band storage. It is
                            // copied into the dense work block so that level-3 operations can run
                            // on it, and copied back afterwards.
                            if (rows3 > 0)
                            {
                                //
                                //              Copy the lower triangle of A13 into the work array WORK.
                                //
                                for (blockColumn = 0; blockColumn <= rows3 - 1; blockColumn++)
                                {
                                    Array1D<Complex<A>> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = blockColumn + 1; index <= blockWidth; index++)
                                    {
                                        y[index - 1] = matrix[index - blockColumn - 1, blockColumn + column + bandwidth];
                                    }
                                }
                                //
                                //              Update A13 (in the work array WORK).
                                //
                                    operations.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, blockWidth, rows3, Complex<A>.One, matrix.From(bandwidth, column, leadingDimension - 1), workMatrix);
                                //
                                //              Update A23.
                                //
                                if (rows2 > 0)
                                        operations.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, rows2, rows3, blockWidth, (-Complex<A>.One), matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1), workMatrix, Complex<A>.One, matrix.From(blockWidth, column + bandwidth, leadingDimension - 1));
                                //
                                //              Update A33.
                                //
                                    operations.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, rows3, blockWidth, Operations<A>.MinusOne, workMatrix, Operations<A>.One, matrix.From(bandwidth, column + bandwidth, leadingDimension - 1));
                                //
                                //              Copy the lower triangle of A13 back into place.
                                //
                                for (blockColumn = 0; blockColumn <= rows3 - 1; blockColumn++)
                                {
                                    Array1D<Complex<A>> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = blockColumn + 1; index <= blockWidth; index++)
                                    {
                                        matrix[index - blockColumn - 1, blockColumn + column + bandwidth] = y[index - 1];
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Compute the Cholesky factorization A = L*L'.
                    // Zero the lower triangle of WORK.

                    for (workColumn = 0; workColumn <= blockSize - 1; workColumn++)
                    {
                        Array1D<Complex<A>> x;
                        x = workMatrix.Column(workColumn);
                        // For the lower case only the strictly lower part is cleared, because the
                        // transposed A31 fills the upper triangle.
                           ArrayKernels.O(blockSize - workColumn - 1, Complex<A>.Zero, x.From(workColumn + 1));
                    }
                    for (column = 0; blockSize > 0 && column <= order - 1 || blockSize < 0 && column >= order - 1; column = column + blockSize)
                    {
                        blockWidth = Math.Min(blockSize, order - column);
                        Z(uplo, blockWidth, matrix.From(0, column, leadingDimension - 1), out index);
                        if (index != 0)
                        {
                            info = column + index;
                            return;
                        }
                        if (column + blockWidth < order)
                        {
                            rows2 = Math.Min(bandwidth - blockWidth, order - column - blockWidth);
                            rows3 = Math.Min(blockWidth, order - column - bandwidth);
                            if (rows2 > 0)
                            {
                                //
                                //              Update S21.
                                //
                                    operations.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, rows2, blockWidth, Complex<A>.One, matrix.From(0, column, leadingDimension - 1), matrix.From(blockWidth, column, leadingDimension - 1));
                                //
                                //              Update S22.
                                //
                                    operations.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, rows2, blockWidth, Operations<A>.MinusOne, matrix.From(blockWidth, column, leadingDimension - 1), Operations<A>.One, matrix.From(0, column + blockWidth, leadingDimension - 1));
                            }
                            if (rows3 > 0)
                            {
                                //
                                //              Transpose A31 into upper triangular part of WORK.
                                //
                                for (blockColumn = 0; blockColumn <= blockWidth - 1; blockColumn++)
                                {
                                    Array1D<Complex<A>> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = 1; index <= System.Math.Min(blockColumn + 1, rows3); index++)
                                    {
                                        y[index - 1] = matrix[bandwidth - blockColumn + index - 1, blockColumn + column];
                                    }
                                }
                                //
                                //              Update A13 in the upper triangular part of WORK.
                                //
                                    operations.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, rows3, blockWidth, Complex<A>.One, matrix.From(0, column, leadingDimension - 1), workMatrix);
                                //
                                //              Update A23.
                                //
                                if (rows2 > 0)
                                        operations.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, rows3, rows2, blockWidth, (-Complex<A>.One), workMatrix, matrix.From(blockWidth, column, leadingDimension - 1), Complex<A>.One, matrix.From(bandwidth - blockWidth, column + blockWidth, leadingDimension - 1));
                                //
                                //              Update A33.
                                //
                                    operations.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, rows3, blockWidth, Operations<A>.MinusOne, workMatrix, Operations<A>.One, matrix.From(0, column + bandwidth, leadingDimension - 1));
                                //
                                //              Copy A31 back into place.
                                //
                                for (blockColumn = 0; blockColumn <= blockWidth - 1; blockColumn++)
                                {
                                    Array1D<Complex<A>> y;
                                    y = workMatrix.Column(blockColumn);
                                    for (index = 1; index <= Math.Min(blockColumn + 1, rows3); index++)
                                    {
                                        matrix[bandwidth - blockColumn + index - 1, blockColumn + column] = y[index - 1];
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// ZGEQRF: QR factorization A = Q * R of the complex m by n matrix a, blocked. work needs
        /// lwork &gt;= n entries (n * block size for the blocked form); lwork = -1 only returns the
        /// optimal size in work[0].
        /// </summary>
        public static void Geqrf(int m, int n, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            int nb = Ilaenv(1, "ZGEQRF", " ", m, n, -1, -1);
            work[0] = new Complex<A>(Operations<A>.FromInt32(n * nb), zero);
            bool query = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            else if (lwork < Math.Max(1, n) && !query) info = -7;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGEQRF", -info);
                return;
            }
            if (query) return;
            int k = Math.Min(m, n);
            if (k == 0)
            {
                work[0] = Complex<A>.One;
                return;
            }
            int nbmin = 2;
            int nx = 0;
            int iws = n;
            int ldwork = n;
            if (nb > 1 && nb < k)
            {
                nx = Math.Max(0, Ilaenv(3, "ZGEQRF", " ", m, n, -1, -1));
                if (nx < k)
                {
                    iws = ldwork * nb;
                    if (lwork < iws)
                    {
                        nb = lwork / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZGEQRF", " ", m, n, -1, -1));
                    }
                }
            }
            int i = 0;
            int iinfo;
            if (nb >= nbmin && nb < k && nx < k)
            {
                for (i = 0; i < k - nx; i += nb)
                {
                    int ib = Math.Min(k - i, nb);
                    ZGEQR2(m - i, ib, a.From(i, i), tau.From(i), work, out iinfo);
                    if (i + ib < n)
                    {
                        // Form the triangular factor of the block reflector and apply its
                        // conjugate transpose to the trailing columns.
                        ZLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));
                        ZLARFB(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }
                }
            }
            if (i < k)
                ZGEQR2(m - i, n - i, a.From(i, i), tau.From(i), work, out iinfo);
            work[0] = new Complex<A>(Operations<A>.FromInt32(iws), zero);
        }
    }
}
