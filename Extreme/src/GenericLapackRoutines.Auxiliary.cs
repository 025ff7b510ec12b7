using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// Auxiliary LAPACK routines that the other parts of GenericLapackRoutines (and LapackRoutines, which derives from
    /// GenericLapackRoutines&lt;double&gt;) call under these overloads.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// CABS1: |Re z| + |Im z|.
        /// </summary>
        private static A Cabs1(Complex<A> z)
        {
            return Operations<A>.Add(Operations<A>.Abs(z.Re), Operations<A>.Abs(z.Im));
        }

        /// <summary>
        /// DLADIV: p + i*q = (a + i*b) / (c + i*d) in real arithmetic, scaled to avoid overflow.
        /// </summary>
        public static void DLADIV(A a, A b, A c, A d, out A p, out A q)
        {
            if (Operations<A>.LessThan(Operations<A>.Abs(d), Operations<A>.Abs(c)))
            {
                A e = Operations<A>.Divide(d, c);
                A f = Operations<A>.Add(c, Operations<A>.Multiply(d, e));
                p = Operations<A>.Divide(Operations<A>.Add(a, Operations<A>.Multiply(b, e)), f);
                q = Operations<A>.Divide(Operations<A>.Subtract(b, Operations<A>.Multiply(a, e)), f);
            }
            else
            {
                A e = Operations<A>.Divide(c, d);
                A f = Operations<A>.Add(d, Operations<A>.Multiply(c, e));
                p = Operations<A>.Divide(Operations<A>.Add(b, Operations<A>.Multiply(a, e)), f);
                q = Operations<A>.Divide(Operations<A>.Subtract(Operations<A>.Multiply(b, e), a), f);
            }
        }

        /// <summary>
        /// Replaces value by candidate when candidate is larger or NaN, as the norm routines do.
        /// </summary>
        private static A MaxOrNaN(A value, A candidate)
        {
            return Operations<A>.LessThan(value, candidate) || Operations<A>.IsNaN(candidate) ? candidate : value;
        }

        /// <summary>
        /// DLANGE: the max-abs, one, infinity or Frobenius norm of the m by n matrix a. work (m
        /// entries) is used for the infinity norm only.
        /// </summary>
        public static A DLANGE(MatrixNorm norm, int m, int n, Array2D<A> a, Array1D<A> work)
        {
            A value = Operations<A>.Zero;
            if (Math.Min(m, n) == 0) return value;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        value = MaxOrNaN(value, Operations<A>.Abs(a[i, j]));
            }
            else if (norm == MatrixNorm.OneNorm)
            {
                for (int j = 0; j < n; j++)
                {
                    A sum = Operations<A>.Zero;
                    for (int i = 0; i < m; i++)
                        sum = Operations<A>.Add(sum, Operations<A>.Abs(a[i, j]));
                    value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = Operations<A>.Zero;
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(a[i, j]));
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                A scale = Operations<A>.Zero;
                A sum = Operations<A>.One;
                for (int j = 0; j < n; j++)
                    V(m, a.Column(j), ref scale, ref sum);
                value = Operations<A>.Multiply(scale, Operations<A>.Sqrt(sum));
            }
            return value;
        }

        /// <summary>
        /// DLANSY: the max-abs, one (= infinity) or Frobenius norm of the symmetric matrix whose
        /// uplo triangle is stored in a. work (n entries) is used for the one and infinity norms.
        /// </summary>
        public static A DLANSY(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<A> a, Array1D<A> work)
        {
            A value = Operations<A>.Zero;
            if (n == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j;
                    int last = upper ? j : n - 1;
                    for (int i = first; i <= last; i++)
                        value = MaxOrNaN(value, Operations<A>.Abs(a[i, j]));
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.InfinityNorm)
            {
                if (upper)
                {
                    for (int j = 0; j < n; j++)
                    {
                        A sum = Operations<A>.Zero;
                        for (int i = 0; i < j; i++)
                        {
                            A absa = Operations<A>.Abs(a[i, j]);
                            sum = Operations<A>.Add(sum, absa);
                            work[i] = Operations<A>.Add(work[i], absa);
                        }
                        work[j] = Operations<A>.Add(sum, Operations<A>.Abs(a[j, j]));
                    }
                    for (int i = 0; i < n; i++)
                        value = MaxOrNaN(value, work[i]);
                }
                else
                {
                    for (int i = 0; i < n; i++)
                        work[i] = Operations<A>.Zero;
                    for (int j = 0; j < n; j++)
                    {
                        A sum = Operations<A>.Add(work[j], Operations<A>.Abs(a[j, j]));
                        for (int i = j + 1; i < n; i++)
                        {
                            A absa = Operations<A>.Abs(a[i, j]);
                            sum = Operations<A>.Add(sum, absa);
                            work[i] = Operations<A>.Add(work[i], absa);
                        }
                        value = MaxOrNaN(value, sum);
                    }
                }
            }
            else
            {
                A scale = Operations<A>.Zero;
                A sum = Operations<A>.One;
                if (upper)
                {
                    for (int j = 1; j < n; j++)
                        V(j, a.Column(j), ref scale, ref sum);
                }
                else
                {
                    for (int j = 0; j < n - 1; j++)
                        V(n - j - 1, a.ColumnFrom(j + 1, j), ref scale, ref sum);
                }
                sum = Operations<A>.Multiply(Operations<A>.FromInt32(2), sum);
                V(n, a.VectorFrom(0, 0, a.LeadingDimension + 1), ref scale, ref sum);
                value = Operations<A>.Multiply(scale, Operations<A>.Sqrt(sum));
            }
            return value;
        }

        /// <summary>
        /// DLANTR: the max-abs, one, infinity or Frobenius norm of the m by n trapezoidal matrix
        /// whose uplo part is stored in a; with a unit diagonal the stored diagonal is not read.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static A DLANTR(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int m, int n, Array2D<A> a, Array1D<A> work)
        {
            A value = Operations<A>.Zero;
            if (Math.Min(m, n) == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            if (norm == MatrixNorm.Maximum)
            {
                if (unit) value = Operations<A>.One;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        value = MaxOrNaN(value, Operations<A>.Abs(a[i, j]));
                }
            }
            else if (norm == MatrixNorm.OneNorm)
            {
                for (int j = 0; j < n; j++)
                {
                    A sum = unit ? Operations<A>.One : Operations<A>.Zero;
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        sum = Operations<A>.Add(sum, Operations<A>.Abs(a[i, j]));
                    value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = unit && i < n ? Operations<A>.One : Operations<A>.Zero;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        work[i] = Operations<A>.Add(work[i], Operations<A>.Abs(a[i, j]));
                }
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                A scale = unit ? Operations<A>.One : Operations<A>.Zero;
                A sum = unit ? Operations<A>.FromInt32(Math.Min(m, n)) : Operations<A>.One;
                for (int j = 0; j < n; j++)
                {
                    if (upper)
                        V(Math.Min(m, unit ? j : j + 1), a.Column(j), ref scale, ref sum);
                    else if (unit)
                        V(m - j - 1, a.ColumnFrom(Math.Min(m - 1, j + 1), j), ref scale, ref sum);
                    else
                        V(m - j, a.ColumnFrom(j, j), ref scale, ref sum);
                }
                value = Operations<A>.Multiply(scale, Operations<A>.Sqrt(sum));
            }
            return value;
        }

        /// <summary>
        /// DLASSQ: updates scale and sumsq so that scale^2 * sumsq becomes x(1)^2 + ... + x(n)^2
        /// + scale^2 * sumsq, without overflow.
        /// </summary>
        public static void V(int n, ArraySlice<A> x, ref A scale, ref A sumsq)
        {
            for (int i = 0; i < n; i++)
            {
                A absxi = Operations<A>.Abs(x[i]);
                if (Operations<A>.GreaterThan(absxi, Operations<A>.Zero) || Operations<A>.IsNaN(absxi))
                {
                    if (Operations<A>.LessThan(scale, absxi))
                    {
                        A ratio = Operations<A>.Divide(scale, absxi);
                        sumsq = Operations<A>.Add(Operations<A>.One, Operations<A>.Multiply(sumsq, Operations<A>.Multiply(ratio, ratio)));
                        scale = absxi;
                    }
                    else
                    {
                        A ratio = Operations<A>.Divide(absxi, scale);
                        sumsq = Operations<A>.Add(sumsq, Operations<A>.Multiply(ratio, ratio));
                    }
                }
            }
        }

        /// <summary>
        /// DLARTG: generates a plane rotation with cs * f + sn * g = r and -sn * f + cs * g = 0,
        /// with cs &gt; 0 when |f| &gt; |g|.
        /// </summary>
        public static void V(A f, A g, out A cs, out A sn, out A r)
        {
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            if (Operations<A>.EqualTo(g, zero))
            {
                cs = one;
                sn = zero;
                r = f;
                return;
            }
            if (Operations<A>.EqualTo(f, zero))
            {
                cs = zero;
                sn = one;
                r = g;
                return;
            }
            A safmin = DLAMCH('S');
            A eps = DLAMCH('E');
            A radix = DLAMCH('B');
            int exponent = Operations<A>.ToInt32(Operations<A>.Divide(
                Operations<A>.Divide(Operations<A>.Log(Operations<A>.Divide(safmin, eps)), Operations<A>.Log(radix)),
                Operations<A>.FromInt32(2)));
            A safmn2 = Operations<A>.Pow(radix, exponent);
            A safmx2 = Operations<A>.Divide(one, safmn2);
            A f1 = f;
            A g1 = g;
            A scale = Operations<A>.Max(Operations<A>.Abs(f1), Operations<A>.Abs(g1));
            if (Operations<A>.GreaterThanOrEqual(scale, safmx2))
            {
                int count = 0;
                do
                {
                    count++;
                    f1 = Operations<A>.Multiply(f1, safmn2);
                    g1 = Operations<A>.Multiply(g1, safmn2);
                    scale = Operations<A>.Max(Operations<A>.Abs(f1), Operations<A>.Abs(g1));
                } while (Operations<A>.GreaterThanOrEqual(scale, safmx2) && count < 20);
                r = Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(f1, f1), Operations<A>.Multiply(g1, g1)));
                cs = Operations<A>.Divide(f1, r);
                sn = Operations<A>.Divide(g1, r);
                for (int i = 0; i < count; i++)
                    r = Operations<A>.Multiply(r, safmx2);
            }
            else if (Operations<A>.LessThanOrEqual(scale, safmn2))
            {
                int count = 0;
                do
                {
                    count++;
                    f1 = Operations<A>.Multiply(f1, safmx2);
                    g1 = Operations<A>.Multiply(g1, safmx2);
                    scale = Operations<A>.Max(Operations<A>.Abs(f1), Operations<A>.Abs(g1));
                } while (Operations<A>.LessThanOrEqual(scale, safmn2));
                r = Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(f1, f1), Operations<A>.Multiply(g1, g1)));
                cs = Operations<A>.Divide(f1, r);
                sn = Operations<A>.Divide(g1, r);
                for (int i = 0; i < count; i++)
                    r = Operations<A>.Multiply(r, safmn2);
            }
            else
            {
                r = Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(f1, f1), Operations<A>.Multiply(g1, g1)));
                cs = Operations<A>.Divide(f1, r);
                sn = Operations<A>.Divide(g1, r);
            }
            if (Operations<A>.GreaterThan(Operations<A>.Abs(f), Operations<A>.Abs(g)) && Operations<A>.LessThan(cs, zero))
            {
                cs = Operations<A>.Negate(cs);
                sn = Operations<A>.Negate(sn);
                r = Operations<A>.Negate(r);
            }
        }

        /// <summary>
        /// DLASCL: multiplies the m by n matrix a by cto/cfrom without overflow or underflow.
        /// type gives the storage: 'G' full, 'L' lower triangular, 'U' upper triangular, 'H' upper
        /// Hessenberg, 'B' lower half of a symmetric band, 'Q' upper half of a symmetric band and
        /// 'Z' a general band with kl sub- and ku super-diagonals.
        /// </summary>
        public static void O(char type, int kl, int ku, A cfrom, A cto, int m, int n, Array2D<A> a, out int info)
        {
            int itype;
            switch (char.ToUpperInvariant(type))
            {
                case 'G': itype = 0; break;
                case 'L': itype = 1; break;
                case 'U': itype = 2; break;
                case 'H': itype = 3; break;
                case 'B': itype = 4; break;
                case 'Q': itype = 5; break;
                case 'Z': itype = 6; break;
                default: itype = -1; break;
            }
            int lda = a.LeadingDimension;
            info = 0;
            if (itype == -1) info = -1;
            else if (Operations<A>.EqualTo(cfrom, Operations<A>.Zero) || Operations<A>.IsNaN(cfrom)) info = -4;
            else if (Operations<A>.IsNaN(cto)) info = -5;
            else if (m < 0) info = -6;
            else if (n < 0 || (itype == 4 && n != m) || (itype == 5 && n != m)) info = -7;
            else if (itype <= 3 && lda < Math.Max(1, m)) info = -9;
            else if (itype >= 4)
            {
                if (kl < 0 || kl > Math.Max(m - 1, 0)) info = -2;
                else if (ku < 0 || ku > Math.Max(n - 1, 0) || ((itype == 4 || itype == 5) && kl != ku)) info = -3;
                else if ((itype == 4 && lda < kl + 1) || (itype == 5 && lda < ku + 1) || (itype == 6 && lda < 2 * kl + ku + 1)) info = -9;
            }
            if (info != 0)
            {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASCL", -info);
                return;
            }
            if (n == 0 || m == 0) return;

            A smlnum = DLAMCH('S');
            A bignum = Operations<A>.Divide(Operations<A>.One, smlnum);
            A cfromc = cfrom;
            A ctoc = cto;
            bool done;
            do
            {
                A mul;
                A cfrom1 = Operations<A>.Multiply(cfromc, smlnum);
                if (Operations<A>.EqualTo(cfrom1, cfromc))
                {
                    // cfromc is an infinity: multiply by a correctly signed zero for finite ctoc,
                    // or a NaN if ctoc is infinite.
                    mul = Operations<A>.Divide(ctoc, cfromc);
                    done = true;
                }
                else
                {
                    A cto1 = Operations<A>.Divide(ctoc, bignum);
                    if (Operations<A>.EqualTo(cto1, ctoc))
                    {
                        // ctoc is either 0 or an infinity; then cfromc is 1 and mul is ctoc.
                        mul = ctoc;
                        done = true;
                        cfromc = Operations<A>.One;
                    }
                    else if (Operations<A>.GreaterThan(Operations<A>.Abs(cfrom1), Operations<A>.Abs(ctoc)) && !Operations<A>.EqualTo(ctoc, Operations<A>.Zero))
                    {
                        mul = smlnum;
                        done = false;
                        cfromc = cfrom1;
                    }
                    else if (Operations<A>.GreaterThan(Operations<A>.Abs(cto1), Operations<A>.Abs(cfromc)))
                    {
                        mul = bignum;
                        done = false;
                        ctoc = cto1;
                    }
                    else
                    {
                        mul = Operations<A>.Divide(ctoc, cfromc);
                        done = true;
                    }
                }

                switch (itype)
                {
                    case 0:
                        for (int j = 0; j < n; j++)
                            for (int i = 0; i < m; i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 1:
                        for (int j = 0; j < n; j++)
                            for (int i = j; i < m; i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 2:
                        for (int j = 0; j < n; j++)
                            for (int i = 0; i <= Math.Min(j, m - 1); i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 3:
                        for (int j = 0; j < n; j++)
                            for (int i = 0; i <= Math.Min(j + 1, m - 1); i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 4:
                        for (int j = 0; j < n; j++)
                            for (int i = 0; i <= Math.Min(kl, n - 1 - j); i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 5:
                        for (int j = 0; j < n; j++)
                            for (int i = Math.Max(ku - j, 0); i <= ku; i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                    case 6:
                        for (int j = 0; j < n; j++)
                            for (int i = Math.Max(kl + ku - j, kl); i <= Math.Min(2 * kl + ku, kl + ku + m - 1 - j); i++)
                                a[i, j] = Operations<A>.Multiply(a[i, j], mul);
                        break;
                }
            } while (!done);
        }

        /// <summary>
        /// DLASET: sets the strictly upper (uplo Upper), strictly lower (uplo Lower) or all
        /// (otherwise) off-diagonal entries of the m by n matrix a to alpha and its diagonal to beta.
        /// </summary>
        public static void O<E>(MatrixTriangle uplo, int m, int n, E alpha, E beta, Array2D<E> a)
        {
            if (uplo == MatrixTriangle.Upper)
            {
                for (int j = 1; j < n; j++)
                    for (int i = 0; i < Math.Min(j, m); i++)
                        a[i, j] = alpha;
            }
            else if (uplo == MatrixTriangle.Lower)
            {
                for (int j = 0; j < Math.Min(m, n); j++)
                    for (int i = j + 1; i < m; i++)
                        a[i, j] = alpha;
            }
            else
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        a[i, j] = alpha;
            }
            for (int i = 0; i < Math.Min(m, n); i++)
                a[i, i] = beta;
        }

        /// <summary>
        /// DLANST: the max-abs, one, infinity or Frobenius norm of the symmetric tridiagonal matrix
        /// with diagonal d and off-diagonal e.
        /// </summary>
        public static A DLANST(MatrixNorm norm, int n, Array1D<A> d, Array1D<A> e)
        {
            A anorm = Operations<A>.Zero;
            if (n <= 0) return anorm;
            if (norm == MatrixNorm.Maximum)
            {
                anorm = Operations<A>.Abs(d[n - 1]);
                for (int i = 0; i < n - 1; i++)
                {
                    A sum = Operations<A>.Abs(d[i]);
                    if (Operations<A>.LessThan(anorm, sum) || Operations<A>.IsNaN(sum)) anorm = sum;
                    sum = Operations<A>.Abs(e[i]);
                    if (Operations<A>.LessThan(anorm, sum) || Operations<A>.IsNaN(sum)) anorm = sum;
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.InfinityNorm)
            {
                if (n == 1)
                {
                    anorm = Operations<A>.Abs(d[0]);
                }
                else
                {
                    anorm = Operations<A>.Add(Operations<A>.Abs(d[0]), Operations<A>.Abs(e[0]));
                    A sum = Operations<A>.Add(Operations<A>.Abs(e[n - 2]), Operations<A>.Abs(d[n - 1]));
                    if (Operations<A>.LessThan(anorm, sum) || Operations<A>.IsNaN(sum)) anorm = sum;
                    for (int i = 1; i < n - 1; i++)
                    {
                        sum = Operations<A>.Add(Operations<A>.Add(Operations<A>.Abs(d[i]), Operations<A>.Abs(e[i])), Operations<A>.Abs(e[i - 1]));
                        if (Operations<A>.LessThan(anorm, sum) || Operations<A>.IsNaN(sum)) anorm = sum;
                    }
                }
            }
            else
            {
                A scale = Operations<A>.Zero;
                A sum = Operations<A>.One;
                if (n > 1)
                {
                    V(n - 1, e, ref scale, ref sum);
                    sum = Operations<A>.Multiply(Operations<A>.FromInt32(2), sum);
                }
                V(n, d, ref scale, ref sum);
                anorm = Operations<A>.Multiply(scale, Operations<A>.Sqrt(sum));
            }
            return anorm;
        }

        /// <summary>
        /// DLASR: applies the sequence of plane rotations (c(k), s(k)) to the m by n matrix a from
        /// the left or the right. pivot 'V' rotates planes (k, k+1), 'T' planes (1, k+1) and 'B'
        /// planes (k, z); direct 'F' applies them forward, 'B' backward.
        /// </summary>
        public static void O(MatrixOperationSide side, char pivot, char direct, int m, int n, Array1D<A> c, Array1D<A> s, Array2D<A> a)
        {
            if (m == 0 || n == 0) return;
            bool forward = direct == 'F';
            bool left = side == MatrixOperationSide.Left;
            // The rotations act on the rows of a from the left and on its columns from the right;
            // count is the number of rotations and size the length of each rotated line.
            int count = left ? m - 1 : n - 1;
            int last = count;
            for (int step = 0; step < count; step++)
            {
                int j = forward ? step : count - 1 - step;
                A ctemp = c[j];
                A stemp = s[j];
                if (Operations<A>.IsOne(ctemp) && Operations<A>.IsZero(stemp)) continue;
                int p, q;
                if (pivot == 'V') { p = j; q = j + 1; }
                else if (pivot == 'T') { p = 0; q = j + 1; }
                else { p = j; q = last; }
                int size = left ? n : m;
                for (int i = 0; i < size; i++)
                {
                    A xp = left ? a[p, i] : a[i, p];
                    A xq = left ? a[q, i] : a[i, q];
                    A newQ, newP;
                    if (pivot == 'B')
                    {
                        newP = Operations<A>.Add(Operations<A>.Multiply(ctemp, xp), Operations<A>.Multiply(stemp, xq));
                        newQ = Operations<A>.Subtract(Operations<A>.Multiply(ctemp, xq), Operations<A>.Multiply(stemp, xp));
                    }
                    else
                    {
                        newQ = Operations<A>.Subtract(Operations<A>.Multiply(ctemp, xq), Operations<A>.Multiply(stemp, xp));
                        newP = Operations<A>.Add(Operations<A>.Multiply(stemp, xq), Operations<A>.Multiply(ctemp, xp));
                    }
                    if (left) { a[p, i] = newP; a[q, i] = newQ; }
                    else { a[i, p] = newP; a[i, q] = newQ; }
                }
            }
        }

        /// <summary>
        /// DLASRT: sorts d in increasing (id 'I') or decreasing (id 'D') order.
        /// </summary>
        public static void DLASRT(char id, int n, Array1D<A> d, out int info)
        {
            info = 0;
            int dir = id == 'D' || id == 'd' ? 0 : id == 'I' || id == 'i' ? 1 : -1;
            if (dir == -1) info = -1;
            else if (n < 0) info = -2;
            if (info != 0)
            {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASRT", -info);
                return;
            }
            for (int i = 1; i < n; i++)
            {
                A value = d[i];
                int j = i - 1;
                while (j >= 0 && (dir == 1 ? Operations<A>.GreaterThan(d[j], value) : Operations<A>.LessThan(d[j], value)))
                {
                    d[j + 1] = d[j];
                    j--;
                }
                d[j + 1] = value;
            }
        }

        /// <summary>
        /// ILADLR: the number of rows up to and including the last row with a non-zero entry.
        /// </summary>
        public static int O(int m, int n, Array2D<A> a)
        {
            if (m == 0) return m;
            if (!Operations<A>.IsZero(a[m - 1, 0]) || !Operations<A>.IsZero(a[m - 1, n - 1])) return m;
            int result = 0;
            for (int j = 0; j < n; j++)
            {
                int i = m;
                while (i >= 1 && Operations<A>.IsZero(a[i - 1, j])) i--;
                result = Math.Max(result, i);
            }
            return result;
        }

        /// <summary>
        /// ILADLC: the number of columns up to and including the last column with a non-zero
        /// entry.
        /// </summary>
        public static int V(int m, int n, Array2D<A> a)
        {
            if (n == 0) return n;
            if (!Operations<A>.IsZero(a[0, n - 1]) || !Operations<A>.IsZero(a[m - 1, n - 1])) return n;
            for (int j = n; j >= 1; j--)
                for (int i = 0; i < m; i++)
                    if (!Operations<A>.IsZero(a[i, j - 1])) return j;
            return 0;
        }

        /// <summary>
        /// DLAMRG: given two sorted runs a(1..n1) and a(n1+1..n1+n2), each ascending (stride 1)
        /// or descending (stride -1), fills index with the one-based permutation that merges them
        /// in ascending order.
        /// </summary>
        public static void DLAMRG(int n1, int n2, Array1D<A> a, int dtrd1, int dtrd2, Array1D<int> index)
        {
            int n1sv = n1;
            int n2sv = n2;
            int ind1 = dtrd1 > 0 ? 1 : n1;
            int ind2 = dtrd2 > 0 ? 1 + n1 : n1 + n2;
            int i = 1;
            while (n1sv > 0 && n2sv > 0)
            {
                if (Operations<A>.LessThanOrEqual(a[ind1 - 1], a[ind2 - 1]))
                {
                    index[i - 1] = ind1;
                    i++;
                    ind1 += dtrd1;
                    n1sv--;
                }
                else
                {
                    index[i - 1] = ind2;
                    i++;
                    ind2 += dtrd2;
                    n2sv--;
                }
            }
            if (n1sv == 0)
            {
                for (; n2sv > 0; n2sv--)
                {
                    index[i - 1] = ind2;
                    i++;
                    ind2 += dtrd2;
                }
            }
            else
            {
                for (; n1sv > 0; n1sv--)
                {
                    index[i - 1] = ind1;
                    i++;
                    ind1 += dtrd1;
                }
            }
        }
        /// <summary>
        /// ZLARTG: generates a plane rotation with real cosine cs and complex sine sn such that
        /// [cs sn; -conj(sn) cs] * [f; g] = [r; 0], with cs = 1 and sn = 0 when g = 0.
        /// </summary>
        public static void O(Complex<A> f, Complex<A> g, out A cs, out Complex<A> sn, out Complex<A> r)
        {
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A safmin = DLAMCH('S');
            A eps = DLAMCH('E');
            A radix = DLAMCH('B');
            int exponent = Operations<A>.ToInt32(Operations<A>.Divide(
                Operations<A>.Divide(Operations<A>.Log(Operations<A>.Divide(safmin, eps)), Operations<A>.Log(radix)),
                Operations<A>.FromInt32(2)));
            A safmn2 = Operations<A>.Pow(radix, exponent);
            A safmx2 = Operations<A>.Divide(one, safmn2);
            Func<Complex<A>, A> abs1 = z => Operations<A>.Max(Operations<A>.Abs(z.Re), Operations<A>.Abs(z.Im));
            Func<Complex<A>, A> abssq = z => Operations<A>.Add(Operations<A>.Multiply(z.Re, z.Re), Operations<A>.Multiply(z.Im, z.Im));
            A scale = Operations<A>.Max(abs1(f), abs1(g));
            Complex<A> fs = f;
            Complex<A> gs = g;
            int count = 0;
            if (Operations<A>.GreaterThanOrEqual(scale, safmx2))
            {
                do
                {
                    count++;
                    fs = fs * safmn2;
                    gs = gs * safmn2;
                    scale = Operations<A>.Multiply(scale, safmn2);
                } while (Operations<A>.GreaterThanOrEqual(scale, safmx2) && count < 20);
            }
            else if (Operations<A>.LessThanOrEqual(scale, safmn2))
            {
                if (g.IsZero)
                {
                    cs = one;
                    sn = Complex<A>.Zero;
                    r = f;
                    return;
                }
                do
                {
                    count--;
                    fs = fs * safmx2;
                    gs = gs * safmx2;
                    scale = Operations<A>.Multiply(scale, safmx2);
                } while (Operations<A>.LessThanOrEqual(scale, safmn2));
            }
            A f2 = abssq(fs);
            A g2 = abssq(gs);
            if (Operations<A>.LessThanOrEqual(f2, Operations<A>.Multiply(Operations<A>.Max(g2, one), safmin)))
            {
                // f is very small compared with g.
                if (f.IsZero)
                {
                    cs = zero;
                    r = new Complex<A>(Operations<A>.Hypot(g.Re, g.Im));
                    A dd = Operations<A>.Hypot(gs.Re, gs.Im);
                    sn = new Complex<A>(Operations<A>.Divide(gs.Re, dd), Operations<A>.Negate(Operations<A>.Divide(gs.Im, dd)));
                    return;
                }
                A f2s = Operations<A>.Hypot(fs.Re, fs.Im);
                A g2s = Operations<A>.Sqrt(g2);
                cs = Operations<A>.Divide(f2s, g2s);
                Complex<A> ff;
                if (Operations<A>.GreaterThan(abs1(f), one))
                {
                    A d = Operations<A>.Hypot(f.Re, f.Im);
                    ff = new Complex<A>(Operations<A>.Divide(f.Re, d), Operations<A>.Divide(f.Im, d));
                }
                else
                {
                    A dr = Operations<A>.Multiply(safmx2, f.Re);
                    A di = Operations<A>.Multiply(safmx2, f.Im);
                    A d = Operations<A>.Hypot(dr, di);
                    ff = new Complex<A>(Operations<A>.Divide(dr, d), Operations<A>.Divide(di, d));
                }
                sn = ff * new Complex<A>(Operations<A>.Divide(gs.Re, g2s), Operations<A>.Negate(Operations<A>.Divide(gs.Im, g2s)));
                r = cs * f + sn * g;
            }
            else
            {
                A f2s = Operations<A>.Sqrt(Operations<A>.Add(one, Operations<A>.Divide(g2, f2)));
                r = fs * f2s;
                cs = Operations<A>.Divide(one, f2s);
                A d = Operations<A>.Add(f2, g2);
                sn = new Complex<A>(Operations<A>.Divide(r.Re, d), Operations<A>.Divide(r.Im, d)) * Complex<A>.Conjugate(gs);
                for (int i = 0; i < count; i++)
                    r = r * safmx2;
                for (int i = 0; i < -count; i++)
                    r = r * safmn2;
            }
        }

        /// <summary>
        /// ZROT: applies the plane rotation with real cosine c and complex sine s to the pairs
        /// (x[i], y[i]): x := c x + s y, y := c y - conj(s) x.
        /// </summary>
        public static void ZROT(int n, ArraySlice<Complex<A>> x, ArraySlice<Complex<A>> y, A c, Complex<A> s)
        {
            for (int i = 0; i < n; i++)
            {
                Complex<A> temp = c * x[i] + s * y[i];
                y[i] = c * y[i] - Complex<A>.Conjugate(s) * x[i];
                x[i] = temp;
            }
        }
        /// <summary>
        /// DLAS2: the singular values ssmin &lt;= ssmax of the 2 by 2 upper triangular matrix
        /// [f g; 0 h], computed without overflow.
        /// </summary>
        public static void DLAS2(A f, A g, A h, out A ssmin, out A ssmax)
        {
            A zero = Operations<A>.Zero;
            A one = Operations<A>.One;
            A two = Operations<A>.FromInt32(2);
            A fa = Operations<A>.Abs(f);
            A ga = Operations<A>.Abs(g);
            A ha = Operations<A>.Abs(h);
            A fhmn = Operations<A>.Min(fa, ha);
            A fhmx = Operations<A>.Max(fa, ha);
            if (Operations<A>.IsZero(fhmn))
            {
                ssmin = zero;
                if (Operations<A>.IsZero(fhmx))
                {
                    ssmax = ga;
                }
                else
                {
                    A ratio = Operations<A>.Divide(Operations<A>.Min(fhmx, ga), Operations<A>.Max(fhmx, ga));
                    ssmax = Operations<A>.Multiply(Operations<A>.Max(fhmx, ga), Operations<A>.Sqrt(Operations<A>.Add(one, Operations<A>.Multiply(ratio, ratio))));
                }
            }
            else if (Operations<A>.LessThan(ga, fhmx))
            {
                A as_ = Operations<A>.Add(one, Operations<A>.Divide(fhmn, fhmx));
                A at = Operations<A>.Divide(Operations<A>.Subtract(fhmx, fhmn), fhmx);
                A au = Operations<A>.Divide(ga, fhmx);
                au = Operations<A>.Multiply(au, au);
                A c = Operations<A>.Divide(two, Operations<A>.Add(
                    Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(as_, as_), au)),
                    Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(at, at), au))));
                ssmin = Operations<A>.Multiply(fhmn, c);
                ssmax = Operations<A>.Divide(fhmx, c);
            }
            else
            {
                A au = Operations<A>.Divide(fhmx, ga);
                if (Operations<A>.IsZero(au))
                {
                    // Avoid possible harmful underflow when ga is huge compared with fhmx.
                    ssmin = Operations<A>.Divide(Operations<A>.Multiply(fhmn, fhmx), ga);
                    ssmax = ga;
                }
                else
                {
                    A as_ = Operations<A>.Add(one, Operations<A>.Divide(fhmn, fhmx));
                    A at = Operations<A>.Divide(Operations<A>.Subtract(fhmx, fhmn), fhmx);
                    A asau = Operations<A>.Multiply(as_, au);
                    A atau = Operations<A>.Multiply(at, au);
                    A c = Operations<A>.Divide(one, Operations<A>.Add(
                        Operations<A>.Sqrt(Operations<A>.Add(one, Operations<A>.Multiply(asau, asau))),
                        Operations<A>.Sqrt(Operations<A>.Add(one, Operations<A>.Multiply(atau, atau)))));
                    ssmin = Operations<A>.Multiply(Operations<A>.Multiply(fhmn, c), au);
                    ssmin = Operations<A>.Add(ssmin, ssmin);
                    ssmax = Operations<A>.Divide(ga, Operations<A>.Add(c, c));
                }
            }
        }

        /// <summary>
        /// ZLARFG: generates a complex elementary reflector H with H^H * [alpha; x] = [beta; 0],
        /// beta real; alpha is overwritten by beta and x by the reflector vector, whose first
        /// entry 1 is not stored. tau is zero when H is the identity.
        /// </summary>
        public static void V(int n, ref Complex<A> alpha, ArraySlice<Complex<A>> x, out Complex<A> tau)
        {
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            tau = Complex<A>.Zero;
            if (n <= 0) return;
            A xnorm = blas.TwoNorm(n - 1, x);
            A alphr = alpha.Re;
            A alphi = alpha.Im;
            if (Operations<A>.IsZero(xnorm) && Operations<A>.IsZero(alphi)) return;
            A beta = Operations<A>.Negate(ManagedLapack.CopySign(AB(alphr, alphi, xnorm), alphr));
            A safmin = Operations<A>.Divide(DLAMCH('S'), DLAMCH('E'));
            A rsafmn = Operations<A>.Divide(Operations<A>.One, safmin);
            int knt = 0;
            if (Operations<A>.LessThan(Operations<A>.Abs(beta), safmin))
            {
                // xnorm and beta may be inaccurate; scale x and recompute them.
                do
                {
                    knt++;
                    blas.MultiplyInPlace(n - 1, rsafmn, x);
                    beta = Operations<A>.Multiply(beta, rsafmn);
                    alphi = Operations<A>.Multiply(alphi, rsafmn);
                    alphr = Operations<A>.Multiply(alphr, rsafmn);
                } while (Operations<A>.LessThan(Operations<A>.Abs(beta), safmin));
                xnorm = blas.TwoNorm(n - 1, x);
                alpha = new Complex<A>(alphr, alphi);
                beta = Operations<A>.Negate(ManagedLapack.CopySign(AB(alphr, alphi, xnorm), alphr));
            }
            tau = new Complex<A>(Operations<A>.Divide(Operations<A>.Subtract(beta, alphr), beta), Operations<A>.Negate(Operations<A>.Divide(alphi, beta)));
            alpha = O(Complex<A>.One, alpha - new Complex<A>(beta));
            blas.MultiplyInPlace(n - 1, alpha, x);
            for (int j = 0; j < knt; j++)
                beta = Operations<A>.Multiply(beta, safmin);
            alpha = new Complex<A>(beta);
        }

        /// <summary>
        /// ZLARF: applies the complex elementary reflector H = I - tau * v * v^H to the m by n
        /// matrix c from the left or the right. work needs n (left) or m (right) entries.
        /// </summary>
        public static void O(MatrixOperationSide side, int m, int n, ArraySlice<Complex<A>> v, Complex<A> tau, Array2D<Complex<A>> c, Array1D<Complex<A>> work)
        {
            if (tau.IsZero) return;
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            if (side == MatrixOperationSide.Left)
            {
                // work := C^H * v, then C := C - tau * v * work^H.
                blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, m, n, Complex<A>.One, c, v, Complex<A>.Zero, work);
                blas.ConjugateRankUpdate(m, n, -tau, v, work, c);
            }
            else
            {
                // work := C * v, then C := C - tau * work * v^H.
                blas.MultiplyAndAddInPlace(TransposeOperation.None, m, n, Complex<A>.One, c, v, Complex<A>.Zero, work);
                blas.ConjugateRankUpdate(m, n, -tau, work, v, c);
            }
        }
        /// <summary>
        /// DLACPY/ZLACPY: copies the strictly-and-diagonal upper (uplo Upper), lower (uplo Lower)
        /// or whole (otherwise) part of the m by n matrix a to b.
        /// </summary>
        public static void O<E>(MatrixTriangle uplo, int m, int n, Array2D<E> a, Array2D<E> b)
        {
            for (int j = 0; j < n; j++)
            {
                int first = uplo == MatrixTriangle.Lower ? j : 0;
                int last = uplo == MatrixTriangle.Upper ? Math.Min(j, m - 1) : m - 1;
                for (int i = first; i <= last; i++)
                    b[i, j] = a[i, j];
            }
        }

        /// <summary>
        /// ZLASR: as DLASR, for a complex matrix a and real rotations (c(k), s(k)).
        /// </summary>
        public static void ZLASR(MatrixOperationSide side, char pivot, char direct, int m, int n, Array1D<A> c, Array1D<A> s, Array2D<Complex<A>> a)
        {
            if (m == 0 || n == 0) return;
            bool forward = direct == 'F';
            bool left = side == MatrixOperationSide.Left;
            int count = left ? m - 1 : n - 1;
            int last = count;
            for (int step = 0; step < count; step++)
            {
                int j = forward ? step : count - 1 - step;
                A ctemp = c[j];
                A stemp = s[j];
                if (Operations<A>.IsOne(ctemp) && Operations<A>.IsZero(stemp)) continue;
                int p, q;
                if (pivot == 'V') { p = j; q = j + 1; }
                else if (pivot == 'T') { p = 0; q = j + 1; }
                else { p = j; q = last; }
                int size = left ? n : m;
                for (int i = 0; i < size; i++)
                {
                    Complex<A> xp = left ? a[p, i] : a[i, p];
                    Complex<A> xq = left ? a[q, i] : a[i, q];
                    Complex<A> newQ = ctemp * xq - stemp * xp;
                    Complex<A> newP = stemp * xq + ctemp * xp;
                    if (left) { a[p, i] = newP; a[q, i] = newQ; }
                    else { a[i, p] = newP; a[i, q] = newQ; }
                }
            }
        }
    }
}
