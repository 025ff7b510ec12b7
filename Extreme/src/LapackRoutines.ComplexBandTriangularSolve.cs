using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// ZLATBS, which ZGBCON calls: ZLATRS for a triangular band matrix.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLATBS solves A*x = s*b, A**T*x = s*b or A**H*x = s*b with scaling to prevent
        /// overflow, where A is an upper or lower triangular band matrix with kd super- or
        /// subdiagonals (the diagonal in row kd of ab for Upper, row 0 for Lower). cnorm holds the
        /// 1-norms of the off-diagonal parts of the columns; MatrixNorm.OneNorm for normin has
        /// them computed here, any other MatrixNorm value means they are given.
        /// </summary>
        public static void ZLATBS(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, int kd, Array2D<DoubleComplex> ab, Array1D<DoubleComplex> x, out double scale, Array1D<double> cnorm, out int info) {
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

            int ldab = ab.LeadingDimension;
            // Row of the diagonal in the band storage, and the length of the band part of a column.
            int maind = uplo == MatrixTriangle.Upper ? kd : 0;
            int jlen = 0;

            Func<DoubleComplex, double> abs1 = Cabs1;

            Func<DoubleComplex, double> abs2 = z => Math.Abs(z.Re / 2.0) + Math.Abs(z.Im / 2.0);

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
            } else if (kd < 0) {
                info = -6;
            } else if (ldab < kd + 1) {
                info = -8;
            }
            if (info != 0) {
                // The error is reported with the positive position of the offending argument, and
                // the routine returns with x and scale unchanged except for scale = 0.
                LinearAlgebra.XERBLA("ZLATBS", -info);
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
                        jlen = Math.Min(kd, j);
                        cnorm[j] = LinearAlgebra.RealOneNorm(jlen, ab.ColumnFrom(kd - jlen, j));
                    }
                } else {

                    //           A is lower triangular.

                    for (j = 0; j < (n - 1); j++) {
                        // In the lower case the off-diagonal part is the n - j - 1 entries below
                        // the diagonal. The last column has none, so it is set to 0 directly.
                        jlen = Math.Min(kd, n - j - 1);
                        cnorm[j] = LinearAlgebra.RealOneNorm(jlen, ab.ColumnFrom(1, j));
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

                        tjj = abs1(ab[maind, j]);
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

                        tjj = abs1(ab[maind, j]);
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

                LinearAlgebra.BandTriangularSolveInPlace(uplo, trans, diag, n, kd, ab, x);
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
                            tjjs = DoubleComplexOperations.Multiply(ab[maind, j], tscal);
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

                                jlen = Math.Min(kd, j);
                                LinearAlgebra.MultiplyAndAddInPlace(jlen, -DoubleComplexOperations.Multiply(x[j], tscal), ab.ColumnFrom(kd - jlen, j), x.From(j - jlen));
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

                                jlen = Math.Min(kd, n - j - 1);
                                LinearAlgebra.MultiplyAndAddInPlace(jlen, -DoubleComplexOperations.Multiply(x[j], tscal), ab.ColumnFrom(1, j), x.From(j+1));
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
                            var aj = ab.Column(j);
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
                                    tjjs = DoubleComplexOperations.Multiply(ab[maind, j], tscal);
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

                                    jlen = Math.Min(kd, j);
                                    csumj = LinearAlgebra.DotProduct(jlen, ab.ColumnFrom(kd - jlen, j), x.From(j - jlen));
                                } else if (j < n - 1) {
                                    jlen = Math.Min(kd, n - j - 1);
                                    csumj = LinearAlgebra.DotProduct(jlen, ab.ColumnFrom(1, j), x.From(j+1));
                                }
                            } else {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper) {
                                    jlen = Math.Min(kd, j);
                                    for (i = 0; i < jlen; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.Multiply(aj[kd - jlen + i], uscal), x[j - jlen + i]);
                                    }
                                } else if (j < n - 1) {
                                    jlen = Math.Min(kd, n - j - 1);
                                    for (i = 0; i < jlen; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.Multiply(aj[1 + i], uscal), x[j + 1 + i]);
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
                                    tjjs = DoubleComplexOperations.Multiply(ab[maind, j], tscal);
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
                            var aj = ab.Column(j);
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
                                    tjjs = DoubleComplexOperations.Multiply(DoubleComplex.Conjugate(ab[maind, j]), tscal);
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
                                    jlen = Math.Min(kd, j);
                                    csumj = LinearAlgebra.ConjugateDotProduct(jlen, ab.ColumnFrom(kd - jlen, j), x.From(j - jlen));
                                } else if (j < n - 1) {
                                    jlen = Math.Min(kd, n - j - 1);
                                    csumj = LinearAlgebra.ConjugateDotProduct(jlen, ab.ColumnFrom(1, j), x.From(j + 1));
                                }
                            } else {
                                //
                                //                 Otherwise, use in-line processing of the dot
                                //                 product.
                                //
                                if (upper) {
                                    
                                    jlen = Math.Min(kd, j);
                                    for (i = 0; i < jlen; i++) {
                                        // The conjugate of the column entry is taken before
                                        // multiplying by x, matching the conjugate transpose.
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.ConjugateMultiply(aj[kd - jlen + i], uscal), x[j - jlen + i]);
                                    }
                                } else if (j < n - 1) {
                                    
                                    jlen = Math.Min(kd, n - j - 1);
                                    for (i = 0; i < jlen; i++) {
                                        csumj += DoubleComplexOperations.Multiply(DoubleComplexOperations.ConjugateMultiply(aj[1 + i], uscal), x[j + 1 + i]);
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
                                    tjjs = DoubleComplexOperations.Multiply(DoubleComplex.Conjugate(ab[maind, j]), tscal);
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
            //     End of ZLATBS
            //
        }
    }
}
