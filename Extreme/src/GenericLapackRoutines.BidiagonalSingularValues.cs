using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The bidiagonal singular value routines that the divide and conquer (GenericLapackRoutines.BidiagonalDivideAndConquer, GenericLapackRoutines.BidiagonalMerge) calls:
    /// the QR iteration DBDSQR, the secular equation DLASD4/DLASD5 and the merge DLASD1 with
    /// DLASD2 and DLASD3, in the form of the double ones (LapackRoutines.BidiagonalSingularValues).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DBDSQR: the singular value decomposition B = Q S P' of the n by n upper (uplo Upper)
        /// or lower bidiagonal matrix B with diagonal d and off-diagonal e, by implicit zero-shift
        /// and shifted QR; the singular values come back in d in decreasing order, and vt (ncvt
        /// columns) becomes P' vt, u (nru rows) u Q and c (ncc columns) Q' c. work holds 4 n
        /// entries. info &gt; 0 counts the off-diagonal entries that did not converge.
        /// </summary>
        public static void DBDSQR(MatrixTriangle uplo, int n, int ncvt, int nru, int ncc, Array1D<A> d, Array1D<A> e, Array2D<A> vt, Array2D<A> u, Array2D<A> c, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            A hndrth = Operations<A>.FromDouble(0.01), ten = Operations<A>.FromInt32(10), hndrd = Operations<A>.FromInt32(100), meigth = Operations<A>.Negate(Operations<A>.FromDouble(0.125));
            const int maxitr = 6;
            info = 0;
            bool lower = uplo == MatrixTriangle.Lower;
            if (uplo != MatrixTriangle.Upper && !lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (ncvt < 0)
                info = -3;
            else if (nru < 0)
                info = -4;
            else if (ncc < 0)
                info = -5;
            else if (vt.LeadingDimension < 1 || (ncvt > 0 && vt.LeadingDimension < Math.Max(1, n)))
                info = -9;
            else if (u.LeadingDimension < Math.Max(1, nru))
                info = -11;
            else if (c.LeadingDimension < 1 || (ncc > 0 && c.LeadingDimension < Math.Max(1, n)))
                info = -13;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DBDSQR", -info);
                return;
            }
            if (n == 0) return;
            var ops = CoreImplementations<A>.Blas;
            int i, ll = 0, lll, m, isub, iter, maxit, oldll, oldm, idir = 0;
                A cs, sn, r, smax, smin, sminl = zero, sminoa, mu, thresh, tol, tolmul, eps, unfl, abss, abse, sigmn, sigmx, sinr, cosr, sinl, cosl, shift, sll, h, f, g, oldcs, oldsn;

            if (n == 1) goto Positive;

            int nm1 = n - 1;
            int nm12 = nm1 + nm1;
            int nm13 = nm12 + nm1;

            eps = DLAMCH('E');
            unfl = DLAMCH('S');

            // A lower bidiagonal matrix is rotated to upper form from the left.
            if (lower)
            {
                for (i = 1; i <= n - 1; i++)
                {
                    V(d[i - 1], e[i - 1], out cs, out sn, out r);
                    d[i - 1] = r;
                    e[i - 1] = mul(sn, d[i]);
                    d[i] = mul(cs, d[i]);
                    work[i - 1] = cs;
                    work[nm1 + i - 1] = sn;
                }
                if (nru > 0) O(MatrixOperationSide.Right, 'V', 'F', nru, n, work, work.From(n - 1), u);
                if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'F', n, ncc, work, work.From(n - 1), c);
            }

            // The tolerance for singular values to relative accuracy.
            tolmul = Operations<A>.Max(ten, Operations<A>.Min(hndrd, Operations<A>.Pow(eps, meigth)));
            tol = mul(tolmul, eps);

            // Approximate largest and smallest singular values.
            smax = zero;
            for (i = 1; i <= n; i++) smax = Operations<A>.Max(smax, Operations<A>.Abs(d[i - 1]));
            for (i = 1; i <= n - 1; i++) smax = Operations<A>.Max(smax, Operations<A>.Abs(e[i - 1]));
            sminoa = Operations<A>.Abs(d[0]);
            if (Operations<A>.NotEqualTo(sminoa, zero))
            {
                mu = sminoa;
                for (i = 2; i <= n; i++)
                {
                    mu = mul(Operations<A>.Abs(d[i - 1]), div(mu, add(mu, Operations<A>.Abs(e[i - 2]))));
                    sminoa = Operations<A>.Min(sminoa, mu);
                    if (Operations<A>.EqualTo(sminoa, zero)) break;
                }
            }
            sminoa = div(sminoa, Operations<A>.Sqrt(Operations<A>.FromInt32(n)));
            thresh = Operations<A>.Max(mul(tol, sminoa), mul(Operations<A>.FromInt32(maxitr * n * n), unfl));

            // maxit bounds the passes through the inner loop.
            maxit = maxitr * n * n;
            iter = 0;
            oldll = -1;
            oldm = -1;
            // m points to the last entry of the unconverged part.
            m = n;

        MainLoop:
            if (m <= 1) goto Positive;
            if (iter > maxit) goto Failure;

            // Find the diagonal block to work on.
            smax = Operations<A>.Abs(d[m - 1]);
            smin = smax;
            bool split = false;
            for (lll = 1; lll <= m - 1; lll++)
            {
                ll = m - lll;
                abss = Operations<A>.Abs(d[ll - 1]);
                abse = Operations<A>.Abs(e[ll - 1]);
                if (le(abse, thresh))
                {
                    split = true;
                    break;
                }
                smin = Operations<A>.Min(smin, abss);
                smax = Operations<A>.Max(smax, Operations<A>.Max(abss, abse));
            }
            if (split)
            {
                e[ll - 1] = zero;
                // The matrix splits since e(ll) = 0.
                if (ll == m - 1)
                {
                    // The bottom singular value converged.
                    m = m - 1;
                    goto MainLoop;
                }
            }
            else
                ll = 0;
            ll = ll + 1;

            // e(ll) .. e(m-1) are nonzero, e(ll-1) is zero.
            if (ll == m - 1)
            {
                // A 2 by 2 block.
                V(d[m - 2], e[m - 2], d[m - 1], out sigmn, out sigmx, out sinr, out cosr, out sinl, out cosl);
                d[m - 2] = sigmx;
                e[m - 2] = zero;
                d[m - 1] = sigmn;
                if (ncvt > 0) ops.Rotate(ncvt, vt.Row(m - 2), vt.Row(m - 1), cosr, sinr);
                if (nru > 0) ops.Rotate(nru, u.Column(m - 2), u.Column(m - 1), cosl, sinl);
                if (ncc > 0) ops.Rotate(ncc, c.Row(m - 2), c.Row(m - 1), cosl, sinl);
                m = m - 2;
                goto MainLoop;
            }

            // On a new submatrix, chase the bulge from the larger end diagonal entry towards the
            // smaller one.
            if (ll > oldm || m < oldll)
            {
                if (ge(Operations<A>.Abs(d[ll - 1]), Operations<A>.Abs(d[m - 1])))
                    idir = 1;
                else
                    idir = 2;
            }

            // Convergence tests.
            if (idir == 1)
            {
                // Forward: first the standard test at the bottom.
                if (le(Operations<A>.Abs(e[m - 2]), mul(Operations<A>.Abs(tol), Operations<A>.Abs(d[m - 1]))))
                {
                    e[m - 2] = zero;
                    goto MainLoop;
                }
                mu = Operations<A>.Abs(d[ll - 1]);
                sminl = mu;
                for (lll = ll; lll <= m - 1; lll++)
                {
                    if (le(Operations<A>.Abs(e[lll - 1]), mul(tol, mu)))
                    {
                        e[lll - 1] = zero;
                        goto MainLoop;
                    }
                    mu = mul(Operations<A>.Abs(d[lll]), div(mu, add(mu, Operations<A>.Abs(e[lll - 1]))));
                    sminl = Operations<A>.Min(sminl, mu);
                }
            }
            else
            {
                // Backward: first the standard test at the top.
                if (le(Operations<A>.Abs(e[ll - 1]), mul(Operations<A>.Abs(tol), Operations<A>.Abs(d[ll - 1]))))
                {
                    e[ll - 1] = zero;
                    goto MainLoop;
                }
                mu = Operations<A>.Abs(d[m - 1]);
                sminl = mu;
                for (lll = m - 1; lll >= ll; lll--)
                {
                    if (le(Operations<A>.Abs(e[lll - 1]), mul(tol, mu)))
                    {
                        e[lll - 1] = zero;
                        goto MainLoop;
                    }
                    mu = mul(Operations<A>.Abs(d[lll - 1]), div(mu, add(mu, Operations<A>.Abs(e[lll - 1]))));
                    sminl = Operations<A>.Min(sminl, mu);
                }
            }
            oldll = ll;
            oldm = m;

            // The shift: zero where shifting would ruin relative accuracy.
            if (le(mul(mul(Operations<A>.FromInt32(n), tol), div(sminl, smax)), Operations<A>.Max(eps, mul(hndrth, tol))))
                shift = zero;
            else
            {
                // From the 2 by 2 block at the end.
                if (idir == 1)
                {
                    sll = Operations<A>.Abs(d[ll - 1]);
                    DLAS2(d[m - 2], e[m - 2], d[m - 1], out shift, out r);
                }
                else
                {
                    sll = Operations<A>.Abs(d[m - 1]);
                    DLAS2(d[ll - 1], e[ll - 1], d[ll], out shift, out r);
                }
                // A negligible shift is set to zero.
                if (gt(sll, zero))
                {
                    if (lt(mul(div(shift, sll), div(shift, sll)), eps)) shift = zero;
                }
            }

            iter = iter + m - ll;

            if (Operations<A>.EqualTo(shift, zero))
            {
                if (idir == 1)
                {
                    // Zero-shift QR, chasing the bulge from top to bottom.
                    cs = one;
                    oldcs = one;
                    oldsn = zero;
                    for (i = ll; i <= m - 1; i++)
                    {
                        V(mul(d[i - 1], cs), e[i - 1], out cs, out sn, out r);
                        if (i > ll) e[i - 2] = mul(oldsn, r);
                        V(mul(oldcs, r), mul(d[i], sn), out oldcs, out oldsn, out A di);
                        d[i - 1] = di;
                        work[i - ll] = cs;
                        work[i - ll + nm1] = sn;
                        work[i - ll + nm12] = oldcs;
                        work[i - ll + nm13] = oldsn;
                    }
                    h = mul(d[m - 1], cs);
                    d[m - 1] = mul(h, oldcs);
                    e[m - 2] = mul(h, oldsn);
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncvt, work, work.From(n - 1), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'F', nru, m - ll + 1, work.From(nm12), work.From(nm13), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncc, work.From(nm12), work.From(nm13), c.From(ll - 1, 0));
                    if (le(Operations<A>.Abs(e[m - 2]), thresh)) e[m - 2] = zero;
                }
                else
                {
                    // Zero-shift QR, chasing the bulge from bottom to top.
                    cs = one;
                    oldcs = one;
                    oldsn = zero;
                    for (i = m; i >= ll + 1; i--)
                    {
                        V(mul(d[i - 1], cs), e[i - 2], out cs, out sn, out r);
                        if (i < m) e[i - 1] = mul(oldsn, r);
                        V(mul(oldcs, r), mul(d[i - 2], sn), out oldcs, out oldsn, out A di);
                        d[i - 1] = di;
                        work[i - ll - 1] = cs;
                        work[i - ll - 1 + nm1] = Operations<A>.Negate(sn);
                        work[i - ll - 1 + nm12] = oldcs;
                        work[i - ll - 1 + nm13] = Operations<A>.Negate(oldsn);
                    }
                    h = mul(d[ll - 1], cs);
                    d[ll - 1] = mul(h, oldcs);
                    e[ll - 1] = mul(h, oldsn);
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncvt, work.From(nm12), work.From(nm13), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'B', nru, m - ll + 1, work, work.From(n - 1), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncc, work, work.From(n - 1), c.From(ll - 1, 0));
                    if (le(Operations<A>.Abs(e[ll - 1]), thresh)) e[ll - 1] = zero;
                }
            }
            else
            {
                if (idir == 1)
                {
                    // Shifted QR, chasing the bulge from top to bottom.
                    f = mul(sub(Operations<A>.Abs(d[ll - 1]), shift), add(ManagedLapack.CopySign<A>(one, d[ll - 1]), div(shift, d[ll - 1])));
                    g = e[ll - 1];
                    for (i = ll; i <= m - 1; i++)
                    {
                        V(f, g, out cosr, out sinr, out r);
                        if (i > ll) e[i - 2] = r;
                        f = add(mul(cosr, d[i - 1]), mul(sinr, e[i - 1]));
                        e[i - 1] = sub(mul(cosr, e[i - 1]), mul(sinr, d[i - 1]));
                        g = mul(sinr, d[i]);
                        d[i] = mul(cosr, d[i]);
                        V(f, g, out cosl, out sinl, out r);
                        d[i - 1] = r;
                        f = add(mul(cosl, e[i - 1]), mul(sinl, d[i]));
                        d[i] = sub(mul(cosl, d[i]), mul(sinl, e[i - 1]));
                        if (i < m - 1)
                        {
                            g = mul(sinl, e[i]);
                            e[i] = mul(cosl, e[i]);
                        }
                        work[i - ll] = cosr;
                        work[i - ll + nm1] = sinr;
                        work[i - ll + nm12] = cosl;
                        work[i - ll + nm13] = sinl;
                    }
                    e[m - 2] = f;
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncvt, work, work.From(n - 1), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'F', nru, m - ll + 1, work.From(nm12), work.From(nm13), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncc, work.From(nm12), work.From(nm13), c.From(ll - 1, 0));
                    if (le(Operations<A>.Abs(e[m - 2]), thresh)) e[m - 2] = zero;
                }
                else
                {
                    // Shifted QR, chasing the bulge from bottom to top.
                    f = mul(sub(Operations<A>.Abs(d[m - 1]), shift), add(ManagedLapack.CopySign<A>(one, d[m - 1]), div(shift, d[m - 1])));
                    g = e[m - 2];
                    for (i = m; i >= ll + 1; i--)
                    {
                        V(f, g, out cosr, out sinr, out r);
                        if (i < m) e[i - 1] = r;
                        f = add(mul(cosr, d[i - 1]), mul(sinr, e[i - 2]));
                        e[i - 2] = sub(mul(cosr, e[i - 2]), mul(sinr, d[i - 1]));
                        g = mul(sinr, d[i - 2]);
                        d[i - 2] = mul(cosr, d[i - 2]);
                        V(f, g, out cosl, out sinl, out r);
                        d[i - 1] = r;
                        f = add(mul(cosl, e[i - 2]), mul(sinl, d[i - 2]));
                        d[i - 2] = sub(mul(cosl, d[i - 2]), mul(sinl, e[i - 2]));
                        if (i > ll + 1)
                        {
                            g = mul(sinl, e[i - 3]);
                            e[i - 3] = mul(cosl, e[i - 3]);
                        }
                        work[i - ll - 1] = cosr;
                        work[i - ll - 1 + nm1] = Operations<A>.Negate(sinr);
                        work[i - ll - 1 + nm12] = cosl;
                        work[i - ll - 1 + nm13] = Operations<A>.Negate(sinl);
                    }
                    e[ll - 1] = f;
                    if (le(Operations<A>.Abs(e[ll - 1]), thresh)) e[ll - 1] = zero;
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncvt, work.From(nm12), work.From(nm13), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'B', nru, m - ll + 1, work, work.From(n - 1), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncc, work, work.From(n - 1), c.From(ll - 1, 0));
                }
            }
            goto MainLoop;

        Positive:
            // All singular values converged: make them positive.
            for (i = 1; i <= n; i++)
            {
                if (lt(d[i - 1], zero))
                {
                    d[i - 1] = Operations<A>.Negate(d[i - 1]);
                    if (ncvt > 0) ops.MultiplyInPlace(ncvt, Operations<A>.Negate(one), vt.Row(i - 1));
                }
            }
            // Sort into decreasing order, one transposition per singular vector.
            for (i = 1; i <= n - 1; i++)
            {
                isub = 1;
                smin = d[0];
                for (int j = 2; j <= n + 1 - i; j++)
                {
                    if (le(d[j - 1], smin))
                    {
                        isub = j;
                        smin = d[j - 1];
                    }
                }
                if (isub != n + 1 - i)
                {
                    d[isub - 1] = d[n - i];
                    d[n - i] = smin;
                    if (ncvt > 0) ops.Swap(ncvt, vt.Row(isub - 1), vt.Row(n - i));
                    if (nru > 0) ops.Swap(nru, u.Column(isub - 1), u.Column(n - i));
                    if (ncc > 0) ops.Swap(ncc, c.Row(isub - 1), c.Row(n - i));
                }
            }
            return;

        Failure:
            // The iteration count was exceeded.
            info = 0;
            for (i = 1; i <= n - 1; i++)
                if (Operations<A>.NotEqualTo(e[i - 1], zero)) info = info + 1;
        }

        /// <summary>
        /// DLASD5: the i-th (one-based) square root sigma of the two-pole secular equation
        /// 1 + rho * sum(z(j)^2 / ((d(j) - sigma)(d(j) + sigma))) = 0 with 0 &lt;= d(1) &lt; d(2);
        /// delta(j) returns d(j) - sigma and work(j) d(j) + sigma.
        /// </summary>
        public static void DLASD5(int i, Array1D<A> d, Array1D<A> z, Array1D<A> delta, A rho, out A dsigma, Array1D<A> work)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            A b, c, tau, w;
            A del = sub(d[1], d[0]);
            A delsq = mul(del, add(d[1], d[0]));
            if (i == 1)
            {
                w = add(one, div(mul(mul(Operations<A>.FromInt32(4), rho), sub(div(mul(z[1], z[1]), add(d[0], mul(Operations<A>.FromInt32(3), d[1]))), div(mul(z[0], z[0]), add(mul(Operations<A>.FromInt32(3), d[0]), d[1])))), del));
                if (gt(w, zero))
                {
                    b = add(delsq, mul(rho, add(mul(z[0], z[0]), mul(z[1], z[1]))));
                    c = mul(mul(mul(rho, z[0]), z[0]), delsq);
                    // tau is first dsigma^2 - d(1)^2, then dsigma - d(1).
                    tau = div(mul(two, c), add(b, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(b, b), mul(Operations<A>.FromInt32(4), c))))));
                    tau = div(tau, add(d[0], Operations<A>.Sqrt(add(mul(d[0], d[0]), tau))));
                    dsigma = add(d[0], tau);
                    delta[0] = Operations<A>.Negate(tau);
                    delta[1] = sub(del, tau);
                    work[0] = add(mul(two, d[0]), tau);
                    work[1] = add(add(d[0], tau), d[1]);
                }
                else
                {
                    b = add(Operations<A>.Negate(delsq), mul(rho, add(mul(z[0], z[0]), mul(z[1], z[1]))));
                    c = mul(mul(mul(rho, z[1]), z[1]), delsq);
                    // tau is first dsigma^2 - d(2)^2, then dsigma - d(2).
                    if (gt(b, zero))
                        tau = div(mul(Operations<A>.Negate(two), c), add(b, Operations<A>.Sqrt(add(mul(b, b), mul(Operations<A>.FromInt32(4), c)))));
                    else
                        tau = div(sub(b, Operations<A>.Sqrt(add(mul(b, b), mul(Operations<A>.FromInt32(4), c)))), two);
                    tau = div(tau, add(d[1], Operations<A>.Sqrt(Operations<A>.Abs(add(mul(d[1], d[1]), tau)))));
                    dsigma = add(d[1], tau);
                    delta[0] = Operations<A>.Negate(add(del, tau));
                    delta[1] = Operations<A>.Negate(tau);
                    work[0] = add(add(d[0], tau), d[1]);
                    work[1] = add(mul(two, d[1]), tau);
                }
            }
            else
            {
                // i = 2.
                b = add(Operations<A>.Negate(delsq), mul(rho, add(mul(z[0], z[0]), mul(z[1], z[1]))));
                c = mul(mul(mul(rho, z[1]), z[1]), delsq);
                if (gt(b, zero))
                    tau = div(add(b, Operations<A>.Sqrt(add(mul(b, b), mul(Operations<A>.FromInt32(4), c)))), two);
                else
                    tau = div(mul(two, c), add(Operations<A>.Negate(b), Operations<A>.Sqrt(add(mul(b, b), mul(Operations<A>.FromInt32(4), c)))));
                tau = div(tau, add(d[1], Operations<A>.Sqrt(add(mul(d[1], d[1]), tau))));
                dsigma = add(d[1], tau);
                delta[0] = Operations<A>.Negate(add(del, tau));
                delta[1] = Operations<A>.Negate(tau);
                work[0] = add(add(d[0], tau), d[1]);
                work[1] = add(mul(two, d[1]), tau);
            }
        }

        /// <summary>
        /// DLASD4: the i-th (one-based) square root sigma of the secular equation
        /// 1 + rho * sum(z(j)^2 / ((d(j) - sigma)(d(j) + sigma))) = 0 for 0 &lt;= d ascending,
        /// rho &gt; 0 and norm(z) = 1; delta(j) returns d(j) - sigma and work(j) d(j) + sigma,
        /// both accurate. info = 1 when 400 iterations did not converge.
        /// </summary>
        public static void DLASD4(int n, int i, Array1D<A> d, Array1D<A> z, Array1D<A> delta, A rho, out A sigma, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            const int maxit = 400;
            info = 0;
            if (n == 1)
            {
                // Then i = 1.
                sigma = Operations<A>.Sqrt(add(mul(d[0], d[0]), mul(mul(rho, z[0]), z[0])));
                delta[0] = one;
                work[0] = one;
                return;
            }
            if (n == 2)
            {
                DLASD5(i, d, z, delta, rho, out sigma, work);
                return;
            }

            A eps = DLAMCH('E');
            A rhoinv = div(one, rho);
            A tau2 = zero;
            A a, b, c, w, tau, temp, temp1, temp2, psi, dpsi, phi, dphi, erretm, eta, dw, prew, delsq, dtnsq, dtnsq1;
            int niter, iter;

            if (i == n)
            {
                // The case i = n.
                int ii = n - 1;
                niter = 1;

                // Initial guess.
                temp = div(rho, two);
                temp1 = div(temp, add(d[n - 1], Operations<A>.Sqrt(add(mul(d[n - 1], d[n - 1]), temp))));
                for (int j = 0; j < n; j++)
                {
                    work[j] = add(add(d[j], d[n - 1]), temp1);
                    delta[j] = sub(sub(d[j], d[n - 1]), temp1);
                }
                psi = zero;
                for (int j = 0; j < n - 2; j++)
                    psi = add(psi, div(mul(z[j], z[j]), mul(delta[j], work[j])));
                c = add(rhoinv, psi);
                w = add(add(c, div(mul(z[ii - 1], z[ii - 1]), mul(delta[ii - 1], work[ii - 1]))), div(mul(z[n - 1], z[n - 1]), mul(delta[n - 1], work[n - 1])));

                if (le(w, zero))
                {
                    temp1 = Operations<A>.Sqrt(add(mul(d[n - 1], d[n - 1]), rho));
                        temp = add(div(mul(z[n - 2], z[n - 2]), mul(add(d[n - 2], temp1), add(sub(d[n - 1], d[n - 2]), div(rho, add(d[n - 1], temp1))))), div(mul(z[n - 1], z[n - 1]), rho));
                    // tau2 approximates sigma_n^2 - d(n)^2.
                    if (le(c, temp))
                        tau = rho;
                    else
                    {
                        delsq = mul(sub(d[n - 1], d[n - 2]), add(d[n - 1], d[n - 2]));
                        a = add(add(mul(Operations<A>.Negate(c), delsq), mul(z[n - 2], z[n - 2])), mul(z[n - 1], z[n - 1]));
                        b = mul(mul(z[n - 1], z[n - 1]), delsq);
                        if (lt(a, zero))
                            tau2 = div(mul(two, b), sub(Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))), a));
                        else
                            tau2 = div(add(a, Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))), mul(two, c));
                        tau = div(tau2, add(d[n - 1], Operations<A>.Sqrt(add(mul(d[n - 1], d[n - 1]), tau2))));
                    }
                }
                else
                {
                    delsq = mul(sub(d[n - 1], d[n - 2]), add(d[n - 1], d[n - 2]));
                    a = add(add(mul(Operations<A>.Negate(c), delsq), mul(z[n - 2], z[n - 2])), mul(z[n - 1], z[n - 1]));
                    b = mul(mul(z[n - 1], z[n - 1]), delsq);
                    if (lt(a, zero))
                        tau2 = div(mul(two, b), sub(Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))), a));
                    else
                        tau2 = div(add(a, Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))), mul(two, c));
                    tau = div(tau2, add(d[n - 1], Operations<A>.Sqrt(add(mul(d[n - 1], d[n - 1]), tau2))));
                }

                // tau approximates sigma_n - d(n).
                sigma = add(d[n - 1], tau);
                for (int j = 0; j < n; j++)
                {
                    delta[j] = sub(sub(d[j], d[n - 1]), tau);
                    work[j] = add(add(d[j], d[n - 1]), tau);
                }
                SingularLastRootTerms(n, ii, z, delta, work, rhoinv, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Test for convergence.
                if (le(Operations<A>.Abs(w), mul(eps, erretm))) return;

                // Calculate the new step.
                niter = niter + 1;
                dtnsq1 = mul(work[n - 2], delta[n - 2]);
                dtnsq = mul(work[n - 1], delta[n - 1]);
                c = sub(sub(w, mul(dtnsq1, dpsi)), mul(dtnsq, dphi));
                a = sub(mul(add(dtnsq, dtnsq1), w), mul(mul(dtnsq, dtnsq1), add(dpsi, dphi)));
                b = mul(mul(dtnsq, dtnsq1), w);
                if (lt(c, zero)) c = Operations<A>.Abs(c);
                if (Operations<A>.EqualTo(c, zero))
                    eta = sub(rho, mul(sigma, sigma));
                else if (ge(a, zero))
                    eta = div(add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                else
                    eta = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (gt(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), add(dpsi, dphi));
                temp = sub(eta, dtnsq);
                if (gt(temp, rho)) eta = add(rho, dtnsq);
                eta = div(eta, add(sigma, Operations<A>.Sqrt(add(eta, mul(sigma, sigma)))));
                tau = add(tau, eta);
                sigma = add(sigma, eta);
                for (int j = 0; j < n; j++)
                {
                    delta[j] = sub(delta[j], eta);
                    work[j] = add(work[j], eta);
                }
                SingularLastRootTerms(n, ii, z, delta, work, rhoinv, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Main loop to update delta and work.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (le(Operations<A>.Abs(w), mul(eps, erretm))) return;

                    // Calculate the new step.
                    dtnsq1 = mul(work[n - 2], delta[n - 2]);
                    dtnsq = mul(work[n - 1], delta[n - 1]);
                    c = sub(sub(w, mul(dtnsq1, dpsi)), mul(dtnsq, dphi));
                    a = sub(mul(add(dtnsq, dtnsq1), w), mul(mul(dtnsq1, dtnsq), add(dpsi, dphi)));
                    b = mul(mul(dtnsq1, dtnsq), w);
                    if (ge(a, zero))
                        eta = div(add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                    else
                        eta = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                    if (gt(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), add(dpsi, dphi));
                    temp = sub(eta, dtnsq);
                    if (le(temp, zero)) eta = div(eta, two);
                    eta = div(eta, add(sigma, Operations<A>.Sqrt(add(eta, mul(sigma, sigma)))));
                    tau = add(tau, eta);
                    sigma = add(sigma, eta);
                    for (int j = 0; j < n; j++)
                    {
                        delta[j] = sub(delta[j], eta);
                        work[j] = add(work[j], eta);
                    }
                    SingularLastRootTerms(n, ii, z, delta, work, rhoinv, out psi, out dpsi, out phi, out dphi, out erretm, out w);
                }

                // Return with info = 1: no convergence after maxit iterations.
                info = 1;
                return;
            }

            // The case i &lt; n.
            niter = 1;
            int ip1 = i + 1;

            // Initial guess.
            delsq = mul(sub(d[ip1 - 1], d[i - 1]), add(d[ip1 - 1], d[i - 1]));
            A delsq2 = div(delsq, two);
            A sq2 = Operations<A>.Sqrt(div(add(mul(d[i - 1], d[i - 1]), mul(d[ip1 - 1], d[ip1 - 1])), two));
            temp = div(delsq2, add(d[i - 1], sq2));
            for (int j = 0; j < n; j++)
            {
                work[j] = add(add(d[j], d[i - 1]), temp);
                delta[j] = sub(sub(d[j], d[i - 1]), temp);
            }
            psi = zero;
            for (int j = 1; j <= i - 1; j++)
                psi = add(psi, div(mul(z[j - 1], z[j - 1]), mul(work[j - 1], delta[j - 1])));
            phi = zero;
            for (int j = n; j >= i + 2; j--)
                phi = add(phi, div(mul(z[j - 1], z[j - 1]), mul(work[j - 1], delta[j - 1])));
            c = add(add(rhoinv, psi), phi);
            w = add(add(c, div(mul(z[i - 1], z[i - 1]), mul(work[i - 1], delta[i - 1]))), div(mul(z[ip1 - 1], z[ip1 - 1]), mul(work[ip1 - 1], delta[ip1 - 1])));

            bool geomavg = false;
            bool orgati;
            int iiIndex;
            A sglb, sgub;
            if (gt(w, zero))
            {
                // d(i)^2 &lt; sigma_i^2 &lt; (d(i)^2 + d(i+1)^2) / 2: d(i) is the origin.
                orgati = true;
                iiIndex = i;
                sglb = zero;
                sgub = div(delsq2, add(d[i - 1], sq2));
                a = add(add(mul(c, delsq), mul(z[i - 1], z[i - 1])), mul(z[ip1 - 1], z[ip1 - 1]));
                b = mul(mul(z[i - 1], z[i - 1]), delsq);
                if (gt(a, zero))
                    tau2 = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                else
                    tau2 = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                // tau2 estimates sigma^2 - d(i)^2, tau then sigma - d(i).
                tau = div(tau2, add(d[i - 1], Operations<A>.Sqrt(add(mul(d[i - 1], d[i - 1]), tau2))));
                temp = Operations<A>.Sqrt(eps);
                if (le(d[i - 1], mul(temp, d[ip1 - 1])) && le(Operations<A>.Abs(z[i - 1]), temp) && gt(d[i - 1], zero))
                {
                    tau = Operations<A>.Min(mul(Operations<A>.FromInt32(10), d[i - 1]), sgub);
                    geomavg = true;
                }
            }
            else
            {
                // (d(i)^2 + d(i+1)^2) / 2 &lt;= sigma_i^2 &lt; d(i+1)^2: d(i+1) is the origin.
                orgati = false;
                iiIndex = ip1;
                sglb = div(Operations<A>.Negate(delsq2), add(d[iiIndex - 1], sq2));
                sgub = zero;
                a = sub(sub(mul(c, delsq), mul(z[i - 1], z[i - 1])), mul(z[ip1 - 1], z[ip1 - 1]));
                b = mul(mul(z[ip1 - 1], z[ip1 - 1]), delsq);
                if (lt(a, zero))
                    tau2 = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                else
                    tau2 = div(Operations<A>.Negate(add(a, Operations<A>.Sqrt(Operations<A>.Abs(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))))), mul(two, c));
                // tau2 estimates sigma^2 - d(i+1)^2, tau then sigma - d(i+1).
                tau = div(tau2, add(d[ip1 - 1], Operations<A>.Sqrt(Operations<A>.Abs(add(mul(d[ip1 - 1], d[ip1 - 1]), tau2)))));
            }

            int iiv = iiIndex;
            sigma = add(d[iiv - 1], tau);
            for (int j = 0; j < n; j++)
            {
                work[j] = add(add(d[j], d[iiv - 1]), tau);
                delta[j] = sub(sub(d[j], d[iiv - 1]), tau);
            }
            int iim1 = iiv - 1;
            int iip1 = iiv + 1;

            SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
            w = add(add(rhoinv, phi), psi);

            // w is the secular function with its ii-th term removed.
            bool swtch3 = false;
            if (orgati)
            {
                if (lt(w, zero)) swtch3 = true;
            }
            else
            {
                if (gt(w, zero)) swtch3 = true;
            }
            if (iiv == 1 || iiv == n) swtch3 = false;

            temp = div(z[iiv - 1], mul(work[iiv - 1], delta[iiv - 1]));
            dw = add(add(dpsi, dphi), mul(temp, temp));
            temp = mul(z[iiv - 1], temp);
            w = add(w, temp);
            erretm = add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp)));

            // Test for convergence.
            if (le(Operations<A>.Abs(w), mul(eps, erretm))) return;

            if (le(w, zero))
                sglb = Operations<A>.Max(sglb, tau);
            else
                sgub = Operations<A>.Min(sgub, tau);

            // Calculate the new step.
            niter = niter + 1;
            bool swtch = false;
            A[] zz = new A[3];
            A[] dd = new A[3];
            eta = SingularStep(n, i, iiv, orgati, swtch, ref swtch3, niter, d, z, delta, work, rhoinv, delsq, psi, ref dpsi, phi, ref dphi, dw, w, zz, dd, out info);
            if (info != 0) return;

            // eta should have the sign opposite to w; if roundoff says otherwise, take a Newton
            // step instead.
            if (ge(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), dw);
            eta = div(eta, add(sigma, Operations<A>.Sqrt(add(mul(sigma, sigma), eta))));
            temp = add(tau, eta);
            if (gt(temp, sgub) || lt(temp, sglb))
            {
                if (lt(w, zero))
                    eta = div(sub(sgub, tau), two);
                else
                    eta = div(sub(sglb, tau), two);
                if (geomavg)
                {
                    if (lt(w, zero))
                    {
                        if (gt(tau, zero)) eta = sub(Operations<A>.Sqrt(mul(sgub, tau)), tau);
                    }
                    else
                    {
                        if (gt(sglb, zero)) eta = sub(Operations<A>.Sqrt(mul(sglb, tau)), tau);
                    }
                }
            }

            prew = w;
            tau = add(tau, eta);
            sigma = add(sigma, eta);
            for (int j = 0; j < n; j++)
            {
                work[j] = add(work[j], eta);
                delta[j] = sub(delta[j], eta);
            }

            SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
            tau2 = mul(work[iiv - 1], delta[iiv - 1]);
            temp = div(z[iiv - 1], tau2);
            dw = add(add(dpsi, dphi), mul(temp, temp));
            temp = mul(z[iiv - 1], temp);
            w = add(add(add(rhoinv, phi), psi), temp);
            erretm = add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp)));

            if (orgati)
            {
                if (gt(Operations<A>.Negate(w), div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = true;
            }
            else
            {
                if (gt(w, div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = true;
            }

            // Main loop to update delta and work.
            iter = niter + 1;
            for (niter = iter; niter <= maxit; niter++)
            {
                // Test for convergence.
                if (le(Operations<A>.Abs(w), mul(eps, erretm))) return;

                if (le(w, zero))
                    sglb = Operations<A>.Max(sglb, tau);
                else
                    sgub = Operations<A>.Min(sgub, tau);

                // Calculate the new step.
                eta = SingularStep(n, i, iiv, orgati, swtch, ref swtch3, niter, d, z, delta, work, rhoinv, delsq, psi, ref dpsi, phi, ref dphi, dw, w, zz, dd, out info);
                if (info != 0) return;

                if (ge(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), dw);
                eta = div(eta, add(sigma, Operations<A>.Sqrt(add(mul(sigma, sigma), eta))));
                temp = add(tau, eta);
                if (gt(temp, sgub) || lt(temp, sglb))
                {
                    if (lt(w, zero))
                        eta = div(sub(sgub, tau), two);
                    else
                        eta = div(sub(sglb, tau), two);
                    if (geomavg)
                    {
                        if (lt(w, zero))
                        {
                            if (gt(tau, zero)) eta = sub(Operations<A>.Sqrt(mul(sgub, tau)), tau);
                        }
                        else
                        {
                            if (gt(sglb, zero)) eta = sub(Operations<A>.Sqrt(mul(sglb, tau)), tau);
                        }
                    }
                }

                tau = add(tau, eta);
                sigma = add(sigma, eta);
                for (int j = 0; j < n; j++)
                {
                    work[j] = add(work[j], eta);
                    delta[j] = sub(delta[j], eta);
                }
                prew = w;

                SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
                tau2 = mul(work[iiv - 1], delta[iiv - 1]);
                temp = div(z[iiv - 1], tau2);
                dw = add(add(dpsi, dphi), mul(temp, temp));
                temp = mul(z[iiv - 1], temp);
                w = add(add(add(rhoinv, phi), psi), temp);
                erretm = add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp)));
                if (gt(mul(w, prew), zero) && gt(Operations<A>.Abs(w), div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = !swtch;
            }

            // Return with info = 1: no convergence after maxit iterations.
            info = 1;
        }

        /// <summary>
        /// DLASD4's step for an inner root: the two-pole interpolation, or the three-pole one
        /// (DLAED6) when swtch3; a failing DLAED6 turns swtch3 off and falls back to two poles.
        /// Indices are one-based.
        /// </summary>
        private static A SingularStep(int n, int i, int ii, bool orgati, bool swtch, ref bool swtch3, int niter, Array1D<A> d, Array1D<A> z, Array1D<A> delta, Array1D<A> work, A rhoinv, A delsq, A psi, ref A dpsi, A phi, ref A dphi, A dw, A w, A[] zz, A[] dd, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            int ip1 = i + 1;
            int iim1 = ii - 1;
            int iip1 = ii + 1;
            A a, b, c, eta, temp, temp1;
            if (swtch3)
            {
                // Interpolation using the three most relevant poles.
                A dtiim = mul(work[iim1 - 1], delta[iim1 - 1]);
                A dtiip = mul(work[iip1 - 1], delta[iip1 - 1]);
                temp = add(add(rhoinv, psi), phi);
                if (swtch)
                {
                    c = sub(sub(temp, mul(dtiim, dpsi)), mul(dtiip, dphi));
                    zz[0] = mul(mul(dtiim, dtiim), dpsi);
                    zz[2] = mul(mul(dtiip, dtiip), dphi);
                }
                else if (orgati)
                {
                    temp1 = div(z[iim1 - 1], dtiim);
                    temp1 = mul(temp1, temp1);
                    c = sub(sub(temp, mul(dtiip, add(dpsi, dphi))), mul(mul(sub(d[iim1 - 1], d[iip1 - 1]), add(d[iim1 - 1], d[iip1 - 1])), temp1));
                    zz[0] = mul(z[iim1 - 1], z[iim1 - 1]);
                    if (lt(dpsi, temp1))
                        zz[2] = mul(mul(dtiip, dtiip), dphi);
                    else
                        zz[2] = mul(mul(dtiip, dtiip), add(sub(dpsi, temp1), dphi));
                }
                else
                {
                    temp1 = div(z[iip1 - 1], dtiip);
                    temp1 = mul(temp1, temp1);
                    c = sub(sub(temp, mul(dtiim, add(dpsi, dphi))), mul(mul(sub(d[iip1 - 1], d[iim1 - 1]), add(d[iim1 - 1], d[iip1 - 1])), temp1));
                    if (lt(dphi, temp1))
                        zz[0] = mul(mul(dtiim, dtiim), dpsi);
                    else
                        zz[0] = mul(mul(dtiim, dtiim), add(dpsi, sub(dphi, temp1)));
                    zz[2] = mul(z[iip1 - 1], z[iip1 - 1]);
                }
                zz[1] = mul(z[ii - 1], z[ii - 1]);
                dd[0] = dtiim;
                dd[1] = mul(delta[ii - 1], work[ii - 1]);
                dd[2] = dtiip;
                O(niter, orgati, c, new Array1D<A>(dd), new Array1D<A>(zz), w, out eta, out info);
                if (info == 0) return eta;
                // DLAED6 failed: switch back to two-pole interpolation.
                swtch3 = false;
                info = 0;
            }

            A dtipsq = mul(work[ip1 - 1], delta[ip1 - 1]);
            A dtisq = mul(work[i - 1], delta[i - 1]);
            if (!swtch)
            {
                if (orgati)
                    c = add(sub(w, mul(dtipsq, dw)), mul(mul(delsq, div(z[i - 1], dtisq)), div(z[i - 1], dtisq)));
                else
                    c = sub(sub(w, mul(dtisq, dw)), mul(mul(delsq, div(z[ip1 - 1], dtipsq)), div(z[ip1 - 1], dtipsq)));
            }
            else
            {
                temp = div(z[ii - 1], mul(work[ii - 1], delta[ii - 1]));
                if (orgati)
                    dpsi = add(dpsi, mul(temp, temp));
                else
                    dphi = add(dphi, mul(temp, temp));
                c = sub(sub(w, mul(dtisq, dpsi)), mul(dtipsq, dphi));
            }
            a = sub(mul(add(dtipsq, dtisq), w), mul(mul(dtipsq, dtisq), dw));
            b = mul(mul(dtipsq, dtisq), w);
            if (Operations<A>.EqualTo(c, zero))
            {
                if (Operations<A>.EqualTo(a, zero))
                {
                    if (!swtch)
                    {
                        if (orgati)
                            a = add(mul(z[i - 1], z[i - 1]), mul(mul(dtipsq, dtipsq), add(dpsi, dphi)));
                        else
                            a = add(mul(z[ip1 - 1], z[ip1 - 1]), mul(mul(dtisq, dtisq), add(dpsi, dphi)));
                    }
                    else
                        a = add(mul(mul(dtisq, dtisq), dpsi), mul(mul(dtipsq, dtipsq), dphi));
                }
                eta = div(b, a);
            }
            else if (le(a, zero))
                eta = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
            else
                eta = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
            return eta;
        }

        /// <summary>DLASD4's sums for the last root (poles 1..ii and pole n).</summary>
        private static void SingularLastRootTerms(int n, int ii, Array1D<A> z, Array1D<A> delta, Array1D<A> work, A rhoinv, out A psi, out A dpsi, out A phi, out A dphi, out A erretm, out A w)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            dpsi = zero;
            psi = zero;
            erretm = zero;
            for (int j = 0; j < ii; j++)
            {
                A t = div(z[j], mul(delta[j], work[j]));
                psi = add(psi, mul(z[j], t));
                dpsi = add(dpsi, mul(t, t));
                erretm = add(erretm, psi);
            }
            erretm = Operations<A>.Abs(erretm);
            A temp = div(z[n - 1], mul(work[n - 1], delta[n - 1]));
            phi = mul(z[n - 1], temp);
            dphi = mul(temp, temp);
            erretm = add(sub(add(mul(Operations<A>.FromInt32(8), sub(Operations<A>.Negate(phi), psi)), erretm), phi), rhoinv);
            w = add(add(rhoinv, phi), psi);
        }

        /// <summary>DLASD4's sums for an inner root (poles 1..iim1 and iip1..n).</summary>
        private static void SingularInnerRootTerms(int n, int iim1, int iip1, Array1D<A> z, Array1D<A> delta, Array1D<A> work, out A psi, out A dpsi, out A phi, out A dphi, out A erretm)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            dpsi = zero;
            psi = zero;
            erretm = zero;
            for (int j = 1; j <= iim1; j++)
            {
                A t = div(z[j - 1], mul(work[j - 1], delta[j - 1]));
                psi = add(psi, mul(z[j - 1], t));
                dpsi = add(dpsi, mul(t, t));
                erretm = add(erretm, psi);
            }
            erretm = Operations<A>.Abs(erretm);
            dphi = zero;
            phi = zero;
            for (int j = n; j >= iip1; j--)
            {
                A t = div(z[j - 1], mul(work[j - 1], delta[j - 1]));
                phi = add(phi, mul(z[j - 1], t));
                dphi = add(dphi, mul(t, t));
                erretm = add(erretm, phi);
            }
        }

        /// <summary>
        /// DLASD1: merges two solved halves (nl and nr rows, with the row alpha, beta between
        /// them, sqre 0 or 1 extra column) of the bidiagonal SVD in the divide and conquer:
        /// scales, deflates (DLASD2), solves the secular equation and updates the singular
        /// vectors u (n by n) and vt (m by m) (DLASD3), and returns in idxq the permutation that
        /// sorts d in ascending order. iwork and work are scratch.
        /// </summary>
        public static void DLASD1(int nl, int nr, int sqre, Array1D<A> d, ref A alpha, ref A beta, Array2D<A> u, Array2D<A> vt, Array1D<int> idxq, Array1D<int> iwork, Array1D<A> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (nl < 1)
                info = -1;
            else if (nr < 1)
                info = -2;
            else if (sqre < 0 || sqre > 1)
                info = -3;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD1", -info);
                return;
            }
            int n = nl + nr + 1;
            int m = n + sqre;

            // Offsets of the arrays DLASD2 and DLASD3 use in work and iwork.
            int ldu2 = n;
            int ldvt2 = m;
            int iz = 0;
            int isigma = iz + m;
            int iu2 = isigma + n;
            int ivt2 = iu2 + ldu2 * n;
            int iq = ivt2 + ldvt2 * m;
            int idx = 0;
            int idxc = idx + n;
            int coltyp = idxc + n;
            int idxp = coltyp + n;

            // Scale.
            A orgnrm = Operations<A>.Max(Operations<A>.Abs(alpha), Operations<A>.Abs(beta));
            d[nl] = zero;
            for (int i = 0; i < n; i++)
                if (gt(Operations<A>.Abs(d[i]), orgnrm)) orgnrm = Operations<A>.Abs(d[i]);
            O('G', 0, 0, orgnrm, one, n, 1, d.AsArray2DFrom(0, n), out info);
            alpha = div(alpha, orgnrm);
            beta = div(beta, orgnrm);

            // Deflate singular values.
                DLASD2(nl, nr, sqre, out int k, d, work.From(iz), alpha, beta, u, vt, work.From(isigma), work.AsArray2DFrom(iu2, ldu2), work.AsArray2DFrom(ivt2, ldvt2), iwork.From(idxp), iwork.From(idx), iwork.From(idxc), idxq, iwork.From(coltyp), out info);

            // Solve the secular equation and update the singular vectors.
                DLASD3(nl, nr, sqre, k, d, work.AsArray2DFrom(iq, k), work.From(isigma), u, work.AsArray2DFrom(iu2, ldu2), vt, work.AsArray2DFrom(ivt2, ldvt2), iwork.From(idxc), iwork.From(coltyp), work.From(iz), out info);
            if (info != 0) return;

            // Unscale.
            O('G', 0, 0, one, orgnrm, n, 1, d.AsArray2DFrom(0, n), out info);

            // The permutation that sorts d.
            DLAMRG(k, n - k, d, 1, -1, idxq);
        }

        /// <summary>
        /// DLASD2: the deflation of DLASD1: forms the z vector from the row (alpha, beta) and
        /// the last and first rows of vt, sorts the singular values, and moves those with a
        /// negligible z entry or close to a neighbour (after a rotation of u and vt) to the end.
        /// k returns the number left for the secular equation (dsigma, z); u2 and vt2 get the
        /// vectors grouped by column type (coltyp returns the four counts) for DLASD3.
        /// </summary>
        public static void DLASD2(int nl, int nr, int sqre, out int k, Array1D<A> d, Array1D<A> z, A alpha, A beta, Array2D<A> u, Array2D<A> vt, Array1D<A> dsigma, Array2D<A> u2, Array2D<A> vt2, Array1D<int> idxp, Array1D<int> idx, Array1D<int> idxc, Array1D<int> idxq, Array1D<int> coltyp, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            k = 0;
            info = 0;
            if (nl < 1)
                info = -1;
            else if (nr < 1)
                info = -2;
            else if (sqre != 1 && sqre != 0)
                info = -3;
            int n = nl + nr + 1;
            int m = n + sqre;
            if (info == 0)
            {
                if (u.LeadingDimension < n)
                    info = -10;
                else if (vt.LeadingDimension < m)
                    info = -12;
                else if (u2.LeadingDimension < n)
                    info = -15;
                else if (vt2.LeadingDimension < m)
                    info = -17;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD2", -info);
                return;
            }
            var ops = CoreImplementations<A>.Blas;
            int nlp1 = nl + 1;
            int nlp2 = nl + 2;
            int[] ctot = new int[4];
            int[] psm = new int[4];
            A c = one, s = zero, tau;
            int jprev = 0, j, idxj, idxjp;

            // The first part of z, shifting the singular values of the first part one position
            // back. Indices below are one-based.
            A z1 = mul(alpha, vt[nlp1 - 1, nlp1 - 1]);
            z[0] = z1;
            for (int i = nl; i >= 1; i--)
            {
                z[i] = mul(alpha, vt[i - 1, nlp1 - 1]);
                d[i] = d[i - 1];
                idxq[i] = idxq[i - 1] + 1;
            }
            // The second part of z.
            for (int i = nlp2; i <= m; i++)
                z[i - 1] = mul(beta, vt[i - 1, nlp2 - 1]);

            // Reference arrays.
            for (int i = 2; i <= nlp1; i++)
                coltyp[i - 1] = 1;
            for (int i = nlp2; i <= n; i++)
                coltyp[i - 1] = 2;

            // Sort the singular values into increasing order.
            for (int i = nlp2; i <= n; i++)
                idxq[i - 1] = idxq[i - 1] + nlp1;
            // dsigma, idxc and the first column of u2 serve as storage.
            for (int i = 2; i <= n; i++)
            {
                dsigma[i - 1] = d[idxq[i - 1] - 1];
                u2[i - 1, 0] = z[idxq[i - 1] - 1];
                idxc[i - 1] = coltyp[idxq[i - 1] - 1];
            }
            DLAMRG(nl, nr, dsigma.From(1), 1, 1, idx.From(1));
            for (int i = 2; i <= n; i++)
            {
                int idxi = 1 + idx[i - 1];
                d[i - 1] = dsigma[idxi - 1];
                z[i - 1] = u2[idxi - 1, 0];
                coltyp[i - 1] = idxc[idxi - 1];
            }

            // The deflation tolerance.
            A eps = DLAMCH('E');
            A tol = Operations<A>.Max(Operations<A>.Abs(alpha), Operations<A>.Abs(beta));
            tol = mul(mul(Operations<A>.FromInt32(8), eps), Operations<A>.Max(Operations<A>.Abs(d[n - 1]), tol));

            // Entries with a small z move to the end; close singular values are rotated so that
            // one z entry becomes zero and then move to the end.
            k = 1;
            int k2 = n + 1;
            for (j = 2; j <= n; j++)
            {
                if (le(Operations<A>.Abs(z[j - 1]), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    idxp[k2 - 1] = j;
                    coltyp[j - 1] = 4;
                    if (j == n) goto Count;
                }
                else
                {
                    jprev = j;
                    break;
                }
            }
            j = jprev;
            while (true)
            {
                j = j + 1;
                if (j > n) break;
                if (le(Operations<A>.Abs(z[j - 1]), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    idxp[k2 - 1] = j;
                    coltyp[j - 1] = 4;
                }
                else if (le(Operations<A>.Abs(sub(d[j - 1], d[jprev - 1])), tol))
                {
                    // Deflation is possible.
                    s = z[jprev - 1];
                    c = z[j - 1];
                    tau = Operations<A>.Hypot(c, s);
                    c = div(c, tau);
                    s = div(Operations<A>.Negate(s), tau);
                    z[j - 1] = tau;
                    z[jprev - 1] = zero;

                    // Apply the rotation to the left and right singular vectors.
                    idxjp = idxq[idx[jprev - 1]];
                    idxj = idxq[idx[j - 1]];
                    if (idxjp <= nlp1) idxjp = idxjp - 1;
                    if (idxj <= nlp1) idxj = idxj - 1;
                    ops.Rotate(n, u.Column(idxjp - 1), u.Column(idxj - 1), c, s);
                    ops.Rotate(m, vt.Row(idxjp - 1), vt.Row(idxj - 1), c, s);
                    if (coltyp[j - 1] != coltyp[jprev - 1]) coltyp[j - 1] = 3;
                    coltyp[jprev - 1] = 4;
                    k2 = k2 - 1;
                    idxp[k2 - 1] = jprev;
                    jprev = j;
                }
                else
                {
                    k = k + 1;
                    u2[k - 1, 0] = z[jprev - 1];
                    dsigma[k - 1] = d[jprev - 1];
                    idxp[k - 1] = jprev;
                    jprev = j;
                }
            }
            // Record the last singular value.
            k = k + 1;
            u2[k - 1, 0] = z[jprev - 1];
            dsigma[k - 1] = d[jprev - 1];
            idxp[k - 1] = jprev;

        Count:
            // Count the columns of each type and form the permutation that groups them (types
            // 1 to 4), from the second column on; the rows of vt likewise.
            for (j = 2; j <= n; j++)
                ctot[coltyp[j - 1] - 1]++;
            psm[0] = 2;
            psm[1] = 2 + ctot[0];
            psm[2] = psm[1] + ctot[1];
            psm[3] = psm[2] + ctot[2];
            for (j = 2; j <= n; j++)
            {
                int jp = idxp[j - 1];
                int ct = coltyp[jp - 1];
                idxc[psm[ct - 1] - 1] = j;
                psm[ct - 1] = psm[ct - 1] + 1;
            }

            // Sort the singular values and vectors into dsigma, u2 and vt2: the non-deflated
            // ones first, the first column and row treated apart.
            for (j = 2; j <= n; j++)
            {
                int jp = idxp[j - 1];
                dsigma[j - 1] = d[jp - 1];
                idxj = idxq[idx[idxp[idxc[j - 1] - 1] - 1]];
                if (idxj <= nlp1) idxj = idxj - 1;
                for (int r = 0; r < n; r++)
                    u2[r, j - 1] = u[r, idxj - 1];
                for (int r = 0; r < m; r++)
                    vt2[j - 1, r] = vt[idxj - 1, r];
            }

            // dsigma(1), dsigma(2) and z(1).
            dsigma[0] = zero;
            A hlftol = div(tol, two);
            if (le(Operations<A>.Abs(dsigma[1]), hlftol)) dsigma[1] = hlftol;
            if (m > n)
            {
                z[0] = Operations<A>.Hypot(z1, z[m - 1]);
                if (le(z[0], tol))
                {
                    c = one;
                    s = zero;
                    z[0] = tol;
                }
                else
                {
                    c = div(z1, z[0]);
                    s = div(z[m - 1], z[0]);
                }
            }
            else
            {
                if (le(Operations<A>.Abs(z1), tol))
                    z[0] = tol;
                else
                    z[0] = z1;
            }

            // The rest of the updating row goes to z.
            for (int i = 1; i < k; i++)
                z[i] = u2[i, 0];

            // The first column of u2, the first row of vt2 and the last row of vt.
            for (int r = 0; r < n; r++)
                u2[r, 0] = zero;
            u2[nlp1 - 1, 0] = one;
            if (m > n)
            {
                for (int i = 1; i <= nlp1; i++)
                {
                    vt[m - 1, i - 1] = mul(Operations<A>.Negate(s), vt[nlp1 - 1, i - 1]);
                    vt2[0, i - 1] = mul(c, vt[nlp1 - 1, i - 1]);
                }
                for (int i = nlp2; i <= m; i++)
                {
                    vt2[0, i - 1] = mul(s, vt[m - 1, i - 1]);
                    vt[m - 1, i - 1] = mul(c, vt[m - 1, i - 1]);
                }
            }
            else
            {
                for (int r = 0; r < m; r++)
                    vt2[0, r] = vt[nlp1 - 1, r];
            }
            if (m > n)
            {
                for (int r = 0; r < m; r++)
                    vt2[m - 1, r] = vt[m - 1, r];
            }

            // The deflated singular values and their vectors go to the back of d, u and vt.
            if (n > k)
            {
                for (int i = k; i < n; i++)
                    d[i] = dsigma[i];
                V(MatrixTriangle.Both, n, n - k, u2.From(0, k), u.From(0, k));
                V(MatrixTriangle.Both, n - k, m, vt2.From(k, 0), vt.From(k, 0));
            }

            // coltyp returns the four counts for DLASD3.
            for (j = 0; j < 4; j++)
                coltyp[j] = ctot[j];
        }

        /// <summary>
        /// DLASD3: the k square roots of the secular equation with poles dsigma and weights z
        /// (returned in d), and the singular vectors of the merged problem: the new vectors of
        /// the modified diagonal matrix (z recomputed from the roots so that they stay
        /// orthogonal) multiplied into the grouped blocks u2 and vt2 from DLASD2 (idxc their
        /// order, ctot the counts of the column types). q (k by k) is scratch.
        /// </summary>
        public static void DLASD3(int nl, int nr, int sqre, int k, Array1D<A> d, Array2D<A> q, Array1D<A> dsigma, Array2D<A> u, Array2D<A> u2, Array2D<A> vt, Array2D<A> vt2, Array1D<int> idxc, Array1D<int> ctot, Array1D<A> z, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (nl < 1)
                info = -1;
            else if (nr < 1)
                info = -2;
            else if (sqre != 1 && sqre != 0)
                info = -3;
            int n = nl + nr + 1;
            int m = n + sqre;
            int nlp1 = nl + 1;
            int nlp2 = nl + 2;
            if (info == 0)
            {
                if (k < 1 || k > n)
                    info = -4;
                else if (q.LeadingDimension < k)
                    info = -7;
                else if (u.LeadingDimension < n)
                    info = -10;
                else if (u2.LeadingDimension < n)
                    info = -12;
                else if (vt.LeadingDimension < m)
                    info = -14;
                else if (vt2.LeadingDimension < m)
                    info = -16;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD3", -info);
                return;
            }
            var ops = CoreImplementations<A>.Blas;

            if (k == 1)
            {
                d[0] = Operations<A>.Abs(z[0]);
                for (int r = 0; r < m; r++)
                    vt[0, r] = vt2[0, r];
                if (gt(z[0], zero))
                    for (int r = 0; r < n; r++) u[r, 0] = u2[r, 0];
                else
                    for (int r = 0; r < n; r++) u[r, 0] = Operations<A>.Negate(u2[r, 0]);
                return;
            }

            // Keep a copy of z, then normalize it.
            for (int i = 0; i < k; i++)
                q[i, 0] = z[i];
            A rho = ops.TwoNorm(k, z);
            O('G', 0, 0, rho, one, k, 1, z.AsArray2DFrom(0, k), out info);
            rho = mul(rho, rho);

            // The new singular values.
            for (int j = 1; j <= k; j++)
            {
                DLASD4(k, j, dsigma, z, u.Column(j - 1), rho, out A sigma, vt.Column(j - 1), out info);
                d[j - 1] = sigma;
                // If the zero finder fails, report the convergence failure.
                if (info != 0) return;
            }

            // The updated z.
            for (int i = 1; i <= k; i++)
            {
                A zi = mul(u[i - 1, k - 1], vt[i - 1, k - 1]);
                for (int j = 1; j <= i - 1; j++)
                    zi = mul(zi, div(div(mul(u[i - 1, j - 1], vt[i - 1, j - 1]), sub(dsigma[i - 1], dsigma[j - 1])), add(dsigma[i - 1], dsigma[j - 1])));
                for (int j = i; j <= k - 1; j++)
                    zi = mul(zi, div(div(mul(u[i - 1, j - 1], vt[i - 1, j - 1]), sub(dsigma[i - 1], dsigma[j])), add(dsigma[i - 1], dsigma[j])));
                z[i - 1] = ManagedLapack.CopySign<A>(Operations<A>.Sqrt(Operations<A>.Abs(zi)), q[i - 1, 0]);
            }

            // Left singular vectors of the modified diagonal matrix, and what the right ones need.
            for (int i = 1; i <= k; i++)
            {
                vt[0, i - 1] = div(div(z[0], u[0, i - 1]), vt[0, i - 1]);
                u[0, i - 1] = Operations<A>.Negate(one);
                for (int j = 2; j <= k; j++)
                {
                    vt[j - 1, i - 1] = div(div(z[j - 1], u[j - 1, i - 1]), vt[j - 1, i - 1]);
                    u[j - 1, i - 1] = mul(dsigma[j - 1], vt[j - 1, i - 1]);
                }
                A temp = ops.TwoNorm(k, u.Column(i - 1));
                q[0, i - 1] = div(u[0, i - 1], temp);
                for (int j = 2; j <= k; j++)
                {
                    int jc = idxc[j - 1];
                    q[j - 1, i - 1] = div(u[jc - 1, i - 1], temp);
                }
            }

            // Update the left singular vectors.
            var none = TransposeOperation.None;
            if (k == 2)
            {
                ops.MultiplyAndAddInPlace(none, none, n, k, k, one, u2, q, zero, u);
            }
            else
            {
                if (ctot[0] > 0)
                {
                    ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[0], one, u2.From(0, 1), q.From(1, 0), zero, u);
                    if (ctot[2] > 0)
                    {
                        int ktemp = 2 + ctot[0] + ctot[1];
                        ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[2], one, u2.From(0, ktemp - 1), q.From(ktemp - 1, 0), one, u);
                    }
                }
                else if (ctot[2] > 0)
                {
                    int ktemp = 2 + ctot[0] + ctot[1];
                    ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[2], one, u2.From(0, ktemp - 1), q.From(ktemp - 1, 0), zero, u);
                }
                else
                    V(MatrixTriangle.Both, nl, k, u2, u);
                for (int j = 0; j < k; j++)
                    u[nlp1 - 1, j] = q[0, j];
                int kt = 2 + ctot[0];
                int ctemp = ctot[1] + ctot[2];
                ops.MultiplyAndAddInPlace(none, none, nr, k, ctemp, one, u2.From(nlp2 - 1, kt - 1), q.From(kt - 1, 0), zero, u.From(nlp2 - 1, 0));
            }

            // The right singular vectors.
            for (int i = 1; i <= k; i++)
            {
                A temp = ops.TwoNorm(k, vt.Column(i - 1));
                q[i - 1, 0] = div(vt[0, i - 1], temp);
                for (int j = 2; j <= k; j++)
                {
                    int jc = idxc[j - 1];
                    q[i - 1, j - 1] = div(vt[jc - 1, i - 1], temp);
                }
            }

            // Update the right singular vectors.
            if (k == 2)
            {
                ops.MultiplyAndAddInPlace(none, none, k, m, k, one, q, vt2, zero, vt);
                return;
            }
            int kt1 = 1 + ctot[0];
            ops.MultiplyAndAddInPlace(none, none, k, nlp1, kt1, one, q, vt2, zero, vt);
            int kt2 = 2 + ctot[0] + ctot[1];
            if (kt2 <= vt2.LeadingDimension && ctot[2] > 0)
                ops.MultiplyAndAddInPlace(none, none, k, nlp1, ctot[2], one, q.From(0, kt2 - 1), vt2.From(kt2 - 1, 0), one, vt);

            int kt3 = ctot[0] + 1;
            int nrp1 = nr + sqre;
            if (kt3 > 1)
            {
                for (int i = 0; i < k; i++)
                    q[i, kt3 - 1] = q[i, 0];
                for (int i = nlp2; i <= m; i++)
                    vt2[kt3 - 1, i - 1] = vt2[0, i - 1];
            }
            int ctemp2 = 1 + ctot[1] + ctot[2];
            ops.MultiplyAndAddInPlace(none, none, k, nrp1, ctemp2, one, q.From(0, kt3 - 1), vt2.From(kt3 - 1, nlp2 - 1), zero, vt.From(0, nlp2 - 1));
        }

        /// <summary>
    }
}
