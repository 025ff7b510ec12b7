using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// The rank-one update step of the divide and conquer tridiagonal eigensolvers: the secular
    /// equation (DLAED4, DLAED5, DLAED6), the updated eigenvectors (DLAED9), the z vector of a
    /// merge (DLAEDA), and the complex merge ZLAED7 with its deflation ZLAED8, which ZLAED0
    /// calls.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DLAED4: the i-th (one-based) root lambda of the secular equation
        /// 1 + rho * sum(z(j)^2 / (d(j) - lambda)) = 0 for d ascending, rho &gt; 0 and
        /// norm(z) = 1. delta(j) returns d(j) - lambda, computed so that the differences stay
        /// accurate; info = 1 when 30 iterations did not converge.
        /// </summary>
        public static void DLAED4(int n, int i, Array1D<double> d, Array1D<double> z, Array1D<double> delta, double rho,
            out double dlam, out int info)
        {
            const int maxit = 30;
            info = 0;
            dlam = 0.0;
            if (n == 1)
            {
                // Then i = 1.
                dlam = d[0] + rho * z[0] * z[0];
                delta[0] = 1.0;
                return;
            }
            if (n == 2)
            {
                DLAED5(i, d, z, delta, rho, out dlam);
                return;
            }

            double eps = DLAMCH('E');
            double rhoinv = 1.0 / rho;
            double a, b, c, w, del, tau, temp, temp1, psi, dpsi, phi, dphi, erretm, dltlb, dltub, midpt, eta, dw, prew;
            int niter, iter;

            if (i == n)
            {
                // The case i = n: the root lies above d(n).
                int ii = n - 1;
                niter = 1;

                // Initial guess.
                midpt = rho / 2.0;
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = (d[j - 1] - d[i - 1]) - midpt;
                psi = 0.0;
                for (int j = 1; j <= n - 2; j++)
                    psi += z[j - 1] * z[j - 1] / delta[j - 1];
                c = rhoinv + psi;
                w = c + z[ii - 1] * z[ii - 1] / delta[ii - 1] + z[n - 1] * z[n - 1] / delta[n - 1];

                if (w <= 0.0)
                {
                    temp = z[n - 2] * z[n - 2] / (d[n - 1] - d[n - 2] + rho) + z[n - 1] * z[n - 1] / rho;
                    if (c <= temp)
                        tau = rho;
                    else
                    {
                        del = d[n - 1] - d[n - 2];
                        a = -c * del + z[n - 2] * z[n - 2] + z[n - 1] * z[n - 1];
                        b = z[n - 1] * z[n - 1] * del;
                        if (a < 0.0)
                            tau = 2.0 * b / (Math.Sqrt(a * a + 4.0 * b * c) - a);
                        else
                            tau = (a + Math.Sqrt(a * a + 4.0 * b * c)) / (2.0 * c);
                    }
                    // d(n) + rho/2 <= lambda(n) &lt; d(n) + tau &lt;= d(n) + rho.
                    dltlb = midpt;
                    dltub = rho;
                }
                else
                {
                    del = d[n - 1] - d[n - 2];
                    a = -c * del + z[n - 2] * z[n - 2] + z[n - 1] * z[n - 1];
                    b = z[n - 1] * z[n - 1] * del;
                    if (a < 0.0)
                        tau = 2.0 * b / (Math.Sqrt(a * a + 4.0 * b * c) - a);
                    else
                        tau = (a + Math.Sqrt(a * a + 4.0 * b * c)) / (2.0 * c);
                    // d(n) &lt; d(n) + tau &lt; lambda(n) &lt; d(n) + rho/2.
                    dltlb = 0.0;
                    dltub = midpt;
                }

                for (int j = 1; j <= n; j++)
                    delta[j - 1] = (d[j - 1] - d[i - 1]) - tau;

                LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Test for convergence.
                if (Math.Abs(w) <= eps * erretm)
                {
                    dlam = d[i - 1] + tau;
                    return;
                }
                if (w <= 0.0)
                    dltlb = Math.Max(dltlb, tau);
                else
                    dltub = Math.Min(dltub, tau);

                // Calculate the new step.
                niter = niter + 1;
                c = w - delta[n - 2] * dpsi - delta[n - 1] * dphi;
                a = (delta[n - 2] + delta[n - 1]) * w - delta[n - 2] * delta[n - 1] * (dpsi + dphi);
                b = delta[n - 2] * delta[n - 1] * w;
                if (c < 0.0) c = Math.Abs(c);
                if (c == 0.0)
                    eta = -w / (dpsi + dphi);
                else if (a >= 0.0)
                    eta = (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                else
                    eta = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (w * eta > 0.0) eta = -w / (dpsi + dphi);
                temp = tau + eta;
                if (temp > dltub || temp < dltlb)
                {
                    if (w < 0.0)
                        eta = (dltub - tau) / 2.0;
                    else
                        eta = (dltlb - tau) / 2.0;
                }
                for (int j = 1; j <= n; j++)
                    delta[j - 1] -= eta;
                tau += eta;

                LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);

                // Main loop to update the values of the array delta.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (Math.Abs(w) <= eps * erretm)
                    {
                        dlam = d[i - 1] + tau;
                        return;
                    }
                    if (w <= 0.0)
                        dltlb = Math.Max(dltlb, tau);
                    else
                        dltub = Math.Min(dltub, tau);

                    // Calculate the new step.
                    c = w - delta[n - 2] * dpsi - delta[n - 1] * dphi;
                    a = (delta[n - 2] + delta[n - 1]) * w - delta[n - 2] * delta[n - 1] * (dpsi + dphi);
                    b = delta[n - 2] * delta[n - 1] * w;
                    if (a >= 0.0)
                        eta = (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                    else
                        eta = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));

                    if (w * eta > 0.0) eta = -w / (dpsi + dphi);
                    temp = tau + eta;
                    if (temp > dltub || temp < dltlb)
                    {
                        if (w < 0.0)
                            eta = (dltub - tau) / 2.0;
                        else
                            eta = (dltlb - tau) / 2.0;
                    }
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] -= eta;
                    tau += eta;

                    LastRootTerms(n, ii, z, delta, rhoinv, tau, out psi, out dpsi, out phi, out dphi, out erretm, out w);
                }

                // Return with info = 1: no convergence after maxit iterations.
                info = 1;
                dlam = d[i - 1] + tau;
                return;
            }

            // The case i &lt; n: the root lies between d(i) and d(i+1).
            {
                niter = 1;
                int ip1 = i + 1;

                // Initial guess.
                del = d[ip1 - 1] - d[i - 1];
                midpt = del / 2.0;
                for (int j = 1; j <= n; j++)
                    delta[j - 1] = (d[j - 1] - d[i - 1]) - midpt;

                psi = 0.0;
                for (int j = 1; j <= i - 1; j++)
                    psi += z[j - 1] * z[j - 1] / delta[j - 1];
                phi = 0.0;
                for (int j = n; j >= i + 2; j--)
                    phi += z[j - 1] * z[j - 1] / delta[j - 1];
                c = rhoinv + psi + phi;
                w = c + z[i - 1] * z[i - 1] / delta[i - 1] + z[ip1 - 1] * z[ip1 - 1] / delta[ip1 - 1];

                bool orgati;
                if (w > 0.0)
                {
                    // d(i) &lt; the i-th eigenvalue &lt; (d(i) + d(i+1)) / 2: d(i) is the origin.
                    orgati = true;
                    a = c * del + z[i - 1] * z[i - 1] + z[ip1 - 1] * z[ip1 - 1];
                    b = z[i - 1] * z[i - 1] * del;
                    if (a > 0.0)
                        tau = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                    else
                        tau = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                    dltlb = 0.0;
                    dltub = midpt;
                }
                else
                {
                    // (d(i) + d(i+1)) / 2 &lt;= the i-th eigenvalue &lt; d(i+1): d(i+1) is the
                    // origin.
                    orgati = false;
                    a = c * del - z[i - 1] * z[i - 1] - z[ip1 - 1] * z[ip1 - 1];
                    b = z[ip1 - 1] * z[ip1 - 1] * del;
                    if (a < 0.0)
                        tau = 2.0 * b / (a - Math.Sqrt(Math.Abs(a * a + 4.0 * b * c)));
                    else
                        tau = -(a + Math.Sqrt(Math.Abs(a * a + 4.0 * b * c))) / (2.0 * c);
                    dltlb = -midpt;
                    dltub = 0.0;
                }

                if (orgati)
                {
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = (d[j - 1] - d[i - 1]) - tau;
                }
                else
                {
                    for (int j = 1; j <= n; j++)
                        delta[j - 1] = (d[j - 1] - d[ip1 - 1]) - tau;
                }
                int ii = orgati ? i : i + 1;
                int iim1 = ii - 1;
                int iip1 = ii + 1;

                InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                w = rhoinv + phi + psi;

                // w is the value of the secular function with its ii-th term removed.
                bool swtch3 = false;
                if (orgati)
                {
                    if (w < 0.0) swtch3 = true;
                }
                else
                {
                    if (w > 0.0) swtch3 = true;
                }
                if (ii == 1 || ii == n) swtch3 = false;

                temp = z[ii - 1] / delta[ii - 1];
                dw = dpsi + dphi + temp * temp;
                temp = z[ii - 1] * temp;
                w = w + temp;
                erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp) + Math.Abs(tau) * dw;

                // Test for convergence.
                if (Math.Abs(w) <= eps * erretm)
                {
                    dlam = orgati ? d[i - 1] + tau : d[ip1 - 1] + tau;
                    return;
                }
                if (w <= 0.0)
                    dltlb = Math.Max(dltlb, tau);
                else
                    dltub = Math.Min(dltub, tau);

                // Calculate the new step.
                niter = niter + 1;
                double[] zz = new double[3];
                if (!swtch3)
                {
                    if (orgati)
                        c = w - delta[ip1 - 1] * dw - (d[i - 1] - d[ip1 - 1]) * (z[i - 1] / delta[i - 1]) * (z[i - 1] / delta[i - 1]);
                    else
                        c = w - delta[i - 1] * dw - (d[ip1 - 1] - d[i - 1]) * (z[ip1 - 1] / delta[ip1 - 1]) * (z[ip1 - 1] / delta[ip1 - 1]);
                    a = (delta[i - 1] + delta[ip1 - 1]) * w - delta[i - 1] * delta[ip1 - 1] * dw;
                    b = delta[i - 1] * delta[ip1 - 1] * w;
                    if (c == 0.0)
                    {
                        if (a == 0.0)
                        {
                            if (orgati)
                                a = z[i - 1] * z[i - 1] + delta[ip1 - 1] * delta[ip1 - 1] * (dpsi + dphi);
                            else
                                a = z[ip1 - 1] * z[ip1 - 1] + delta[i - 1] * delta[i - 1] * (dpsi + dphi);
                        }
                        eta = b / a;
                    }
                    else if (a <= 0.0)
                        eta = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                    else
                        eta = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                }
                else
                {
                    // Interpolation using the three most relevant poles.
                    temp = rhoinv + psi + phi;
                    if (orgati)
                    {
                        temp1 = z[iim1 - 1] / delta[iim1 - 1];
                        temp1 = temp1 * temp1;
                        c = temp - delta[iip1 - 1] * (dpsi + dphi) - (d[iim1 - 1] - d[iip1 - 1]) * temp1;
                        zz[0] = z[iim1 - 1] * z[iim1 - 1];
                        zz[2] = delta[iip1 - 1] * delta[iip1 - 1] * ((dpsi - temp1) + dphi);
                    }
                    else
                    {
                        temp1 = z[iip1 - 1] / delta[iip1 - 1];
                        temp1 = temp1 * temp1;
                        c = temp - delta[iim1 - 1] * (dpsi + dphi) - (d[iip1 - 1] - d[iim1 - 1]) * temp1;
                        zz[0] = delta[iim1 - 1] * delta[iim1 - 1] * (dpsi + (dphi - temp1));
                        zz[2] = z[iip1 - 1] * z[iip1 - 1];
                    }
                    zz[1] = z[ii - 1] * z[ii - 1];
                    DLAED6(niter, orgati, c, delta.From(iim1 - 1), new Array1D<double>(zz), w, out eta, out info);
                    if (info != 0)
                        return;
                }

                // eta should have the sign opposite to w; if roundoff says otherwise, take a
                // Newton step instead.
                if (w * eta >= 0.0) eta = -w / dw;
                temp = tau + eta;
                if (temp > dltub || temp < dltlb)
                {
                    if (w < 0.0)
                        eta = (dltub - tau) / 2.0;
                    else
                        eta = (dltlb - tau) / 2.0;
                }

                prew = w;
                for (int j = 1; j <= n; j++)
                    delta[j - 1] -= eta;

                InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                temp = z[ii - 1] / delta[ii - 1];
                dw = dpsi + dphi + temp * temp;
                temp = z[ii - 1] * temp;
                w = rhoinv + phi + psi + temp;
                erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp) + Math.Abs(tau + eta) * dw;

                bool swtch = false;
                if (orgati)
                {
                    if (-w > Math.Abs(prew) / 10.0) swtch = true;
                }
                else
                {
                    if (w > Math.Abs(prew) / 10.0) swtch = true;
                }
                tau += eta;

                // Main loop to update the values of the array delta.
                iter = niter + 1;
                for (niter = iter; niter <= maxit; niter++)
                {
                    // Test for convergence.
                    if (Math.Abs(w) <= eps * erretm)
                    {
                        dlam = orgati ? d[i - 1] + tau : d[ip1 - 1] + tau;
                        return;
                    }
                    if (w <= 0.0)
                        dltlb = Math.Max(dltlb, tau);
                    else
                        dltub = Math.Min(dltub, tau);

                    // Calculate the new step.
                    if (!swtch3)
                    {
                        if (!swtch)
                        {
                            if (orgati)
                                c = w - delta[ip1 - 1] * dw - (d[i - 1] - d[ip1 - 1]) * (z[i - 1] / delta[i - 1]) * (z[i - 1] / delta[i - 1]);
                            else
                                c = w - delta[i - 1] * dw - (d[ip1 - 1] - d[i - 1]) * (z[ip1 - 1] / delta[ip1 - 1]) * (z[ip1 - 1] / delta[ip1 - 1]);
                        }
                        else
                        {
                            temp = z[ii - 1] / delta[ii - 1];
                            if (orgati)
                                dpsi = dpsi + temp * temp;
                            else
                                dphi = dphi + temp * temp;
                            c = w - delta[i - 1] * dpsi - delta[ip1 - 1] * dphi;
                        }
                        a = (delta[i - 1] + delta[ip1 - 1]) * w - delta[i - 1] * delta[ip1 - 1] * dw;
                        b = delta[i - 1] * delta[ip1 - 1] * w;
                        if (c == 0.0)
                        {
                            if (a == 0.0)
                            {
                                if (!swtch)
                                {
                                    if (orgati)
                                        a = z[i - 1] * z[i - 1] + delta[ip1 - 1] * delta[ip1 - 1] * (dpsi + dphi);
                                    else
                                        a = z[ip1 - 1] * z[ip1 - 1] + delta[i - 1] * delta[i - 1] * (dpsi + dphi);
                                }
                                else
                                    a = delta[i - 1] * delta[i - 1] * dpsi + delta[ip1 - 1] * delta[ip1 - 1] * dphi;
                            }
                            eta = b / a;
                        }
                        else if (a <= 0.0)
                            eta = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                        else
                            eta = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                    }
                    else
                    {
                        // Interpolation using the three most relevant poles.
                        temp = rhoinv + psi + phi;
                        if (swtch)
                        {
                            c = temp - delta[iim1 - 1] * dpsi - delta[iip1 - 1] * dphi;
                            zz[0] = delta[iim1 - 1] * delta[iim1 - 1] * dpsi;
                            zz[2] = delta[iip1 - 1] * delta[iip1 - 1] * dphi;
                        }
                        else
                        {
                            if (orgati)
                            {
                                temp1 = z[iim1 - 1] / delta[iim1 - 1];
                                temp1 = temp1 * temp1;
                                c = temp - delta[iip1 - 1] * (dpsi + dphi) - (d[iim1 - 1] - d[iip1 - 1]) * temp1;
                                zz[0] = z[iim1 - 1] * z[iim1 - 1];
                                zz[2] = delta[iip1 - 1] * delta[iip1 - 1] * ((dpsi - temp1) + dphi);
                            }
                            else
                            {
                                temp1 = z[iip1 - 1] / delta[iip1 - 1];
                                temp1 = temp1 * temp1;
                                c = temp - delta[iim1 - 1] * (dpsi + dphi) - (d[iip1 - 1] - d[iim1 - 1]) * temp1;
                                zz[0] = delta[iim1 - 1] * delta[iim1 - 1] * (dpsi + (dphi - temp1));
                                zz[2] = z[iip1 - 1] * z[iip1 - 1];
                            }
                        }
                        DLAED6(niter, orgati, c, delta.From(iim1 - 1), new Array1D<double>(zz), w, out eta, out info);
                        if (info != 0)
                            return;
                    }

                    if (w * eta >= 0.0) eta = -w / dw;
                    temp = tau + eta;
                    if (temp > dltub || temp < dltlb)
                    {
                        if (w < 0.0)
                            eta = (dltub - tau) / 2.0;
                        else
                            eta = (dltlb - tau) / 2.0;
                    }

                    for (int j = 1; j <= n; j++)
                        delta[j - 1] -= eta;
                    tau += eta;
                    prew = w;

                    InnerRootTerms(n, iim1, iip1, z, delta, out psi, out dpsi, out phi, out dphi, out erretm);
                    temp = z[ii - 1] / delta[ii - 1];
                    dw = dpsi + dphi + temp * temp;
                    temp = z[ii - 1] * temp;
                    w = rhoinv + phi + psi + temp;
                    erretm = 8.0 * (phi - psi) + erretm + 2.0 * rhoinv + 3.0 * Math.Abs(temp) + Math.Abs(tau) * dw;
                    if (w * prew > 0.0 && Math.Abs(w) > Math.Abs(prew) / 10.0) swtch = !swtch;
                }

                // Return with info = 1: no convergence after maxit iterations.
                info = 1;
                dlam = orgati ? d[i - 1] + tau : d[ip1 - 1] + tau;
            }
        }

        /// <summary>
        /// DLAED4's sums for the last root: psi and its derivative over the poles 1..ii, phi
        /// and its derivative for pole n, the error bound erretm and the secular function w.
        /// </summary>
        private static void LastRootTerms(int n, int ii, Array1D<double> z, Array1D<double> delta, double rhoinv, double tau,
            out double psi, out double dpsi, out double phi, out double dphi, out double erretm, out double w)
        {
            dpsi = 0.0;
            psi = 0.0;
            erretm = 0.0;
            for (int j = 1; j <= ii; j++)
            {
                double t = z[j - 1] / delta[j - 1];
                psi += z[j - 1] * t;
                dpsi += t * t;
                erretm += psi;
            }
            erretm = Math.Abs(erretm);
            double temp = z[n - 1] / delta[n - 1];
            phi = z[n - 1] * temp;
            dphi = temp * temp;
            erretm = 8.0 * (-phi - psi) + erretm - phi + rhoinv + Math.Abs(tau) * (dpsi + dphi);
            w = rhoinv + phi + psi;
        }

        /// <summary>
        /// DLAED4's sums for an inner root: psi and its derivative over the poles 1..iim1, phi
        /// and its derivative over the poles iip1..n, and the partial error bound.
        /// </summary>
        private static void InnerRootTerms(int n, int iim1, int iip1, Array1D<double> z, Array1D<double> delta,
            out double psi, out double dpsi, out double phi, out double dphi, out double erretm)
        {
            dpsi = 0.0;
            psi = 0.0;
            erretm = 0.0;
            for (int j = 1; j <= iim1; j++)
            {
                double t = z[j - 1] / delta[j - 1];
                psi += z[j - 1] * t;
                dpsi += t * t;
                erretm += psi;
            }
            erretm = Math.Abs(erretm);
            dphi = 0.0;
            phi = 0.0;
            for (int j = n; j >= iip1; j--)
            {
                double t = z[j - 1] / delta[j - 1];
                phi += z[j - 1] * t;
                dphi += t * t;
                erretm += phi;
            }
        }

        /// <summary>
        /// DLAED6: one root tau of the three-pole equation
        /// finit + tau * sum(z(i) / (d(i) * (d(i) - tau))) = 0 in the interval next to the
        /// origin (between d(2) and d(3) when orgati, else between d(1) and d(2)), by the
        /// Gragg-Thornton-Warner cubically convergent scheme; rho is the starting constant term.
        /// info = 1 when 40 iterations did not converge.
        /// </summary>
        public static void DLAED6(int kniter, bool orgati, double rho, Array1D<double> d, Array1D<double> z, double finit,
            out double tau, out int info)
        {
            const int maxit = 40;
            info = 0;
            double lbd, ubd, a, b, c, temp, temp1, temp2, temp3, temp4, eta, f, fc, df, ddf, erretm;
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
            if (finit < 0.0)
                lbd = 0.0;
            else
                ubd = 0.0;

            int niter = 1;
            tau = 0.0;
            if (kniter == 2)
            {
                if (orgati)
                {
                    temp = (d[2] - d[1]) / 2.0;
                    c = rho + z[0] / ((d[0] - d[1]) - temp);
                    a = c * (d[1] + d[2]) + z[1] + z[2];
                    b = c * d[1] * d[2] + z[1] * d[2] + z[2] * d[1];
                }
                else
                {
                    temp = (d[0] - d[1]) / 2.0;
                    c = rho + z[2] / ((d[2] - d[1]) - temp);
                    a = c * (d[0] + d[1]) + z[0] + z[1];
                    b = c * d[0] * d[1] + z[0] * d[1] + z[1] * d[0];
                }
                temp = Math.Max(Math.Abs(a), Math.Max(Math.Abs(b), Math.Abs(c)));
                a /= temp;
                b /= temp;
                c /= temp;
                if (c == 0.0)
                    tau = b / a;
                else if (a <= 0.0)
                    tau = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                else
                    tau = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                if (tau < lbd || tau > ubd)
                    tau = (lbd + ubd) / 2.0;
                if (d[0] == tau || d[1] == tau || d[2] == tau)
                    tau = 0.0;
                else
                {
                    temp = finit + tau * z[0] / (d[0] * (d[0] - tau)) + tau * z[1] / (d[1] * (d[1] - tau))
                        + tau * z[2] / (d[2] * (d[2] - tau));
                    if (temp <= 0.0)
                        lbd = tau;
                    else
                        ubd = tau;
                    if (Math.Abs(finit) <= Math.Abs(temp))
                        tau = 0.0;
                }
            }

            // Machine parameters for scaling that keeps 1/temp^3 from overflowing.
            double eps = DLAMCH('E');
            double basis = DLAMCH('B');
            double small1 = Math.Pow(basis, (int)(Math.Log(DLAMCH('S')) / Math.Log(basis) / 3.0));
            double sminv1 = 1.0 / small1;
            double small2 = small1 * small1;
            double sminv2 = sminv1 * sminv1;

            if (orgati)
                temp = Math.Min(Math.Abs(d[1] - tau), Math.Abs(d[2] - tau));
            else
                temp = Math.Min(Math.Abs(d[0] - tau), Math.Abs(d[1] - tau));
            bool scale = false;
            double sclfac = 1.0, sclinv = 1.0;
            double[] dscale = new double[3];
            double[] zscale = new double[3];
            if (temp <= small1)
            {
                scale = true;
                if (temp <= small2)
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
                    dscale[i] = d[i] * sclfac;
                    zscale[i] = z[i] * sclfac;
                }
                tau *= sclfac;
                lbd *= sclfac;
                ubd *= sclfac;
            }
            else
            {
                for (int i = 0; i < 3; i++)
                {
                    dscale[i] = d[i];
                    zscale[i] = z[i];
                }
            }

            fc = 0.0;
            df = 0.0;
            ddf = 0.0;
            for (int i = 0; i < 3; i++)
            {
                temp = 1.0 / (dscale[i] - tau);
                temp1 = zscale[i] * temp;
                temp2 = temp1 * temp;
                temp3 = temp2 * temp;
                fc += temp1 / dscale[i];
                df += temp2;
                ddf += temp3;
            }
            f = finit + tau * fc;

            if (Math.Abs(f) <= 0.0) goto Done;
            if (f <= 0.0)
                lbd = tau;
            else
                ubd = tau;

            // Iteration: upward from a negative finit, downward from a positive one.
            int iter = niter + 1;
            for (niter = iter; niter <= maxit; niter++)
            {
                if (orgati)
                {
                    temp1 = dscale[1] - tau;
                    temp2 = dscale[2] - tau;
                }
                else
                {
                    temp1 = dscale[0] - tau;
                    temp2 = dscale[1] - tau;
                }
                a = (temp1 + temp2) * f - temp1 * temp2 * df;
                b = temp1 * temp2 * f;
                c = f - (temp1 + temp2) * df + temp1 * temp2 * ddf;
                temp = Math.Max(Math.Abs(a), Math.Max(Math.Abs(b), Math.Abs(c)));
                a /= temp;
                b /= temp;
                c /= temp;
                if (c == 0.0)
                    eta = b / a;
                else if (a <= 0.0)
                    eta = (a - Math.Sqrt(Math.Abs(a * a - 4.0 * b * c))) / (2.0 * c);
                else
                    eta = 2.0 * b / (a + Math.Sqrt(Math.Abs(a * a - 4.0 * b * c)));
                if (f * eta >= 0.0)
                    eta = -f / df;

                tau += eta;
                if (tau < lbd || tau > ubd)
                    tau = (lbd + ubd) / 2.0;

                fc = 0.0;
                erretm = 0.0;
                df = 0.0;
                ddf = 0.0;
                for (int i = 0; i < 3; i++)
                {
                    if ((dscale[i] - tau) != 0.0)
                    {
                        temp = 1.0 / (dscale[i] - tau);
                        temp1 = zscale[i] * temp;
                        temp2 = temp1 * temp;
                        temp3 = temp2 * temp;
                        temp4 = temp1 / dscale[i];
                        fc += temp4;
                        erretm += Math.Abs(temp4);
                        df += temp2;
                        ddf += temp3;
                    }
                    else
                        goto Done;
                }
                f = finit + tau * fc;
                erretm = 8.0 * (Math.Abs(finit) + Math.Abs(tau) * erretm) + Math.Abs(tau) * df;
                if (Math.Abs(f) <= 4.0 * eps * erretm || (ubd - lbd) <= 4.0 * eps * Math.Abs(tau))
                    goto Done;
                if (f <= 0.0)
                    lbd = tau;
                else
                    ubd = tau;
            }
            info = 1;

        Done:
            // Undo scaling.
            if (scale) tau *= sclinv;
        }

        /// <summary>
        /// DLAED9: the roots kstart..kstop of the secular equation with poles dlamda (k of them,
        /// rho and the weights w), returned in d, and the corresponding eigenvectors of the
        /// rank-one modified diagonal matrix in s, with z recomputed from the computed roots so
        /// that the vectors stay orthogonal. q (k by k) is scratch. info is DLAED4's when a root
        /// does not converge.
        /// </summary>
        public static void DLAED9(int k, int kstart, int kstop, int n, Array1D<double> d, Array2D<double> q, double rho,
            Array1D<double> dlamda, Array1D<double> w, Array2D<double> s, out int info)
        {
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED9", -info);
                return;
            }
            if (k == 0) return;

            for (int j = kstart; j <= kstop; j++)
            {
                DLAED4(k, j, dlamda, w, q.Column(j - 1), rho, out double root, out info);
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
                    w[i] = w[i] * (q[i, j] / (dlamda[i] - dlamda[j]));
                for (int i = j + 1; i < k; i++)
                    w[i] = w[i] * (q[i, j] / (dlamda[i] - dlamda[j]));
            }
            for (int i = 0; i < k; i++)
                w[i] = CopySign(Math.Sqrt(-w[i]), s[i, 0]);

            // Eigenvectors of the modified rank-one modification.
            for (int j = 0; j < k; j++)
            {
                for (int i = 0; i < k; i++)
                    q[i, j] = w[i] / q[i, j];
                double sumsq = 0.0;
                for (int i = 0; i < k; i++)
                    sumsq += q[i, j] * q[i, j];
                double temp = Math.Sqrt(sumsq);
                for (int i = 0; i < k; i++)
                    s[i, j] = q[i, j] / temp;
            }
        }

        /// <summary>
        /// DLAEDA: the z vector of the merge at level curlvl, problem curpbm: the last row of
        /// the first eigenvector block and the first row of the second, carried through the
        /// rotations, permutations and stored eigenvector blocks of the levels below. The
        /// pointer arrays (qptr, prmptr, givptr) and perm hold one-based positions; ztemp is
        /// scratch.
        /// </summary>
        public static void DLAEDA(int n, int tlvls, int curlvl, int curpbm, Array1D<int> prmptr, Array1D<int> perm,
            Array1D<int> givptr, Array2D<int> givcol, Array2D<double> givnum, Array1D<double> q, Array1D<int> qptr,
            Array1D<double> z, Array1D<double> ztemp, out int info)
        {
            info = 0;
            if (n < 0)
            {
                info = -1;
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAEDA", 1);
                return;
            }
            if (n == 0) return;

            // mid is the one-based position of the first entry of the second half.
            int mid = n / 2 + 1;

            // Gather the last and first rows of the eigenvector blocks into the centre of z.
            int ptr = 1;
            int curr = ptr + curpbm * (1 << curlvl) + (1 << (curlvl - 1)) - 1;
            int bsiz1 = (int)(0.5 + Math.Sqrt(qptr[curr] - qptr[curr - 1]));
            int bsiz2 = (int)(0.5 + Math.Sqrt(qptr[curr + 1] - qptr[curr]));
            for (int k = 1; k <= mid - bsiz1 - 1; k++)
                z[k - 1] = 0.0;
            for (int k = 0; k < bsiz1; k++)
                z[mid - bsiz1 - 1 + k] = q[qptr[curr - 1] + bsiz1 - 2 + k * bsiz1];
            for (int k = 0; k < bsiz2; k++)
                z[mid - 1 + k] = q[qptr[curr] - 1 + k * bsiz2];
            for (int k = mid + bsiz2; k <= n; k++)
                z[k - 1] = 0.0;

            // Through the levels 1 .. curlvl - 1, apply the rotations and permutation and multiply
            // the stored blocks against the current z.
            ptr = (1 << tlvls) + 1;
            for (int k = 1; k <= curlvl - 1; k++)
            {
                curr = ptr + curpbm * (1 << (curlvl - k)) + (1 << (curlvl - k - 1)) - 1;
                int psiz1 = prmptr[curr] - prmptr[curr - 1];
                int psiz2 = prmptr[curr + 1] - prmptr[curr];
                int zptr1 = mid - psiz1;

                // Apply the rotations of curr and curr + 1.
                for (int i = givptr[curr - 1]; i <= givptr[curr] - 1; i++)
                {
                    int p1 = zptr1 + givcol[0, i - 1] - 2;
                    int p2 = zptr1 + givcol[1, i - 1] - 2;
                    double c = givnum[0, i - 1], s = givnum[1, i - 1];
                    double t1 = z[p1], t2 = z[p2];
                    z[p1] = c * t1 + s * t2;
                    z[p2] = c * t2 - s * t1;
                }
                for (int i = givptr[curr]; i <= givptr[curr + 1] - 1; i++)
                {
                    int p1 = mid + givcol[0, i - 1] - 2;
                    int p2 = mid + givcol[1, i - 1] - 2;
                    double c = givnum[0, i - 1], s = givnum[1, i - 1];
                    double t1 = z[p1], t2 = z[p2];
                    z[p1] = c * t1 + s * t2;
                    z[p2] = c * t2 - s * t1;
                }
                psiz1 = prmptr[curr] - prmptr[curr - 1];
                psiz2 = prmptr[curr + 1] - prmptr[curr];
                for (int i = 0; i < psiz1; i++)
                    ztemp[i] = z[zptr1 + perm[prmptr[curr - 1] + i - 1] - 2];
                for (int i = 0; i < psiz2; i++)
                    ztemp[psiz1 + i] = z[mid + perm[prmptr[curr] + i - 1] - 2];

                // Multiply the blocks of curr and curr + 1.
                bsiz1 = (int)(0.5 + Math.Sqrt(qptr[curr] - qptr[curr - 1]));
                bsiz2 = (int)(0.5 + Math.Sqrt(qptr[curr + 1] - qptr[curr]));
                if (bsiz1 > 0)
                {
                    // z(zptr1 ..) = Q1' * ztemp(1 .. bsiz1), Q1 stored column by column at qptr(curr).
                    int q0 = qptr[curr - 1] - 1;
                    for (int col = 0; col < bsiz1; col++)
                    {
                        double sum = 0.0;
                        for (int row = 0; row < bsiz1; row++)
                            sum += q[q0 + row + col * bsiz1] * ztemp[row];
                        z[zptr1 - 1 + col] = sum;
                    }
                }
                for (int i = 0; i < psiz1 - bsiz1; i++)
                    z[zptr1 + bsiz1 - 1 + i] = ztemp[bsiz1 + i];
                if (bsiz2 > 0)
                {
                    int q0 = qptr[curr] - 1;
                    for (int col = 0; col < bsiz2; col++)
                    {
                        double sum = 0.0;
                        for (int row = 0; row < bsiz2; row++)
                            sum += q[q0 + row + col * bsiz2] * ztemp[psiz1 + row];
                        z[mid - 1 + col] = sum;
                    }
                }
                for (int i = 0; i < psiz2 - bsiz2; i++)
                    z[mid + bsiz2 - 1 + i] = ztemp[psiz1 + bsiz2 + i];

                ptr = ptr + (1 << (tlvls - k));
            }
        }

        /// <summary>
        /// ZLAED8: sorts the two halves of the merge and deflates: eigenvalues whose z entry is
        /// negligible, or that a rotation can merge with a neighbour, move to the end. k returns
        /// the number of non-deflated eigenvalues (dlamda, w hold them for the secular equation);
        /// the columns of the complex q are permuted and rotated alike through q2, and perm,
        /// givptr, givcol and givnum record what was done for DLAEDA (one-based).
        /// </summary>
        public static void ZLAED8(out int k, int n, int qsiz, Array2D<DoubleComplex> q, Array1D<double> d, ref double rho,
            int cutpnt, Array1D<double> z, Array1D<double> dlamda, Array2D<DoubleComplex> q2, Array1D<double> w,
            Array1D<int> indxp, Array1D<int> indx, Array1D<int> indxq, Array1D<int> perm, out int givptr,
            Array2D<int> givcol, Array2D<double> givnum, out int info)
        {
            k = 0;
            info = 0;
            givptr = 0;
            if (n < 0)
                info = -2;
            else if (qsiz < n)
                info = -3;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -5;
            else if (cutpnt < Math.Min(1, n) || cutpnt > n)
                info = -8;
            else if (q2.LeadingDimension < Math.Max(1, n))
                info = -12;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZLAED8", -info);
                return;
            }
            if (n == 0) return;

            int n1 = cutpnt;
            int n2 = n - n1;
            if (rho < 0.0)
            {
                for (int j = n1; j < n; j++)
                    z[j] = -z[j];
            }

            // Normalize z so that norm(z) = 1.
            double t = 1.0 / Math.Sqrt(2.0);
            for (int j = 0; j < n; j++)
            {
                indx[j] = j + 1;
                z[j] *= t;
            }
            rho = Math.Abs(2.0 * rho);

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
            int imax = IndexOfMaxAbs(n, z);
            int jmax = IndexOfMaxAbs(n, d);
            double eps = DLAMCH('E');
            double tol = 8.0 * eps * Math.Abs(d[jmax - 1]);

            // If the rank-one modifier is small enough, only reorganize q so that its columns
            // correspond with the entries of d.
            if (rho * Math.Abs(z[imax - 1]) <= tol)
            {
                k = 0;
                for (int j = 0; j < n; j++)
                {
                    perm[j] = indxq[indx[j] - 1];
                    for (int i = 0; i < qsiz; i++)
                        q2[i, j] = q[i, perm[j] - 1];
                }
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
                if (rho * Math.Abs(z[jj - 1]) <= tol)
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
                if (rho * Math.Abs(z[jj - 1]) <= tol)
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                }
                else
                {
                    // Check whether the eigenvalues are close enough to deflate.
                    double s = z[jlam - 1];
                    double c = z[jj - 1];
                    double tau = V(c, s);
                    t = d[jj - 1] - d[jlam - 1];
                    c = c / tau;
                    s = -s / tau;
                    if (Math.Abs(t * c * s) <= tol)
                    {
                        // Deflation is possible.
                        z[jj - 1] = tau;
                        z[jlam - 1] = 0.0;

                        // Record the rotation.
                        givptr = givptr + 1;
                        givcol[0, givptr - 1] = indxq[indx[jlam - 1] - 1];
                        givcol[1, givptr - 1] = indxq[indx[jj - 1] - 1];
                        givnum[0, givptr - 1] = c;
                        givnum[1, givptr - 1] = s;
                        ZROT(qsiz, q.Column(indxq[indx[jlam - 1] - 1] - 1), q.Column(indxq[indx[jj - 1] - 1] - 1), c, new DoubleComplex(s));
                        t = d[jlam - 1] * c * c + d[jj - 1] * s * s;
                        d[jj - 1] = d[jlam - 1] * s * s + d[jj - 1] * c * c;
                        d[jlam - 1] = t;
                        k2 = k2 - 1;
                        int i = 1;
                        while (true)
                        {
                            if (k2 + i <= n)
                            {
                                if (d[jlam - 1] < d[indxp[k2 + i - 1] - 1])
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
                    for (int i = 0; i < qsiz; i++)
                        q[i, j] = q2[i, j];
                }
            }
        }

        /// <summary>
        /// ZLAED7: merges two solved halves (cut at cutpnt) of a tridiagonal problem of size n
        /// in the divide and conquer of ZLAED0: forms the z vector (DLAEDA), deflates (ZLAED8),
        /// solves the secular equation (DLAED9), multiplies the complex eigenvectors q (qsiz
        /// rows) by the new real ones (ZLACRM), and returns in indxq the permutation that sorts d.
        /// qstore, qptr, prmptr, perm, givptr, givcol and givnum keep what the next levels need.
        /// work (qsiz by n complex), rwork and iwork are scratch.
        /// </summary>
        public static void ZLAED7(int n, int cutpnt, int qsiz, int tlvls, int curlvl, int curpbm, Array1D<double> d,
            Array2D<DoubleComplex> q, double rho, Array1D<int> indxq, Array1D<double> qstore, Array1D<int> qptr,
            Array1D<int> prmptr, Array1D<int> perm, Array1D<int> givptr, Array2D<int> givcol, Array2D<double> givnum,
            Array1D<DoubleComplex> work, Array1D<double> rwork, Array1D<int> iwork, out int info)
        {
            info = 0;
            if (n < 0)
                info = -1;
            else if (Math.Min(1, n) > cutpnt || n < cutpnt)
                info = -2;
            else if (qsiz < n)
                info = -3;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -9;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZLAED7", -info);
                return;
            }
            if (n == 0) return;

            // Offsets in rwork and iwork of the arrays DLAED8 and DLAED9 use.
            int iz = 0;
            int idlmda = iz + n;
            int iw = idlmda + n;
            int iq = iw + n;
            int indx = 0;
            int indxc = indx + n;
            int coltyp = indxc + n;
            int indxp = coltyp + n;

            // The z vector: the last row of q1 and the first row of q2. curr is the
            // zero-based position of this subproblem in the pointer arrays.
            int ptr = 1 + (1 << tlvls);
            for (int i = 1; i <= curlvl - 1; i++)
                ptr = ptr + (1 << (tlvls - i));
            int curr = ptr + curpbm - 1;
            DLAEDA(n, tlvls, curlvl, curpbm, prmptr, perm, givptr, givcol, givnum, qstore, qptr, rwork.From(iz),
                rwork.From(iz + n), out info);

            // For the final problem the stored data are no longer needed, so this level's data
            // overwrite the storage used before.
            if (curlvl == tlvls)
            {
                qptr[curr] = 1;
                prmptr[curr] = 1;
                givptr[curr] = 1;
            }

            // Sort and deflate the eigenvalues.
            ZLAED8(out int k, n, qsiz, q, d, ref rho, cutpnt, rwork.From(iz), rwork.From(idlmda), work.AsArray2DFrom(0, qsiz),
                rwork.From(iw), iwork.From(indxp), iwork.From(indx), indxq, perm.From(prmptr[curr] - 1),
                out int rotations, givcol.From(0, givptr[curr] - 1), givnum.From(0, givptr[curr] - 1), out info);
            givptr[curr + 1] = rotations;
            prmptr[curr + 1] = prmptr[curr] + n;
            givptr[curr + 1] = givptr[curr + 1] + givptr[curr];

            // Solve the secular equation.
            if (k != 0)
            {
                DLAED9(k, 1, k, n, d, rwork.AsArray2DFrom(iq, k), rho, rwork.From(idlmda), rwork.From(iw),
                    qstore.AsArray2DFrom(qptr[curr] - 1, k), out info);
                O(qsiz, k, work.AsArray2DFrom(0, qsiz), qstore.AsArray2DFrom(qptr[curr] - 1, k), q, rwork.From(iq));
                qptr[curr + 1] = qptr[curr] + k * k;
                if (info != 0) return;

                // The permutation that sorts d.
                DLAMRG(k, n - k, d, 1, -1, indxq);
            }
            else
            {
                qptr[curr + 1] = qptr[curr];
                for (int i = 0; i < n; i++)
                    indxq[i] = i + 1;
            }
        }
    
        /// <summary>
        /// DLAED5: closed-form solution of the two-pole secular equation 1 + rho*(z0^2/(d0-x) +
        /// z1^2/(d1-x)) = 0, with d[0] &lt; d[1] required. index selects the root; delta returns
        /// the normalized eigenvector.
        /// </summary>
        public static void DLAED5(int index, Array1D<double> d, Array1D<double> z, Array1D<double> delta, double rho, out double lambda)
        {
            lambda = 0.0;
            double linear = 0.0;
            double constant = 0.0;
            double del = 0.0;
            double tau = 0.0;
            double norm = 0.0;
            double w = 0.0;
            del = (d[1] - d[0]);
            if (index == 1) {
                // The sign of w, the secular function at the midpoint of the two poles, shows
                // which pole root 1 lies nearer to. tau is then measured from that pole to limit
                // cancellation.
                w = (1.0 + (((((double)(2)) * rho) * ((z[1] * z[1]) - (z[0] * z[0]))) / del));
                if ((w > 0.0)) {
                    linear = (del + (rho * ((z[0] * z[0]) + (z[1] * z[1]))));
                    constant = (((rho * z[0]) * z[0]) * del);
                    // A rationalized quadratic root is used in place of the textbook formula to
                    // avoid subtracting two nearly equal values.
                    tau = ((((double)(2)) * constant) / (linear + Math.Sqrt(Math.Abs(((linear * linear) - (((double)(4)) * constant))))));
                    lambda = (d[0] + tau);
                    delta[0] = (-(z[0] / tau));
                    delta[1] = (z[1] / (del - tau));
                }
                else {
                    linear = ((-del) + (rho * ((z[0] * z[0]) + (z[1] * z[1]))));
                    constant = (((rho * z[1]) * z[1]) * del);
                    if ((linear > 0.0)) {
                        tau = (-((((double)(2)) * constant) / (linear + Math.Sqrt(((linear * linear) + (((double)(4)) * constant))))));
                    }
                    else {
                        tau = ((linear - Math.Sqrt(((linear * linear) + (((double)(4)) * constant)))) / ((double)(2)));
                    }
                    lambda = (d[1] + tau);
                    delta[0] = (-(z[0] / (del + tau)));
                    delta[1] = (-(z[1] / tau));
                }
                norm = Math.Sqrt(((delta[0] * delta[0]) + (delta[1] * delta[1])));
                delta[0] = (delta[0] / norm);
                delta[1] = (delta[1] / norm);
            }
            else {
                // The second root lies above d[1], so tau is the offset from d[1], and the branch
                // on sign(linear) again picks the form that avoids cancellation.
                linear = ((-del) + (rho * ((z[0] * z[0]) + (z[1] * z[1]))));
                constant = (((rho * z[1]) * z[1]) * del);
                if ((linear > 0.0)) {
                    tau = ((linear + Math.Sqrt(((linear * linear) + (((double)(4)) * constant)))) / ((double)(2)));
                }
                else {
                    tau = ((((double)(2)) * constant) / ((-linear) + Math.Sqrt(((linear * linear) + (((double)(4)) * constant)))));
                }
                lambda = (d[1] + tau);
                delta[0] = (-(z[0] / (del + tau)));
                delta[1] = (-(z[1] / tau));
                norm = Math.Sqrt(((delta[0] * delta[0]) + (delta[1] * delta[1])));
                delta[0] = (delta[0] / norm);
                delta[1] = (delta[1] / norm);
            }
        }


        /// <summary>
        /// DLAMRG: given two sorted runs a(1..n1) and a(n1+1..n1+n2), each ascending (stride 1)
        /// or descending (stride -1), fills index with the one-based permutation that merges them
        /// in ascending order.
        /// </summary>
        public static void DLAMRG(int n1, int n2, Array1D<double> a, int dtrd1, int dtrd2, Array1D<int> index)
        {
            int n1sv = n1;
            int n2sv = n2;
            int ind1 = dtrd1 > 0 ? 1 : n1;
            int ind2 = dtrd2 > 0 ? 1 + n1 : n1 + n2;
            int i = 1;
            while (n1sv > 0 && n2sv > 0)
            {
                if ((a[ind1 - 1] <= a[ind2 - 1]))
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

    }
}
