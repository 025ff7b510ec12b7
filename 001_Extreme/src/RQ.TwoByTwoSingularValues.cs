using System;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// DLAS2: the singular values ssmin &lt;= ssmax of the 2 by 2 upper triangular matrix
        /// [f g; 0 h], computed without overflow where possible.
        /// </summary>
        public static void O(double f, double g, double h, out double ssmin, out double ssmax)
        {
            double fa = Math.Abs(f);
            double ga = Math.Abs(g);
            double ha = Math.Abs(h);
            double fhmn = Math.Min(fa, ha);
            double fhmx = Math.Max(fa, ha);
            if (fhmn == 0.0)
            {
                ssmin = 0.0;
                if (fhmx == 0.0)
                    ssmax = ga;
                else
                {
                    double big = Math.Max(fhmx, ga);
                    double ratio = Math.Min(fhmx, ga) / big;
                    ssmax = big * Math.Sqrt(1.0 + ratio * ratio);
                }
            }
            else if (ga < fhmx)
            {
                double as_ = 1.0 + fhmn / fhmx;
                double at = (fhmx - fhmn) / fhmx;
                double au = (ga / fhmx) * (ga / fhmx);
                double c = 2.0 / (Math.Sqrt(as_ * as_ + au) + Math.Sqrt(at * at + au));
                ssmin = fhmn * c;
                ssmax = fhmx / c;
            }
            else
            {
                double au = fhmx / ga;
                if (au == 0.0)
                {
                    // ga is so much larger than fhmx that fhmx / ga underflows.
                    ssmin = (fhmn * fhmx) / ga;
                    ssmax = ga;
                }
                else
                {
                    double as_ = 1.0 + fhmn / fhmx;
                    double at = (fhmx - fhmn) / fhmx;
                    double c = 1.0 / (Math.Sqrt(1.0 + (as_ * au) * (as_ * au)) + Math.Sqrt(1.0 + (at * au) * (at * au)));
                    ssmin = (fhmn * c) * au;
                    ssmin = ssmin + ssmin;
                    ssmax = ga / (c + c);
                }
            }
        }

        /// <summary>
        /// DLASV2: the singular value decomposition of the 2 by 2 upper triangular matrix
        /// [f g; 0 h]: [csl snl; -snl csl] * [f g; 0 h] * [csr -snr; snr csr] = [ssmax 0; 0 ssmin].
        /// |ssmax| is the larger singular value; the signs of ssmax and ssmin make the product
        /// hold exactly.
        /// </summary>
        public static void V(double f, double g, double h, out double ssmin, out double ssmax,
            out double snr, out double csr, out double snl, out double csl)
        {
            double ft = f, fa = Math.Abs(ft), ht = h, ha = Math.Abs(h);
            double clt, crt, slt, srt;
            // pmax points to the entry of largest magnitude: 1 for f, 2 for g, 3 for h.
            int pmax = 1;
            bool swap = ha > fa;
            if (swap)
            {
                pmax = 3;
                double temp = ft; ft = ht; ht = temp;
                temp = fa; fa = ha; ha = temp;
            }
            double gt = g, ga = Math.Abs(gt);
            if (ga == 0.0)
            {
                // Diagonal matrix.
                ssmin = ha;
                ssmax = fa;
                clt = 1.0; crt = 1.0; slt = 0.0; srt = 0.0;
            }
            else
            {
                bool gasmal = true;
                if (ga > fa)
                {
                    pmax = 2;
                    if (fa / ga < DLAMCH('E'))
                    {
                        // Very large g.
                        gasmal = false;
                        ssmax = ga;
                        if (ha > 1.0)
                            ssmin = fa / (ga / ha);
                        else
                            ssmin = (fa / ga) * ha;
                        clt = 1.0;
                        slt = ht / gt;
                        srt = 1.0;
                        crt = ft / gt;
                    }
                    else
                    {
                        ssmin = ssmax = clt = slt = srt = crt = 0.0;
                    }
                }
                else
                {
                    ssmin = ssmax = clt = slt = srt = crt = 0.0;
                }
                if (gasmal)
                {
                    // Normal case.
                    double d = fa - ha;
                    double l = d == fa ? 1.0 : d / fa;
                    double m = gt / ft;
                    double t = 2.0 - l;
                    double mm = m * m;
                    double tt = t * t;
                    double s = Math.Sqrt(tt + mm);
                    double r = l == 0.0 ? Math.Abs(m) : Math.Sqrt(l * l + mm);
                    double a = 0.5 * (s + r);
                    ssmin = ha / a;
                    ssmax = fa * a;
                    if (mm == 0.0)
                    {
                        if (l == 0.0)
                            t = CopySign(2.0, ft) * CopySign(1.0, gt);
                        else
                            t = gt / CopySign(d, ft) + m / t;
                    }
                    else
                        t = (m / (s + t) + m / (r + l)) * (1.0 + a);
                    l = Math.Sqrt(t * t + 4.0);
                    crt = 2.0 / l;
                    srt = t / l;
                    clt = (crt + srt * m) / a;
                    slt = (ht / ft) * srt / a;
                }
            }
            if (swap)
            {
                csl = srt; snl = crt; csr = slt; snr = clt;
            }
            else
            {
                csl = clt; snl = slt; csr = crt; snr = srt;
            }
            // Correct the signs of ssmax and ssmin.
            double tsign;
            if (pmax == 1)
                tsign = CopySign(1.0, csr) * CopySign(1.0, csl) * CopySign(1.0, f);
            else if (pmax == 2)
                tsign = CopySign(1.0, snr) * CopySign(1.0, csl) * CopySign(1.0, g);
            else
                tsign = CopySign(1.0, snr) * CopySign(1.0, snl) * CopySign(1.0, h);
            ssmax = CopySign(ssmax, tsign);
            ssmin = CopySign(ssmin, tsign * CopySign(1.0, f) * CopySign(1.0, h));
        }
    }
}
