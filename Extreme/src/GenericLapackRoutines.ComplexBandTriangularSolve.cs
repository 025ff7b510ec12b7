using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// ZLATBS, which the complex band condition estimate ZGBCON (GenericLapackRoutines.ComplexPivotedQRAndBandLU) calls, in the form of the
    /// double complex one (LapackRoutines.ComplexBandTriangularSolve).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZLATBS: solves A*x = s*b, A^T*x = s*b or A^H*x = s*b with scaling to prevent overflow,
        /// where A is an upper or lower triangular band matrix with kd super- or subdiagonals
        /// (the diagonal in row kd of ab for Upper, row 0 for Lower). cnorm holds the 1-norms of
        /// the off-diagonal parts of the columns; MatrixNorm.OneNorm for normin has them computed
        /// here, any other MatrixNorm value means they are given. On return scale (at most 1) is
        /// the factor s; a zero diagonal gives scale 0 and a solution of A*x = 0.
        /// </summary>
        public static void ZLATBS(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, int kd,
            Array2D<Complex<A>> ab, Array1D<Complex<A>> x, out A scale, Array1D<A> cnorm, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            Func<A, A, A> mul = Operations<A>.Multiply, div = Operations<A>.Divide, add = Operations<A>.Add, sub = Operations<A>.Subtract;
            Func<A, A, bool> gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual, lt = Operations<A>.LessThan;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            A half = div(one, two);
            Func<Complex<A>, A> abs1 = Cabs1;
            Func<Complex<A>, A> abs2 = z => add(Operations<A>.Abs(div(z.Re, two)), Operations<A>.Abs(div(z.Im, two)));

            scale = zero;
            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            bool notran = trans == TransposeOperation.None;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            if (!(upper || uplo == MatrixTriangle.Lower)) info = -1;
            else if (!(notran || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose)) info = -2;
            else if (!(nounit || diag == MatrixDiagonal.UnitDiagonal)) info = -3;
            else if (!Enum.IsDefined(typeof(MatrixNorm), normin)) info = -4;
            else if (n < 0) info = -5;
            else if (kd < 0) info = -6;
            else if (ab.LeadingDimension < kd + 1) info = -8;
            if (info != 0)
            {
                blas.XERBLA("ZLATBS", -info);
                return;
            }
            if (n == 0) return;

            // Machine dependent parameters to control overflow.
            A smlnum = div(DLAMCH('S'), DLAMCH('P'));
            A bignum = div(one, smlnum);
            scale = one;
            int maind = upper ? kd : 0;
            int j, jlen;

            if (normin == MatrixNorm.OneNorm)
            {
                // The 1-norm of each column, not including the diagonal.
                if (upper)
                {
                    for (j = 0; j < n; j++)
                    {
                        jlen = Math.Min(kd, j);
                        cnorm[j] = blas.RealOneNorm(jlen, ab.ColumnFrom(kd - jlen, j));
                    }
                }
                else
                {
                    for (j = 0; j < n - 1; j++)
                    {
                        jlen = Math.Min(kd, n - j - 1);
                        cnorm[j] = blas.RealOneNorm(jlen, ab.ColumnFrom(1, j));
                    }
                    cnorm[n - 1] = zero;
                }
            }

            // Scale the column norms by tscal if the largest is greater than bignum/2.
            int imax = blas.AbsoluteMaxIndex(n, (ArraySlice<A>)cnorm);
            A xmax = cnorm[imax];
            A tscal;
            if (!gt(xmax, mul(bignum, half)))
                tscal = one;
            else
            {
                tscal = div(half, mul(smlnum, xmax));
                blas.MultiplyInPlace(n, tscal, (ArraySlice<A>)cnorm);
            }

            // A bound on the computed solution, to see whether the plain band solve can be used.
            xmax = zero;
            for (j = 0; j < n; j++)
                xmax = Operations<A>.Max(xmax, abs2(x[j]));
            A xbnd = xmax;
            A grow, tjj, xj;
            int jfirst, jlast, jinc;
            // For A*x the solve runs from the last row up (upper) or the first down (lower);
            // for A^T*x and A^H*x the other way.
            if (notran == upper)
            {
                jfirst = n - 1; jlast = 0; jinc = -1;
            }
            else
            {
                jfirst = 0; jlast = n - 1; jinc = 1;
            }
            if (!Operations<A>.EqualTo(tscal, one))
            {
                grow = zero;
            }
            else if (nounit)
            {
                // grow = 1/G(j) and xbnd = 1/M(j), with G(0) = M(0) = max |x(i)|.
                grow = div(half, Operations<A>.Max(xbnd, smlnum));
                xbnd = grow;
                bool tooSmall = false;
                for (j = jfirst; jinc > 0 ? j <= jlast : j >= jlast; j += jinc)
                {
                    if (!gt(grow, smlnum))
                    {
                        tooSmall = true;
                        break;
                    }
                    tjj = abs1(ab[maind, j]);
                    if (notran)
                    {
                        // M(j) = G(j-1) / |A(j,j)|, G(j) = G(j-1) * (1 + cnorm(j) / |A(j,j)|).
                        xbnd = ge(tjj, smlnum) ? Operations<A>.Min(xbnd, mul(Operations<A>.Min(one, tjj), grow)) : zero;
                        grow = ge(add(tjj, cnorm[j]), smlnum) ? mul(grow, div(tjj, add(tjj, cnorm[j]))) : zero;
                    }
                    else
                    {
                        // G(j) = max(G(j-1), M(j-1) * (1 + cnorm(j))), M(j) = M(j-1) * (1 + cnorm(j)) / |A(j,j)|.
                        xj = add(one, cnorm[j]);
                        grow = Operations<A>.Min(grow, div(xbnd, xj));
                        if (ge(tjj, smlnum))
                        {
                            if (gt(xj, tjj)) xbnd = mul(xbnd, div(tjj, xj));
                        }
                        else
                            xbnd = zero;
                    }
                }
                if (!tooSmall) grow = notran ? xbnd : Operations<A>.Min(grow, xbnd);
            }
            else
            {
                // Unit triangular: G(j) = G(j-1) * (1 + cnorm(j)).
                grow = Operations<A>.Min(one, div(half, Operations<A>.Max(xbnd, smlnum)));
                for (j = jfirst; jinc > 0 ? j <= jlast : j >= jlast; j += jinc)
                {
                    if (!gt(grow, smlnum)) break;
                    grow = div(grow, add(one, cnorm[j]));
                }
            }

            if (gt(mul(grow, tscal), smlnum))
            {
                // The reciprocal of the bound on x is not too small: the plain band solve.
                blas.BandTriangularSolveInPlace(uplo, trans, diag, n, kd, ab, x);
                return;
            }

            if (gt(xmax, mul(bignum, half)))
            {
                // Scale x by 1/2.
                scale = div(mul(bignum, half), xmax);
                blas.MultiplyInPlace(n, scale, x);
                xmax = bignum;
            }
            else
            {
                // Scale x by (1/2)*(1/tscal).
                xmax = mul(xmax, two);
            }

            Complex<A> tjjs = Complex<A>.One;
            A rec;
            if (notran)
            {
                // Solve A*x = b.
                for (j = jfirst; jinc > 0 ? j <= jlast : j >= jlast; j += jinc)
                {
                    // x(j) = b(j) / A(j,j), scaling x if necessary.
                    xj = abs1(x[j]);
                    tjjs = nounit ? ab[maind, j] * tscal : new Complex<A>(tscal);
                    if (nounit || !Operations<A>.EqualTo(tscal, one))
                    {
                        tjj = abs1(tjjs);
                        if (gt(tjj, smlnum))
                        {
                            if (lt(tjj, one) && gt(xj, mul(tjj, bignum)))
                            {
                                // Scale x by 1/b(j).
                                rec = div(one, xj);
                                blas.MultiplyInPlace(n, rec, x);
                                scale = mul(scale, rec);
                                xmax = mul(xmax, rec);
                            }
                            x[j] = x[j] / tjjs;
                            xj = abs1(x[j]);
                        }
                        else if (gt(tjj, zero))
                        {
                            if (gt(xj, mul(tjj, bignum)))
                            {
                                // Scale x by (1/|x(j)|)*|A(j,j)|*bignum, and by 1/cnorm(j) to
                                // avoid overflow when x(j) multiplies column j.
                                rec = div(mul(tjj, bignum), xj);
                                if (gt(cnorm[j], one)) rec = div(rec, cnorm[j]);
                                blas.MultiplyInPlace(n, rec, x);
                                scale = mul(scale, rec);
                                xmax = mul(xmax, rec);
                            }
                            x[j] = x[j] / tjjs;
                            xj = abs1(x[j]);
                        }
                        else
                        {
                            // A(j,j) = 0: x = e(j), scale = 0, a solution of A*x = 0.
                            for (int i = 0; i < n; i++) x[i] = Complex<A>.Zero;
                            x[j] = Complex<A>.One;
                            xj = one;
                            scale = zero;
                            xmax = zero;
                        }
                    }

                    // Scale x if necessary to avoid overflow when adding a multiple of column j.
                    if (gt(xj, one))
                    {
                        rec = div(one, xj);
                        if (gt(cnorm[j], mul(sub(bignum, xmax), rec)))
                        {
                            // Scale x by 1/(2*|x(j)|).
                            rec = mul(rec, half);
                            blas.MultiplyInPlace(n, rec, x);
                            scale = mul(scale, rec);
                        }
                    }
                    else if (gt(mul(xj, cnorm[j]), sub(bignum, xmax)))
                    {
                        // Scale x by 1/2.
                        blas.MultiplyInPlace(n, half, x);
                        scale = mul(scale, half);
                    }
                    if (upper)
                    {
                        if (j > 0)
                        {
                            // x(j-jlen:j-1) -= x(j) * A(j-jlen:j-1, j).
                            jlen = Math.Min(kd, j);
                            blas.MultiplyAndAddInPlace(jlen, -(x[j] * tscal), ab.ColumnFrom(kd - jlen, j), x.From(j - jlen));
                            int i = blas.AbsoluteMaxIndex(j, x);
                            xmax = abs1(x[i]);
                        }
                    }
                    else if (j < n - 1)
                    {
                        // x(j+1:j+jlen) -= x(j) * A(j+1:j+jlen, j).
                        jlen = Math.Min(kd, n - j - 1);
                        blas.MultiplyAndAddInPlace(jlen, -(x[j] * tscal), ab.ColumnFrom(1, j), x.From(j + 1));
                        int i = j + 1 + blas.AbsoluteMaxIndex(n - j - 1, x.From(j + 1));
                        xmax = abs1(x[i]);
                    }
                }
            }
            else
            {
                // Solve A^T*x = b or A^H*x = b; for A^H the entries of A enter conjugated.
                bool conj = trans == TransposeOperation.ConjugateTranspose;
                for (j = jfirst; jinc > 0 ? j <= jlast : j >= jlast; j += jinc)
                {
                    // x(j) = b(j) - sum over k != j of op(A)(j,k)*x(k).
                    var aj = ab.Column(j);
                    xj = abs1(x[j]);
                    Complex<A> uscal = new Complex<A>(tscal);
                    rec = div(one, Operations<A>.Max(xmax, one));
                    Complex<A> ajj = conj ? Complex<A>.Conjugate(ab[maind, j]) : ab[maind, j];
                    if (gt(cnorm[j], mul(sub(bignum, xj), rec)))
                    {
                        // Scale x by 1/(2*|x(j)|), dividing by A(j,j) when it is larger than 1.
                        rec = mul(rec, half);
                        tjjs = nounit ? ajj * tscal : new Complex<A>(tscal);
                        tjj = abs1(tjjs);
                        if (gt(tjj, one))
                        {
                            rec = Operations<A>.Min(one, mul(rec, tjj));
                            uscal = uscal / tjjs;
                        }
                        if (lt(rec, one))
                        {
                            blas.MultiplyInPlace(n, rec, x);
                            scale = mul(scale, rec);
                            xmax = mul(xmax, rec);
                        }
                    }

                    Complex<A> csumj = Complex<A>.Zero;
                    int first = upper ? j - Math.Min(kd, j) : j + 1;
                    int arow = upper ? kd - Math.Min(kd, j) : 1;
                    jlen = upper ? Math.Min(kd, j) : Math.Min(kd, n - j - 1);
                    if (uscal == Complex<A>.One)
                    {
                        // The scaling needed for A in the dot product is 1.
                        if (jlen > 0)
                            csumj = conj ? blas.ConjugateDotProduct(jlen, ab.ColumnFrom(arow, j), x.From(first))
                                         : blas.DotProduct(jlen, ab.ColumnFrom(arow, j), x.From(first));
                    }
                    else
                    {
                        for (int i = 0; i < jlen; i++)
                        {
                            Complex<A> aij = conj ? Complex<A>.Conjugate(aj[arow + i]) : aj[arow + i];
                            csumj += aij * uscal * x[first + i];
                        }
                    }

                    if (uscal == new Complex<A>(tscal))
                    {
                        // x(j) had to be scaled: prevent overflow in the division by A(j,j).
                        x[j] = x[j] - csumj;
                        xj = abs1(x[j]);
                        tjjs = nounit ? ajj * tscal : new Complex<A>(tscal);
                        if (nounit || !Operations<A>.EqualTo(tscal, one))
                        {
                            tjj = abs1(tjjs);
                            if (gt(tjj, smlnum))
                            {
                                if (lt(tjj, one) && gt(xj, mul(tjj, bignum)))
                                {
                                    // Scale x by 1/|x(j)|.
                                    rec = div(one, xj);
                                    blas.MultiplyInPlace(n, rec, x);
                                    scale = mul(scale, rec);
                                    xmax = mul(xmax, rec);
                                }
                                x[j] = x[j] / tjjs;
                            }
                            else if (gt(tjj, zero))
                            {
                                if (gt(xj, mul(tjj, bignum)))
                                {
                                    // Scale x by (1/|x(j)|)*|A(j,j)|*bignum.
                                    rec = div(mul(tjj, bignum), xj);
                                    blas.MultiplyInPlace(n, rec, x);
                                    scale = mul(scale, rec);
                                    xmax = mul(xmax, rec);
                                }
                                x[j] = x[j] / tjjs;
                            }
                            else
                            {
                                // A(j,j) = 0: x = e(j), scale = 0, a solution of op(A)*x = 0.
                                for (int i = 0; i < n; i++) x[i] = Complex<A>.Zero;
                                x[j] = Complex<A>.One;
                                scale = zero;
                                xmax = zero;
                            }
                        }
                    }
                    else
                    {
                        // The dot product has already been divided by A(j,j).
                        x[j] = x[j] / tjjs - csumj;
                    }
                    xmax = Operations<A>.Max(xmax, abs1(x[j]));
                }
            }
            scale = div(scale, tscal);
            // Scale the column norms by 1/tscal for return.
            if (!Operations<A>.EqualTo(tscal, one))
                blas.MultiplyInPlace(n, div(one, tscal), (ArraySlice<A>)cnorm);
        }
    }
}
