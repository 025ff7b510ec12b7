using System;
using Extreme.Collections;
using Extreme.Mathematics.Generic;

namespace Extreme.Mathematics.LinearAlgebra.Implementation {
    partial class ManagedLapack {

        /// <summary>
        /// Takes the complex conjugate of a complex vector.
        /// </summary>
        public static void ZLACGV(int n, ArraySlice<DoubleComplex> x) {

            //  Purpose
            //  =======
            //
            //
            //     ZLACGV conjugates a complex vector of length N.
            //     
            //


            //  Arguments
            //  =========
            //
            // N       (input) INTEGER
            //          The length of the vector X.  N >= 0.
            //
            //
            // X       (input/output) COMPLEX*16 array, dimension
            //                         (1+(N-1)*INCX)
            //          On entry, the vector of length N to be conjugated.
            //          On exit, X is overwritten with conjg(X).
            //


            //=====================================================================
            int i = 0;
            int ioff = 0;
            var x1 = x.AsArray1D();
            int incx = x.Stride;

            // A unit stride takes the direct loop, so no offset arithmetic is done in the common
            // case.
            if (incx == 1) {
                for (i = 0; i < n; i++) {
                    x1[i] = DoubleComplex.Conjugate(x1[i]);
                }

            } else {
                ioff = 0;
                // With a negative stride the first logical element sits at the far end of the
                // storage, so the walk starts there and moves back toward index 0. For n = 3 and
                // incx = -2, ioff = 1 + 4 - 1 = 4, and the loop touches 4, 2 and 0.
                if (incx < 0) ioff = 1 - (n - 1) * incx - 1;
                for (i = 0; i < n; i++) {
                    x1[ioff] = DoubleComplex.Conjugate(x1[ioff]);
                    ioff += incx;
                }

            }

        }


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
        public static void ZLATRS(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, Array2D<DoubleComplex> a, Array1D<DoubleComplex> x, out double scale, Array1D<double> cnorm, out int info) {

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

            scale = 0d;
            var LinearAlgebra = CoreImplementations.LinearAlgebra;

            //     .. Local Scalars ..

            int i = 0;

            double tjj = 0d;
            int j = 0;
            int jfirst = 0;
            int jlast = 0;
            int jinc = 0;
            double xj = 0d;
            double grow = 0d;
            double rec = 0d;
            double tscal = 0d;
            double xmax = 0d;
            double xbnd = 0d;
            double smlnum = 0d;
            double bignum = 0d;

            DoubleComplex tjjs = default(DoubleComplex);
            DoubleComplex uscal = default(DoubleComplex);
            DoubleComplex csumj = default(DoubleComplex);

            int lda = a.LeadingDimension;

            Func<DoubleComplex, double> abs1 = Cabs1;

            Func<DoubleComplex, double> abs2 = Cabs2;

            // Function Body

            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            bool notran = trans == TransposeOperation.None;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;

            //     Test the input parameters.

            if (!(upper || uplo == MatrixTriangle.Lower)) {
                info = -1;
            } else if (!(notran || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose)) {
                info = -2;
            } else if (!(nounit || diag == MatrixDiagonal.UnitDiagonal)) {
                info = -3;
            } else if (!Enum.IsDefined(typeof(MatrixNorm), normin)) {
                info = -4;
            } else if (n < 0) {
                info = -5;
            } else if (lda < Math.Max(1, n)) {
                info = -7;
            }
            if (info != 0) {
                // The error is reported with the positive position of the offending argument, and
                // the routine returns with x and scale unchanged except for scale = 0.
                LinearAlgebra.XERBLA("ZLATRS", -info);
                return;
            }

            //     Quick return if possible

            if (n == 0) return;

            //     Determine machine dependent parameters to control overflow.

            smlnum = LapackRoutines.DLAMCH('S');
            // bignum is kept as the exact reciprocal of smlnum after each adjustment, so the two
            // thresholds always bracket the same range.
            bignum = 1d / smlnum;
            LapackRoutines.Ignore(ref smlnum, ref bignum);
            smlnum = smlnum / LapackRoutines.DLAMCH('P');
            bignum = 1d / smlnum;
            // scale starts at 1 and is only ever multiplied by factors at most 1, or set to 0 on a
            // zero pivot.
            scale = 1.0;

            if (normin == MatrixNorm.OneNorm) {

                //        Compute the 1-norm of each column, not including the diagonal.

                if (upper) {

                    //           A is upper triangular.

                    for (j = 0; j < n; j++) {
                        // In the upper case the off-diagonal part of column j is its first j
                        // entries. Column 0 therefore gets the norm of an empty vector.
                        cnorm[j] = LinearAlgebra.RealOneNorm(j, a.Column(j));
                    }
                } else {

                    //           A is lower triangular.

                    for (j = 0; j < (n - 1); j++) {
                        // In the lower case the off-diagonal part is the n - j - 1 entries below
                        // the diagonal. The last column has none, so it is set to 0 directly.
                        cnorm[j] = LinearAlgebra.RealOneNorm(n - j - 1, a.ColumnFrom(j + 1, j));
                    }
                    cnorm[(n - 1)] = 0d;
                }
            }

            //     Scale the column norms by TSCAL if the maximum element in CNORM is
            //     greater than BIGNUM/2.

            int imax = LinearAlgebra.AbsoluteMaxIndex(n, (ArraySlice<double>)cnorm);
            // cnorm entries are nonnegative, so the entry at the largest-magnitude index is also
            // the largest norm.
            xmax = cnorm[imax];
            if (xmax <= bignum * .5) {
                tscal = 1.0;
            } else {
                // This makes tscal * xmax exactly 0.5 / smlnum, which is bignum / 2. Every scaled
                // column norm then stays at or below bignum / 2, leaving a factor of 2 of headroom
                // when norms are added to |x| values.
                tscal = .5 / (smlnum * xmax);
                LinearAlgebra.MultiplyInPlace(n, tscal, cnorm);
            }

            //     Compute a bound on the computed solution vector to see if the
            //     Level 2 BLAS routine ZTRSV can be used.

            xmax = 0d;
            for (j = 0; j < n; j++) {
                xmax = Math.Max(xmax, abs2(x[j]));
            }
            xbnd = xmax;
            if (notran) {

                //        Compute the growth in A * x = b.

                if (upper) {
                    jfirst = n;
                    jlast = 1;
                    jinc = -1;
                } else {
                    jfirst = 1;
                    jlast = n;
                    jinc = 1;
                }
                // If the norms had to be rescaled, grow = 0 always sends the solve to the careful
                // scaled path below, because grow * tscal can then never exceed smlnum.
                if (tscal != 1.0) {
                    grow = 0.0;
                } else if (nounit) {

                    //           A is non-unit triangular.

                    //           Compute GROW = 1/G(j) and XBND = 1/M(j).
                    //           Initially, G(0) = max{x(i), i=1,...,n}.

                    grow = .5 / Math.Max(xbnd, smlnum);
                    xbnd = grow;
                    bool tooSmall = false;
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {

                        //              Exit the loop if the growth factor is too small.

                        if (grow <= smlnum) {
                            tooSmall = true;
                            break;
                        }

                        //              M(j) = G(j-1) / abs(A(j,j))

                        tjj = abs1(a[j, j]);
                        if (tjj >= smlnum) {
                            // min(1, tjj) stops a large diagonal from making the bound more
                            // optimistic than G(j-1). Only small diagonals tighten xbnd.
                            xbnd = Math.Min(xbnd, Math.Min(1.0, tjj) * grow);
                        } else {
                            xbnd = 0d;
                        }

                        //              G(j) = G(j-1)*( 1 + CNORM(j) / abs(A(j,j)) )

                        if (tjj + cnorm[j] >= smlnum) {
                            // The factor tjj / (tjj + cnorm) is at most 1, so grow can only
                            // shrink. With tjj = 1 and cnorm = 3, grow is quartered.
                            grow = grow * (tjj / (tjj + cnorm[j]));
                        } else {
                            grow = 0d;
                        }
                    }
                    // After a full pass, 1/M is the quantity checked against smlnum. After an
                    // early exit, grow is already at or below smlnum and is left that way so the
                    // careful path is taken.
                    if (!tooSmall) grow = xbnd;

                } else {
                    //           A is unit triangular.
                    //
                    //           Compute GROW = 1/G(j), where G(0) = max{x(i), i=1,...,n}.
                    //
                    // Computing MIN
                    grow = Math.Min(1d, .5/ Math.Max(xbnd, smlnum));
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {

                        //              Exit the loop if the growth factor is too small.

                        if (grow <= smlnum) break;

                        //              G(j) = G(j-1)*( 1 + CNORM(j) )

                        grow = grow * (1d / (1d + cnorm[j]));
                    }
                    
                }
            } else {

                //        Compute the growth in A**T * x = b.

                if (upper) {
                    jfirst = 1;
                    jlast = n;
                    jinc = 1;
                } else {
                    jfirst = n;
                    jlast = 1;
                    jinc = -1;
                }
                if (tscal != 1.0) {
                    grow = 0.0;
                } else if (nounit) {

                    //           A is non-unit triangular.

                    //           Compute GROW = 1/G(j) and XBND = 1/M(j).
                    //           Initially, M(0) = max{x(i), i=1,...,n}.

                    grow = .5 / Math.Max(xbnd, smlnum);
                    xbnd = grow;
                    bool tooSmall = false;
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {

                        //              Exit the loop if the growth factor is too small.

                        if (grow <= smlnum) {
                            tooSmall = true;
                            break;
                        }

                        //              G(j) = max( G(j-1), M(j-1)*( 1 + CNORM(j) ) )

                        xj = 1.0 + cnorm[j];
                        // G(j) is the larger of G(j-1) and M(j-1)(1 + cnorm). In reciprocal form
                        // that is the smaller of grow and xbnd / xj.
                        grow = Math.Min(grow, xbnd / xj);

                        //              M(j) = M(j-1)*( 1 + CNORM(j) ) / abs(A(j,j))

                        tjj = abs1(a[j, j]);
                        if (tjj >= smlnum) {
                            // xbnd only shrinks when the step can enlarge x, which happens when xj
                            // exceeds the diagonal magnitude.
                            if (xj > tjj) xbnd = xbnd * (tjj / xj);
                        } else {
                            xbnd = 0d;
                        }
                    }
                    // Both reciprocal bounds must stay above smlnum, so the smaller of the two
                    // decides.
                    if (!tooSmall) grow = Math.Min(grow, xbnd);
                } else {

                    //           A is unit triangular.

                    //           Compute GROW = 1/G(j), where G(0) = max{x(i), i=1,...,n}.
                    //
                    grow = Math.Min(1d, .5 / Math.Max(xbnd, smlnum));
                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {

                        //              Exit the loop if the growth factor is too small.

                        if (grow <= smlnum) break;

                        //              G(j) = ( 1 + CNORM(j) )*G(j-1)

                        xj = 1.0 + cnorm[j];
                        grow = grow /xj;
                    }
                }
            }

            // The unscaled triangular solve is used only when the reciprocal of the growth bound,
            // adjusted for tscal, stays above smlnum. Otherwise every step below checks for
            // overflow and rescales x as needed.
            if (grow * tscal > smlnum) {

                //        Use the Level 2 BLAS solve if the reciprocal of the bound on
                //        elements of X is not too small.

                LinearAlgebra.TriangularSolveInPlace(uplo, trans, diag, n, a, x);
            } else {
                if (xmax > bignum * .5) {

                    //           Scale X by 1/2.

                    scale = bignum * .5 / xmax;
                    LinearAlgebra.MultiplyInPlace(n, scale, x);
                    xmax = bignum;
                } else {

                    //           Scale X by (1/2)*(1/TSCAL)

                    xmax = xmax * 2d;
                }
                if (notran) {

                    //           Solve A * x = b

                    for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {

                        //              Compute x(j) = b(j) / A(j,j), scaling x if necessary.

                        xj = abs1(x[j]);
                        if (nounit) {
                            tjjs = DoubleComplexOperations.Multiply(a[j, j], tscal);
                        } else {
                            tjjs = new DoubleComplex(tscal);
                        }
                        if (nounit || tscal != 1.0) {
                            tjj = abs1(tjjs);
                            if (tjj > smlnum) {

                                //                    abs(A(j,j)) > SMLNUM:

                                if (tjj < 1.0) {
                                    // Dividing by a diagonal smaller than 1 enlarges x(j) by up to
                                    // 1/tjj. If xj > tjj * bignum the quotient would pass bignum,
                                    // so all of x is first scaled to make |x(j)| equal to 1.
                                    if (xj > tjj * bignum) {

                                        //                          Scale x by 1/b(j).

                                        rec = 1.0/ xj;
                                        LinearAlgebra.MultiplyInPlace(n, rec, x);
                                        scale = scale * rec;
                                        xmax = xmax * rec;
                                    }
                                }
                                // Each rescale of x is multiplied into scale, so on return A * x =
                                // scale * b still holds for the original b.
                                x[j] = DoubleComplexOperations.Divide(x[j], tjjs);
                                xj = abs1(x[j]);
                            } else if (tjj > 0.0) {

                                //                    0 < abs(A(j,j)) <= SMLNUM:

                                if (xj > tjj * bignum) {

                                    //                       Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.

                                    rec = tjj * bignum / xj;
                                    // Dividing by cnorm(j) as well keeps x(j) times column j
                                    // within range in the update that follows the division.
                                    if (cnorm[j] > 1.0) {

                                        //                          Scale by 1/CNORM(j) to avoid overflow when
                                        //                          multiplying x(j) times column j.

                                        rec = rec / cnorm[j];
                                    }
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = scale * rec;
                                    xmax = xmax * rec;
                                }
                                x[j] = DoubleComplexOperations.Divide(x[j], tjjs);

                                xj = abs1(x[j]);
                            } else {

                                //                    A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                //                    scale = 0, and compute a solution to A*x = 0.

                                for (i = 0; i < n; i++) {
                                    x[i] = DoubleComplex.Zero;
                                }
                                x[j] = DoubleComplex.One;
                                xj = 1d;
                                scale = 0d;
                                xmax = 0d;
                            }
                        }

                        //              Scale x if necessary to avoid overflow when adding a
                        //              multiple of column j of A.

                        if (xj > 1.0) {
                            rec = 1.0/ xj;
                            // The column update can add up to |x(j)| * cnorm(j) to entries already
                            // as large as xmax. The check keeps that sum at or below bignum;
                            // halving x then also covers the case xj > 1.
                            if (cnorm[j] > (bignum - xmax) * rec) {

                                //                    Scale x by 1/(2*abs(x(j))).

                                rec = rec * .5;
                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                scale = scale * rec;
                            }
                        } else if (xj * cnorm[j] > bignum - xmax) {

                            //                 Scale x by 1/2.

                            LinearAlgebra.MultiplyInPlace(n, .5, x);
                            scale = scale * .5;
                        }
                        if (upper) {
                            if (j > 0) {

                                //                    Compute the update
                                //                       x(1:j-1) := x(1:j-1) - x(j) * A(1:j-1,j)

                                LinearAlgebra.MultiplyAndAddInPlace(j, -DoubleComplexOperations.Multiply(x[j], tscal), a.Column(j), x);
                                // Only x(0..j-1) is still unsolved in the upper case, so xmax is
                                // recomputed over that part alone. Entries already solved no
                                // longer receive updates.
                                i = LinearAlgebra.AbsoluteMaxIndex(j, x);
                                xmax = abs1(x[i]);
                            }
                        } else {
                            if (j < n - 1) {

                                //                    Compute the update
                                //                       x(j+1:n) := x(j+1:n) - x(j) * A(j+1:n,j)

                                LinearAlgebra.MultiplyAndAddInPlace(n - j - 1, -DoubleComplexOperations.Multiply(x[j], tscal), a.ColumnFrom(j + 1, j), x.From(j+1));
                                // The index is relative to the slice that starts at j + 1, so j +
                                // 1 is added back to address x directly.
                                i = j + LinearAlgebra.AbsoluteMaxIndex(n - j - 1, x.From(j+1)) + 1;
                                xmax = abs1(x[i]);
                            }
                        }
                    }
                } else {
                    //
                    //           Solve A**T * x = b
                    //
                    if (trans == TransposeOperation.Transpose) {
                        //
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {
                            //
                            //              Compute x(j) = b(j) - sum A(k,j)*x(k).
                            //                                    k<>j
                            //
                            var aj = a.Column(j);
                            xj = abs1(x[j]);
                            uscal = new DoubleComplex(tscal);
                            // The dot product is bounded by cnorm(j) * max(xmax, 1). rec turns the
                            // headroom check into a comparison against cnorm(j) without forming a
                            // product that could overflow.
                            rec = 1.0/ Math.Max(xmax, 1.0);
                            if (cnorm[j] > (bignum - xj) * rec) {
                                //
                                //                    Scale x by 1/(2*abs(x(j))).
                                //
                                rec = rec * .5;
                                if (nounit) {
                                    tjjs = DoubleComplexOperations.Multiply(a[j, j], tscal);
                                } else {
                                    tjjs = new DoubleComplex(tscal);
                                }
                                tjj = abs1(tjjs);
                                if (tjj > 1.0) {
                                    //
                                    //                             Divide by A(j,j) when scaling x if A(j,j) > 1.
                                    //
                                    // Computing MIN
                                    rec = Math.Min(1d, rec*tjj);
                                    // Once uscal changes, the dot product is formed inline with
                                    // the scaled column, and x(j) is later computed by the branch
                                    // for an already divided sum instead of the pivot checks.
                                    uscal = DoubleComplexOperations.Divide(uscal, tjjs);
                                }
                                if (rec < 1.0) {
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = scale*rec;
                                    xmax = xmax*rec;
                                }
                            }
                            //
                            csumj = new DoubleComplex(0.0);
                            // The library dot product has no scaling argument, so it is used only
                            // when uscal is exactly 1. That requires tscal = 1 and no division
                            // above.
                            if (uscal == DoubleComplex.One) {
                                //
                                //                 If the scaling needed for A in the dot product is 1,
                                //                 call ZDOTU to perform the dot product.
                                //
                                if (upper) {

                                    csumj = LinearAlgebra.DotProduct(j, a.Column(j), x);
                                } else if (j < n - 1) {
                                    csumj = LinearAlgebra.DotProduct(n - j - 1, a.ColumnFrom(j + 1, j), x.From(j+1));
                                }
                            } else {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper) {
                                    for (i = 0; i < j; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.Multiply(aj[i], uscal), x[i]);
                                    }
                                } else if (j < n - 1) {
                                    for (i = j + 1; i < n; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.Multiply(aj[i], uscal), x[i]);
                                    }
                                }
                            }
                            // If uscal still equals tscal, x(j) has not been divided yet, and the
                            // division gets the same overflow checks as in the A * x = b loop.
                            if (uscal == new DoubleComplex(tscal)) {
                                //
                                //                    If x(j) had to be scaled, prevent overflow in
                                //                    the division by A(j,j).
                                //
                                x[j] = x[j] - csumj;
                                xj = abs1(x[j]);
                                if (nounit) {
                                    tjjs = DoubleComplexOperations.Multiply(a[j, j], tscal);
                                } else {
                                    tjjs = new DoubleComplex(tscal);
                                }
                                if (nounit || tscal != 1.0) {
                                    //
                                    //                       Compute x(j) = x(j) / A(j,j), scaling if necessary.
                                    //
                                    tjj = abs1(tjjs);
                                    if (tjj > smlnum) {
                                        //
                                        //                             abs(A(j,j)) > SMLNUM:
                                        //
                                        if (tjj < 1.0) {
                                            if (xj > tjj * bignum) {
                                                //
                                                //                                Scale X by 1/abs(x(j)).
                                                //
                                                rec = 1.0/ xj;
                                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                                scale = scale * rec;
                                                xmax = xmax * rec;
                                            }
                                        }
                                        x[j] = DoubleComplexOperations.Divide(x[j], tjjs);
                                    } else if (tjj > 0.0) {
                                        //
                                        //                             0 < abs(A(j,j)) <= SMLNUM:
                                        //
                                        if (xj > tjj * bignum) {
                                            //
                                            //                                Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.
                                            //
                                            rec = tjj * bignum / xj;
                                            LinearAlgebra.MultiplyInPlace(n, rec, x);
                                            scale = scale * rec;
                                            xmax = xmax * rec;
                                        }
                                        x[j] = DoubleComplexOperations.Divide(x[j], tjjs);
                                    } else {
                                        //
                                        //                             A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                        //                             scale = 0, and compute a solution to A**T*x = 0.
                                        //
                                        ArrayKernels.O<DoubleComplex>(n, DoubleComplex.Zero, x);
                                        i = n;
                                        x[j] = DoubleComplex.One;
                                        scale = 0.0;
                                        xmax = 0.0;
                                    }
                                }
                            } else {
                                //
                                //              Compute x(j) := x(j) / A(j,j)  - CSUMJ if the dot
                                //              product has already been divided by 1/A(j,j).
                                //
                                x[j] = DoubleComplexOperations.Divide(x[j], tjjs) - csumj;
                            }
                            // Computing MAX
                            xmax = Math.Max(xmax, abs1(x[j]));
                        }
                    } else {
                        //
                        for (j = jfirst - 1; jinc > 0 ? j <= jlast - 1 : j >= jlast - 1; j += jinc) {
                            //
                            //              Compute x(j) = b(j) - sum A(k,j)*x(k).
                            //                                    k<>j
                            //
                            var aj = a.Column(j);
                            xj = abs1(x[j]);
                            uscal = new DoubleComplex(tscal);
                            rec = 1.0 / Math.Max(xmax, 1.0);
                            if (cnorm[j] > (bignum - xj) * rec) {
                                //
                                //                    Scale x by 1/(2*abs(x(j))).
                                //
                                rec = rec * .5;
                                if (nounit) {
                                    // For A**H the diagonal enters conjugated, both in the scaling
                                    // test and in the division.
                                    tjjs = DoubleComplexOperations.Multiply(DoubleComplex.Conjugate(a[j, j]), tscal);
                                } else {
                                    tjjs = new DoubleComplex(tscal);
                                }
                                tjj = abs1(tjjs);
                                if (tjj > 1.0) {
                                    //
                                    //                             Divide by A(j,j) when scaling x if A(j,j) > 1.
                                    //
                                    // Computing MIN
                                    rec = Math.Min(1.0, rec * tjj);
                                    uscal = DoubleComplexOperations.Divide(uscal, tjjs);
                                }
                                if (rec < 1.0) {
                                    LinearAlgebra.MultiplyInPlace(n, rec, x);
                                    scale = scale*rec;
                                    xmax = xmax*rec;
                                }
                            }
                            //
                            csumj = new DoubleComplex(0.0);
                            if (uscal == DoubleComplex.One) {
                                //
                                //                 If the scaling needed for A in the dot product is 1,
                                //                 call ZDOTC to perform the dot product.
                                //
                                if (upper) {
                                    csumj = LinearAlgebra.ConjugateDotProduct(j, a.Column(j), x);
                                } else if (j < n - 1) {
                                    csumj = LinearAlgebra.ConjugateDotProduct(n - j - 1, a.ColumnFrom(j + 1, j), x.From(j + 1));
                                }
                            } else {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper) {
                                    
                                    for (i = 0; i < j; i++) {
                                        // The conjugate of the column entry is taken before
                                        // multiplying by x, matching the conjugate transpose.
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.ConjugateMultiply(aj[i], uscal), x[i]);
                                    }
                                } else if (j < n - 1) {
                                    
                                    for (i = j + 1; i < n; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.ConjugateMultiply(aj[i], uscal), x[i]);
                                    }
                                }
                            }
                            if (uscal == new DoubleComplex(tscal)) {
                                //
                                //                    If x(j) had to be scaled, prevent overflow in
                                //                    the division by A(j,j).
                                //
                                x[j] = x[j] - csumj;
                                xj = abs1(x[j]);
                                if (nounit) {
                                    tjjs = DoubleComplexOperations.Multiply(DoubleComplex.Conjugate(a[j, j]), tscal);
                                } else {
                                    tjjs = new DoubleComplex(tscal);
                                }
                                if (nounit || tscal != 1.0) {
                                    //
                                    //                       Compute x(j) = x(j) / A(j,j), scaling if necessary.
                                    //
                                    tjj = abs1(tjjs);
                                    if (tjj > smlnum) {
                                        //
                                        //                             abs(A(j,j)) > SMLNUM:
                                        //
                                        if (tjj < 1.0) {
                                            if (xj > tjj * bignum) {
                                                //
                                                //                                Scale X by 1/abs(x(j)).
                                                //
                                                rec = 1.0/ xj;
                                                LinearAlgebra.MultiplyInPlace(n, rec, x);
                                                scale = scale * rec;
                                                xmax = xmax * rec;
                                            }
                                        }
                                        x[j] = DoubleComplexOperations.Divide(x[j], tjjs);
                                    } else if (tjj > 0.0) {
                                        //
                                        //                             0 < abs(A(j,j)) <= SMLNUM:
                                        //
                                        if (xj > tjj * bignum) {
                                            //
                                            //                                Scale x by (1/abs(x(j)))*abs(A(j,j))*BIGNUM.
                                            //
                                            rec = tjj * bignum / xj;
                                            LinearAlgebra.MultiplyInPlace(n, rec, x);
                                            scale = scale * rec;
                                            xmax = xmax * rec;
                                        }
                                        x[j] = DoubleComplexOperations.Divide(x[j], tjjs);
                                    } else {
                                        //
                                        //                             A(j,j) = 0:  Set x(1:n) = 0, x(j) = 1, and
                                        //                             scale = 0, and compute a solution to A**H*x = 0.
                                        //
                                        ArrayKernels.O<DoubleComplex>(n, DoubleComplex.Zero, x);
                                        i = n;
                                        x[j] = DoubleComplex.One;
                                        scale = 0.0;
                                        xmax = 0.0;
                                    }
                                }
                            } else {
                                //
                                //              Compute x(j) := x(j) / A(j,j)  - CSUMJ if the dot
                                //              product has already been divided by 1/A(j,j).
                                //
                                x[j] = DoubleComplexOperations.Divide(x[j], tjjs) - csumj;
                            }
                            // Computing MAX
                            xmax = Math.Max(xmax, abs1(x[j]));
                        }
                    }
                }
                // Dividing by tscal cancels the factor carried into every use of A, so scale
                // refers to the original, unscaled system.
                scale = scale / tscal;
            }
            //
            //        Scale the column norms by 1/TSCAL for return.
            //
            if (tscal != 1.0) LinearAlgebra.MultiplyInPlace(n, 1.0 / tscal, (ArraySlice<double>)cnorm);
            return;
            //
            //     End of ZLATRS
            //
        }


        /// <summary>
        /// ZLARF applies a complex elementary reflector H to a complex
        /// M-by-N matrix C, from either the left or the right.
        /// </summary>
        public static void ZLARF(MatrixOperationSide side, int m, int n, ArraySlice<DoubleComplex> v, DoubleComplex tau, Array2D<DoubleComplex> c, Array1D<DoubleComplex> work) {

            //  Purpose
            //  =======
            //
            //  ZLARF applies a complex elementary reflector H to a complex
            //  M-by-N matrix C, from either the left or the right. H is represented
            //  in the form
            //
            //        H = I - tau * v * v**H
            //
            //  where tau is a complex scalar and v is a complex vector.
            //
            //  If tau = 0, then H is taken to be the unit matrix.
            //
            //  To apply H**H (the conjugate transpose of H), supply conjg(tau)
            //  instead of tau.
            //


            //  Arguments
            //  =========
            //
            // SIDE    (input) CHARACTER*1
            //          = 'L': form  H * C
            //          = 'R': form  C * H
            //
            // M       (input) INTEGER
            //          The number of rows of the matrix C.
            //
            // N       (input) INTEGER
            //          The number of columns of the matrix C.
            //
            // V       (input) COMPLEX*16 array
            //          The vector v in the representation of H.
            //          V is not used if TAU = 0.
            //
            // TAU     (input) COMPLEX*16
            //          The value tau in the representation of H.
            //
            // C       (input/output) COMPLEX*16 array, dimension (LDC,N)
            //          On entry, the M-by-N matrix C.
            //          On exit, C is overwritten by the matrix H * C if SIDE = 'L',
            //          or C * H if SIDE = 'R'.
            //
            // WORK    (workspace) COMPLEX*16 array


            //=====================================================================

            var LinearAlgebra = CoreImplementations.LinearAlgebra;

            //     .. Local Scalars ..
            int i = 0;
            int lastv = 0;
            int lastc = 0;

            var v1 = v.AsArray1D();
            int incv = v.Stride;
            // Function Body

            bool left = side == MatrixOperationSide.Left;

            //     Check for the case TAU = 0

            if (tau != DoubleComplex.Zero) {

                //        Look for the last non-zero row in V.

                lastv = left ? m : n;
                // For a negative stride the last logical element of v is stored at index 0, so the
                // scan starts there. Stepping by -incv then walks toward the first logical
                // element.
                i = incv > 0 ? (lastv - 1) * incv : 0;
                // Trailing zeros of v contribute nothing to H * C or C * H. Trimming them limits
                // the work to lastv rows (left) or columns (right).
                while (lastv > 0 && v1[i] == DoubleComplex.Zero) {
                    lastv--;
                    i -= incv;
                }
                if (left) {
                    // lastc narrows C to the part that can change. work must hold at least lastc
                    // entries.
                    lastc = ILAZLC(lastv, n, c);
                } else {
                    lastc = ILAZLR(m, lastv, c);
                }
            }
            if (left) {
                //
                //        Form  w := C**H * v
                if (lastv > 0) {
                    // w = C**H * v overwrites work entirely, because the beta argument is zero.
                    LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, lastv, lastc, DoubleComplex.One, c, v, DoubleComplex.Zero, work);
                    //
                    //        C := C - tau * v * w**H
                    //
                    LinearAlgebra.ConjugateRankUpdate(lastv, lastc, -tau, v, work, c);
                }

            } else {
                //
                //        Form  w := C * v
                if (lastv > 0) {
                    LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, lastc, lastv, DoubleComplex.One, c, v, DoubleComplex.Zero, work);
                    //
                    //        C := C - tau * w * v**H
                    //
                    LinearAlgebra.ConjugateRankUpdate(lastc, lastv, -tau, work, v, c);
                }
            }
            //
            //     End of ZLARF
            //
        }


        /// <summary>
        /// ZLARFG generates a complex elementary reflector H such that
        /// 
        /// H**H * ( alpha ) = ( beta ),   H**H * H = I,
        ///        (   x   )   (   0  )
        /// 
        /// where alpha and beta are scalars, with beta real, and x is an
        /// (n-1)-element complex vector.
        /// </summary>
        public static void ZLARFG(int n, ref DoubleComplex alpha, ArraySlice<DoubleComplex> x, out DoubleComplex tau) {

            //  Purpose
            //  =======
            //
            //  H is represented in the form
            //
            //        H = I - tau * ( 1 ) * ( 1 v**H ) ,
            //                      ( v )
            //
            //  where tau is a complex scalar and v is a complex (n-1)-element
            //  vector. If the elements of x are all zero and alpha is real,
            //  then tau = 0 and H is taken to be the unit matrix.
            //


            //  Arguments
            //  =========
            //
            // N       (input) INTEGER
            //          The order of the elementary reflector.
            //
            // ALPHA   (input/output) COMPLEX*16
            //          On entry, the value alpha.
            //          On exit, it is overwritten with the value beta.
            //
            // X       (input/output) COMPLEX*16 array, dimension
            //                         (1+(N-2)*abs(INCX))
            //          On entry, the vector x.
            //          On exit, it is overwritten with the vector v.
            //
            // TAU     (output) COMPLEX*16
            //          The value tau.


            //=====================================================================

            tau = DoubleComplex.Zero;
            var LinearAlgebra = CoreImplementations.LinearAlgebra;

            //     .. Local Scalars ..
            int j = 0;
            int knt = 0;
            double alphi = 0d;
            double alphr = 0d;
            double beta = 0d;
            double rsafmn = 0d;
            double safmin = 0d;
            double xnorm = 0d;

            // A reflector of order 0 or less is the identity, so tau = 0 and alpha and x are left
            // as given.
            if (n <= 0) {
                tau = new DoubleComplex(0d);
                return;
            }

            xnorm = LinearAlgebra.TwoNorm(n - 1, x);
            alphr = alpha.Re;
            alphi = alpha.Im;

            if (xnorm == 0d && alphi == 0d) {

                //        H = I

                tau = new DoubleComplex(0d);
                return;
            }

            //     General case

            beta = -ManagedLapack.CopySign(LapackRoutines.AB(alphr, alphi, xnorm), alphr);
            safmin = LapackRoutines.DLAMCH('S') / LapackRoutines.DLAMCH('E');
            rsafmn = 1d / safmin;

            knt = 0;
            // A very small beta means xnorm and beta may have lost accuracy. x, alpha and beta are
            // multiplied by rsafmn until |beta| reaches safmin, and knt counts the passes.
            if (Math.Abs(beta) < safmin) {

                //        XNORM, BETA may be inaccurate; scale X and recompute them

                do {
                    knt++;
                    LinearAlgebra.MultiplyInPlace(n - 1, rsafmn, x);
                    beta *= rsafmn;
                    alphi *= rsafmn;
                    alphr *= rsafmn;
                } while (Math.Abs(beta) < safmin);

                // The norm and beta are recomputed from the rescaled data rather than carried
                // over, which restores their accuracy.
                xnorm = LinearAlgebra.TwoNorm(n - 1, x);
                alpha = new DoubleComplex(alphr, alphi);
                beta = -ManagedLapack.CopySign(LapackRoutines.AB(alphr, alphi, xnorm), alphr);
            }
            // tau = (beta - alpha) / beta taken componentwise. With beta = -5, alphr = 3 and alphi
            // = 0, tau = 1.6 + 0i.
            tau = new DoubleComplex((beta - alphr) / beta, -alphi / beta);
            alpha = DoubleComplexOperations.Divide(DoubleComplex.One, DoubleComplexOperations.Subtract(alpha, beta));
            // Scaling x produces v, whose leading 1 is implicit and not stored.
            LinearAlgebra.MultiplyInPlace(n - 1, alpha, x);

            //     Undo the scaling of BETA.

            for (j = 0; j < knt; j++) {
                beta *= safmin;
            }
            // alpha leaves holding beta, which is real.
            alpha = new DoubleComplex(beta);
            //
            //     End of ZLARFG
            //
        }


        /// <summary>
        /// ZLACPY copies all or part of a two-dimensional matrix A to another
        /// matrix B.
        /// </summary>
        public static void ZLACPY(MatrixTriangle uplo, int m, int n, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b) {

            //  Arguments
            //  =========
            //
            // UPLO    (input) CHARACTER*1
            //          Specifies the part of the matrix A to be copied to B.
            //          = 'U':      Upper triangular part
            //          = 'L':      Lower triangular part
            //          Otherwise:  All of the matrix A
            //
            // M       (input) INTEGER
            //          The number of rows of the matrix A.
            //
            // N       (input) INTEGER
            //          The number of columns of the matrix A.
            //
            // A       (input) COMPLEX*16 array, dimension (LDA,N)
            //          The m by n matrix A.
            //
            // B       (output) COMPLEX*16 array, dimension (LDB,N)
            //          On exit, B = A in the locations specified by UPLO.


            //=====================================================================

            int j = 0;
            Array1D<DoubleComplex> aj, bj;

            if (uplo == MatrixTriangle.Upper) {
                for (j = 0; j < n; j++) {
                    bj = b.Column(j);
                    aj = a.Column(j);
                    // The upper part of column j is rows 0 to j, capped at m for wide matrices.
                    // With m = 2 and j = 4, two rows are copied.
                    ArrayKernels.O<DoubleComplex>(Math.Min(j + 1, m), aj, bj);
                }
            } else if (uplo == MatrixTriangle.Lower) {
                for (j = 0; j < n; j++) {
                    bj = b.Column(j);
                    aj = a.Column(j);
                    // The lower part of column j is rows j to m - 1, copied from the diagonal
                    // down.
                    ArrayKernels.O<DoubleComplex>(m - j, aj.From(j), bj.From(j));
                }
            } else {
                // Any uplo other than Upper or Lower copies the full m by n matrix.
                for (j = 0; j < n; j++) {
                    bj = b.Column(j);
                    aj = a.Column(j);
                    ArrayKernels.O<DoubleComplex>(m, aj, bj);
                }
            }
            //
            //     End of ZLACPY
            //
        }


    }
}
