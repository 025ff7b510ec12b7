using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The rank-one update steps of the divide and conquer tridiagonal eigensolver that the merge
    /// DLAED7 (GenericLapackRoutines.TridiagonalMergeAndSymmetric2x2) calls: the secular equation (DLAED4, DLAED6), the updated eigenvectors
    /// (DLAED9) and the deflation DLAED8, in the form of the double ones (LapackRoutines.SecularEquation,
    /// LapackRoutines.TridiagonalDivideAndConquer).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DLAED4: the i-th (one-based) root lambda of the secular equation
        /// 1 + rho * sum(z(j)^2 / (d(j) - lambda)) = 0 for d ascending, rho &gt; 0 and
        /// norm(z) = 1. delta(j) returns d(j) - lambda, computed so that the differences stay
        /// accurate; info = 1 when 30 iterations did not converge.
        /// </summary>
        public static void DLAED4(int n, int i, Array1D<A> d, Array1D<A> z, Array1D<A> delta, A rho, out A dlam, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            const int maxit = 30;
            info = 0;
            dlam = zero;
            if (n == 1)
            {
                // Then i = 1.
                dlam = add(d[0], mul(mul(rho, z[0]), z[0]));
                delta[0] = one;
                return;
            }
            if (n == 2)
            {
                O(i, d, z, delta, rho, out dlam);
                return;
            }

            A eps = DLAMCH('E');
            A rhoinv = div(one, rho);
            A a, b, c, w, del, tau, temp, temp1, psi, dpsi, phi, dphi, erretm, dltlb, dltub, midpt, eta, dw, prew;
            int niter, iter;

            if (i == n)
            {
                // The case i = n: the root lies above d(n).
                int ii = n - 1;
                niter = 1;

                // Initial guess.
                midpt = div(rho, two);
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = sub(sub(d[j - 1], d[i - 1]), midpt);
                psi = zero;
                for (int j = 1; j <= n - 2; j++)
                    psi = add(psi, div(mul(z[j - 1], z[j - 1]), delta[j - 1]));
                c = add(rhoinv, psi);
                w = add(add(c, div(mul(z[ii - 1], z[ii - 1]), delta[ii - 1])), div(mul(z[n - 1], z[n - 1]), delta[n - 1]));

                if (le(w, zero))
                {
                    temp = add(div(mul(z[n - 2], z[n - 2]), add(sub(d[n - 1], d[n - 2]), rho)), div(mul(z[n - 1], z[n - 1]), rho));
                    if (le(c, temp))
                        tau = rho;
                    else
                    {
                        del = sub(d[n - 1], d[n - 2]);
                        a = add(add(mul(Operations<A>.Negate(c), del), mul(z[n - 2], z[n - 2])), mul(z[n - 1], z[n - 1]));
                        b = mul(mul(z[n - 1], z[n - 1]), del);
                        if (lt(a, zero))
                            tau = div(mul(two, b), sub(Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))), a));
                        else
                            tau = div(add(a, Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))), mul(two, c));
                    }
                    // d(n) + rho/2 <= lambda(n) &lt; d(n) + tau &lt;= d(n) + rho.
                    dltlb = midpt;
                    dltub = rho;
                }
                else
                {
                    del = sub(d[n - 1], d[n - 2]);
                    a = add(add(mul(Operations<A>.Negate(c), del), mul(z[n - 2], z[n - 2])), mul(z[n - 1], z[n - 1]));
                    b = mul(mul(z[n - 1], z[n - 1]), del);
                    if (lt(a, zero))
                        tau = div(mul(two, b), sub(Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))), a));
                    else
                        tau = div(add(a, Operations<A>.Sqrt(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))), mul(two, c));
                    // d(n) &lt; d(n) + tau &lt; lambda(n) &lt; d(n) + rho/2.
                    dltlb = zero;
                    dltub = midpt;
                }

                for (int j = 1; j <= n; j++)
                    delta[j - 1] = sub(sub(d[j - 1], d[i - 1]), tau);

                LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Test for convergence.
                if (le(Operations<A>.Abs(w), mul(eps, erretm)))
                {
                    dlam = add(d[i - 1], tau);
                    return;
                }
                if (le(w, zero))
                    dltlb = Operations<A>.Max(dltlb, tau);
                else
                    dltub = Operations<A>.Min(dltub, tau);

                // Calculate the new step.
                niter = niter + 1;
                c = sub(sub(w, mul(delta[n - 2], dpsi)), mul(delta[n - 1], dphi));
                a = sub(mul(add(delta[n - 2], delta[n - 1]), w), mul(mul(delta[n - 2], delta[n - 1]), add(dpsi, dphi)));
                b = mul(mul(delta[n - 2], delta[n - 1]), w);
                if (lt(c, zero)) c = Operations<A>.Abs(c);
                if (Operations<A>.EqualTo(c, zero))
                    eta = div(Operations<A>.Negate(w), add(dpsi, dphi));
                else if (ge(a, zero))
                    eta = div(add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                else
                    eta = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (gt(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), add(dpsi, dphi));
                temp = add(tau, eta);
                if (gt(temp, dltub) || lt(temp, dltlb))
                {
                    if (lt(w, zero))
                        eta = div(sub(dltub, tau), two);
                    else
                        eta = div(sub(dltlb, tau), two);
                }
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = sub(delta[j - 1], eta);
                tau = add(tau, eta);

                LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Main loop to update the values of the array delta.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (le(Operations<A>.Abs(w), mul(eps, erretm)))
                    {
                        dlam = add(d[i - 1], tau);
                        return;
                    }
                    if (le(w, zero))
                        dltlb = Operations<A>.Max(dltlb, tau);
                    else
                        dltub = Operations<A>.Min(dltub, tau);

                    // Calculate the new step.
                    c = sub(sub(w, mul(delta[n - 2], dpsi)), mul(delta[n - 1], dphi));
                    a = sub(mul(add(delta[n - 2], delta[n - 1]), w), mul(mul(delta[n - 2], delta[n - 1]), add(dpsi, dphi)));
                    b = mul(mul(delta[n - 2], delta[n - 1]), w);
                    if (ge(a, zero))
                        eta = div(add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                    else
                        eta = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));

                    if (gt(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), add(dpsi, dphi));
                    temp = add(tau, eta);
                    if (gt(temp, dltub) || lt(temp, dltlb))
                    {
                        if (lt(w, zero))
                            eta = div(sub(dltub, tau), two);
                        else
                            eta = div(sub(dltlb, tau), two);
                    }
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = sub(delta[j - 1], eta);
                    tau = add(tau, eta);

                    LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);
                }

                // Return with info = 1: no convergence after maxit iterations.
                info = 1;
                dlam = add(d[i - 1], tau);
                return;
            }

            // The case i &lt; n: the root lies between d(i) and d(i+1).
            {
                niter = 1;
                int ip1 = i + 1;

                // Initial guess.
                del = sub(d[ip1 - 1], d[i - 1]);
                midpt = div(del, two);
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = sub(sub(d[j - 1], d[i - 1]), midpt);

                psi = zero;
                for (int j = 1; j <= i - 1; j++)
                    psi = add(psi, div(mul(z[j - 1], z[j - 1]), delta[j - 1]));
                phi = zero;
                for (int j = n; j >= i + 2; j--)
                    phi = add(phi, div(mul(z[j - 1], z[j - 1]), delta[j - 1]));
                c = add(add(rhoinv, psi), phi);
                w = add(add(c, div(mul(z[i - 1], z[i - 1]), delta[i - 1])), div(mul(z[ip1 - 1], z[ip1 - 1]), delta[ip1 - 1]));

                bool orgati;
                if (gt(w, zero))
                {
                    // d(i) &lt; the i-th eigenvalue &lt; (d(i) + d(i+1)) / 2: d(i) is the origin.
                    orgati = true;
                    a = add(add(mul(c, del), mul(z[i - 1], z[i - 1])), mul(z[ip1 - 1], z[ip1 - 1]));
                    b = mul(mul(z[i - 1], z[i - 1]), del);
                    if (gt(a, zero))
                        tau = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                    else
                        tau = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                    dltlb = zero;
                    dltub = midpt;
                }
                else
                {
                    // (d(i) + d(i+1)) / 2 &lt;= the i-th eigenvalue &lt; d(i+1): d(i+1) is the
                    // origin.
                    orgati = false;
                    a = sub(sub(mul(c, del), mul(z[i - 1], z[i - 1])), mul(z[ip1 - 1], z[ip1 - 1]));
                    b = mul(mul(z[ip1 - 1], z[ip1 - 1]), del);
                    if (lt(a, zero))
                        tau = div(mul(two, b), sub(a, Operations<A>.Sqrt(Operations<A>.Abs(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                    else
                        tau = div(Operations<A>.Negate(add(a, Operations<A>.Sqrt(Operations<A>.Abs(add(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c)))))), mul(two, c));
                    dltlb = Operations<A>.Negate(midpt);
                    dltub = zero;
                }

                if (orgati)
                {
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = sub(sub(d[j - 1], d[i - 1]), tau);
                }
                else
                {
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = sub(sub(d[j - 1], d[ip1 - 1]), tau);
                }
                int ii = orgati ? i : i + 1;
                int iim1 = ii - 1;
                int iip1 = ii + 1;

                InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                w = add(add(rhoinv, phi), psi);

                // w is the value of the secular function with its ii-th term removed.
                bool swtch3 = false;
                if (orgati)
                {
                    if (lt(w, zero)) swtch3 = true;
                }
                else
                {
                    if (gt(w, zero)) swtch3 = true;
                }
                if (ii == 1 || ii == n) swtch3 = false;

                temp = div(z[ii - 1], delta[ii - 1]);
                dw = add(add(dpsi, dphi), mul(temp, temp));
                temp = mul(z[ii - 1], temp);
                w = add(w, temp);
                erretm = add(add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp))), mul(Operations<A>.Abs(tau), dw));

                // Test for convergence.
                if (le(Operations<A>.Abs(w), mul(eps, erretm)))
                {
                    dlam = orgati ? add(d[i - 1], tau) : add(d[ip1 - 1], tau);
                    return;
                }
                if (le(w, zero))
                    dltlb = Operations<A>.Max(dltlb, tau);
                else
                    dltub = Operations<A>.Min(dltub, tau);

                // Calculate the new step.
                niter = niter + 1;
                A[] zz = new A[3];
                if (!swtch3)
                {
                    if (orgati)
                        c = sub(sub(w, mul(delta[ip1 - 1], dw)), mul(mul(sub(d[i - 1], d[ip1 - 1]), div(z[i - 1], delta[i - 1])), div(z[i - 1], delta[i - 1])));
                    else
                        c = sub(sub(w, mul(delta[i - 1], dw)), mul(mul(sub(d[ip1 - 1], d[i - 1]), div(z[ip1 - 1], delta[ip1 - 1])), div(z[ip1 - 1], delta[ip1 - 1])));
                    a = sub(mul(add(delta[i - 1], delta[ip1 - 1]), w), mul(mul(delta[i - 1], delta[ip1 - 1]), dw));
                    b = mul(mul(delta[i - 1], delta[ip1 - 1]), w);
                    if (Operations<A>.EqualTo(c, zero))
                    {
                        if (Operations<A>.EqualTo(a, zero))
                        {
                            if (orgati)
                                a = add(mul(z[i - 1], z[i - 1]), mul(mul(delta[ip1 - 1], delta[ip1 - 1]), add(dpsi, dphi)));
                            else
                                a = add(mul(z[ip1 - 1], z[ip1 - 1]), mul(mul(delta[i - 1], delta[i - 1]), add(dpsi, dphi)));
                        }
                        eta = div(b, a);
                    }
                    else if (le(a, zero))
                        eta = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                    else
                        eta = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                }
                else
                {
                    // Interpolation using the three most relevant poles.
                    temp = add(add(rhoinv, psi), phi);
                    if (orgati)
                    {
                        temp1 = div(z[iim1 - 1], delta[iim1 - 1]);
                        temp1 = mul(temp1, temp1);
                        c = sub(sub(temp, mul(delta[iip1 - 1], add(dpsi, dphi))), mul(sub(d[iim1 - 1], d[iip1 - 1]), temp1));
                        zz[0] = mul(z[iim1 - 1], z[iim1 - 1]);
                        zz[2] = mul(mul(delta[iip1 - 1], delta[iip1 - 1]), add(sub(dpsi, temp1), dphi));
                    }
                    else
                    {
                        temp1 = div(z[iip1 - 1], delta[iip1 - 1]);
                        temp1 = mul(temp1, temp1);
                        c = sub(sub(temp, mul(delta[iim1 - 1], add(dpsi, dphi))), mul(sub(d[iip1 - 1], d[iim1 - 1]), temp1));
                        zz[0] = mul(mul(delta[iim1 - 1], delta[iim1 - 1]), add(dpsi, sub(dphi, temp1)));
                        zz[2] = mul(z[iip1 - 1], z[iip1 - 1]);
                    }
                    zz[1] = mul(z[ii - 1], z[ii - 1]);
                    O(niter, orgati, c, delta.From(iim1 - 1), new Array1D<A>(zz), w, out eta, out info);
                    if (info != 0)
                        return;
                }

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (ge(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), dw);
                temp = add(tau, eta);
                if (gt(temp, dltub) || lt(temp, dltlb))
                {
                    if (lt(w, zero))
                        eta = div(sub(dltub, tau), two);
                    else
                        eta = div(sub(dltlb, tau), two);
                }

                prew = w;
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = sub(delta[j - 1], eta);

                InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                temp = div(z[ii - 1], delta[ii - 1]);
                dw = add(add(dpsi, dphi), mul(temp, temp));
                temp = mul(z[ii - 1], temp);
                w = add(add(add(rhoinv, phi), psi), temp);
                erretm = add(add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp))), mul(Operations<A>.Abs(add(tau, eta)), dw));

                bool swtch = false;
                if (orgati)
                {
                    if (gt(Operations<A>.Negate(w), div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = true;
                }
                else
                {
                    if (gt(w, div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = true;
                }
                tau = add(tau, eta);

                // Main loop to update the values of the array delta.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (le(Operations<A>.Abs(w), mul(eps, erretm)))
                    {
                        dlam = orgati ? add(d[i - 1], tau) : add(d[ip1 - 1], tau);
                        return;
                    }
                    if (le(w, zero))
                        dltlb = Operations<A>.Max(dltlb, tau);
                    else
                        dltub = Operations<A>.Min(dltub, tau);

                    // Calculate the new step.
                    if (!swtch3)
                    {
                        if (!swtch)
                        {
                            if (orgati)
                                c = sub(sub(w, mul(delta[ip1 - 1], dw)), mul(mul(sub(d[i - 1], d[ip1 - 1]), div(z[i - 1], delta[i - 1])), div(z[i - 1], delta[i - 1])));
                            else
                                c = sub(sub(w, mul(delta[i - 1], dw)), mul(mul(sub(d[ip1 - 1], d[i - 1]), div(z[ip1 - 1], delta[ip1 - 1])), div(z[ip1 - 1], delta[ip1 - 1])));
                        }
                        else
                        {
                            temp = div(z[ii - 1], delta[ii - 1]);
                            if (orgati)
                                dpsi = add(dpsi, mul(temp, temp));
                            else
                                dphi = add(dphi, mul(temp, temp));
                            c = sub(sub(w, mul(delta[i - 1], dpsi)), mul(delta[ip1 - 1], dphi));
                        }
                        a = sub(mul(add(delta[i - 1], delta[ip1 - 1]), w), mul(mul(delta[i - 1], delta[ip1 - 1]), dw));
                        b = mul(mul(delta[i - 1], delta[ip1 - 1]), w);
                        if (Operations<A>.EqualTo(c, zero))
                        {
                            if (Operations<A>.EqualTo(a, zero))
                            {
                                if (!swtch)
                                {
                                    if (orgati)
                                        a = add(mul(z[i - 1], z[i - 1]), mul(mul(delta[ip1 - 1], delta[ip1 - 1]), add(dpsi, dphi)));
                                    else
                                        a = add(mul(z[ip1 - 1], z[ip1 - 1]), mul(mul(delta[i - 1], delta[i - 1]), add(dpsi, dphi)));
                                }
                                else
                                    a = add(mul(mul(delta[i - 1], delta[i - 1]), dpsi), mul(mul(delta[ip1 - 1], delta[ip1 - 1]), dphi));
                            }
                            eta = div(b, a);
                        }
                        else if (le(a, zero))
                            eta = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                        else
                            eta = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                    }
                    else
                    {
                        // Interpolation using the three most relevant poles.
                        temp = add(add(rhoinv, psi), phi);
                        if (swtch)
                        {
                            c = sub(sub(temp, mul(delta[iim1 - 1], dpsi)), mul(delta[iip1 - 1], dphi));
                            zz[0] = mul(mul(delta[iim1 - 1], delta[iim1 - 1]), dpsi);
                            zz[2] = mul(mul(delta[iip1 - 1], delta[iip1 - 1]), dphi);
                        }
                        else
                        {
                            if (orgati)
                            {
                                temp1 = div(z[iim1 - 1], delta[iim1 - 1]);
                                temp1 = mul(temp1, temp1);
                                c = sub(sub(temp, mul(delta[iip1 - 1], add(dpsi, dphi))), mul(sub(d[iim1 - 1], d[iip1 - 1]), temp1));
                                zz[0] = mul(z[iim1 - 1], z[iim1 - 1]);
                                zz[2] = mul(mul(delta[iip1 - 1], delta[iip1 - 1]), add(sub(dpsi, temp1), dphi));
                            }
                            else
                            {
                                temp1 = div(z[iip1 - 1], delta[iip1 - 1]);
                                temp1 = mul(temp1, temp1);
                                c = sub(sub(temp, mul(delta[iim1 - 1], add(dpsi, dphi))), mul(sub(d[iip1 - 1], d[iim1 - 1]), temp1));
                                zz[0] = mul(mul(delta[iim1 - 1], delta[iim1 - 1]), add(dpsi, sub(dphi, temp1)));
                                zz[2] = mul(z[iip1 - 1], z[iip1 - 1]);
                            }
                        }
                        O(niter, orgati, c, delta.From(iim1 - 1), new Array1D<A>(zz), w, out eta, out info);
                        if (info != 0)
                            return;
                    }

                    if (ge(mul(w, eta), zero)) eta = div(Operations<A>.Negate(w), dw);
                    temp = add(tau, eta);
                    if (gt(temp, dltub) || lt(temp, dltlb))
                    {
                        if (lt(w, zero))
                            eta = div(sub(dltub, tau), two);
                        else
                            eta = div(sub(dltlb, tau), two);
                    }

                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = sub(delta[j - 1], eta);
                    tau = add(tau, eta);
                    prew = w;

                    InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                    temp = div(z[ii - 1], delta[ii - 1]);
                    dw = add(add(dpsi, dphi), mul(temp, temp));
                    temp = mul(z[ii - 1], temp);
                    w = add(add(add(rhoinv, phi), psi), temp);
                    erretm = add(add(add(add(mul(Operations<A>.FromInt32(8), sub(phi, psi)), erretm), mul(two, rhoinv)), mul(Operations<A>.FromInt32(3), Operations<A>.Abs(temp))), mul(Operations<A>.Abs(tau), dw));
                    if (gt(mul(w, prew), zero) && gt(Operations<A>.Abs(w), div(Operations<A>.Abs(prew), Operations<A>.FromInt32(10)))) swtch = !swtch;
                }

                // Return with info = 1: no convergence after maxit iterations.
                info = 1;
                dlam = orgati ? add(d[i - 1], tau) : add(d[ip1 - 1], tau);
            }
        }

        /// <summary>
        /// DLAED4's sums for the last root: psi and its derivative over the poles 1..ii, phi
        /// and its derivative for pole n, the error bound erretm and the secular function w.
        /// </summary>
        private static void LastRootTerms(int n, int ii, Array1D<A> z, Array1D<A> delta, A rhoinv, A tau, out A psi, out A dpsi, out A phi, out A dphi, out A erretm, out A w)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            dpsi = zero;
            psi = zero;
            erretm = zero;
            for (int j = 1; j <= ii; j++)
            {
                A t = div(z[j - 1], delta[j - 1]);
                psi = add(psi, mul(z[j - 1], t));
                dpsi = add(dpsi, mul(t, t));
                erretm = add(erretm, psi);
            }
            erretm = Operations<A>.Abs(erretm);
            A temp = div(z[n - 1], delta[n - 1]);
            phi = mul(z[n - 1], temp);
            dphi = mul(temp, temp);
            erretm = add(add(sub(add(mul(Operations<A>.FromInt32(8), sub(Operations<A>.Negate(phi), psi)), erretm), phi), rhoinv), mul(Operations<A>.Abs(tau), add(dpsi, dphi)));
            w = add(add(rhoinv, phi), psi);
        }

        /// <summary>
        /// DLAED4's sums for an inner root: psi and its derivative over the poles 1..iim1, phi
        /// and its derivative over the poles iip1..n, and the partial error bound.
        /// </summary>
        private static void InnerRootTerms(int n, int iim1, int iip1, Array1D<A> z, Array1D<A> delta, out A psi, out A dpsi, out A phi, out A dphi, out A erretm)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            dpsi = zero;
            psi = zero;
            erretm = zero;
            for (int j = 1; j <= iim1; j++)
            {
                A t = div(z[j - 1], delta[j - 1]);
                psi = add(psi, mul(z[j - 1], t));
                dpsi = add(dpsi, mul(t, t));
                erretm = add(erretm, psi);
            }
            erretm = Operations<A>.Abs(erretm);
            dphi = zero;
            phi = zero;
            for (int j = n; j >= iip1; j--)
            {
                A t = div(z[j - 1], delta[j - 1]);
                phi = add(phi, mul(z[j - 1], t));
                dphi = add(dphi, mul(t, t));
                erretm = add(erretm, phi);
            }
        }

        /// <summary>

        /// DLAED6: one root tau of the three-pole equation
        /// finit + tau * sum(z(i) / (d(i) * (d(i) - tau))) = 0 in the interval next to the
        /// origin (between d(2) and d(3) when orgati, else between d(1) and d(2)), by the
        /// Gragg-Thornton-Warner cubically convergent scheme; rho is the starting constant term.
        /// info = 1 when 40 iterations did not converge.
        /// </summary>
        public static void O(int kniter, bool orgati, A rho, Array1D<A> d, Array1D<A> z, A finit, out A tau, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            const int maxit = 40;
            info = 0;
            A lbd, ubd, a, b, c, temp, temp1, temp2, temp3, temp4, eta, f, fc, df, ddf, erretm;
            if (orgati)
            {
                lbd = d[1];
                ubd = d[2];
            }
            else
            {
                lbd = d[0];
                ubd = d[1];
            }
            if (lt(finit, zero))
                lbd = zero;
            else
                ubd = zero;

            int niter = 1;
            tau = zero;
            if (kniter == 2)
            {
                if (orgati)
                {
                    temp = div(sub(d[2], d[1]), two);
                    c = add(rho, div(z[0], sub(sub(d[0], d[1]), temp)));
                    a = add(add(mul(c, add(d[1], d[2])), z[1]), z[2]);
                    b = add(add(mul(mul(c, d[1]), d[2]), mul(z[1], d[2])), mul(z[2], d[1]));
                }
                else
                {
                    temp = div(sub(d[0], d[1]), two);
                    c = add(rho, div(z[2], sub(sub(d[2], d[1]), temp)));
                    a = add(add(mul(c, add(d[0], d[1])), z[0]), z[1]);
                    b = add(add(mul(mul(c, d[0]), d[1]), mul(z[0], d[1])), mul(z[1], d[0]));
                }
                temp = Operations<A>.Max(Operations<A>.Abs(a), Operations<A>.Max(Operations<A>.Abs(b), Operations<A>.Abs(c)));
                a = div(a, temp);
                b = div(b, temp);
                c = div(c, temp);
                if (Operations<A>.EqualTo(c, zero))
                    tau = div(b, a);
                else if (le(a, zero))
                    tau = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                else
                    tau = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                if (lt(tau, lbd) || gt(tau, ubd))
                    tau = div(add(lbd, ubd), two);
                if (Operations<A>.EqualTo(d[0], tau) || Operations<A>.EqualTo(d[1], tau) || Operations<A>.EqualTo(d[2], tau))
                    tau = zero;
                else
                {
                        temp = add(add(add(finit, div(mul(tau, z[0]), mul(d[0], sub(d[0], tau)))), div(mul(tau, z[1]), mul(d[1], sub(d[1], tau)))), div(mul(tau, z[2]), mul(d[2], sub(d[2], tau))));
                    if (le(temp, zero))
                        lbd = tau;
                    else
                        ubd = tau;
                    if (le(Operations<A>.Abs(finit), Operations<A>.Abs(temp)))
                        tau = zero;
                }
            }

            // Machine parameters for scaling that keeps 1/temp^3 from overflowing.
            A eps = DLAMCH('E');
            A basis = DLAMCH('B');
            A small1 = Operations<A>.Pow(basis, Operations<A>.ToInt32(div(div(Operations<A>.Log(DLAMCH('S')), Operations<A>.Log(basis)), Operations<A>.FromInt32(3))));
            A sminv1 = div(one, small1);
            A small2 = mul(small1, small1);
            A sminv2 = mul(sminv1, sminv1);

            if (orgati)
                temp = Operations<A>.Min(Operations<A>.Abs(sub(d[1], tau)), Operations<A>.Abs(sub(d[2], tau)));
            else
                temp = Operations<A>.Min(Operations<A>.Abs(sub(d[0], tau)), Operations<A>.Abs(sub(d[1], tau)));
            bool scale = false;
            A sclfac = one, sclinv = one;
            A[] dscale = new A[3];
            A[] zscale = new A[3];
            if (le(temp, small1))
            {
                scale = true;
                if (le(temp, small2))
                {
                    // Scale up by the power of the radix nearest 1/safmin^(2/3).
                    sclfac = sminv2;
                    sclinv = small2;
                }
                else
                {
                    // Scale up by the power of the radix nearest 1/safmin^(1/3).
                    sclfac = sminv1;
                    sclinv = small1;
                }
                // Scaling up is safe because d, z and tau are scaled elsewhere to be O(1).
                for (int i = 0; i < 3; i++)
                {
                    dscale[i] = mul(d[i], sclfac);
                    zscale[i] = mul(z[i], sclfac);
                }
                tau = mul(tau, sclfac);
                lbd = mul(lbd, sclfac);
                ubd = mul(ubd, sclfac);
            }
            else
            {
                for (int i = 0; i < 3; i++)
                {
                    dscale[i] = d[i];
                    zscale[i] = z[i];
                }
            }

            fc = zero;
            df = zero;
            ddf = zero;
            for (int i = 0; i < 3; i++)
            {
                temp = div(one, sub(dscale[i], tau));
                temp1 = mul(zscale[i], temp);
                temp2 = mul(temp1, temp);
                temp3 = mul(temp2, temp);
                fc = add(fc, div(temp1, dscale[i]));
                df = add(df, temp2);
                ddf = add(ddf, temp3);
            }
            f = add(finit, mul(tau, fc));

            if (le(Operations<A>.Abs(f), zero)) goto Done;
            if (le(f, zero))
                lbd = tau;
            else
                ubd = tau;

            // Iteration: upward from a negative finit, downward from a positive one.
            int iter = niter + 1;
            for (niter = iter; niter <= maxit; niter++)
            {
                if (orgati)
                {
                    temp1 = sub(dscale[1], tau);
                    temp2 = sub(dscale[2], tau);
                }
                else
                {
                    temp1 = sub(dscale[0], tau);
                    temp2 = sub(dscale[1], tau);
                }
                a = sub(mul(add(temp1, temp2), f), mul(mul(temp1, temp2), df));
                b = mul(mul(temp1, temp2), f);
                c = add(sub(f, mul(add(temp1, temp2), df)), mul(mul(temp1, temp2), ddf));
                temp = Operations<A>.Max(Operations<A>.Abs(a), Operations<A>.Max(Operations<A>.Abs(b), Operations<A>.Abs(c)));
                a = div(a, temp);
                b = div(b, temp);
                c = div(c, temp);
                if (Operations<A>.EqualTo(c, zero))
                    eta = div(b, a);
                else if (le(a, zero))
                    eta = div(sub(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))), mul(two, c));
                else
                    eta = div(mul(two, b), add(a, Operations<A>.Sqrt(Operations<A>.Abs(sub(mul(a, a), mul(mul(Operations<A>.FromInt32(4), b), c))))));
                if (ge(mul(f, eta), zero))
                    eta = div(Operations<A>.Negate(f), df);

                tau = add(tau, eta);
                if (lt(tau, lbd) || gt(tau, ubd))
                    tau = div(add(lbd, ubd), two);

                fc = zero;
                erretm = zero;
                df = zero;
                ddf = zero;
                for (int i = 0; i < 3; i++)
                {
                    if (Operations<A>.NotEqualTo(sub(dscale[i], tau), zero))
                    {
                        temp = div(one, sub(dscale[i], tau));
                        temp1 = mul(zscale[i], temp);
                        temp2 = mul(temp1, temp);
                        temp3 = mul(temp2, temp);
                        temp4 = div(temp1, dscale[i]);
                        fc = add(fc, temp4);
                        erretm = add(erretm, Operations<A>.Abs(temp4));
                        df = add(df, temp2);
                        ddf = add(ddf, temp3);
                    }
                    else
                        goto Done;
                }
                f = add(finit, mul(tau, fc));
                erretm = add(mul(Operations<A>.FromInt32(8), add(Operations<A>.Abs(finit), mul(Operations<A>.Abs(tau), erretm))), mul(Operations<A>.Abs(tau), df));
                if (le(Operations<A>.Abs(f), mul(mul(Operations<A>.FromInt32(4), eps), erretm)) || le(sub(ubd, lbd), mul(mul(Operations<A>.FromInt32(4), eps), Operations<A>.Abs(tau))))
                    goto Done;
                if (le(f, zero))
                    lbd = tau;
                else
                    ubd = tau;
            }
            info = 1;

        Done:
            // Undo scaling.
            if (scale) tau = mul(tau, sclinv);
        }

        /// <summary>
        /// DLAED9: the roots kstart..kstop of the secular equation with poles dlamda (k of them,
        /// rho and the weights w), returned in d, and the corresponding eigenvectors of the
        /// rank-one modified diagonal matrix in s, with z recomputed from the computed roots so
        /// that the vectors stay orthogonal. q (k by k) is scratch. info is DLAED4's when a root
        /// does not converge.
        /// </summary>
        public static void DLAED9(int k, int kstart, int kstop, int n, Array1D<A> d, Array2D<A> q, A rho, Array1D<A> dlamda, Array1D<A> w, Array2D<A> s, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (k < 0)
                info = -1;
            else if (kstart < 1 || kstart > Math.Max(1, k))
                info = -2;
            else if (Math.Max(1, kstop) < kstart || kstop > Math.Max(1, k))
                info = -3;
            else if (n < k)
                info = -4;
            else if (q.LeadingDimension < Math.Max(1, k))
                info = -7;
            else if (s.LeadingDimension < Math.Max(1, k))
                info = -12;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED9", -info);
                return;
            }
            if (k == 0) return;

            for (int j = kstart; j <= kstop; j++)
            {
                DLAED4(k, j, dlamda, w, q.Column(j - 1), rho, out A root, out info);
                d[j - 1] = root;
                // If the zero finder fails, the computation is terminated.
                if (info != 0) return;
            }

            if (k == 1 || k == 2)
            {
                for (int i = 0; i < k; i++)
                    for (int j = 0; j < k; j++)
                        s[j, i] = q[j, i];
                return;
            }

            // Compute the updated w: s(:, 0) keeps the old weights for their signs.
            for (int i = 0; i < k; i++)
            {
                s[i, 0] = w[i];
                w[i] = q[i, i];
            }
            for (int j = 0; j < k; j++)
            {
                for (int i = 0; i < j; i++)
                    w[i] = mul(w[i], div(q[i, j], sub(dlamda[i], dlamda[j])));
                for (int i = j + 1; i < k; i++)
                    w[i] = mul(w[i], div(q[i, j], sub(dlamda[i], dlamda[j])));
            }
            for (int i = 0; i < k; i++)
                w[i] = ManagedLapack.CopySign<A>(Operations<A>.Sqrt(Operations<A>.Negate(w[i])), s[i, 0]);

            // Eigenvectors of the modified rank-one modification.
            for (int j = 0; j < k; j++)
            {
                for (int i = 0; i < k; i++)
                    q[i, j] = div(w[i], q[i, j]);
                A sumsq = zero;
                for (int i = 0; i < k; i++)
                    sumsq = add(sumsq, mul(q[i, j], q[i, j]));
                A temp = Operations<A>.Sqrt(sumsq);
                for (int i = 0; i < k; i++)
                    s[i, j] = div(q[i, j], temp);
            }
        }

        /// <summary>

        /// <summary>
        /// DLAED8: ZLAED8 for DLAED7: sorts the two halves of the merge and deflates. With
        /// icompq 1 the columns of q (qsiz rows) are permuted and rotated alike through q2;
        /// with icompq 0 only perm, givptr, givcol and givnum record what was done.
        /// </summary>
        public static void O(int icompq, out int k, int n, int qsiz, Array1D<A> d, Array2D<A> q, Array1D<int> indxq, ref A rho, int cutpnt, Array1D<A> z, Array1D<A> dlamda, Array2D<A> q2, Array1D<A> w, Array1D<int> perm, out int givptr, Array2D<int> givcol, Array2D<A> givnum, Array1D<int> indxp, Array1D<int> indx, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            k = 0;
            info = 0;
            givptr = 0;
            if (icompq < 0 || icompq > 1)
                info = -1;
            else if (n < 0)
                info = -3;
            else if (icompq == 1 && qsiz < n)
                info = -4;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -7;
            else if (cutpnt < Math.Min(1, n) || cutpnt > n)
                info = -10;
            else if (q2.LeadingDimension < Math.Max(1, n))
                info = -14;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED8", -info);
                return;
            }
            if (n == 0) return;

            int n1 = cutpnt;
            int n2 = n - n1;
            if (lt(rho, zero))
            {
                for (int j = n1; j < n; j++)
                    z[j] = Operations<A>.Negate(z[j]);
            }

            // Normalize z so that norm(z) = 1.
            A t = div(one, Operations<A>.Sqrt(two));
            for (int j = 0; j < n; j++)
            {
                indx[j] = j + 1;
                z[j] = mul(z[j], t);
            }
            rho = Operations<A>.Abs(mul(two, rho));

            // Sort the eigenvalues into increasing order.
            for (int i = cutpnt; i < n; i++)
                indxq[i] = indxq[i] + cutpnt;
            for (int i = 0; i < n; i++)
            {
                dlamda[i] = d[indxq[i] - 1];
                w[i] = z[indxq[i] - 1];
            }
            DLAMRG(n1, n2, dlamda, 1, 1, indx);
            for (int i = 0; i < n; i++)
            {
                d[i] = dlamda[indx[i] - 1];
                z[i] = w[indx[i] - 1];
            }

            // The allowable deflation tolerance.
            int imax = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, z) + 1;
            int jmax = CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, d) + 1;
            A eps = DLAMCH('E');
            A tol = mul(mul(Operations<A>.FromInt32(8), eps), Operations<A>.Abs(d[jmax - 1]));

            // If the rank-one modifier is small enough, only reorganize q so that its columns
            // correspond with the entries of d.
            if (le(mul(rho, Operations<A>.Abs(z[imax - 1])), tol))
            {
                k = 0;
                for (int j = 0; j < n; j++)
                {
                    perm[j] = indxq[indx[j] - 1];
                    if (icompq == 1)
                        for (int i = 0; i < qsiz; i++)
                            q2[i, j] = q[i, perm[j] - 1];
                }
                if (icompq == 1)
                    for (int j = 0; j < n; j++)
                        for (int i = 0; i < qsiz; i++)
                            q[i, j] = q2[i, j];
                return;
            }

            // Equal eigenvalues deflate: as each is found, a rotation turns the eigensubspace so
            // that one component of z becomes zero. Indices below are one-based.
            int k2 = n + 1;
            int jlam = 0;
            int jj;
            for (jj = 1; jj <= n; jj++)
            {
                if (le(mul(rho, Operations<A>.Abs(z[jj - 1])), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                    if (jj == n) goto Sort;
                }
                else
                {
                    jlam = jj;
                    break;
                }
            }
            while (true)
            {
                jj = jj + 1;
                if (jj > n) break;
                if (le(mul(rho, Operations<A>.Abs(z[jj - 1])), tol))
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                }
                else
                {
                    // Check whether the eigenvalues are close enough to deflate.
                    A s = z[jlam - 1];
                    A c = z[jj - 1];
                    A tau = Operations<A>.Hypot(c, s);
                    t = sub(d[jj - 1], d[jlam - 1]);
                    c = div(c, tau);
                    s = div(Operations<A>.Negate(s), tau);
                    if (le(Operations<A>.Abs(mul(mul(t, c), s)), tol))
                    {
                        // Deflation is possible.
                        z[jj - 1] = tau;
                        z[jlam - 1] = zero;

                        // Record the rotation.
                        givptr = givptr + 1;
                        givcol[0, givptr - 1] = indxq[indx[jlam - 1] - 1];
                        givcol[1, givptr - 1] = indxq[indx[jj - 1] - 1];
                        givnum[0, givptr - 1] = c;
                        givnum[1, givptr - 1] = s;
                        if (icompq == 1)
                                CoreImplementations<A>.Blas.Rotate(qsiz, q.Column(indxq[indx[jlam - 1] - 1] - 1), q.Column(indxq[indx[jj - 1] - 1] - 1), c, s);
                        t = add(mul(mul(d[jlam - 1], c), c), mul(mul(d[jj - 1], s), s));
                        d[jj - 1] = add(mul(mul(d[jlam - 1], s), s), mul(mul(d[jj - 1], c), c));
                        d[jlam - 1] = t;
                        k2 = k2 - 1;
                        int i = 1;
                        while (true)
                        {
                            if (k2 + i <= n)
                            {
                                if (lt(d[jlam - 1], d[indxp[k2 + i - 1] - 1]))
                                {
                                    indxp[k2 + i - 2] = indxp[k2 + i - 1];
                                    indxp[k2 + i - 1] = jlam;
                                    i = i + 1;
                                    continue;
                                }
                                indxp[k2 + i - 2] = jlam;
                            }
                            else
                                indxp[k2 + i - 2] = jlam;
                            break;
                        }
                        jlam = jj;
                    }
                    else
                    {
                        k = k + 1;
                        w[k - 1] = z[jlam - 1];
                        dlamda[k - 1] = d[jlam - 1];
                        indxp[k - 1] = jlam;
                        jlam = jj;
                    }
                }
            }

            // Record the last eigenvalue.
            k = k + 1;
            w[k - 1] = z[jlam - 1];
            dlamda[k - 1] = d[jlam - 1];
            indxp[k - 1] = jlam;

        Sort:
            // The non-deflated eigenvalues and vectors go into the first k slots of dlamda and q2,
            // the deflated ones into the last n - k.
            for (int j = 0; j < n; j++)
            {
                int jp = indxp[j];
                dlamda[j] = d[jp - 1];
                perm[j] = indxq[indx[jp - 1] - 1];
                if (icompq == 1)
                    for (int i = 0; i < qsiz; i++)
                        q2[i, j] = q[i, perm[j] - 1];
            }

            // The deflated eigenvalues and their vectors go back into the last n - k slots of d
            // and q.
            if (k < n)
            {
                for (int j = k; j < n; j++)
                {
                    d[j] = dlamda[j];
                    if (icompq == 1)
                        for (int i = 0; i < qsiz; i++)
                            q[i, j] = q2[i, j];
                }
            }
        }


        /// <summary>
    }
}
