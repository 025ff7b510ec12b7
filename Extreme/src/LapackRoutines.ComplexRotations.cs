using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLARTG: generates a plane rotation with real cosine cs and complex sine sn such that
        /// [cs sn; -conj(sn) cs] * [f; g] = [r; 0], with cs = 1 and sn = 0 when g = 0.
        /// </summary>
        public static void O(DoubleComplex f, DoubleComplex g, out double cs, out DoubleComplex sn, out DoubleComplex r)
        {
            double safmin = DLAMCH('S');
            double eps = DLAMCH('E');
            double radix = DLAMCH('B');
            double safmn2 = Math.Pow(radix, (int)(Math.Log(safmin / eps) / Math.Log(radix) / 2.0));
            double safmx2 = 1.0 / safmn2;
            Func<DoubleComplex, double> abs1 = z => Math.Max(Math.Abs(z.Re), Math.Abs(z.Im));
            Func<DoubleComplex, double> abssq = z => z.Re * z.Re + z.Im * z.Im;
            double scale = Math.Max(abs1(f), abs1(g));
            DoubleComplex fs = f;
            DoubleComplex gs = g;
            int count = 0;
            if (scale >= safmx2)
            {
                do
                {
                    count++;
                    fs = fs * safmn2;
                    gs = gs * safmn2;
                    scale *= safmn2;
                } while (scale >= safmx2 && count < 20);
            }
            else if (scale <= safmn2)
            {
                if (g == DoubleComplex.Zero)
                {
                    cs = 1.0;
                    sn = DoubleComplex.Zero;
                    r = f;
                    return;
                }
                do
                {
                    count--;
                    fs = fs * safmx2;
                    gs = gs * safmx2;
                    scale *= safmx2;
                } while (scale <= safmn2);
            }
            double f2 = abssq(fs);
            double g2 = abssq(gs);
            if (f2 <= Math.Max(g2, 1.0) * safmin)
            {
                // f is very small compared with g.
                if (f == DoubleComplex.Zero)
                {
                    cs = 0.0;
                    r = new DoubleComplex(V(g.Re, g.Im), 0.0);
                    double dd = V(gs.Re, gs.Im);
                    sn = new DoubleComplex(gs.Re / dd, -gs.Im / dd);
                    return;
                }
                double f2s = V(fs.Re, fs.Im);
                double g2s = Math.Sqrt(g2);
                cs = f2s / g2s;
                DoubleComplex ff;
                if (abs1(f) > 1.0)
                {
                    double d = V(f.Re, f.Im);
                    ff = new DoubleComplex(f.Re / d, f.Im / d);
                }
                else
                {
                    double dr = safmx2 * f.Re;
                    double di = safmx2 * f.Im;
                    double d = V(dr, di);
                    ff = new DoubleComplex(dr / d, di / d);
                }
                sn = ff * new DoubleComplex(gs.Re / g2s, -gs.Im / g2s);
                r = cs * f + sn * g;
            }
            else
            {
                double f2s = Math.Sqrt(1.0 + g2 / f2);
                r = new DoubleComplex(f2s * fs.Re, f2s * fs.Im);
                cs = 1.0 / f2s;
                double d = f2 + g2;
                sn = new DoubleComplex(r.Re / d, r.Im / d) * DoubleComplex.Conjugate(gs);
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
        public static void ZROT(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y, double c, DoubleComplex s)
        {
            for (int i = 0; i < n; i++)
            {
                DoubleComplex temp = c * x[i] + s * y[i];
                y[i] = c * y[i] - DoubleComplex.Conjugate(s) * x[i];
                x[i] = temp;
            }
        }
    }
}
