using System;
using Extreme.Collections;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        // DLALN2's pivot tables for the 2 by 2 system stored column by column in four entries
        // (0 = c11, 1 = c21, 2 = c12, 3 = c22): for the largest entry icmax, pivotOrder[icmax]
        // lists it, the entry below or beside it in the same column of the pivoted matrix, the
        // one in its row and the opposite one.
        private static readonly int[][] dlaln2PivotOrder =
        {
            new[] { 0, 1, 2, 3 }, new[] { 1, 0, 3, 2 }, new[] { 2, 3, 0, 1 }, new[] { 3, 2, 1, 0 }
        };
        private static readonly bool[] dlaln2SwapSolution = { false, false, true, true };
        private static readonly bool[] dlaln2SwapRightSide = { false, true, false, true };

        /// <summary>
        /// DLALN2: solves (ca*A - w*D) X = s*B or (ca*A' - w*D) X = s*B for the na by na matrix
        /// A (na = 1 or 2), D = diag(d1, d2) and w = wr + i*wi (nw = 1: real, nw = 2: complex; X
        /// and B then hold the real part in column 0 and the imaginary part in column 1). The
        /// scale s &lt;= 1 keeps X from overflowing; a pivot below smin is replaced by smin and
        /// info is set to 1.
        /// </summary>
        public static void DLALN2(bool ltrans, int na, int nw, double smin, double ca, Array2D<double> a,
            double d1, double d2, Array2D<double> b, double wr, double wi, Array2D<double> x,
            out double scale, out double xnorm, out int info)
        {
            double smlnum = 2.0 * DLAMCH('S');
            double bignum = 1.0 / smlnum;
            double smini = Math.Max(smin, smlnum);
            double temp;
            info = 0;
            scale = 1.0;

            if (na == 1)
            {
                if (nw == 1)
                {
                    // Real 1 by 1 system: (ca*A - w*D) X = s*B.
                    double csr = ca * a[0, 0] - wr * d1;
                    double cnorm = Math.Abs(csr);
                    if (cnorm < smini)
                    {
                        csr = smini;
                        cnorm = smini;
                        info = 1;
                    }
                    double bnorm = Math.Abs(b[0, 0]);
                    if (cnorm < 1.0 && bnorm > 1.0)
                    {
                        if (bnorm > bignum * cnorm) scale = 1.0 / bnorm;
                    }
                    x[0, 0] = (b[0, 0] * scale) / csr;
                    xnorm = Math.Abs(x[0, 0]);
                }
                else
                {
                    // Complex 1 by 1 system (w is complex).
                    double csr = ca * a[0, 0] - wr * d1;
                    double csi = -wi * d1;
                    double cnorm = Math.Abs(csr) + Math.Abs(csi);
                    if (cnorm < smini)
                    {
                        csr = smini;
                        csi = 0.0;
                        cnorm = smini;
                        info = 1;
                    }
                    double bnorm = Math.Abs(b[0, 0]) + Math.Abs(b[0, 1]);
                    if (cnorm < 1.0 && bnorm > 1.0)
                    {
                        if (bnorm > bignum * cnorm) scale = 1.0 / bnorm;
                    }
                    DLADIV(scale * b[0, 0], scale * b[0, 1], csr, csi, out double x1, out double x2);
                    x[0, 0] = x1;
                    x[0, 1] = x2;
                    xnorm = Math.Abs(x[0, 0]) + Math.Abs(x[0, 1]);
                }
                return;
            }

            // 2 by 2 system: the real part of C = ca*A - w*D (or ca*A' - w*D), column by column.
            double[] crv = new double[4];
            double[] civ = new double[4];
            crv[0] = ca * a[0, 0] - wr * d1;
            crv[3] = ca * a[1, 1] - wr * d2;
            if (ltrans)
            {
                crv[2] = ca * a[1, 0];
                crv[1] = ca * a[0, 1];
            }
            else
            {
                crv[1] = ca * a[1, 0];
                crv[2] = ca * a[0, 1];
            }

            double cmax = 0.0;
            int icmax = -1;
            if (nw == 1)
            {
                // Real 2 by 2 system: find the largest entry of C.
                for (int j = 0; j < 4; j++)
                {
                    if (Math.Abs(crv[j]) > cmax)
                    {
                        cmax = Math.Abs(crv[j]);
                        icmax = j;
                    }
                }
                // If norm(C) < smini, use smini times the identity.
                if (cmax < smini)
                {
                    double bnorm = Math.Max(Math.Abs(b[0, 0]), Math.Abs(b[1, 0]));
                    if (smini < 1.0 && bnorm > 1.0)
                    {
                        if (bnorm > bignum * smini) scale = 1.0 / bnorm;
                    }
                    temp = scale / smini;
                    x[0, 0] = temp * b[0, 0];
                    x[1, 0] = temp * b[1, 0];
                    xnorm = temp * bnorm;
                    info = 1;
                    return;
                }

                // Gaussian elimination with complete pivoting.
                int[] pivots = dlaln2PivotOrder[icmax];
                double ur11 = crv[icmax];
                double cr21 = crv[pivots[1]];
                double ur12 = crv[pivots[2]];
                double cr22 = crv[pivots[3]];
                double ur11r = 1.0 / ur11;
                double lr21 = ur11r * cr21;
                double ur22 = cr22 - ur12 * lr21;
                // If the smaller pivot is below smini, use smini.
                if (Math.Abs(ur22) < smini)
                {
                    ur22 = smini;
                    info = 1;
                }
                double br1, br2;
                if (dlaln2SwapRightSide[icmax])
                {
                    br1 = b[1, 0];
                    br2 = b[0, 0];
                }
                else
                {
                    br1 = b[0, 0];
                    br2 = b[1, 0];
                }
                br2 = br2 - lr21 * br1;
                double bbnd = Math.Max(Math.Abs(br1 * (ur22 * ur11r)), Math.Abs(br2));
                if (bbnd > 1.0 && Math.Abs(ur22) < 1.0)
                {
                    if (bbnd >= bignum * Math.Abs(ur22)) scale = 1.0 / bbnd;
                }
                double xr2 = (br2 * scale) / ur22;
                double xr1 = (scale * br1) * ur11r - xr2 * (ur11r * ur12);
                if (dlaln2SwapSolution[icmax])
                {
                    x[0, 0] = xr2;
                    x[1, 0] = xr1;
                }
                else
                {
                    x[0, 0] = xr1;
                    x[1, 0] = xr2;
                }
                xnorm = Math.Max(Math.Abs(xr1), Math.Abs(xr2));

                // Further scaling if norm(A) * norm(X) would overflow.
                if (xnorm > 1.0 && cmax > 1.0)
                {
                    if (xnorm > bignum / cmax)
                    {
                        temp = cmax / bignum;
                        x[0, 0] = temp * x[0, 0];
                        x[1, 0] = temp * x[1, 0];
                        xnorm = temp * xnorm;
                        scale = temp * scale;
                    }
                }
            }
            else
            {
                // Complex 2 by 2 system (w is complex): the imaginary part of C.
                civ[0] = -wi * d1;
                civ[1] = 0.0;
                civ[2] = 0.0;
                civ[3] = -wi * d2;
                for (int j = 0; j < 4; j++)
                {
                    if (Math.Abs(crv[j]) + Math.Abs(civ[j]) > cmax)
                    {
                        cmax = Math.Abs(crv[j]) + Math.Abs(civ[j]);
                        icmax = j;
                    }
                }
                // If norm(C) < smini, use smini times the identity.
                if (cmax < smini)
                {
                    double bnorm = Math.Max(Math.Abs(b[0, 0]) + Math.Abs(b[0, 1]), Math.Abs(b[1, 0]) + Math.Abs(b[1, 1]));
                    if (smini < 1.0 && bnorm > 1.0)
                    {
                        if (bnorm > bignum * smini) scale = 1.0 / bnorm;
                    }
                    temp = scale / smini;
                    x[0, 0] = temp * b[0, 0];
                    x[1, 0] = temp * b[1, 0];
                    x[0, 1] = temp * b[0, 1];
                    x[1, 1] = temp * b[1, 1];
                    xnorm = temp * bnorm;
                    info = 1;
                    return;
                }

                // Gaussian elimination with complete pivoting.
                int[] pivots = dlaln2PivotOrder[icmax];
                double ur11 = crv[icmax];
                double ui11 = civ[icmax];
                double cr21 = crv[pivots[1]];
                double ci21 = civ[pivots[1]];
                double ur12 = crv[pivots[2]];
                double ui12 = civ[pivots[2]];
                double cr22 = crv[pivots[3]];
                double ci22 = civ[pivots[3]];
                double ur11r, ui11r, lr21, li21, ur12s, ui12s, ur22, ui22;
                if (icmax == 0 || icmax == 3)
                {
                    // The off-diagonals of the pivoted C are real.
                    if (Math.Abs(ur11) > Math.Abs(ui11))
                    {
                        temp = ui11 / ur11;
                        ur11r = 1.0 / (ur11 * (1.0 + temp * temp));
                        ui11r = -temp * ur11r;
                    }
                    else
                    {
                        temp = ur11 / ui11;
                        ui11r = -1.0 / (ui11 * (1.0 + temp * temp));
                        ur11r = -temp * ui11r;
                    }
                    lr21 = cr21 * ur11r;
                    li21 = cr21 * ui11r;
                    ur12s = ur12 * ur11r;
                    ui12s = ur12 * ui11r;
                    ur22 = cr22 - ur12 * lr21;
                    ui22 = ci22 - ur12 * li21;
                }
                else
                {
                    // The diagonals of the pivoted C are real.
                    ur11r = 1.0 / ur11;
                    ui11r = 0.0;
                    lr21 = cr21 * ur11r;
                    li21 = ci21 * ur11r;
                    ur12s = ur12 * ur11r;
                    ui12s = ui12 * ur11r;
                    ur22 = cr22 - ur12 * lr21 + ui12 * li21;
                    ui22 = -ur12 * li21 - ui12 * lr21;
                }
                double u22abs = Math.Abs(ur22) + Math.Abs(ui22);
                // If the smaller pivot is below smini, use smini.
                if (u22abs < smini)
                {
                    ur22 = smini;
                    ui22 = 0.0;
                    info = 1;
                }
                double br1, br2, bi1, bi2;
                if (dlaln2SwapRightSide[icmax])
                {
                    br2 = b[0, 0];
                    br1 = b[1, 0];
                    bi2 = b[0, 1];
                    bi1 = b[1, 1];
                }
                else
                {
                    br1 = b[0, 0];
                    br2 = b[1, 0];
                    bi1 = b[0, 1];
                    bi2 = b[1, 1];
                }
                br2 = br2 - lr21 * br1 + li21 * bi1;
                bi2 = bi2 - li21 * br1 - lr21 * bi1;
                double bbnd = Math.Max((Math.Abs(br1) + Math.Abs(bi1)) * (u22abs * (Math.Abs(ur11r) + Math.Abs(ui11r))),
                    Math.Abs(br2) + Math.Abs(bi2));
                if (bbnd > 1.0 && u22abs < 1.0)
                {
                    if (bbnd >= bignum * u22abs)
                    {
                        scale = 1.0 / bbnd;
                        br1 = scale * br1;
                        bi1 = scale * bi1;
                        br2 = scale * br2;
                        bi2 = scale * bi2;
                    }
                }
                DLADIV(br2, bi2, ur22, ui22, out double xr2, out double xi2);
                double xr1 = ur11r * br1 - ui11r * bi1 - ur12s * xr2 + ui12s * xi2;
                double xi1 = ui11r * br1 + ur11r * bi1 - ui12s * xr2 - ur12s * xi2;
                if (dlaln2SwapSolution[icmax])
                {
                    x[0, 0] = xr2;
                    x[1, 0] = xr1;
                    x[0, 1] = xi2;
                    x[1, 1] = xi1;
                }
                else
                {
                    x[0, 0] = xr1;
                    x[1, 0] = xr2;
                    x[0, 1] = xi1;
                    x[1, 1] = xi2;
                }
                xnorm = Math.Max(Math.Abs(xr1) + Math.Abs(xi1), Math.Abs(xr2) + Math.Abs(xi2));

                // Further scaling if norm(A) * norm(X) would overflow.
                if (xnorm > 1.0 && cmax > 1.0)
                {
                    if (xnorm > bignum / cmax)
                    {
                        temp = cmax / bignum;
                        x[0, 0] = temp * x[0, 0];
                        x[1, 0] = temp * x[1, 0];
                        x[0, 1] = temp * x[0, 1];
                        x[1, 1] = temp * x[1, 1];
                        xnorm = temp * xnorm;
                        scale = temp * scale;
                    }
                }
            }
        }

        /// <summary>
        /// DLADIV: p + i*q = (a + i*b) / (c + i*d), dividing by the larger of |c| and |d| first so
        /// that no intermediate overflows needlessly.
        /// </summary>
        private static void DLADIV(double a, double b, double c, double d, out double p, out double q)
        {
            if (Math.Abs(d) < Math.Abs(c))
            {
                double e = d / c;
                double f = c + d * e;
                p = (a + b * e) / f;
                q = (b - a * e) / f;
            }
            else
            {
                double e = c / d;
                double f = d + c * e;
                p = (b + a * e) / f;
                q = (-a + b * e) / f;
            }
        }
    }
}
