using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using System;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        // Computes the singular value decomposition of a 2-by-2 triangular matrix.
        public static void V(A a, A b, A c, out A e, out A f, out A i, out A k, out A m, out A n)
        {
            e = Operations<A>.Zero;
            f = Operations<A>.Zero;
            i = Operations<A>.Zero;
            k = Operations<A>.Zero;
            m = Operations<A>.Zero;
            n = Operations<A>.Zero;
            bool p;
            bool q;
            int r;
            A s;
            A t = Operations<A>.Zero;
            A u = Operations<A>.Zero;
            A w;
            A x;
            A y;
            A z;
            A ab;
            A ap;
            A @as;
            A by;
            A ca;
            A cb;
            A cx;
            A cy;
            A da = Operations<A>.Zero;
            A db = Operations<A>.Zero;
            A @do;
            A dx;
            A dy = Operations<A>.Zero;
            A hi;
            y = a;
            x = Operations<A>.Abs(y);
            @as = c;
            ap = Operations<A>.Abs(c);
            r = 1;
            // If |h| exceeds |f| the diagonal entries are swapped so the larger one is always in
            // x; r becomes 3 and the swap is undone when the vectors are assigned at the end.
            q = Operations<A>.GreaterThan(ap, x);
            if (q)
            {
                r = 3;
                dx = y;
                y = @as;
                @as = dx;
                dx = x;
                x = ap;
                ap = dx;
            }
            ab = b;
            z = Operations<A>.Abs(ab);
            // A zero off-diagonal means the matrix is already diagonal: identity rotations, and
            // the singular values are just the two magnitudes, larger in f.
            if (Operations<A>.EqualTo(z, Operations<A>.Zero))
            {
                // Diagonal matrix.
                e = ap;
                f = x;
                t = Operations<A>.One;
                u = Operations<A>.One;
                da = Operations<A>.Zero;
                db = Operations<A>.Zero;
            }
            else
            {
                p = true;
                if (Operations<A>.GreaterThan(z, x))
                {
                    r = 2;
                    // When |f|/|g| falls below the E-scaled machine constant, g dominates so
                    // strongly that the general formulas would lose f; the singular values are
                    // then taken directly as |g| and |f|·|h|/|g|, with the order of division
                    // chosen by |h| to avoid overflow or underflow.
                    if (Operations<A>.LessThan(Operations<A>.Divide(x, z), GenericLapackRoutines<A>.DLAMCH('E')))
                    {
                        p = false;
                        f = z;
                        if (Operations<A>.GreaterThan(ap, Operations<A>.One))
                        {
                            e = Operations<A>.Divide(x, Operations<A>.Divide(z, ap));
                        }
                        else
                        {
                            e = Operations<A>.Multiply(Operations<A>.Divide(x, z), ap);
                        }


                        t = Operations<A>.One;
                        da = Operations<A>.Divide(@as, ab);
                        db = Operations<A>.One;
                        u = Operations<A>.Divide(y, ab);
                    }
                }
                if (p)
                {
                    w = Operations<A>.Subtract(x, ap);
                    // When the difference x-|h| rounds back to x, |h| is negligible and the
                    // relative gap is taken as exactly one rather than divided out.
                    if (Operations<A>.EqualTo(w, x))
                    {
                        by = Operations<A>.One;

                    }
                    else
                    {
                        by = Operations<A>.Divide(w, x);
                    }
                    ca = Operations<A>.Divide(ab, y);
                    @do = Operations<A>.Subtract(Operations<A>.FromInt32(2), by);
                    cb = Operations<A>.Multiply(ca, ca);
                    hi = Operations<A>.Multiply(@do, @do);
                    cy = Operations<A>.Sqrt(Operations<A>.Add(hi, cb));
                    // A zero relative gap means equal diagonal magnitudes, so sqrt(by²+ca²)
                    // reduces to |ca| and the square root is skipped.
                    if (Operations<A>.EqualTo(by, Operations<A>.Zero))
                    {
                        cx = Operations<A>.Abs(ca);
                    }
                    else
                    {
                        cx = Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(by, by), cb));
                    }
                    // s is the ratio of the larger singular value to x; e.g. f=3, g=0, h=4 gives
                    // s=1 after the swap, so the results are 4 and 3.
                    s = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), Operations<A>.Add(cy, cx));
                    // Compute F and E.

                    e = Operations<A>.Divide(ap, s);
                    f = Operations<A>.Multiply(x, s);
                    // If ca squared underflowed to zero the general expression loses all
                    // precision, so the tangent is rebuilt from the unsquared quantities.
                    if (Operations<A>.EqualTo(cb, Operations<A>.Zero))
                    {
                        if (Operations<A>.EqualTo(by, Operations<A>.Zero))
                        {
                            @do = Operations<A>.Multiply(ManagedLapack.CopySign<A>(Operations<A>.FromInt32(2), y), ManagedLapack.CopySign<A>(Operations<A>.One, ab));
                        }
                        else
                        {
                            @do = Operations<A>.Add(Operations<A>.Divide(ab, ManagedLapack.CopySign<A>(w, y)), Operations<A>.Divide(ca, @do));
                        }
                    }
                    else
                    {
                        @do = Operations<A>.Multiply(Operations<A>.Add(Operations<A>.Divide(ca, Operations<A>.Add(cy, @do)), Operations<A>.Divide(ca, Operations<A>.Add(cx, by))), Operations<A>.Add(Operations<A>.One, s));
                    }

                    by = Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.Multiply(@do, @do), Operations<A>.FromInt32(4)));
                    u = Operations<A>.Divide(Operations<A>.FromInt32(2), by);
                    db = Operations<A>.Divide(@do, by);
                    t = Operations<A>.Divide(Operations<A>.Add(u, Operations<A>.Multiply(db, ca)), s);
                    da = Operations<A>.Divide(Operations<A>.Multiply(Operations<A>.Divide(@as, y), db), s);
                }
            }
            // With the swap in effect the left and right vector roles are exchanged, so the four
            // cosines and sines are mapped back to the caller's orientation.
            if (q)
            {
                n = db;
                m = u;
                k = da;
                i = t;

            }
            else
            {
                n = t;
                m = da;
                k = u;
                i = db;
            }
            //          Correct signs of F and G.
            if (r == 1)
            {
                dy = Operations<A>.Multiply(Operations<A>.Multiply(ManagedLapack.CopySign<A>(Operations<A>.One, k), ManagedLapack.CopySign<A>(Operations<A>.One, n)), ManagedLapack.CopySign<A>(Operations<A>.One, a));
            }
            //          Correct signs of F and G.
            if (r == 2)
            {

                dy = Operations<A>.Multiply(Operations<A>.Multiply(ManagedLapack.CopySign<A>(Operations<A>.One, i), ManagedLapack.CopySign<A>(Operations<A>.One, n)), ManagedLapack.CopySign<A>(Operations<A>.One, b));
            }
            //          Correct signs of F and G.
            if (r == 3)
            {
                dy = Operations<A>.Multiply(Operations<A>.Multiply(ManagedLapack.CopySign<A>(Operations<A>.One, i), ManagedLapack.CopySign<A>(Operations<A>.One, m)), ManagedLapack.CopySign<A>(Operations<A>.One, c));
            }
            f = ManagedLapack.CopySign<A>(f, dy);
            // The smaller value's sign follows from det = f·h: its sign is the product of the
            // larger value's sign with the signs of f and h.
            e = ManagedLapack.CopySign<A>(e, Operations<A>.Multiply(Operations<A>.Multiply(dy, ManagedLapack.CopySign<A>(Operations<A>.One, a)), ManagedLapack.CopySign<A>(Operations<A>.One, c)));

        }
        /// <summary>
        /// Computes the SVD of a bidiagonal matrix with b = 0 (square) or 1 (one extra column),
        /// optionally updating n, p and q; results are sorted into increasing order. s reports the
        /// first bad argument as a negative position.
        /// </summary>
        public static void O(MatrixTriangle a, int b, int c, int e, int f, int i, Array1D<A> k, Array1D<A> m, Array2D<A> n, Array2D<A> p, Array2D<A> q, Array1D<A> r, out int s)
        {
            //  Test the input parameters.
            s = 0;
            bool l;
            bool ip;
            int u;
            int w;
            int x;
            int y;
            int z;
            int ab;
            A ap;
            A @as;
            A by;
            A ca;
            int cb;
            int cx;
            int cy;
            cb = n.LeadingDimension;
            cx = p.LeadingDimension;
            cy = q.LeadingDimension;
            //
            s = 0;
            x = 0;
            l = a == MatrixTriangle.Upper;
            if (l) x = 1;
            l = a == MatrixTriangle.Lower;
            if (l) x = 2;
            //
            l = x == 0;
            if (l) s = -1; else
            {
                l = b >= 0 && b <= 1;
                if (!l) s = -2; else
                {
                    l = c >= 0;
                    if (!l) s = -3; else
                    {
                        l = e >= 0;
                        if (!l) s = -4; else
                        {
                            l = f >= 0;
                            if (!l) s = -5; else
                            {
                                l = i >= 0;
                                if (!l) s = -6; else
                                {
                                    // The leading-dimension checks apply only when that matrix is
                                    // actually updated; with zero columns a dimension of one
                                    // suffices.
                                    l = (e != 0 || cb >= 1) && (e <= 0 || cb >= System.Math.Max(1, c));
                                    if (!l) s = -10; else
                                    {
                                        l = cx >= System.Math.Max(1, f);
                                        if (!l) s = -12; else
                                        {
                                            l = (i != 0 || cy >= 1) && (i <= 0 || cy >= System.Math.Max(1, c));
                                            if (!l) s = -14;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            l = s != 0;
            if (l)
            {
                // The error position is passed as a positive number, so the sign of s is reversed.
                CoreImplementations<A>.Blas.XERBLA("DLASDQ", -s);
                return;
            }
            // An empty matrix needs no work and returns with s = 0.
            l = c == 0;
            if (l)
            {
                return;
            }
            // Rotations are stored in r only when some vector matrix needs them, r[0..c) holding
            // cosines and r[c..2c) sines.
            ip = e > 0 || f > 0 || i > 0;

            z = c;
            ab = b;
            // An upper matrix with an extra column is first rotated into lower form so that the
            // shared lower-to-upper pass below can handle it; the final rotation zeroes the extra
            // entry.
            if (x == 1 && ab == 1)
            {
                for (u = 0; u < c - 1; u++)
                {
                    GenericLapackRoutines<A>.V(k[u], m[u], out ap, out ca, out @as);
                    k[u] = @as;
                    m[u] = Operations<A>.Multiply(ca, k[u + 1]);
                    k[u + 1] = Operations<A>.Multiply(ap, k[u + 1]);
                    if (ip)
                    {
                        r[u] = ap;
                        r[c + u] = ca;
                    }
                }
                GenericLapackRoutines<A>.V(k[c - 1], m[c - 1], out ap, out ca, out @as);
                k[c - 1] = @as;
                m[c - 1] = Operations<A>.Zero;
                if (ip)
                {
                    r[c - 1] = ap;
                    r[c + c - 1] = ca;
                }
                x = 2;
                ab = 0;
                if (e > 0)
                {
                    GenericLapackRoutines<A>.O(MatrixOperationSide.Left, 'V', 'F', z + 1, e, r.From(0), r.From(z), n);
                }
            }
            if (x == 2)
            {
                for (u = 0; u < c - 1; u++)
                {
                    GenericLapackRoutines<A>.V(k[u], m[u], out ap, out ca, out @as);
                    k[u] = @as;
                    m[u] = Operations<A>.Multiply(ca, k[u + 1]);
                    k[u + 1] = Operations<A>.Multiply(ap, k[u + 1]);
                    if (ip)
                    {
                        r[u] = ap;
                        r[c + u] = ca;
                    }
                }
                // Only in the non-square case does one more rotation act on the last row, which
                // makes the rotation count z+1 rather than c.
                if (ab == 1)
                {
                    GenericLapackRoutines<A>.V(k[c - 1], m[c - 1], out ap, out ca, out @as);
                    k[c - 1] = @as;
                    if (ip)
                    {
                        r[c - 1] = ap;
                        r[c + c - 1] = ca;
                    }
                }
                if (f > 0)
                {
                    if (ab == 0)
                    {
                        GenericLapackRoutines<A>.O(MatrixOperationSide.Right, 'V', 'F', f, c, r.From(0), r.From(z), p);
                    }
                    else
                    {
                        GenericLapackRoutines<A>.O(MatrixOperationSide.Right, 'V', 'F', f, z + 1, r.From(0), r.From(z), p);
                    }
                }
                if (i > 0)
                {
                    if (ab == 0)
                    {
                        GenericLapackRoutines<A>.O(MatrixOperationSide.Left, 'V', 'F', c, i, r.From(0), r.From(z), q);
                    }
                    else
                    {
                        GenericLapackRoutines<A>.O(MatrixOperationSide.Left, 'V', 'F', z + 1, i, r.From(0), r.From(z), q);
                    }
                }
            }
            //Call the updating procedure.
            GenericLapackRoutines<A>.DBDSQR(MatrixTriangle.Upper, c, e, f, i, k, m, n, p, q, r, out s);
            //Sort the singular values into increasing order ( insertion sort on s
            //ingular values, but only one transposition per singular vector ).
            for (u = 0; u < c; u++)
            {
                //Scan for smallest S(Is).
                w = u;
                by = k[u];
                for (y = u + 1; y < c; y++)
                {
                    if (Operations<A>.LessThan(k[y], by))
                    {
                        w = y;
                        by = k[y];
                    }
                }
                if (w != u)
                {
                    k[w] = k[u];
                    k[u] = by;
                    if (e > 0)
                    {
                        Mathematics.Generic.CoreImplementations<A>.Blas.Swap(e, n.Row(w), n.Row(u));
                    }
                    if (f > 0)
                    {
                        Mathematics.Generic.CoreImplementations<A>.Blas.Swap(f, p.Column(w), p.Column(u));
                    }
                    if (i > 0)
                    {
                        Mathematics.Generic.CoreImplementations<A>.Blas.Swap(i, q.Row(w), q.Row(u));
                    }
                }
            }
        }
        /// <summary>
        /// Builds the divide-and-conquer tree for a matrix of order a: e holds node centres, f and
        /// i the sizes of left and right parts. b receives the number of levels and c the number of
        /// nodes; k is the largest leaf size. Example: a=10, k=3 gives b = trunc(log2(10/4))+1 = 2
        /// and c = 3.
        /// </summary>
        public static void O(int a, out int b, out int c, Array1D<int> e, Array1D<int> f, Array1D<int> i, int k)
        {
            b = 0;
            c = 0;
            int m;
            int n;
            int o;
            int p;
            int r;
            int s;
            int t;
            A u;
            r = System.Math.Max(1, a);
            // The level count is log2 of the order divided by the leaf size plus one, truncated.
            u = Operations<A>.Divide(Operations<A>.Log(Operations<A>.Divide(Operations<A>.FromInt32(r), Operations<A>.FromInt32(k + 1))), Operations<A>.Log(Operations<A>.FromInt32(2)));
            b = Operations<A>.ToInt32(u) + 1;
            //
            m = a / 2;
            e[0] = m + 1;
            f[0] = m;
            i[0] = a - m - 1;
            n = -1;
            o = 0;
            p = 1;
            //
            for (t = 0; t <= b - 2; t++)
            {
                m = 0;
                while (m < p)
                {
                    // Children of node s are stored at consecutive positions n and o = n+1, giving
                    // the usual heap layout of a binary tree.
                    n += 2;
                    o += 2;
                    s = (p + m) - 1;
                    f[n] = f[s] / 2;
                    i[n] = f[s] - f[n] - 1;
                    e[n] = e[s] - i[n] - 1;
                    f[o] = i[s] / 2;
                    i[o] = i[s] - f[o] - 1;
                    e[o] = e[s] + f[o] + 1;
                    m++;
                }
                p *= 2;
            }
            c = (p * 2) - 1;
        }
        /// <summary>
        /// Drives divide and conquer: leaves are solved directly, then pairs are merged bottom-up,
        /// level by level. k is the leaf size and must be at least 3.
        /// </summary>
        public static void V(int a, int b, Array1D<A> c, Array1D<A> e, Array2D<A> f, Array2D<A> i, int k, Array1D<int> m, Array1D<A> n, out int p)
        {
            //  Test the input parameters.
            //
            p = 0;
            int q;
            int r;
            int s;
            int t;
            int u;
            int w;
            int x;
            int y;
            int z;
            int ab;
            int ap;
            int @as;
            int by;
            int ca;
            int cb;
            int cx;
            int cy;
            int da;
            int db;
            int @do;
            int dx;
            int dy;
            int hi;
            int @if;
            int im;
            int @in;
            int @is;
            A kd;
            A kl;
            //
            int ku;
            int lo;
            ku = f.LeadingDimension;
            lo = i.LeadingDimension;
            //
            p = 0;
            if (a < 0)
            {
                p = -1;
            }
            else
            {
                if (b < 0 || b > 1)
                {
                    p = -2;
                }
            }
            ca = a + b;
            if (ku < a)
            {
                p = -6;
            }
            else
            {
                if (lo < ca)
                {
                    p = -8;
                }
                else
                {
                    if (k < 3)
                    {
                        p = -9;
                    }
                }
            }
            if (p != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD0", -p);
                return;
            }
            //If the input matrix is too small, call DLASDQ to find the SVD.
            if (a <= k)
            {
                GenericLapackRoutines<A>.O(MatrixTriangle.Upper, b, a, ca, a, 0, c, e, i, f, f, n, out p);
                return;
            }
            // Set up the computation tree.
            x = 0;
            // m is split into consecutive blocks: node centres, left sizes, right sizes, then
            // per-node index permutations starting at t, with scratch at z.
            da = x + a;
            db = da + a;
            t = db + a + 1;
            z = t + a - 1;
            //
            GenericLapackRoutines<A>.O(a, out hi, out cx, m.From(x), m.From(da), m.From(db), k);
            //
            //For the nodes on bottom level of the tree, solve
            //their subproblems by DLASDQ.
            cy = (cx + 1) / 2;
            cb = 0;
            for (q = cy; q <= cx; q++)
            {
                r = q - 1;
                s = m[x + r] - 1;
                @do = m[da + r];
                dy = @do + 1;
                @if = m[db + r];
                @in = @if + 1;
                dx = s - @do;
                im = s + 1;
                @is = 1;
                GenericLapackRoutines<A>.O(MatrixTriangle.Upper, @is, @do, dy, @do, cb, c.From(dx), e.From(dx), i.From(dx, dx), f.From(dx, dx), f.From(dx, dx), n, out p);
                if (p != 0)
                {
                    return;
                }
                y = t + dx + -1;
                // Each solved leaf starts with the identity permutation, with indices from one.
                for (ab = 0; ab < @do; ab++)
                {
                    m[y + ab] = ab + 1;
                }
                // Only the rightmost leaf inherits the caller's extra column; all other right
                // subproblems are one column wider because the next centre joins them.
                if (q == cx)
                {
                    @is = b;
                }
                else
                {
                    @is = 1;
                }
                @in = @if + @is;
                GenericLapackRoutines<A>.O(MatrixTriangle.Upper, @is, @if, @in, @if, cb, c.From(im), e.From(im), i.From(im, im), f.From(im, im), f.From(im, im), n, out p);
                if (p != 0)
                {
                    return;
                }
                y = t + s + 1;
                for (ab = 0; ab < @if; ab++)
                {
                    m[y + ab - 1] = ab + 1;
                }
            }
            //Now conquer each subproblem bottom-up.
            for (by = hi; by >= 1; by--)
            {
                // Find the first node lf and last node ll on
                // the current level lvl.
                if (by == 1)
                {
                    ap = 1;
                    @as = 1;
                }
                else
                {
                    // Level by of the tree holds nodes 2^(by-1) to 2^by-1.
                    ap = (int)System.Math.Pow(2, by - 1);
                    @as = ap * 2 - 1;
                }
                for (q = ap; q <= @as; q++)
                {
                    w = q - 1;
                    s = m[x + w] - 1;
                    @do = m[da + w];
                    @if = m[db + w];
                    dx = s - @do;
                    if (b != 0 || q != @as)
                    {
                        @is = 1;
                    }
                    else
                    {
                        @is = b;
                    }
                    u = t + dx - 1;
                    // The centre diagonal and off-diagonal values are passed by reference because
                    // merging overwrites them.
                    kd = c[s];
                    kl = e[s];
                    GenericLapackRoutines<A>.DLASD1(@do, @if, @is, c.From(dx), ref kd, ref kl, f.From(dx, dx), i.From(dx, dx), m.From(u), m.From(z), n, out p);
                    if (p != 0)
                    {
                        return;
                    }
                }
            }
        }
    }
}
