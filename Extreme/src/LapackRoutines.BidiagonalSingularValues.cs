using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// The bidiagonal singular value decomposition that DBDSDC calls: the implicit QR DBDSQR,
    /// the divide and conquer DLASD0 (explicit vectors) and DLASDA (compact form) with their
    /// merges DLASD1/DLASD2/DLASD3 and DLASD6/DLASD7/DLASD8, the secular equation DLASD4/DLASD5,
    /// and DLASDQ and DLASDT. DLASDQ, DLASDT, DLASD0 and DLASD6-8 are GenericLapackRoutines' generic forms for
    /// double. Singular values alone are also found by the QR iteration of DBDSQR.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DBDSQR: the singular value decomposition B = Q S P' of the n by n upper (uplo Upper)
        /// or lower bidiagonal matrix B with diagonal d and off-diagonal e, by implicit zero-shift
        /// and shifted QR; the singular values come back in d in decreasing order, and vt (ncvt
        /// columns) becomes P' vt, u (nru rows) u Q and c (ncc columns) Q' c. work holds 4 n
        /// entries. info &gt; 0 counts the off-diagonal entries that did not converge.
        /// </summary>
        public static void DBDSQR(MatrixTriangle uplo, int n, int ncvt, int nru, int ncc, Array1D<double> d, Array1D<double> e,
            Array2D<double> vt, Array2D<double> u, Array2D<double> c, Array1D<double> work, out int info)
        {
            const double hndrth = 0.01, ten = 10.0, hndrd = 100.0, meigth = -0.125;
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DBDSQR", -info);
                return;
            }
            if (n == 0) return;
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int i, ll = 0, lll, m, isub, iter, maxit, oldll, oldm, idir = 0;
            double cs, sn, r, smax, smin, sminl = 0.0, sminoa, mu, thresh, tol, tolmul, eps, unfl, abss, abse,
                sigmn, sigmx, sinr, cosr, sinl, cosl, shift, sll, h, f, g, oldcs, oldsn;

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
                    e[i - 1] = sn * d[i];
                    d[i] = cs * d[i];
                    work[i - 1] = cs;
                    work[nm1 + i - 1] = sn;
                }
                if (nru > 0) O(MatrixOperationSide.Right, 'V', 'F', nru, n, work, work.From(n - 1), u);
                if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'F', n, ncc, work, work.From(n - 1), c);
            }

            // The tolerance for singular values to relative accuracy.
            tolmul = Math.Max(ten, Math.Min(hndrd, Math.Pow(eps, meigth)));
            tol = tolmul * eps;

            // Approximate largest and smallest singular values.
            smax = 0.0;
            for (i = 1; i <= n; i++) smax = Math.Max(smax, Math.Abs(d[i - 1]));
            for (i = 1; i <= n - 1; i++) smax = Math.Max(smax, Math.Abs(e[i - 1]));
            sminoa = Math.Abs(d[0]);
            if (sminoa != 0.0)
            {
                mu = sminoa;
                for (i = 2; i <= n; i++)
                {
                    mu = Math.Abs(d[i - 1]) * (mu / (mu + Math.Abs(e[i - 2])));
                    sminoa = Math.Min(sminoa, mu);
                    if (sminoa == 0.0) break;
                }
            }
            sminoa = sminoa / Math.Sqrt(n);
            thresh = Math.Max(tol * sminoa, maxitr * n * n * unfl);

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
            smax = Math.Abs(d[m - 1]);
            smin = smax;
            bool split = false;
            for (lll = 1; lll <= m - 1; lll++)
            {
                ll = m - lll;
                abss = Math.Abs(d[ll - 1]);
                abse = Math.Abs(e[ll - 1]);
                if (abse <= thresh)
                {
                    split = true;
                    break;
                }
                smin = Math.Min(smin, abss);
                smax = Math.Max(smax, Math.Max(abss, abse));
            }
            if (split)
            {
                e[ll - 1] = 0.0;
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
                e[m - 2] = 0.0;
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
                if (Math.Abs(d[ll - 1]) >= Math.Abs(d[m - 1]))
                    idir = 1;
                else
                    idir = 2;
            }

            // Convergence tests.
            if (idir == 1)
            {
                // Forward: first the standard test at the bottom.
                if (Math.Abs(e[m - 2]) <= Math.Abs(tol) * Math.Abs(d[m - 1]))
                {
                    e[m - 2] = 0.0;
                    goto MainLoop;
                }
                mu = Math.Abs(d[ll - 1]);
                sminl = mu;
                for (lll = ll; lll <= m - 1; lll++)
                {
                    if (Math.Abs(e[lll - 1]) <= tol * mu)
                    {
                        e[lll - 1] = 0.0;
                        goto MainLoop;
                    }
                    mu = Math.Abs(d[lll]) * (mu / (mu + Math.Abs(e[lll - 1])));
                    sminl = Math.Min(sminl, mu);
                }
            }
            else
            {
                // Backward: first the standard test at the top.
                if (Math.Abs(e[ll - 1]) <= Math.Abs(tol) * Math.Abs(d[ll - 1]))
                {
                    e[ll - 1] = 0.0;
                    goto MainLoop;
                }
                mu = Math.Abs(d[m - 1]);
                sminl = mu;
                for (lll = m - 1; lll >= ll; lll--)
                {
                    if (Math.Abs(e[lll - 1]) <= tol * mu)
                    {
                        e[lll - 1] = 0.0;
                        goto MainLoop;
                    }
                    mu = Math.Abs(d[lll - 1]) * (mu / (mu + Math.Abs(e[lll - 1])));
                    sminl = Math.Min(sminl, mu);
                }
            }
            oldll = ll;
            oldm = m;

            // The shift: zero where shifting would ruin relative accuracy.
            if (n * tol * (sminl / smax) <= Math.Max(eps, hndrth * tol))
                shift = 0.0;
            else
            {
                // From the 2 by 2 block at the end.
                if (idir == 1)
                {
                    sll = Math.Abs(d[ll - 1]);
                    DLAS2(d[m - 2], e[m - 2], d[m - 1], out shift, out r);
                }
                else
                {
                    sll = Math.Abs(d[m - 1]);
                    DLAS2(d[ll - 1], e[ll - 1], d[ll], out shift, out r);
                }
                // A negligible shift is set to zero.
                if (sll > 0.0)
                {
                    if ((shift / sll) * (shift / sll) < eps) shift = 0.0;
                }
            }

            iter = iter + m - ll;

            if (shift == 0.0)
            {
                if (idir == 1)
                {
                    // Zero-shift QR, chasing the bulge from top to bottom.
                    cs = 1.0;
                    oldcs = 1.0;
                    oldsn = 0.0;
                    for (i = ll; i <= m - 1; i++)
                    {
                        V(d[i - 1] * cs, e[i - 1], out cs, out sn, out r);
                        if (i > ll) e[i - 2] = oldsn * r;
                        V(oldcs * r, d[i] * sn, out oldcs, out oldsn, out double di);
                        d[i - 1] = di;
                        work[i - ll] = cs;
                        work[i - ll + nm1] = sn;
                        work[i - ll + nm12] = oldcs;
                        work[i - ll + nm13] = oldsn;
                    }
                    h = d[m - 1] * cs;
                    d[m - 1] = h * oldcs;
                    e[m - 2] = h * oldsn;
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncvt, work, work.From(n - 1), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'F', nru, m - ll + 1, work.From(nm12), work.From(nm13), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'F', m - ll + 1, ncc, work.From(nm12), work.From(nm13), c.From(ll - 1, 0));
                    if (Math.Abs(e[m - 2]) <= thresh) e[m - 2] = 0.0;
                }
                else
                {
                    // Zero-shift QR, chasing the bulge from bottom to top.
                    cs = 1.0;
                    oldcs = 1.0;
                    oldsn = 0.0;
                    for (i = m; i >= ll + 1; i--)
                    {
                        V(d[i - 1] * cs, e[i - 2], out cs, out sn, out r);
                        if (i < m) e[i - 1] = oldsn * r;
                        V(oldcs * r, d[i - 2] * sn, out oldcs, out oldsn, out double di);
                        d[i - 1] = di;
                        work[i - ll - 1] = cs;
                        work[i - ll - 1 + nm1] = -sn;
                        work[i - ll - 1 + nm12] = oldcs;
                        work[i - ll - 1 + nm13] = -oldsn;
                    }
                    h = d[ll - 1] * cs;
                    d[ll - 1] = h * oldcs;
                    e[ll - 1] = h * oldsn;
                    if (ncvt > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncvt, work.From(nm12), work.From(nm13), vt.From(ll - 1, 0));
                    if (nru > 0) O(MatrixOperationSide.Right, 'V', 'B', nru, m - ll + 1, work, work.From(n - 1), u.From(0, ll - 1));
                    if (ncc > 0) O(MatrixOperationSide.Left, 'V', 'B', m - ll + 1, ncc, work, work.From(n - 1), c.From(ll - 1, 0));
                    if (Math.Abs(e[ll - 1]) <= thresh) e[ll - 1] = 0.0;
                }
            }
            else
            {
                if (idir == 1)
                {
                    // Shifted QR, chasing the bulge from top to bottom.
                    f = (Math.Abs(d[ll - 1]) - shift) * (CopySign(1.0, d[ll - 1]) + shift / d[ll - 1]);
                    g = e[ll - 1];
                    for (i = ll; i <= m - 1; i++)
                    {
                        V(f, g, out cosr, out sinr, out r);
                        if (i > ll) e[i - 2] = r;
                        f = cosr * d[i - 1] + sinr * e[i - 1];
                        e[i - 1] = cosr * e[i - 1] - sinr * d[i - 1];
                        g = sinr * d[i];
                        d[i] = cosr * d[i];
                        V(f, g, out cosl, out sinl, out r);
                        d[i - 1] = r;
                        f = cosl * e[i - 1] + sinl * d[i];
                        d[i] = cosl * d[i] - sinl * e[i - 1];
                        if (i < m - 1)
                        {
                            g = sinl * e[i];
                            e[i] = cosl * e[i];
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
                    if (Math.Abs(e[m - 2]) <= thresh) e[m - 2] = 0.0;
                }
                else
                {
                    // Shifted QR, chasing the bulge from bottom to top.
                    f = (Math.Abs(d[m - 1]) - shift) * (CopySign(1.0, d[m - 1]) + shift / d[m - 1]);
                    g = e[m - 2];
                    for (i = m; i >= ll + 1; i--)
                    {
                        V(f, g, out cosr, out sinr, out r);
                        if (i < m) e[i - 1] = r;
                        f = cosr * d[i - 1] + sinr * e[i - 2];
                        e[i - 2] = cosr * e[i - 2] - sinr * d[i - 1];
                        g = sinr * d[i - 2];
                        d[i - 2] = cosr * d[i - 2];
                        V(f, g, out cosl, out sinl, out r);
                        d[i - 1] = r;
                        f = cosl * e[i - 2] + sinl * d[i - 2];
                        d[i - 2] = cosl * d[i - 2] - sinl * e[i - 2];
                        if (i > ll + 1)
                        {
                            g = sinl * e[i - 3];
                            e[i - 3] = cosl * e[i - 3];
                        }
                        work[i - ll - 1] = cosr;
                        work[i - ll - 1 + nm1] = -sinr;
                        work[i - ll - 1 + nm12] = cosl;
                        work[i - ll - 1 + nm13] = -sinl;
                    }
                    e[ll - 1] = f;
                    if (Math.Abs(e[ll - 1]) <= thresh) e[ll - 1] = 0.0;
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
                if (d[i - 1] < 0.0)
                {
                    d[i - 1] = -d[i - 1];
                    if (ncvt > 0) ops.MultiplyInPlace(ncvt, -1.0, vt.Row(i - 1));
                }
            }
            // Sort into decreasing order, one transposition per singular vector.
            for (i = 1; i <= n - 1; i++)
            {
                isub = 1;
                smin = d[0];
                for (int j = 2; j <= n + 1 - i; j++)
                {
                    if (d[j - 1] <= smin)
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
                if (e[i - 1] != 0.0) info = info + 1;
        }

        /// <summary>
        /// DLASD5: the i-th (one-based) square root sigma of the two-pole secular equation
        /// 1 + rho * sum(z(j)^2 / ((d(j) - sigma)(d(j) + sigma))) = 0 with 0 &lt;= d(1) &lt; d(2);
        /// delta(j) returns d(j) - sigma and work(j) d(j) + sigma.
        /// </summary>
        public static void DLASD5(int i, Array1D<double> d, Array1D<double> z, Array1D<double> delta, double rho,
            out double dsigma, Array1D<double> work)
        {
            double b, c, tau, w;
            double del = d[1] - d[0];
            double delsq = del * (d[1] + d[0]);
            if (i == 1)
            {
                w = 1.0 + 4.0 * rho * (z[1] * z[1] / (d[0] + 3.0 * d[1]) - z[0] * z[0] / (3.0 * d[0] + d[1])) / del;
                if (w > 0.0)
                {
                    b = delsq + rho * (z[0] * z[0] + z[1] * z[1]);
                    c = rho * z[0] * z[0] * delsq;
                    // tau is first dsigma^2 - d(1)^2, then dsigma - d(1).
                    tau = 2.0 * c / (b + Math.Sqrt(Math.Abs(b * b - 4.0 * c)));
                    tau = tau / (d[0] + Math.Sqrt(d[0] * d[0] + tau));
                    dsigma = d[0] + tau;
                    delta[0] = -tau;
                    delta[1] = del - tau;
                    work[0] = 2.0 * d[0] + tau;
                    work[1] = (d[0] + tau) + d[1];
                }
                else
                {
                    b = -delsq + rho * (z[0] * z[0] + z[1] * z[1]);
                    c = rho * z[1] * z[1] * delsq;
                    // tau is first dsigma^2 - d(2)^2, then dsigma - d(2).
                    if (b > 0.0)
                        tau = -2.0 * c / (b + Math.Sqrt(b * b + 4.0 * c));
                    else
                        tau = (b - Math.Sqrt(b * b + 4.0 * c)) / 2.0;
                    tau = tau / (d[1] + Math.Sqrt(Math.Abs(d[1] * d[1] + tau)));
                    dsigma = d[1] + tau;
                    delta[0] = -(del + tau);
                    delta[1] = -tau;
                    work[0] = d[0] + tau + d[1];
                    work[1] = 2.0 * d[1] + tau;
                }
            }
            else
            {
                // i = 2.
                b = -delsq + rho * (z[0] * z[0] + z[1] * z[1]);
                c = rho * z[1] * z[1] * delsq;
                if (b > 0.0)
                    tau = (b + Math.Sqrt(b * b + 4.0 * c)) / 2.0;
                else
                    tau = 2.0 * c / (-b + Math.Sqrt(b * b + 4.0 * c));
                tau = tau / (d[1] + Math.Sqrt(d[1] * d[1] + tau));
                dsigma = d[1] + tau;
                delta[0] = -(del + tau);
                delta[1] = -tau;
                work[0] = d[0] + tau + d[1];
                work[1] = 2.0 * d[1] + tau;
            }
        }

        /// <summary>
        /// DLASD4: the i-th (one-based) square root sigma of the secular equation
        /// 1 + rho * sum(z(j)^2 / ((d(j) - sigma)(d(j) + sigma))) = 0 for 0 &lt;= d ascending,
        /// rho &gt; 0 and norm(z) = 1; delta(j) returns d(j) - sigma and work(j) d(j) + sigma,
        /// both accurate. info = 1 when 400 iterations did not converge.
        /// </summary>
        public static void DLASD4(int n, int i, Array1D<double> d, Array1D<double> z, Array1D<double> delta, double rho,
            out double sigma, Array1D<double> work, out int info)
        {
            const int maxit = 400;
            info = 0;
            if (n == 1)
            {
                // Then i = 1.
                sigma = Math.Sqrt(d[0] * d[0] + rho * z[0] * z[0]);
                delta[0] = 1.0;
                work[0] = 1.0;
                return;
            }
            if (n == 2)
            {
                DLASD5(i, d, z, delta, rho, out sigma, work);
                return;
            }

            double eps = DLAMCH('E');
            double rhoinv = 1.0 / rho;
            double tau2 = 0.0;
            double a, b, c, w, tau, temp, temp1, temp2, psi, dpsi, phi, dphi, erretm, eta, dw, prew, delsq, dtnsq, dtnsq1;
            int niter, iter;

            if (i == n)
            {
                // The case i = n.
                int ii = n - 1;
                niter = 1;

                // Initial guess.
                temp = rho / 2.0;
                temp1 = temp / (d[n - 1] + Math.Sqrt(d[n - 1] * d[n - 1] + temp));
                for (int j = 0; j < n; j++)
                {
                    work[j] = d[j] + d[n - 1] + temp1;
                    delta[j] = (d[j] - d[n - 1]) - temp1;
                }
                psi = 0.0;
                for (int j = 0; j < n - 2; j++)
                    psi += z[j] * z[j] / (delta[j] * work[j]);
                c = rhoinv + psi;
                w = c + z[ii - 1] * z[ii - 1] / (delta[ii - 1] * work[ii - 1]) + z[n - 1] * z[n - 1] / (delta[n - 1] * work[n - 1]);

                if (w <= 0.0)
                {
                    temp1 = Math.Sqrt(d[n - 1] * d[n - 1] + rho);
                    temp = z[n - 2] * z[n - 2] / ((d[n - 2] + temp1) * (d[n - 1] - d[n - 2] + rho / (d[n - 1] + temp1)))
                        + z[n - 1] * z[n - 1] / rho;
                    // tau2 approximates sigma_n^2 - d(n)^2.
                    if (c <= temp)
                        tau = rho;
                    else
                    {
                        delsq = (d[n - 1] - d[n - 2]) * (d[n - 1] + d[n - 2]);
                        a = -c * delsq + z[n - 2] * z[n - 2] + z[n - 1] * z[n - 1];
                        b = z[n - 1] * z[n - 1] * delsq;
                        if (a < 0.0)
                            tau2 = 2.0 * b / (Math.Sqrt(a * a + 4.0 * b * c) - a);
                        else
                            tau2 = (a + Math.Sqrt(a * a + 4.0 * b * c)) / (2.0 * c);
                        tau = tau2 / (d[n - 1] + Math.Sqrt(d[n - 1] * d[n - 1] + tau2));
                    }
                }
                else
                {
                    delsq = (d[n - 1] - d[n - 2]) * (d[n - 1] + d[n - 2]);
                    a = -c * delsq + z[n - 2] * z[n - 2] + z[n - 1] * z[n - 1];
                    b = z[n - 1] * z[n - 1] * delsq;
                    if (a < 0.0)
                        tau2 = 2.0 * b / (Math.Sqrt(a * a + 4.0 * b * c) - a);
                    else
                        tau2 = (a + Math.Sqrt(a * a + 4.0 * b * c)) / (2.0 * c);
                    tau = tau2 / (d[n - 1] + Math.Sqrt(d[n - 1] * d[n - 1] + tau2));
                }

                // tau approximates sigma_n - d(n).
                sigma = d[n - 1] + tau;
                for (int j = 0; j < n; j++)
                {
                    delta[j] = (d[j] - d[n - 1]) - tau;
                    work[j] = d[j] + d[n - 1] + tau;
                }
                SingularLastRootTerms(n, ii, z, delta, work, rhoinv, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Test for convergence.
                if (Math.Abs(w) <= eps * erretm) return;

                // Calculate the new step.
                niter = niter + 1;
                dtnsq1 = work[n - 2] * delta[n - 2];
                dtnsq = work[n - 1] * delta[n - 1];
                c = w - dtnsq1 * dpsi - dtnsq * dphi;
                a = (dtnsq + dtnsq1) * w - dtnsq * dtnsq1 * (dpsi + dphi);
                b = dtnsq * dtnsq1 * w;
                if (c < 0.0) c = Math.Abs(c);
                if (c == 0.0)
                    eta = rho - sigma * sigma;
                else if (a >= 0.0)
                    eta = (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                else
                    eta = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (w * eta > 0.0) eta = -w / (dpsi + dphi);
                temp = eta - dtnsq;
                if (temp > rho) eta = rho + dtnsq;
                eta = eta / (sigma + Math.Sqrt(eta + sigma * sigma));
                tau += eta;
                sigma += eta;
                for (int j = 0; j < n; j++)
                {
                    delta[j] -= eta;
                    work[j] += eta;
                }
                SingularLastRootTerms(n, ii, z, delta, work, rhoinv, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Main loop to update delta and work.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (Math.Abs(w) <= eps * erretm) return;

                    // Calculate the new step.
                    dtnsq1 = work[n - 2] * delta[n - 2];
                    dtnsq = work[n - 1] * delta[n - 1];
                    c = w - dtnsq1 * dpsi - dtnsq * dphi;
                    a = (dtnsq + dtnsq1) * w - dtnsq1 * dtnsq * (dpsi + dphi);
                    b = dtnsq1 * dtnsq * w;
                    if (a >= 0.0)
                        eta = (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                    else
                        eta = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                    if (w * eta > 0.0) eta = -w / (dpsi + dphi);
                    temp = eta - dtnsq;
                    if (temp <= 0.0) eta = eta / 2.0;
                    eta = eta / (sigma + Math.Sqrt(eta + sigma * sigma));
                    tau += eta;
                    sigma += eta;
                    for (int j = 0; j < n; j++)
                    {
                        delta[j] -= eta;
                        work[j] += eta;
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
            delsq = (d[ip1 - 1] - d[i - 1]) * (d[ip1 - 1] + d[i - 1]);
            double delsq2 = delsq / 2.0;
            double sq2 = Math.Sqrt((d[i - 1] * d[i - 1] + d[ip1 - 1] * d[ip1 - 1]) / 2.0);
            temp = delsq2 / (d[i - 1] + sq2);
            for (int j = 0; j < n; j++)
            {
                work[j] = d[j] + d[i - 1] + temp;
                delta[j] = (d[j] - d[i - 1]) - temp;
            }
            psi = 0.0;
            for (int j = 1; j <= i - 1; j++)
                psi += z[j - 1] * z[j - 1] / (work[j - 1] * delta[j - 1]);
            phi = 0.0;
            for (int j = n; j >= i + 2; j--)
                phi += z[j - 1] * z[j - 1] / (work[j - 1] * delta[j - 1]);
            c = rhoinv + psi + phi;
            w = c + z[i - 1] * z[i - 1] / (work[i - 1] * delta[i - 1]) + z[ip1 - 1] * z[ip1 - 1] / (work[ip1 - 1] * delta[ip1 - 1]);

            bool geomavg = false;
            bool orgati;
            int iiIndex;
            double sglb, sgub;
            if (w > 0.0)
            {
                // d(i)^2 &lt; sigma_i^2 &lt; (d(i)^2 + d(i+1)^2) / 2: d(i) is the origin.
                orgati = true;
                iiIndex = i;
                sglb = 0.0;
                sgub = delsq2 / (d[i - 1] + sq2);
                a = c * delsq + z[i - 1] * z[i - 1] + z[ip1 - 1] * z[ip1 - 1];
                b = z[i - 1] * z[i - 1] * delsq;
                if (a > 0.0)
                    tau2 = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                else
                    tau2 = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                // tau2 estimates sigma^2 - d(i)^2, tau then sigma - d(i).
                tau = tau2 / (d[i - 1] + Math.Sqrt(d[i - 1] * d[i - 1] + tau2));
                temp = Math.Sqrt(eps);
                if (d[i - 1] <= temp * d[ip1 - 1] && Math.Abs(z[i - 1]) <= temp && d[i - 1] > 0.0)
                {
                    tau = Math.Min(10.0 * d[i - 1], sgub);
                    geomavg = true;
                }
            }
            else
            {
                // (d(i)^2 + d(i+1)^2) / 2 &lt;= sigma_i^2 &lt; d(i+1)^2: d(i+1) is the origin.
                orgati = false;
                iiIndex = ip1;
                sglb = -delsq2 / (d[iiIndex - 1] + sq2);
                sgub = 0.0;
                a = c * delsq - z[i - 1] * z[i - 1] - z[ip1 - 1] * z[ip1 - 1];
                b = z[ip1 - 1] * z[ip1 - 1] * delsq;
                if (a < 0.0)
                    tau2 = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a + 4.0 * b * c)));
                else
                    tau2 = -(a + Math.Sqrt(Math.Abs(a * a + 4.0 * b * c))) / (2.0 * c);
                // tau2 estimates sigma^2 - d(i+1)^2, tau then sigma - d(i+1).
                tau = tau2 / (d[ip1 - 1] + Math.Sqrt(Math.Abs(d[ip1 - 1] * d[ip1 - 1] + tau2)));
            }

            int iiv = iiIndex;
            sigma = d[iiv - 1] + tau;
            for (int j = 0; j < n; j++)
            {
                work[j] = d[j] + d[iiv - 1] + tau;
                delta[j] = (d[j] - d[iiv - 1]) - tau;
            }
            int iim1 = iiv - 1;
            int iip1 = iiv + 1;

            SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
            w = rhoinv + phi + psi;

            // w is the secular function with its ii-th term removed.
            bool swtch3 = false;
            if (orgati)
            {
                if (w < 0.0) swtch3 = true;
            }
            else
            {
                if (w > 0.0) swtch3 = true;
            }
            if (iiv == 1 || iiv == n) swtch3 = false;

            temp = z[iiv - 1] / (work[iiv - 1] * delta[iiv - 1]);
            dw = dpsi + dphi + temp * temp;
            temp = z[iiv - 1] * temp;
            w = w + temp;
            erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp);

            // Test for convergence.
            if (Math.Abs(w) <= eps * erretm) return;

            if (w <= 0.0)
                sglb = Math.Max(sglb, tau);
            else
                sgub = Math.Min(sgub, tau);

            // Calculate the new step.
            niter = niter + 1;
            bool swtch = false;
            double[] zz = new double[3];
            double[] dd = new double[3];
            eta = SingularStep(n, i, iiv, orgati, swtch, ref swtch3, niter, d, z, delta, work, rhoinv, delsq, psi, ref dpsi, phi, ref dphi, dw, w, zz, dd, out info);
            if (info != 0) return;

            // eta should have the sign opposite to w; if roundoff says otherwise, take a Newton
            // step instead.
            if (w * eta >= 0.0) eta = -w / dw;
            eta = eta / (sigma + Math.Sqrt(sigma * sigma + eta));
            temp = tau + eta;
            if (temp > sgub || temp < sglb)
            {
                if (w < 0.0)
                    eta = (sgub - tau) / 2.0;
                else
                    eta = (sglb - tau) / 2.0;
                if (geomavg)
                {
                    if (w < 0.0)
                    {
                        if (tau > 0.0) eta = Math.Sqrt(sgub * tau) - tau;
                    }
                    else
                    {
                        if (sglb > 0.0) eta = Math.Sqrt(sglb * tau) - tau;
                    }
                }
            }

            prew = w;
            tau += eta;
            sigma += eta;
            for (int j = 0; j < n; j++)
            {
                work[j] += eta;
                delta[j] -= eta;
            }

            SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
            tau2 = work[iiv - 1] * delta[iiv - 1];
            temp = z[iiv - 1] / tau2;
            dw = dpsi + dphi + temp * temp;
            temp = z[iiv - 1] * temp;
            w = rhoinv + phi + psi + temp;
            erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp);

            if (orgati)
            {
                if (-w > Math.Abs(prew) / 10.0) swtch = true;
            }
            else
            {
                if (w > Math.Abs(prew) / 10.0) swtch = true;
            }

            // Main loop to update delta and work.
            iter = niter + 1;
            for (niter = iter; niter <= maxit; niter++)
            {
                // Test for convergence.
                if (Math.Abs(w) <= eps * erretm) return;

                if (w <= 0.0)
                    sglb = Math.Max(sglb, tau);
                else
                    sgub = Math.Min(sgub, tau);

                // Calculate the new step.
                eta = SingularStep(n, i, iiv, orgati, swtch, ref swtch3, niter, d, z, delta, work, rhoinv, delsq, psi, ref dpsi, phi, ref dphi, dw, w, zz, dd, out info);
                if (info != 0) return;

                if (w * eta >= 0.0) eta = -w / dw;
                eta = eta / (sigma + Math.Sqrt(sigma * sigma + eta));
                temp = tau + eta;
                if (temp > sgub || temp < sglb)
                {
                    if (w < 0.0)
                        eta = (sgub - tau) / 2.0;
                    else
                        eta = (sglb - tau) / 2.0;
                    if (geomavg)
                    {
                        if (w < 0.0)
                        {
                            if (tau > 0.0) eta = Math.Sqrt(sgub * tau) - tau;
                        }
                        else
                        {
                            if (sglb > 0.0) eta = Math.Sqrt(sglb * tau) - tau;
                        }
                    }
                }

                tau += eta;
                sigma += eta;
                for (int j = 0; j < n; j++)
                {
                    work[j] += eta;
                    delta[j] -= eta;
                }
                prew = w;

                SingularInnerRootTerms(n, iim1, iip1, z, delta, work, out psi, out dpsi, out phi, out dphi, out erretm);
                tau2 = work[iiv - 1] * delta[iiv - 1];
                temp = z[iiv - 1] / tau2;
                dw = dpsi + dphi + temp * temp;
                temp = z[iiv - 1] * temp;
                w = rhoinv + phi + psi + temp;
                erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp);
                if (w * prew > 0.0 && Math.Abs(w) > Math.Abs(prew) / 10.0) swtch = !swtch;
            }

            // Return with info = 1: no convergence after maxit iterations.
            info = 1;
        }

        /// <summary>
        /// DLASD4's step for an inner root: the two-pole interpolation, or the three-pole one
        /// (DLAED6) when swtch3; a failing DLAED6 turns swtch3 off and falls back to two poles.
        /// Indices are one-based.
        /// </summary>
        private static double SingularStep(int n, int i, int ii, bool orgati, bool swtch, ref bool swtch3, int niter,
            Array1D<double> d, Array1D<double> z, Array1D<double> delta, Array1D<double> work, double rhoinv, double delsq,
            double psi, ref double dpsi, double phi, ref double dphi, double dw, double w, double[] zz, double[] dd, out int info)
        {
            info = 0;
            int ip1 = i + 1;
            int iim1 = ii - 1;
            int iip1 = ii + 1;
            double a, b, c, eta, temp, temp1;
            if (swtch3)
            {
                // Interpolation using the three most relevant poles.
                double dtiim = work[iim1 - 1] * delta[iim1 - 1];
                double dtiip = work[iip1 - 1] * delta[iip1 - 1];
                temp = rhoinv + psi + phi;
                if (swtch)
                {
                    c = temp - dtiim * dpsi - dtiip * dphi;
                    zz[0] = dtiim * dtiim * dpsi;
                    zz[2] = dtiip * dtiip * dphi;
                }
                else if (orgati)
                {
                    temp1 = z[iim1 - 1] / dtiim;
                    temp1 = temp1 * temp1;
                    c = temp - dtiip * (dpsi + dphi) - (d[iim1 - 1] - d[iip1 - 1]) * (d[iim1 - 1] + d[iip1 - 1]) * temp1;
                    zz[0] = z[iim1 - 1] * z[iim1 - 1];
                    if (dpsi < temp1)
                        zz[2] = dtiip * dtiip * dphi;
                    else
                        zz[2] = dtiip * dtiip * ((dpsi - temp1) + dphi);
                }
                else
                {
                    temp1 = z[iip1 - 1] / dtiip;
                    temp1 = temp1 * temp1;
                    c = temp - dtiim * (dpsi + dphi) - (d[iip1 - 1] - d[iim1 - 1]) * (d[iim1 - 1] + d[iip1 - 1]) * temp1;
                    if (dphi < temp1)
                        zz[0] = dtiim * dtiim * dpsi;
                    else
                        zz[0] = dtiim * dtiim * (dpsi + (dphi - temp1));
                    zz[2] = z[iip1 - 1] * z[iip1 - 1];
                }
                zz[1] = z[ii - 1] * z[ii - 1];
                dd[0] = dtiim;
                dd[1] = delta[ii - 1] * work[ii - 1];
                dd[2] = dtiip;
                DLAED6(niter, orgati, c, new Array1D<double>(dd), new Array1D<double>(zz), w, out eta, out info);
                if (info == 0) return eta;
                // DLAED6 failed: switch back to two-pole interpolation.
                swtch3 = false;
                info = 0;
            }

            double dtipsq = work[ip1 - 1] * delta[ip1 - 1];
            double dtisq = work[i - 1] * delta[i - 1];
            if (!swtch)
            {
                if (orgati)
                    c = w - dtipsq * dw + delsq * (z[i - 1] / dtisq) * (z[i - 1] / dtisq);
                else
                    c = w - dtisq * dw - delsq * (z[ip1 - 1] / dtipsq) * (z[ip1 - 1] / dtipsq);
            }
            else
            {
                temp = z[ii - 1] / (work[ii - 1] * delta[ii - 1]);
                if (orgati)
                    dpsi = dpsi + temp * temp;
                else
                    dphi = dphi + temp * temp;
                c = w - dtisq * dpsi - dtipsq * dphi;
            }
            a = (dtipsq + dtisq) * w - dtipsq * dtisq * dw;
            b = dtipsq * dtisq * w;
            if (c == 0.0)
            {
                if (a == 0.0)
                {
                    if (!swtch)
                    {
                        if (orgati)
                            a = z[i - 1] * z[i - 1] + dtipsq * dtipsq * (dpsi + dphi);
                        else
                            a = z[ip1 - 1] * z[ip1 - 1] + dtisq * dtisq * (dpsi + dphi);
                    }
                    else
                        a = dtisq * dtisq * dpsi + dtipsq * dtipsq * dphi;
                }
                eta = b / a;
            }
            else if (a <= 0.0)
                eta = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
            else
                eta = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
            return eta;
        }

        /// <summary>DLASD4's sums for the last root (poles 1..ii and pole n).</summary>
        private static void SingularLastRootTerms(int n, int ii, Array1D<double> z, Array1D<double> delta, Array1D<double> work,
            double rhoinv, out double psi, out double dpsi, out double phi, out double dphi, out double erretm, out double w)
        {
            dpsi = 0.0;
            psi = 0.0;
            erretm = 0.0;
            for (int j = 0; j < ii; j++)
            {
                double t = z[j] / (delta[j] * work[j]);
                psi += z[j] * t;
                dpsi += t * t;
                erretm += psi;
            }
            erretm = Math.Abs(erretm);
            double temp = z[n - 1] / (work[n - 1] * delta[n - 1]);
            phi = z[n - 1] * temp;
            dphi = temp * temp;
            erretm = 8.0 * (-phi - psi) + erretm - phi + rhoinv;
            w = rhoinv + phi + psi;
        }

        /// <summary>DLASD4's sums for an inner root (poles 1..iim1 and iip1..n).</summary>
        private static void SingularInnerRootTerms(int n, int iim1, int iip1, Array1D<double> z, Array1D<double> delta,
            Array1D<double> work, out double psi, out double dpsi, out double phi, out double dphi, out double erretm)
        {
            dpsi = 0.0;
            psi = 0.0;
            erretm = 0.0;
            for (int j = 1; j <= iim1; j++)
            {
                double t = z[j - 1] / (work[j - 1] * delta[j - 1]);
                psi += z[j - 1] * t;
                dpsi += t * t;
                erretm += psi;
            }
            erretm = Math.Abs(erretm);
            dphi = 0.0;
            phi = 0.0;
            for (int j = n; j >= iip1; j--)
            {
                double t = z[j - 1] / (work[j - 1] * delta[j - 1]);
                phi += z[j - 1] * t;
                dphi += t * t;
                erretm += phi;
            }
        }

        /// <summary>
        /// DLASD1: merges two solved halves (nl and nr rows, with the row alpha, beta between
        /// them, sqre 0 or 1 extra column) of the bidiagonal SVD in the divide and conquer:
        /// scales, deflates (DLASD2), solves the secular equation and updates the singular
        /// vectors u (n by n) and vt (m by m) (DLASD3), and returns in idxq the permutation that
        /// sorts d in ascending order. iwork and work are scratch.
        /// </summary>
        public static void DLASD1(int nl, int nr, int sqre, Array1D<double> d, ref double alpha, ref double beta,
            Array2D<double> u, Array2D<double> vt, Array1D<int> idxq, Array1D<int> iwork, Array1D<double> work, out int info)
        {
            info = 0;
            if (nl < 1)
                info = -1;
            else if (nr < 1)
                info = -2;
            else if (sqre < 0 || sqre > 1)
                info = -3;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD1", -info);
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
            double orgnrm = Math.Max(Math.Abs(alpha), Math.Abs(beta));
            d[nl] = 0.0;
            for (int i = 0; i < n; i++)
                if (Math.Abs(d[i]) > orgnrm) orgnrm = Math.Abs(d[i]);
            O('G', 0, 0, orgnrm, 1.0, n, 1, d.AsArray2DFrom(0, n), out info);
            alpha = alpha / orgnrm;
            beta = beta / orgnrm;

            // Deflate singular values.
            DLASD2(nl, nr, sqre, out int k, d, work.From(iz), alpha, beta, u, vt, work.From(isigma),
                work.AsArray2DFrom(iu2, ldu2), work.AsArray2DFrom(ivt2, ldvt2), iwork.From(idxp), iwork.From(idx),
                iwork.From(idxc), idxq, iwork.From(coltyp), out info);

            // Solve the secular equation and update the singular vectors.
            DLASD3(nl, nr, sqre, k, d, work.AsArray2DFrom(iq, k), work.From(isigma), u, work.AsArray2DFrom(iu2, ldu2), vt,
                work.AsArray2DFrom(ivt2, ldvt2), iwork.From(idxc), iwork.From(coltyp), work.From(iz), out info);
            if (info != 0) return;

            // Unscale.
            O('G', 0, 0, 1.0, orgnrm, n, 1, d.AsArray2DFrom(0, n), out info);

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
        public static void DLASD2(int nl, int nr, int sqre, out int k, Array1D<double> d, Array1D<double> z, double alpha,
            double beta, Array2D<double> u, Array2D<double> vt, Array1D<double> dsigma, Array2D<double> u2, Array2D<double> vt2,
            Array1D<int> idxp, Array1D<int> idx, Array1D<int> idxc, Array1D<int> idxq, Array1D<int> coltyp, out int info)
        {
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD2", -info);
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int nlp1 = nl + 1;
            int nlp2 = nl + 2;
            int[] ctot = new int[4];
            int[] psm = new int[4];
            double c = 1.0, s = 0.0, tau;
            int jprev = 0, j, idxj, idxjp;

            // The first part of z, shifting the singular values of the first part one position
            // back. Indices below are one-based.
            double z1 = alpha * vt[nlp1 - 1, nlp1 - 1];
            z[0] = z1;
            for (int i = nl; i >= 1; i--)
            {
                z[i] = alpha * vt[i - 1, nlp1 - 1];
                d[i] = d[i - 1];
                idxq[i] = idxq[i - 1] + 1;
            }
            // The second part of z.
            for (int i = nlp2; i <= m; i++)
                z[i - 1] = beta * vt[i - 1, nlp2 - 1];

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
            double eps = DLAMCH('E');
            double tol = Math.Max(Math.Abs(alpha), Math.Abs(beta));
            tol = 8.0 * eps * Math.Max(Math.Abs(d[n - 1]), tol);

            // Entries with a small z move to the end; close singular values are rotated so that
            // one z entry becomes zero and then move to the end.
            k = 1;
            int k2 = n + 1;
            for (j = 2; j <= n; j++)
            {
                if (Math.Abs(z[j - 1]) <= tol)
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
                if (Math.Abs(z[j - 1]) <= tol)
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    idxp[k2 - 1] = j;
                    coltyp[j - 1] = 4;
                }
                else if (Math.Abs(d[j - 1] - d[jprev - 1]) <= tol)
                {
                    // Deflation is possible.
                    s = z[jprev - 1];
                    c = z[j - 1];
                    tau = V(c, s);
                    c = c / tau;
                    s = -s / tau;
                    z[j - 1] = tau;
                    z[jprev - 1] = 0.0;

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
            dsigma[0] = 0.0;
            double hlftol = tol / 2.0;
            if (Math.Abs(dsigma[1]) <= hlftol) dsigma[1] = hlftol;
            if (m > n)
            {
                z[0] = V(z1, z[m - 1]);
                if (z[0] <= tol)
                {
                    c = 1.0;
                    s = 0.0;
                    z[0] = tol;
                }
                else
                {
                    c = z1 / z[0];
                    s = z[m - 1] / z[0];
                }
            }
            else
            {
                if (Math.Abs(z1) <= tol)
                    z[0] = tol;
                else
                    z[0] = z1;
            }

            // The rest of the updating row goes to z.
            for (int i = 1; i < k; i++)
                z[i] = u2[i, 0];

            // The first column of u2, the first row of vt2 and the last row of vt.
            for (int r = 0; r < n; r++)
                u2[r, 0] = 0.0;
            u2[nlp1 - 1, 0] = 1.0;
            if (m > n)
            {
                for (int i = 1; i <= nlp1; i++)
                {
                    vt[m - 1, i - 1] = -s * vt[nlp1 - 1, i - 1];
                    vt2[0, i - 1] = c * vt[nlp1 - 1, i - 1];
                }
                for (int i = nlp2; i <= m; i++)
                {
                    vt2[0, i - 1] = s * vt[m - 1, i - 1];
                    vt[m - 1, i - 1] = c * vt[m - 1, i - 1];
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
        public static void DLASD3(int nl, int nr, int sqre, int k, Array1D<double> d, Array2D<double> q, Array1D<double> dsigma,
            Array2D<double> u, Array2D<double> u2, Array2D<double> vt, Array2D<double> vt2, Array1D<int> idxc, Array1D<int> ctot,
            Array1D<double> z, out int info)
        {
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD3", -info);
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;

            if (k == 1)
            {
                d[0] = Math.Abs(z[0]);
                for (int r = 0; r < m; r++)
                    vt[0, r] = vt2[0, r];
                if (z[0] > 0.0)
                    for (int r = 0; r < n; r++) u[r, 0] = u2[r, 0];
                else
                    for (int r = 0; r < n; r++) u[r, 0] = -u2[r, 0];
                return;
            }

            // Keep a copy of z, then normalize it.
            for (int i = 0; i < k; i++)
                q[i, 0] = z[i];
            double rho = ops.TwoNorm(k, z);
            O('G', 0, 0, rho, 1.0, k, 1, z.AsArray2DFrom(0, k), out info);
            rho = rho * rho;

            // The new singular values.
            for (int j = 1; j <= k; j++)
            {
                DLASD4(k, j, dsigma, z, u.Column(j - 1), rho, out double sigma, vt.Column(j - 1), out info);
                d[j - 1] = sigma;
                // If the zero finder fails, report the convergence failure.
                if (info != 0) return;
            }

            // The updated z.
            for (int i = 1; i <= k; i++)
            {
                double zi = u[i - 1, k - 1] * vt[i - 1, k - 1];
                for (int j = 1; j <= i - 1; j++)
                    zi = zi * (u[i - 1, j - 1] * vt[i - 1, j - 1] / (dsigma[i - 1] - dsigma[j - 1]) / (dsigma[i - 1] + dsigma[j - 1]));
                for (int j = i; j <= k - 1; j++)
                    zi = zi * (u[i - 1, j - 1] * vt[i - 1, j - 1] / (dsigma[i - 1] - dsigma[j]) / (dsigma[i - 1] + dsigma[j]));
                z[i - 1] = CopySign(Math.Sqrt(Math.Abs(zi)), q[i - 1, 0]);
            }

            // Left singular vectors of the modified diagonal matrix, and what the right ones need.
            for (int i = 1; i <= k; i++)
            {
                vt[0, i - 1] = z[0] / u[0, i - 1] / vt[0, i - 1];
                u[0, i - 1] = -1.0;
                for (int j = 2; j <= k; j++)
                {
                    vt[j - 1, i - 1] = z[j - 1] / u[j - 1, i - 1] / vt[j - 1, i - 1];
                    u[j - 1, i - 1] = dsigma[j - 1] * vt[j - 1, i - 1];
                }
                double temp = ops.TwoNorm(k, u.Column(i - 1));
                q[0, i - 1] = u[0, i - 1] / temp;
                for (int j = 2; j <= k; j++)
                {
                    int jc = idxc[j - 1];
                    q[j - 1, i - 1] = u[jc - 1, i - 1] / temp;
                }
            }

            // Update the left singular vectors.
            var none = TransposeOperation.None;
            if (k == 2)
            {
                ops.MultiplyAndAddInPlace(none, none, n, k, k, 1.0, u2, q, 0.0, u);
            }
            else
            {
                if (ctot[0] > 0)
                {
                    ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[0], 1.0, u2.From(0, 1), q.From(1, 0), 0.0, u);
                    if (ctot[2] > 0)
                    {
                        int ktemp = 2 + ctot[0] + ctot[1];
                        ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[2], 1.0, u2.From(0, ktemp - 1), q.From(ktemp - 1, 0), 1.0, u);
                    }
                }
                else if (ctot[2] > 0)
                {
                    int ktemp = 2 + ctot[0] + ctot[1];
                    ops.MultiplyAndAddInPlace(none, none, nl, k, ctot[2], 1.0, u2.From(0, ktemp - 1), q.From(ktemp - 1, 0), 0.0, u);
                }
                else
                    V(MatrixTriangle.Both, nl, k, u2, u);
                for (int j = 0; j < k; j++)
                    u[nlp1 - 1, j] = q[0, j];
                int kt = 2 + ctot[0];
                int ctemp = ctot[1] + ctot[2];
                ops.MultiplyAndAddInPlace(none, none, nr, k, ctemp, 1.0, u2.From(nlp2 - 1, kt - 1), q.From(kt - 1, 0), 0.0, u.From(nlp2 - 1, 0));
            }

            // The right singular vectors.
            for (int i = 1; i <= k; i++)
            {
                double temp = ops.TwoNorm(k, vt.Column(i - 1));
                q[i - 1, 0] = vt[0, i - 1] / temp;
                for (int j = 2; j <= k; j++)
                {
                    int jc = idxc[j - 1];
                    q[i - 1, j - 1] = vt[jc - 1, i - 1] / temp;
                }
            }

            // Update the right singular vectors.
            if (k == 2)
            {
                ops.MultiplyAndAddInPlace(none, none, k, m, k, 1.0, q, vt2, 0.0, vt);
                return;
            }
            int kt1 = 1 + ctot[0];
            ops.MultiplyAndAddInPlace(none, none, k, nlp1, kt1, 1.0, q, vt2, 0.0, vt);
            int kt2 = 2 + ctot[0] + ctot[1];
            if (kt2 <= vt2.LeadingDimension && ctot[2] > 0)
                ops.MultiplyAndAddInPlace(none, none, k, nlp1, ctot[2], 1.0, q.From(0, kt2 - 1), vt2.From(kt2 - 1, 0), 1.0, vt);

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
            ops.MultiplyAndAddInPlace(none, none, k, nrp1, ctemp2, 1.0, q.From(0, kt3 - 1), vt2.From(kt3 - 1, nlp2 - 1), 0.0, vt.From(0, nlp2 - 1));
        }

        /// <summary>
        /// DLASDA: the divide and conquer SVD of an n by (n + sqre) upper bidiagonal matrix in
        /// compact form (icompq 1: u, vt, k, difl, difr, z, poles, givptr, givcol, perm, givnum,
        /// c and s keep what DLASD0's callers need to apply the vectors; icompq 0: singular
        /// values only). Leaves of at most smlsiz rows are solved by DLASDQ and merged bottom-up
        /// by DLASD6.
        /// </summary>
        public static void DLASDA(int icompq, int smlsiz, int n, int sqre, Array1D<double> d, Array1D<double> e, Array2D<double> u,
            Array2D<double> vt, Array1D<int> k, Array2D<double> difl, Array2D<double> difr, Array2D<double> z,
            Array2D<double> poles, Array1D<int> givptr, Array2D<int> givcol, int ldgcol, Array2D<int> perm,
            Array2D<double> givnum, Array1D<double> c, Array1D<double> s, Array1D<double> work, Array1D<int> iwork, out int info)
        {
            info = 0;
            int ldu = u.LeadingDimension;
            if (icompq < 0 || icompq > 1)
                info = -1;
            else if (smlsiz < 3)
                info = -2;
            else if (n < 0)
                info = -3;
            else if (sqre < 0 || sqre > 1)
                info = -4;
            else if (ldu < n + sqre)
                info = -8;
            else if (ldgcol < n)
                info = -17;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASDA", -info);
                return;
            }
            int m = n + sqre;

            // A small matrix goes to DLASDQ directly.
            if (n <= smlsiz)
            {
                if (icompq == 0)
                    DLASDQ(MatrixTriangle.Upper, sqre, n, 0, 0, 0, d, e, vt, u, u, work, out info);
                else
                    DLASDQ(MatrixTriangle.Upper, sqre, n, m, n, 0, d, e, vt, u, u, work, out info);
                return;
            }

            // Book-keeping and the computation tree; offsets below are one-based as in LAPACK.
            int inode = 1;
            int ndiml = inode + n;
            int ndimr = ndiml + n;
            int idxq = ndimr + n;
            int iwk = idxq + n;
            int ncc = 0;
            int nru = 0;
            int smlszp = smlsiz + 1;
            int vf = 1;
            int vl = vf + m;
            int nwork1 = vl + m;
            int nwork2 = nwork1 + smlszp * smlszp;
            DLASDT(n, out int nlvl, out int nd, iwork.From(inode - 1), iwork.From(ndiml - 1), iwork.From(ndimr - 1), smlsiz);

            // The leaves are solved by DLASDQ.
            int ndb1 = (nd + 1) / 2;
            for (int i = ndb1; i <= nd; i++)
            {
                // ic: centre row of the node; nl, nr: rows of the left and right subproblems;
                // nlf, nrf: their first rows.
                int i1 = i - 1;
                int ic = iwork[inode + i1 - 1];
                int nl = iwork[ndiml + i1 - 1];
                int nlp1 = nl + 1;
                int nr = iwork[ndimr + i1 - 1];
                int nlf = ic - nl;
                int nrf = ic + 1;
                int idxqi = idxq + nlf - 2;
                int vfi = vf + nlf - 1;
                int vli = vl + nlf - 1;
                int sqrei = 1;
                if (icompq == 0)
                {
                    O(MatrixTriangle.Both, nlp1, nlp1, 0.0, 1.0, work.AsArray2DFrom(nwork1 - 1, smlszp));
                    DLASDQ(MatrixTriangle.Upper, sqrei, nl, nlp1, nru, ncc, d.From(nlf - 1), e.From(nlf - 1),
                        work.AsArray2DFrom(nwork1 - 1, smlszp), work.AsArray2DFrom(nwork2 - 1, nl),
                        work.AsArray2DFrom(nwork2 - 1, nl), work.From(nwork2 - 1), out info);
                    int itemp = nwork1 + nl * smlszp;
                    for (int j = 0; j < nlp1; j++)
                    {
                        work[vfi - 1 + j] = work[nwork1 - 1 + j];
                        work[vli - 1 + j] = work[itemp - 1 + j];
                    }
                }
                else
                {
                    O(MatrixTriangle.Both, nl, nl, 0.0, 1.0, u.From(nlf - 1, 0));
                    O(MatrixTriangle.Both, nlp1, nlp1, 0.0, 1.0, vt.From(nlf - 1, 0));
                    DLASDQ(MatrixTriangle.Upper, sqrei, nl, nlp1, nl, ncc, d.From(nlf - 1), e.From(nlf - 1), vt.From(nlf - 1, 0),
                        u.From(nlf - 1, 0), u.From(nlf - 1, 0), work.From(nwork1 - 1), out info);
                    for (int j = 0; j < nlp1; j++)
                    {
                        work[vfi - 1 + j] = vt[nlf - 1 + j, 0];
                        work[vli - 1 + j] = vt[nlf - 1 + j, nlp1 - 1];
                    }
                }
                if (info != 0) return;
                for (int j = 1; j <= nl; j++)
                    iwork[idxqi + j - 1] = j;
                if (i == nd && sqre == 0)
                    sqrei = 0;
                else
                    sqrei = 1;
                idxqi = idxqi + nlp1;
                vfi = vfi + nlp1;
                vli = vli + nlp1;
                int nrp1 = nr + sqrei;
                if (icompq == 0)
                {
                    O(MatrixTriangle.Both, nrp1, nrp1, 0.0, 1.0, work.AsArray2DFrom(nwork1 - 1, smlszp));
                    DLASDQ(MatrixTriangle.Upper, sqrei, nr, nrp1, nru, ncc, d.From(nrf - 1), e.From(nrf - 1),
                        work.AsArray2DFrom(nwork1 - 1, smlszp), work.AsArray2DFrom(nwork2 - 1, nr),
                        work.AsArray2DFrom(nwork2 - 1, nr), work.From(nwork2 - 1), out info);
                    int itemp = nwork1 + (nrp1 - 1) * smlszp;
                    for (int j = 0; j < nrp1; j++)
                    {
                        work[vfi - 1 + j] = work[nwork1 - 1 + j];
                        work[vli - 1 + j] = work[itemp - 1 + j];
                    }
                }
                else
                {
                    O(MatrixTriangle.Both, nr, nr, 0.0, 1.0, u.From(nrf - 1, 0));
                    O(MatrixTriangle.Both, nrp1, nrp1, 0.0, 1.0, vt.From(nrf - 1, 0));
                    DLASDQ(MatrixTriangle.Upper, sqrei, nr, nrp1, nr, ncc, d.From(nrf - 1), e.From(nrf - 1), vt.From(nrf - 1, 0),
                        u.From(nrf - 1, 0), u.From(nrf - 1, 0), work.From(nwork1 - 1), out info);
                    for (int j = 0; j < nrp1; j++)
                    {
                        work[vfi - 1 + j] = vt[nrf - 1 + j, 0];
                        work[vli - 1 + j] = vt[nrf - 1 + j, nrp1 - 1];
                    }
                }
                if (info != 0) return;
                for (int j = 1; j <= nr; j++)
                    iwork[idxqi + j - 1] = j;
            }

            // Conquer each subproblem bottom-up.
            int jj = 1 << nlvl;
            for (int lvl = nlvl; lvl >= 1; lvl--)
            {
                int lvl2 = lvl * 2 - 1;
                // The first node lf and last node ll on level lvl.
                int lf, ll;
                if (lvl == 1)
                {
                    lf = 1;
                    ll = 1;
                }
                else
                {
                    lf = 1 << (lvl - 1);
                    ll = 2 * lf - 1;
                }
                for (int i = lf; i <= ll; i++)
                {
                    int im1 = i - 1;
                    int ic = iwork[inode + im1 - 1];
                    int nl = iwork[ndiml + im1 - 1];
                    int nr = iwork[ndimr + im1 - 1];
                    int nlf = ic - nl;
                    int sqrei = i == ll ? sqre : 1;
                    int vfi = vf + nlf - 1;
                    int vli = vl + nlf - 1;
                    int idxqi = idxq + nlf - 1;
                    double alpha = d[ic - 1];
                    double beta = e[ic - 1];
                    int gp, kk;
                    double cc, ss;
                    if (icompq == 0)
                    {
                        DLASD6(icompq, nl, nr, sqrei, d.From(nlf - 1), work.From(vfi - 1), work.From(vli - 1), ref alpha, ref beta,
                            iwork.From(idxqi - 1), perm.Column(0), out gp, givcol, ldgcol, givnum, ldu, poles,
                            difl.Column(0), difr.Column(0), z.Column(0), out kk, out cc, out ss, work.From(nwork1 - 1),
                            iwork.From(iwk - 1), out info);
                        givptr[0] = gp;
                        k[0] = kk;
                        c[0] = cc;
                        s[0] = ss;
                    }
                    else
                    {
                        jj = jj - 1;
                        DLASD6(icompq, nl, nr, sqrei, d.From(nlf - 1), work.From(vfi - 1), work.From(vli - 1), ref alpha, ref beta,
                            iwork.From(idxqi - 1), perm.ColumnFrom(nlf - 1, lvl - 1), out gp, givcol.From(nlf - 1, lvl2 - 1), ldgcol,
                            givnum.From(nlf - 1, lvl2 - 1), ldu, poles.From(nlf - 1, lvl2 - 1), difl.ColumnFrom(nlf - 1, lvl - 1),
                            difr.ColumnFrom(nlf - 1, lvl2 - 1), z.ColumnFrom(nlf - 1, lvl - 1), out kk, out cc, out ss,
                            work.From(nwork1 - 1), iwork.From(iwk - 1), out info);
                        givptr[jj - 1] = gp;
                        k[jj - 1] = kk;
                        c[jj - 1] = cc;
                        s[jj - 1] = ss;
                    }
                    if (info != 0) return;
                }
            }
        }

        /// <summary>
        /// DLASDQ: computes the SVD of a bidiagonal matrix with b = 0 (square) or 1 (one extra column),
        /// optionally updating n, p and q; results are sorted into increasing order. s reports the
        /// first bad argument as a negative position.
        /// </summary>
        public static void DLASDQ(MatrixTriangle a, int b, int c, int e, int f, int i, Array1D<double> k, Array1D<double> m, Array2D<double> n, Array2D<double> p, Array2D<double> q, Array1D<double> r, out int s)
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
            double ap;
            double @as;
            double by;
            double ca;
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASDQ", -s);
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
                    V(k[u], m[u], out ap, out ca, out @as);
                    k[u] = @as;
                    m[u] = (ca * k[u + 1]);
                    k[u + 1] = (ap * k[u + 1]);
                    if (ip)
                    {
                        r[u] = ap;
                        r[c + u] = ca;
                    }
                }
                V(k[c - 1], m[c - 1], out ap, out ca, out @as);
                k[c - 1] = @as;
                m[c - 1] = 0.0;
                if (ip)
                {
                    r[c - 1] = ap;
                    r[c + c - 1] = ca;
                }
                x = 2;
                ab = 0;
                if (e > 0)
                {
                    O(MatrixOperationSide.Left, 'V', 'F', z + 1, e, r.From(0), r.From(z), n);
                }
            }
            if (x == 2)
            {
                for (u = 0; u < c - 1; u++)
                {
                    V(k[u], m[u], out ap, out ca, out @as);
                    k[u] = @as;
                    m[u] = (ca * k[u + 1]);
                    k[u + 1] = (ap * k[u + 1]);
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
                    V(k[c - 1], m[c - 1], out ap, out ca, out @as);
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
                        O(MatrixOperationSide.Right, 'V', 'F', f, c, r.From(0), r.From(z), p);
                    }
                    else
                    {
                        O(MatrixOperationSide.Right, 'V', 'F', f, z + 1, r.From(0), r.From(z), p);
                    }
                }
                if (i > 0)
                {
                    if (ab == 0)
                    {
                        O(MatrixOperationSide.Left, 'V', 'F', c, i, r.From(0), r.From(z), q);
                    }
                    else
                    {
                        O(MatrixOperationSide.Left, 'V', 'F', z + 1, i, r.From(0), r.From(z), q);
                    }
                }
            }
            //Call the updating procedure.
            DBDSQR(MatrixTriangle.Upper, c, e, f, i, k, m, n, p, q, r, out s);
            //Sort the singular values into increasing order ( insertion sort on s
            //ingular values, but only one transposition per singular vector ).
            for (u = 0; u < c; u++)
            {
                //Scan for smallest S(Is).
                w = u;
                by = k[u];
                for (y = u + 1; y < c; y++)
                {
                    if ((k[y] < by))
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
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(e, n.Row(w), n.Row(u));
                    }
                    if (f > 0)
                    {
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(f, p.Column(w), p.Column(u));
                    }
                    if (i > 0)
                    {
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(i, q.Row(w), q.Row(u));
                    }
                }
            }
        }

        /// <summary>
        /// DLASDT: builds the divide-and-conquer tree for a matrix of order a: e holds node centres, f and
        /// i the sizes of left and right parts. b receives the number of levels and c the number of
        /// nodes; k is the largest leaf size. Example: a=10, k=3 gives b = trunc(log2(10/4))+1 = 2
        /// and c = 3.
        /// </summary>
        public static void DLASDT(int a, out int b, out int c, Array1D<int> e, Array1D<int> f, Array1D<int> i, int k)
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
            double u;
            r = System.Math.Max(1, a);
            // The level count is log2 of the order divided by the leaf size plus one, truncated.
            u = (Math.Log((((double)(r)) / ((double)(k + 1)))) / Math.Log(((double)(2))));
            b = ((int)(u)) + 1;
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
        /// DLASD0: drives divide and conquer: leaves are solved directly, then pairs are merged bottom-up,
        /// level by level. k is the leaf size and must be at least 3.
        /// </summary>
        public static void DLASD0(int a, int b, Array1D<double> c, Array1D<double> e, Array2D<double> f, Array2D<double> i, int k, Array1D<int> m, Array1D<double> n, out int p)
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
            double kd;
            double kl;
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD0", -p);
                return;
            }
            //If the input matrix is too small, call DLASDQ to find the SVD.
            if (a <= k)
            {
                DLASDQ(MatrixTriangle.Upper, b, a, ca, a, 0, c, e, i, f, f, n, out p);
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
            DLASDT(a, out hi, out cx, m.From(x), m.From(da), m.From(db), k);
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
                DLASDQ(MatrixTriangle.Upper, @is, @do, dy, @do, cb, c.From(dx), e.From(dx), i.From(dx, dx), f.From(dx, dx), f.From(dx, dx), n, out p);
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
                DLASDQ(MatrixTriangle.Upper, @is, @if, @in, @if, cb, c.From(im), e.From(im), i.From(im, im), f.From(im, im), f.From(im, im), n, out p);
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
                    DLASD1(@do, @if, @is, c.From(dx), ref kd, ref kl, f.From(dx, dx), i.From(dx, dx), m.From(u), m.From(z), n, out p);
                    if (p != 0)
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        ///  DLASD7 merges the two sets of singular values of the upper and lower
        ///  subproblems into a single sorted set and deflates the size of the
        ///  problem where singular values are close together or where an entry
        ///  of the Z vector is negligible.
        /// </summary>
        public static void DLASD7
        (
            int icompq, int nl, int nr, int sqre, out int k, Array1D<double> d, Array1D<double> z, Array1D<double> zw,
            Array1D<double> vf, Array1D<double> vfw, Array1D<double> vl, Array1D<double> vlw, double alpha, double beta, Array1D<double> dsigma,
            Array1D<int> idx, Array1D<int> idxp, Array1D<int> idxq, Array1D<int> perm, out int givptr,
            Array2D<int> givcol, int ldgcol, Array2D<double> givnum, int ldgnum, out double c, out double s, out int info
        )
        {
            k = 0;
            givptr = 0;
            c = 0.0;
            s = 0.0;
            info = 0;
            int i;
            int j;
            int jp;
            int jprev = 0;
            int k2;
            int idxi;
            int idxj;
            int nlp1Index;
            int nlp2;
            bool allDeflated = false;
            double eps;
            double tol;
            double hlftol;
            double tau;
            double z1;
            int last = nl + nr;
            int mLast = last + sqre;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (nl < 1) info = -2;
            else if (nr < 1) info = -3;
            else if (sqre < 0 || sqre > 1) info = -4;
            else if (ldgcol < last + 1) info = -22;
            else if (ldgnum < last + 1) info = -24;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD7", -info);
                return;
            }
            nlp1Index = nl;
            nlp2 = nl + 2;
            if (icompq == 1) givptr = 0;
            z1 = (alpha * vl[nlp1Index]);
            vl[nlp1Index] = 0.0;
            tau = vf[nlp1Index];
            for (i = nl - 1; i >= 0; i--)
            {
                z[i + 1] = (alpha * vl[i]);
                vl[i] = 0.0;
                vf[i + 1] = vf[i];
                d[i + 1] = d[i];
                idxq[i + 1] = idxq[i] + 1;
            }
            vf[0] = tau;
            for (i = nlp2 - 1; i <= mLast; i++)
            {
                z[i] = (beta * vf[i]);
                vf[i] = 0.0;
            }
            for (i = nlp2 - 1; i <= last; i++)
            {
                idxq[i] = idxq[i] + nlp1Index + 1;
            }
            for (i = 1; i <= last; i++)
            {
                dsigma[i] = d[idxq[i] - 1];
                zw[i] = z[idxq[i] - 1];
                vfw[i] = vf[idxq[i] - 1];
                vlw[i] = vl[idxq[i] - 1];
            }
            // Sort the entries 1..last into one ascending list; each half is already ascending, so
            // only a merge of the two runs of nl and nr entries is needed.
            DLAMRG(nl, nr, dsigma.From(1), 1, 1, idx.From(1));
            for (i = 1; i <= last; i++)
            {
                j = idx[i];
                d[i] = dsigma[j];
                z[i] = zw[j];
                vf[i] = vfw[j];
                vl[i] = vlw[j];
            }
            eps = DLAMCH('E');
            tol = Math.Max(Math.Abs(alpha), Math.Abs(beta));
            // Deflation tolerance: 64 * eps * max(|alpha|, |beta|, largest d). With alpha=1,
            // beta=0.5 and d[last]=2 it is 128*eps.
            tol = (((((double)(8)) * ((double)(8))) * eps) * Math.Max(Math.Abs(d[last]), tol));
            k = 1;
            k2 = last + 1;
            // Leading entries with negligible z go to the back of idxp (k2 counts down from
            // last+1). The first entry with a significant z becomes jprev, the candidate for the
            // next kept slot.
            for (j = 1; j <= last; j++)
            {
                if ((Math.Abs(z[j]) <= tol))
                {
                    k2--;
                    idxp[k2] = j + 1;
                    if (j == last)
                    {
                        // Every z entry is negligible, so nothing is kept and k stays 1.
                        allDeflated = true;
                        break;
                    }
                }
                else
                {
                    jprev = j;
                    break;
                }
            }
            if (!allDeflated)
            {
                // From here each entry is either dropped for a small z, merged into jprev when its
                // d is within tol, or it confirms jprev as kept and becomes the new candidate.
                for (j = jprev + 1; j <= last; j++)
                {
                    if ((Math.Abs(z[j]) <= tol))
                    {
                        k2--;
                        idxp[k2] = j + 1;
                    }
                    else if ((Math.Abs((d[j] - d[jprev])) <= tol))
                    {
                        s = z[jprev];
                        c = z[j];
                        tau = V(c, s);
                        z[j] = tau;
                        z[jprev] = 0.0;
                        c = (c / tau);
                        // s is negated, so this pair must be applied in the same sign convention
                        // wherever the rotation is replayed later.
                        s = (-(s / tau));
                        if (icompq == 1)
                        {
                            givptr = givptr + 1;
                            // Record the rotation in the caller's original numbering. Positions at
                            // or before the appended row are shifted down by one to undo the
                            // earlier shift.
                            idxi = idxq[idx[jprev]];
                            idxj = idxq[idx[j]];
                            if (idxi <= nlp1Index + 1) idxi--;
                            if (idxj <= nlp1Index + 1) idxj--;
                            givcol[givptr - 1, 1] = idxi;
                            givcol[givptr - 1, 0] = idxj;
                            givnum[givptr - 1, 1] = c;
                            givnum[givptr - 1, 0] = s;
                        }
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(1, vf.From(jprev), vf.From(j), c, s);
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(1, vl.From(jprev), vl.From(j), c, s);
                        k2--;
                        // The zeroed jprev is deflated into the back of idxp, and j takes over as
                        // the candidate.
                        idxp[k2] = jprev + 1;
                        jprev = j;
                    }
                    else
                    {
                        k = k + 1;
                        zw[k - 1] = z[jprev];
                        dsigma[k - 1] = d[jprev];
                        idxp[k - 1] = jprev + 1;
                        jprev = j;
                    }
                }
                // Flush the final candidate, which is kept even when the loop ends on a rotation.
                k = k + 1;
                zw[k - 1] = z[jprev];
                dsigma[k - 1] = d[jprev];
                idxp[k - 1] = jprev + 1;
            }
            // Apply idxp: kept entries come first in 1..k-1, deflated ones fill k..last. dsigma
            // now holds the d values in that order.
            for (j = 1; j <= last; j++)
            {
                jp = idxp[j] - 1;
                dsigma[j] = d[jp];
                vfw[j] = vf[jp];
                vlw[j] = vl[jp];
            }
            if (icompq == 1)
            {
                for (j = 1; j <= last; j++)
                {
                    jp = idxp[j] - 1;
                    // perm maps each output position back to the caller's original index, using
                    // the same shift by one as givcol.
                    perm[j] = idxq[idx[jp]];
                    if (perm[j] <= nlp1Index + 1) perm[j]--;
                }
            }
            // Deflated singular values are final as they stand and go straight back into d.
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(last - k + 1, dsigma.From(k), d.From(k));
            dsigma[0] = 0.0;
            hlftol = (tol / ((double)(2)));
            // Clamp a near-zero first pole to tol/2. This keeps the secular equation solver from
            // dividing by a zero gap.
            if ((Math.Abs(dsigma[1]) <= hlftol)) dsigma[1] = hlftol;
            // With sqre=1 there is an extra column. It is rotated into the first row so z[0]
            // combines z1 and z[mLast], and its vector entries are combined the same way.
            if (mLast > last)
            {
                z[0] = V(z1, z[mLast]);
                // If the combined z[0] is negligible, use the identity rotation and clamp z[0] to
                // tol so it stays nonzero.
                if ((z[0] <= tol))
                {
                    c = 1.0;
                    s = 0.0;
                    z[0] = tol;
                }
                else
                {
                    c = (z1 / z[0]);
                    s = (-(z[mLast] / z[0]));
                }
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(1, vf.From(mLast), vf.From(0), c, s);
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(1, vl.From(mLast), vl.From(0), c, s);
            }
            else
            {
                if ((Math.Abs(z1) <= tol)) z[0] = tol; else z[0] = z1;
            }
            // Only the k-1 kept z values are copied back. Past k, z is left as it was.
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(k - 1, zw.From(1), z.From(1));
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(last, vfw.From(1), vf.From(1));
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(last, vlw.From(1), vl.From(1));
        }

        /// <summary>
        ///  DLASD8 finds the square roots of the roots of the secular equation,
        ///  as defined by the values in DSIGMA and Z. It makes the appropriate
        ///  calls to DLASD4, and stores, for each  element in D, the distance
        ///  to the closest root, in DSIGMA.
        /// </summary>
        public static void DLASD8
        (
            int icompq, int k, Array1D<double> d, Array1D<double> z, Array1D<double> vf, Array1D<double> vl, Array1D<double> difl,
            Array2D<double> difr, Array1D<double> dsigma, Array1D<double> work, out int info
        )
        {
            info = 0;
            int i;
            int j;
            int iwk1;
            int iwk2;
            int iwk3;
            int iwk2i;
            int iwk3i;
            double diflj;
            double difrj = 0.0;
            double dj;
            double dsigj;
            double dsigjp = 0.0;
            double rho;
            double temp;
            int lddifr = difr.LeadingDimension;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (k < 1) info = -2;
            else if (lddifr < k) info = -9;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD8", -info);
                return;
            }
            if (k == 1)
            {
                // A single remaining value: the singular value is |z[0]| with unit weights, and
                // the solver is not needed.
                d[0] = Math.Abs(z[0]);
                difl[0] = d[0];
                if (icompq == 1)
                {
                    difl[1] = 1.0;
                    difr[0, 1] = 1.0;
                }
                return;
            }
            // This recomputes each dsigma as (x+x)-x, where V(a,b) presumably adds its arguments.
            // The aim is to round the poles to values whose differences are computed exactly, so
            // that the later products keep their accuracy.
            for (i = 0; i < k; i++)
            {
                dsigma[i] = ((dsigma[i] + dsigma[i]) - dsigma[i]);
            }
            iwk1 = 0;
            iwk2 = iwk1 + k;
            iwk3 = iwk2 + k;
            iwk2i = iwk2;
            iwk3i = iwk3;
            // Normalise z to unit length so that rho, the squared norm, is the weight of the
            // rank-one term.
            rho = Extreme.Mathematics.CoreImplementations.LinearAlgebra.TwoNorm(k, z);
            O('G', 0, 0, rho, 1.0, k, 1, z.AsArray2DFrom(0, k), out info);
            rho = (rho * rho);
            // work[iwk3..iwk3+k) starts at all ones. It gathers the product formula used to
            // recompute z.
            O(MatrixTriangle.Both, k, 1, 1.0, 1.0, work.AsArray2DFrom(iwk3, k));
            for (j = 0; j < k; j++)
            {
                // Solve for the j-th root. The solver returns the distances dsigma[i]-root in
                // work[iwk1..] and the sums dsigma[i]+root in work[iwk2..], and writes the root
                // itself into d[j].
                DLASD4(k, j + 1, dsigma, z, work.From(iwk1), rho, out d.Values[d.GetIndex(j)], work.From(iwk2), out info);
                if (info != 0)
                {
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD4", -info);
                    return;
                }
                work[iwk3i + j] = ((work[iwk3i + j] * work[j]) * work[iwk2i + j]);
                // difl and difr hold the signed gaps from root j to its own pole and to the next
                // pole. These later replace the catastrophic subtraction of nearby values.
                difl[j] = (-work[j]);
                difr[j, 0] = (-work[j + 1]);
                for (i = 0; i < j; i++)
                {
                    work[iwk3i + i] = ((((work[iwk3i + i] * work[i]) * work[iwk2i + i]) / (dsigma[i] - dsigma[j])) / (dsigma[i] + dsigma[j]));
                }
                for (i = j + 1; i < k; i++)
                {
                    work[iwk3i + i] = ((((work[iwk3i + i] * work[i]) * work[iwk2i + i]) / (dsigma[i] - dsigma[j])) / (dsigma[i] + dsigma[j]));
                }
            }
            for (i = 0; i < k; i++)
            {
                // Recompute z from the accumulated product, keeping the sign of the original z.
                // This makes z consistent with the computed roots, so the vectors built below are
                // numerically orthogonal.
                z[i] = CopySign(Math.Sqrt(Math.Abs(work[iwk3i + i])), z[i]);
            }
            // For each root, build the normalised secular vector. Its denominators are rewritten
            // through difl/difr so that no nearly equal numbers are subtracted.
            for (j = 0; j < k; j++)
            {
                diflj = difl[j];
                dj = d[j];
                dsigj = (-dsigma[j]);
                // The next pole and gap exist only below the last root. For j=k-1 the i>j loop is
                // empty, so stale values are never read.
                if (j + 1 < k)
                {
                    difrj = (-difr[j, 0]);
                    dsigjp = (-dsigma[j + 1]);
                }
                work[j] = (-((z[j] / diflj) / (dsigma[j] + dj)));
                for (i = 0; i < j; i++)
                {
                    work[i] = ((z[i] / ((dsigma[i] + dsigj) - diflj)) / (dsigma[i] + dj));
                }
                for (i = j + 1; i < k; i++)
                {
                    work[i] = ((z[i] / ((dsigma[i] + dsigjp) + difrj)) / (dsigma[i] + dj));
                }
                temp = Extreme.Mathematics.CoreImplementations.LinearAlgebra.TwoNorm(k, work);
                work[iwk2i + j] = (Extreme.Mathematics.CoreImplementations.LinearAlgebra.DotProduct(k, work, vf) / temp);
                work[iwk3i + j] = (Extreme.Mathematics.CoreImplementations.LinearAlgebra.DotProduct(k, work, vl) / temp);
                if (icompq == 1) difr[j, 1] = temp;
            }
            // Apply the updated first and last components after all roots are done, because the
            // loop above still reads the old vf and vl.
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(k, work.From(iwk2), vf);
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(k, work.From(iwk3), vl);
        }

        /// <summary>
        ///  DLASD6 computes the singular values of an updated upper bidiagonal
        ///  matrix obtained by merging two smaller ones, by appending a row.
        ///  The problem is scaled, deflated (DLASD7), the secular equation is
        ///  solved (DLASD8), and the singular values are scaled back and sorted.
        /// </summary>
        public static void DLASD6
        (
            int icompq, int nl, int nr, int sqre, Array1D<double> d, Array1D<double> vf, Array1D<double> vl, ref double alpha, ref double beta,
            Array1D<int> idxq, Array1D<int> perm, out int givptr, Array2D<int> givcol, int ldgcol, Array2D<double> givnum,
            int ldgnum, Array2D<double> poles, Array1D<double> difl, Array1D<double> difr, Array1D<double> z, out int k, out double c,
            out double s, Array1D<double> work, Array1D<int> iwork, out int info
        )
        {
            givptr = 0;
            k = 0;
            c = 0.0;
            s = 0.0;
            info = 0;
            int i;
            int isigma;
            int iw;
            int ivfw;
            int ivlw;
            int idx;
            int idxc;
            int idxp;
            int n1;
            int n2;
            double orgnrm;
            int n = nl + nr + 1;
            int m = n + sqre;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (nl < 1) info = -2;
            else if (nr < 1) info = -3;
            else if (sqre < 0 || sqre > 1) info = -4;
            else if (ldgcol < n) info = -14;
            else if (ldgnum < n) info = -16;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD6", -info);
                return;
            }
            // Real workspace layout: sigma (n), then w, vfw and vlw (m each). Integer layout: idx,
            // then idxc from n+1, then idxp.
            isigma = 0;
            iw = isigma + n;
            ivfw = iw + m;
            ivlw = ivfw + m;
            idx = 0;
            idxc = idx + n + 1;
            idxp = idxc + n - 1;
            // The scale is the largest of |alpha|, |beta| and all |d|. d[nl] is zeroed first
            // because that slot is the new row's placeholder and must not affect the scale.
            orgnrm = Math.Max(Math.Abs(alpha), Math.Abs(beta));
            d[nl] = 0.0;
            for (i = 0; i < n; i++)
            {
                if ((Math.Abs(d[i]) > orgnrm)) orgnrm = Math.Abs(d[i]);
            }
            // Work in scaled form so the secular equation runs on values of magnitude at most 1.
            // The same factor is undone after the solve.
            O('G', 0, 0, orgnrm, 1.0, n, 1, d.AsArray2DFrom(0, n), out info);
            alpha = (alpha / orgnrm);
            beta = (beta / orgnrm);
            DLASD7
            (
                icompq, nl, nr, sqre, out k, d, z, work.From(iw), vf, work.From(ivfw), vl, work.From(ivlw),
                alpha, beta, work.From(isigma), iwork.From(idx), iwork.From(idxp), idxq, perm, out givptr,
                givcol, ldgcol, givnum, ldgnum, out c, out s, out info
            );
            DLASD8(icompq, k, d, z, vf, vl, difl, difr.AsArray2DFrom(0, ldgnum), work.From(isigma),
                work.From(iw), out info);
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLASD8", -info);
                return;
            }
            if (icompq == 1)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(k, d, poles.Column(0));
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(k, work.From(isigma), poles.Column(1));
            }
            // Undo the scaling on all n values, both the k computed ones and the deflated tail.
            O('G', 0, 0, 1.0, orgnrm, n, 1, d.AsArray2DFrom(0, n), out info);
            n1 = k;
            n2 = n - k;
            // The computed values 0..k-1 and the deflated values k..n-1 are each sorted, so
            // merging them fills idxq with the permutation that sorts the whole d.
            DLAMRG(n1, n2, d, 1, -1, idxq);
        }
    }
}
