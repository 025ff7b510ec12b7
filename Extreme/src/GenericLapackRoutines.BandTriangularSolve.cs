using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme {
    internal partial class GenericLapackRoutines<A> {
        /// <summary>Solves a triangular band system, scaling the right-hand side to prevent overflow.</summary>
        /// <param name="triangle">
        /// <para>Specifies whether the matrix is upper or lower triangular.</para>
        /// <para>If <c>triangle</c> is <see cref="MatrixTriangle.Upper"/>, the matrix is upper triangular.</para>
        /// <para>If <c>triangle</c> is <see cref="MatrixTriangle.Lower"/>, the matrix is lower triangular.</para></param>
        /// <param name="operation">
        /// <para>A <see cref="TransposeOperation"/> value that specifies the operation.</para>
        /// <para>If it is <see cref="TransposeOperation.None"/>, the system is solved with the matrix <c>A</c>.</para>
        /// <para>If it is <see cref="TransposeOperation.Transpose"/> or <see cref="TransposeOperation.ConjugateTranspose"/>, the system is solved with the matrix <c>A'</c>.</para></param>
        /// <param name="diagonal">
        /// <para>Specifies whether or not the matrix is unit-triangular.</para>
        /// <para>If it is <see cref="MatrixDiagonal.NonUnitDiagonal"/>, the matrix is not unit-triangular, and its diagonal entries are stored.</para>
        /// <para>If <c>diagonal</c> is <see cref="MatrixDiagonal.UnitDiagonal"/>, the matrix is unit-triangular: diagonal entries are not stored, and are assumed to be 1.</para></param>
        /// <param name="norm">
        /// <para>If it is <see cref="MatrixNorm.OneNorm"/>, the column norms of the off-diagonal part are computed and stored in <paramref name="columnNorms"/>.</para>
        /// <para>Any other <see cref="MatrixNorm"/> value means the caller supplies them in <paramref name="columnNorms"/>.</para></param>
        /// <param name="n">The order of the matrix A. n ≥ 0.</param>
        /// <param name="bandwidth">The number of subdiagonals or superdiagonals in the matrix A. ≥ 0.</param>
        /// <param name="matrix">The band matrix <c>A</c>, stored in a band format.</param>
        /// <param name="x">On entry, the right hand side vector. On exit, the solution vector.</param>
        /// <param name="scale">The scale factor applied to the right hand side so that <c>A x = scale * b</c>.</param>
        /// <param name="columnNorms">The norms of the off-diagonal part of each column of <c>A</c>.</param>
        /// <param name="info">A value of zero if no error has occurred. If <c>info</c> is negative, the argument at position <c>| info |</c> had an illegal value.</param>
        public static void O(MatrixTriangle triangle, TransposeOperation operation,
            MatrixDiagonal diagonal, MatrixNorm norm,
            int n, int bandwidth, Array2D<A> matrix, Array1D<A> x,
            out A scale, Array1D<A> columnNorms, out int info) {
            scale = Operations<A>.Zero;
            info = 0;
            bool noTranspose = false;
            bool nonUnit = false;
            bool upper = false;
            int index = 0;
            int maxIndex = 0;
            int j = 0;
            int jFirst = 0;
            int jInc = 0;
            int jLast = 0;
            int length = 0;
            int diagonalRow = 0;
            A bigNum = Operations<A>.Zero;
            A grow = Operations<A>.Zero;
            A rec = Operations<A>.Zero;
            A smallNum = Operations<A>.Zero;
            A sumj = Operations<A>.Zero;
            A tjj = Operations<A>.Zero;
            A tjjs = Operations<A>.Zero;
            A tMax = Operations<A>.Zero;
            A tScale = Operations<A>.Zero;
            A uScale = Operations<A>.Zero;
            A xBound = Operations<A>.Zero;
            A xj = Operations<A>.Zero;
            A xMax = Operations<A>.Zero;
            Array1D<A> column;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            noTranspose = operation == TransposeOperation.None;
            nonUnit = diagonal == MatrixDiagonal.NonUnitDiagonal;
            if (!upper && triangle != MatrixTriangle.Lower) info = -1; else if (!noTranspose && operation != TransposeOperation.Transpose &&
                   operation != TransposeOperation.ConjugateTranspose)
                info = -2;
            else if (!nonUnit && diagonal != MatrixDiagonal.UnitDiagonal)
                info = -3;
            else if (!Enum.IsDefined(typeof(MatrixNorm), norm)) info = -4; else if (n < 0) info = -5; else if (bandwidth < 0) info = -6; else if (leadingDimension < bandwidth + 1) info = -8;
            if (info != 0) {
                CoreImplementations<A>.Blas.XERBLA("DLATBS", -info);
                return;
            }
            if (n == 0) return;
            smallNum = Operations<A>.Divide(DLAMCH('S'), DLAMCH('P'));
            bigNum = Operations<A>.Divide(Operations<A>.One, smallNum);
            scale = Operations<A>.One;
            if (norm == MatrixNorm.OneNorm) {
                if (upper)
                    for (j = 0; j < n; j++) columnNorms[j] = CoreImplementations<A>.Blas.OneNorm(System.Math.Min(bandwidth, j), (ArraySlice<A>)matrix.ColumnFrom(bandwidth - System.Math.Min(bandwidth, j), j)); else
                    for (j = 0; j < n; j++) if (System.Math.Min(bandwidth, n - j - 1) > 0) columnNorms[j] = CoreImplementations<A>.Blas.OneNorm(System.Math.Min(bandwidth, n - j - 1), (ArraySlice<A>)matrix.ColumnFrom(1, j)); else columnNorms[j] = Operations<A>.Zero;
            }
            // The column norms must be ready here, either computed above or supplied by the caller
            // when norm is not OneNorm; the largest one decides whether the matrix itself has to
            // be scaled down.
            maxIndex = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, (ArraySlice<A>)columnNorms);
            tMax = columnNorms[maxIndex];
            if (Operations<A>.LessThanOrEqual(tMax, bigNum))
                tScale = Operations<A>.One; else {
                // tScale is chosen so that tMax * tScale equals 1 / smallNum, which is bigNum; for
                // example tMax = 4 * bigNum gives tScale = 1/4, bringing the largest norm back to
                // bigNum.
                tScale = Operations<A>.Divide(Operations<A>.One, Operations<A>.Multiply(smallNum, tMax));
                CoreImplementations<A>.Blas.MultiplyInPlace(n, tScale, (ArraySlice<A>)columnNorms);
            }
            j = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, (ArraySlice<A>)x);
            xMax = Operations<A>.Abs(x[j]);
            xBound = xMax;
            if (noTranspose) {
                if (upper) {
                    jFirst = n;
                    jLast = 1;
                    jInc = -1;
                    diagonalRow = bandwidth;
                } else {
                    jFirst = 1;
                    jLast = n;
                    jInc = 1;
                    diagonalRow = 0;
                }
                // A scaled matrix forces the careful path below by leaving grow at zero, because
                // the fast solver works on the unscaled matrix and cannot apply tScale.
                if (Operations<A>.NotEqualTo(tScale, Operations<A>.One))
                    grow = Operations<A>.Zero; else {
                    if (nonUnit) {
                        // grow starts as the reciprocal of the largest right-hand side entry,
                        // floored at smallNum so a zero vector cannot cause division by zero.
                        grow = Operations<A>.Divide(Operations<A>.One, Operations<A>.Max(xBound, smallNum));
                        xBound = grow;
                        bool stopped = false;
                        // The loop runs in solve order, so j goes from jFirst - 1 down or up to
                        // jLast - 1 as zero-based indices.
                        for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                            // Once the growth bound falls to smallNum or below, it cannot be
                            // trusted, and the careful path is taken.
                            if (Operations<A>.LessThanOrEqual(grow, smallNum)) {
                                stopped = true;
                                break;
                            }
                            tjj = Operations<A>.Abs(matrix[diagonalRow, j]);
                            xBound = Operations<A>.Min(xBound, Operations<A>.Multiply(Operations<A>.Min(Operations<A>.One, tjj), grow));
                            if (Operations<A>.GreaterThanOrEqual(Operations<A>.Add(tjj, columnNorms[j]), smallNum)) {
                                // Each step multiplies grow by |A(j,j)| / (|A(j,j)| + column
                                // norm), which bounds how much the solution can grow at this
                                // column; for example |A(j,j)| = 1 with norm 3 reduces grow by a
                                // factor of 4.
                                grow = Operations<A>.Multiply(grow, Operations<A>.Divide(tjj, Operations<A>.Add(tjj, columnNorms[j])));
                            } else {
                                grow = Operations<A>.Zero;
                            }
                        }
                        // When the loop ran to the end, the bound on the computed solution, not
                        // the running grow, is what decides whether the fast solve is safe.
                        if (!stopped) grow = xBound;
                    } else {
                        // With a unit diagonal there is no division, so only the off-diagonal
                        // updates, each bounded by 1 + column norm, can make entries grow.
                        grow = Operations<A>.Min(Operations<A>.One, Operations<A>.Divide(Operations<A>.One, Operations<A>.Max(xBound, smallNum)));
                        for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                            if (Operations<A>.LessThanOrEqual(grow, smallNum)) break;
                            grow = Operations<A>.Multiply(grow, Operations<A>.Divide(Operations<A>.One, Operations<A>.Add(Operations<A>.One, columnNorms[j])));
                        }
                    }
                }
            } else {
                if (upper) {
                    jFirst = 1;
                    jLast = n;
                    jInc = 1;
                    diagonalRow = bandwidth;
                } else {
                    jFirst = n;
                    jLast = 1;
                    jInc = -1;
                    diagonalRow = 0;
                }
                if (Operations<A>.NotEqualTo(tScale, Operations<A>.One))
                    grow = Operations<A>.Zero; else {
                    if (nonUnit) {
                        grow = Operations<A>.Divide(Operations<A>.One, Operations<A>.Max(xBound, smallNum));
                        xBound = grow;
                        bool stopped = false;
                        for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                            if (Operations<A>.LessThanOrEqual(grow, smallNum)) {
                                stopped = true;
                                break;
                            }
                            // In the transposed solve each entry is formed from a dot product, so
                            // growth per step is bounded by 1 + the column norm of that column.
                            xj = Operations<A>.Add(Operations<A>.One, columnNorms[j]);
                            grow = Operations<A>.Min(grow, Operations<A>.Divide(xBound, xj));
                            tjj = Operations<A>.Abs(matrix[diagonalRow, j]);
                            // xBound only shrinks when the diagonal is smaller than 1 + norm, that
                            // is, when dividing by it could enlarge the entry.
                            if (Operations<A>.GreaterThan(xj, tjj)) xBound = Operations<A>.Multiply(xBound, Operations<A>.Divide(tjj, xj));
                        }
                        if (!stopped) grow = Operations<A>.Min(grow, xBound);
                    } else {
                        grow = Operations<A>.Min(Operations<A>.One, Operations<A>.Divide(Operations<A>.One, Operations<A>.Max(xBound, smallNum)));
                        for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                            if (Operations<A>.LessThanOrEqual(grow, smallNum)) break;
                            xj = Operations<A>.Add(Operations<A>.One, columnNorms[j]);
                            grow = Operations<A>.Divide(grow, xj);
                        }
                    }
                }
            }
            // The fast solver is used only when the estimated growth, adjusted by tScale, stays
            // above smallNum; otherwise each step is done by hand with rescaling.
            if (Operations<A>.GreaterThan(Operations<A>.Multiply(grow, tScale), smallNum)) {
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(triangle, operation, diagonal, n, bandwidth, matrix, (ArraySlice<A>)x);
            } else {
                // The right-hand side is brought down to at most bigNum before any division, and
                // this factor is recorded in scale.
                if (Operations<A>.GreaterThan(xMax, bigNum)) {
                    scale = Operations<A>.Divide(bigNum, xMax);
                    CoreImplementations<A>.Blas.MultiplyInPlace(n, scale, (ArraySlice<A>)x);
                    xMax = bigNum;
                }
                if (noTranspose) {
                    for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                        xj = Operations<A>.Abs(x[j]);
                        bool divide = true;
                        if (nonUnit) tjjs = Operations<A>.Multiply(matrix[diagonalRow, j], tScale); else {
                            tjjs = tScale;
                            // A unit diagonal with an unscaled matrix needs no division, so the
                            // step is skipped.
                            if (Operations<A>.EqualTo(tScale, Operations<A>.One)) divide = false;
                        }
                        if (divide) {
                            tjj = Operations<A>.Abs(tjjs);
                            if (Operations<A>.GreaterThan(tjj, smallNum)) {
                                if (Operations<A>.LessThan(tjj, Operations<A>.One)) {
                                    // Dividing by a diagonal smaller than 1 could overflow, so x
                                    // is first scaled by 1 / |x(j)|, which makes the quotient at
                                    // most 1 / |A(j,j)|.
                                    if (Operations<A>.GreaterThan(xj, Operations<A>.Multiply(tjj, bigNum))) {
                                        rec = Operations<A>.Divide(Operations<A>.One, xj);
                                        CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                        scale = Operations<A>.Multiply(scale, rec);
                                        xMax = Operations<A>.Multiply(xMax, rec);
                                    }
                                }
                                x[j] = Operations<A>.Divide(x[j], tjjs);
                                xj = Operations<A>.Abs(x[j]);
                            } else if (Operations<A>.GreaterThan(tjj, Operations<A>.Zero)) {
                                if (Operations<A>.GreaterThan(xj, Operations<A>.Multiply(tjj, bigNum))) {
                                    // For a diagonal at or below smallNum, x is scaled so that
                                    // |x(j)| becomes tjj * bigNum and the quotient is at most
                                    // bigNum; dividing again by a column norm above 1 keeps room
                                    // for the update that follows.
                                    rec = Operations<A>.Divide(Operations<A>.Multiply(tjj, bigNum), xj);
                                    if (Operations<A>.GreaterThan(columnNorms[j], Operations<A>.One)) rec = Operations<A>.Divide(rec, columnNorms[j]);
                                    CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                    scale = Operations<A>.Multiply(scale, rec);
                                    xMax = Operations<A>.Multiply(xMax, rec);
                                }
                                x[j] = Operations<A>.Divide(x[j], tjjs);
                                xj = Operations<A>.Abs(x[j]);
                            } else {
                                // An exactly zero diagonal makes the matrix singular; x is
                                // replaced by a null vector with a 1 in place j and scale is set
                                // to 0, so that A x = 0.
                                ArrayKernels.O<A>(n, Operations<A>.Zero, x);
                                x[j] = Operations<A>.One;
                                xj = Operations<A>.One;
                                scale = Operations<A>.Zero;
                                xMax = Operations<A>.Zero;
                            }
                        }
                        if (Operations<A>.GreaterThan(xj, Operations<A>.One)) {
                            rec = Operations<A>.Divide(Operations<A>.One, xj);
                            // Before subtracting x(j) times column j, x is halved when the update
                            // could push the remaining entries past bigNum; the test compares the
                            // column norm with the room left, bigNum - xMax, divided by |x(j)|.
                            if (Operations<A>.GreaterThan(columnNorms[j], Operations<A>.Multiply(Operations<A>.Subtract(bigNum, xMax), rec))) {
                                rec = Operations<A>.Multiply(rec, Operations<A>.FromDouble(0.5));
                                CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                scale = Operations<A>.Multiply(scale, rec);
                            }
                        } else {
                            if (Operations<A>.GreaterThan(Operations<A>.Multiply(xj, columnNorms[j]), Operations<A>.Subtract(bigNum, xMax))) {
                                CoreImplementations<A>.Blas.MultiplyInPlace(n, Operations<A>.FromDouble(0.5), (ArraySlice<A>)x);
                                scale = Operations<A>.Multiply(scale, Operations<A>.FromDouble(0.5));
                            }
                        }
                        if (upper) {
                            if (j + 1 > 1) {
                                length = System.Math.Min(bandwidth, j);
                                CoreImplementations<A>.Blas.MultiplyAndAddInPlace(length, Operations<A>.Negate(Operations<A>.Multiply(x[j], tScale)), (ArraySlice<A>)matrix.ColumnFrom(bandwidth - length, j), (ArraySlice<A>)x.From(j - length));
                                // xMax is recomputed only over the entries still to be solved,
                                // which are the first j for an upper matrix and those after j for
                                // a lower one.
                                index = CoreImplementations<A>.Blas.AbsoluteMaxIndex(j, (ArraySlice<A>)x);
                                xMax = Operations<A>.Abs(x[index]);
                            }
                        } else {
                            if (j + 1 < n) {
                                length = System.Math.Min(bandwidth, n - j - 1);
                                if (length > 0) CoreImplementations<A>.Blas.MultiplyAndAddInPlace(length, Operations<A>.Negate(Operations<A>.Multiply(x[j], tScale)), (ArraySlice<A>)matrix.ColumnFrom(1, j), (ArraySlice<A>)x.From(j + 1));
                                index = j + CoreImplementations<A>.Blas.AbsoluteMaxIndex(n - j - 1, (ArraySlice<A>)x.From(j + 1)) + 1;
                                xMax = Operations<A>.Abs(x[index]);
                            }
                        }
                    }
                } else {
                    for (j = jFirst - 1; jInc > 0 ? j <= jLast - 1 : j >= jLast - 1; j += jInc) {
                        column = matrix.Column(j);
                        xj = Operations<A>.Abs(x[j]);
                        uScale = tScale;
                        // rec uses max(xMax, 1) so that the bound on the dot product below holds
                        // whether entries are large or small.
                        rec = Operations<A>.Divide(Operations<A>.One, Operations<A>.Max(xMax, Operations<A>.One));
                        if (Operations<A>.GreaterThan(columnNorms[j], Operations<A>.Multiply(Operations<A>.Subtract(bigNum, xj), rec))) {
                            rec = Operations<A>.Multiply(rec, Operations<A>.FromDouble(0.5));
                            if (nonUnit) tjjs = Operations<A>.Multiply(matrix[diagonalRow, j], tScale); else tjjs = tScale;
                            tjj = Operations<A>.Abs(tjjs);
                            if (Operations<A>.GreaterThan(tjj, Operations<A>.One)) {
                                rec = Operations<A>.Min(Operations<A>.One, Operations<A>.Multiply(rec, tjj));
                                // When the diagonal is larger than 1, the division by it is folded
                                // into uScale, so the dot product is taken at a smaller scale and
                                // cannot overflow.
                                uScale = Operations<A>.Divide(uScale, tjjs);
                            }
                            if (Operations<A>.LessThan(rec, Operations<A>.One)) {
                                CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                scale = Operations<A>.Multiply(scale, rec);
                                xMax = Operations<A>.Multiply(xMax, rec);
                            }
                        }
                        sumj = Operations<A>.Zero;
                        // The fast dot product is used only when no extra scaling is needed;
                        // otherwise each term is multiplied by uScale as it is added.
                        if (Operations<A>.EqualTo(uScale, Operations<A>.One)) {
                            if (upper) {
                                length = System.Math.Min(bandwidth, j);
                                sumj = CoreImplementations<A>.Blas.DotProduct(length, (ArraySlice<A>)matrix.ColumnFrom(bandwidth - length, j), (ArraySlice<A>)x.From(j - length));
                            } else {
                                length = System.Math.Min(bandwidth, n - j - 1);
                                if (length > 0) sumj = CoreImplementations<A>.Blas.DotProduct(length, (ArraySlice<A>)matrix.ColumnFrom(1, j), (ArraySlice<A>)x.From(j + 1));
                            }
                        } else {
                            if (upper) {
                                length = System.Math.Min(bandwidth, j);
                                for (index = 0; index < length; index++) sumj = Operations<A>.Add(sumj, Operations<A>.Multiply(Operations<A>.Multiply(column[bandwidth + index - length], uScale), x[j - length + index]));
                            } else {
                                length = System.Math.Min(bandwidth, n - j - 1);
                                for (index = 0; index < length; index++) sumj = Operations<A>.Add(sumj, Operations<A>.Multiply(Operations<A>.Multiply(column[index + 1], uScale), x[j + index + 1]));
                            }
                        }
                        // When uScale still equals tScale, the subtraction happens first and the
                        // division by the diagonal follows, with its own overflow checks;
                        // otherwise the division was already accounted for in uScale.
                        if (Operations<A>.EqualTo(uScale, tScale)) {
                            x[j] = Operations<A>.Subtract(x[j], sumj);
                            xj = Operations<A>.Abs(x[j]);
                            bool divide = true;
                            if (nonUnit) tjjs = Operations<A>.Multiply(matrix[diagonalRow, j], tScale); else {
                                tjjs = tScale;
                                if (Operations<A>.EqualTo(tScale, Operations<A>.One)) divide = false;
                            }
                            if (divide) {
                                tjj = Operations<A>.Abs(tjjs);
                                if (Operations<A>.GreaterThan(tjj, smallNum)) {
                                    if (Operations<A>.LessThan(tjj, Operations<A>.One)) {
                                        if (Operations<A>.GreaterThan(xj, Operations<A>.Multiply(tjj, bigNum))) {
                                            rec = Operations<A>.Divide(Operations<A>.One, xj);
                                            CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                            scale = Operations<A>.Multiply(scale, rec);
                                            xMax = Operations<A>.Multiply(xMax, rec);
                                        }
                                    }
                                    x[j] = Operations<A>.Divide(x[j], tjjs);
                                } else {
                                    if (Operations<A>.GreaterThan(tjj, Operations<A>.Zero)) {
                                        if (Operations<A>.GreaterThan(xj, Operations<A>.Multiply(tjj, bigNum))) {
                                            rec = Operations<A>.Divide(Operations<A>.Multiply(tjj, bigNum), xj);
                                            CoreImplementations<A>.Blas.MultiplyInPlace(n, rec, (ArraySlice<A>)x);
                                            scale = Operations<A>.Multiply(scale, rec);
                                            xMax = Operations<A>.Multiply(xMax, rec);
                                        }
                                        x[j] = Operations<A>.Divide(x[j], tjjs);
                                    } else {
                                        // A zero diagonal again gives the null-vector solution,
                                        // with scale 0.
                                        ArrayKernels.O<A>(n, Operations<A>.Zero, x);
                                        x[j] = Operations<A>.One;
                                        scale = Operations<A>.Zero;
                                        xMax = Operations<A>.Zero;
                                    }
                                }
                            }
                        } else {
                            x[j] = Operations<A>.Subtract(Operations<A>.Divide(x[j], tjjs), sumj);
                        }
                        xMax = Operations<A>.Max(xMax, Operations<A>.Abs(x[j]));
                    }
                }
                // The scale reported to the caller leaves out tScale, because the matrix, not the
                // right-hand side, was scaled by it.
                scale = Operations<A>.Divide(scale, tScale);
            }
            // The column norms are returned unscaled, so the caller can pass them back in on a
            // later call.
            if (Operations<A>.NotEqualTo(tScale, Operations<A>.One)) CoreImplementations<A>.Blas.MultiplyInPlace(n, Operations<A>.Divide(Operations<A>.One, tScale), (ArraySlice<A>)columnNorms);
        }

        /// <summary>Divides a vector by a number without causing overflow or underflow.</summary>
        /// <param name="n">The number of entries in the vector.</param>
        /// <param name="divisor">The number the vector is divided by.</param>
        /// <param name="x">The vector.</param>
        /// <remarks>
        /// The vector is multiplied by a sequence of safe factors whose product is the reciprocal of <paramref name="divisor"/>.
        /// The vector entries are stored with spaces of <paramref name="x" />.Stride between each of them.
        /// </remarks>
        public static void O(int n, A divisor, ArraySlice<A> x) {
            bool done = false;
            A bigNum = Operations<A>.Zero;
            A denominator = Operations<A>.Zero;
            A denominator1 = Operations<A>.Zero;
            A numerator = Operations<A>.Zero;
            A numerator1 = Operations<A>.Zero;
            A multiplier = Operations<A>.Zero;
            A smallNum = Operations<A>.Zero;
            bool test = n > 0;
            if (!test) return;
            smallNum = DLAMCH('S');
            bigNum = Operations<A>.Divide(Operations<A>.One, smallNum);
            // Z adjusts the pair of limits together before they are used, so both must be passed
            // in.
            Ignore(ref smallNum, ref bigNum);
            denominator = divisor;
            numerator = Operations<A>.One;
            // The loop multiplies x by factors of smallNum or bigNum until the rest of 1 / divisor
            // can be applied in one safe step; the product of all factors is 1 / divisor.
            do {
                denominator1 = Operations<A>.Multiply(denominator, smallNum);
                numerator1 = Operations<A>.Divide(numerator, bigNum);
                // While divisor times smallNum is still larger than the numerator in absolute
                // value, x can be multiplied by smallNum without losing precision to underflow.
                test = !Operations<A>.GreaterThan(Operations<A>.Abs(denominator1), Operations<A>.Abs(numerator)) || !Operations<A>.NotEqualTo(numerator, Operations<A>.Zero);
                if (!test) {
                    multiplier = smallNum;
                    done = false;
                    denominator = denominator1;
                } else {
                    // If the numerator divided by bigNum still exceeds the denominator, x is
                    // multiplied by bigNum; otherwise the ratio that remains is safe to apply
                    // directly and the loop ends.
                    test = !Operations<A>.GreaterThan(Operations<A>.Abs(numerator1), Operations<A>.Abs(denominator));
                    if (!test) {
                        multiplier = bigNum;
                        done = false;
                        numerator = numerator1;
                    } else {
                        multiplier = Operations<A>.Divide(numerator, denominator);
                        done = true;
                    }
                }
                CoreImplementations<A>.Blas.MultiplyInPlace(n, multiplier, x);
            } while (!done);
        }
    }
}
