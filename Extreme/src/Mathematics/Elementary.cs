using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Elementary functions of real numbers, with the forms that keep accuracy where the plain
    /// formulas cancel (Log1PlusX, ExpMinus1, Acosh near 1 ...).
    /// </summary>
    public static class Elementary
    {
        public static double Pow(double x, double y) { return Math.Pow(x, y); }
        public static bool IsNaN(double x) { return double.IsNaN(x); }
        public static bool IsInfinite(double x) { return double.IsInfinity(x); }
        public static bool IsFinite(double x) { return !double.IsNaN(x) && !double.IsInfinity(x); }
        public static double Max(double x, double y) { return Math.Max(x, y); }
        public static double Min(double x, double y) { return Math.Min(x, y); }
        public static double Sin(double x) { return Math.Sin(x); }
        public static double Cos(double x) { return Math.Cos(x); }

        /// <summary>Returns <paramref name="value"/> limited to the interval [lower, upper].</summary>
        public static double Clip(double lower, double upper, double value)
        {
            return value < lower ? lower : (value > upper ? upper : value);
        }

        /// <summary>Returns cos(πx), reducing x modulo 2 first so that large x keeps its accuracy.</summary>
        public static double CosPi(double x)
        {
            x = Math.Abs(x) % 2.0;
            if (x == 0.5 || x == 1.5) return 0.0;
            return Math.Cos(Math.PI * x);
        }

        /// <summary>Returns sqrt(x² + y²) without overflow in the squares.</summary>
        public static double Hypot(double x, double y)
        {
            x = Math.Abs(x);
            y = Math.Abs(y);
            if (x < y) { double t = x; x = y; y = t; }
            if (x == 0.0 || double.IsInfinity(x)) return x;
            double q = y / x;
            return x * Math.Sqrt(1 + q * q);
        }

        /// <summary>Returns log(1 + x), accurate also for small x.</summary>
        public static double Log1PlusX(double x)
        {
            double u = 1.0 + x;
            if (u == 1.0) return x;
            // The rounding error of 1 + x is corrected by the factor x / (u - 1).
            return Math.Log(u) * (x / (u - 1.0));
        }

        /// <summary>Returns exp(x) - 1, accurate also for small x.</summary>
        public static double ExpMinus1(double x)
        {
            if (Math.Abs(x) > 0.5) return Math.Exp(x) - 1.0;
            double u = Math.Exp(x);
            if (u == 1.0) return x;
            double um1 = u - 1.0;
            if (um1 == -1.0) return -1.0;
            return um1 * x / Math.Log(u);
        }

        /// <summary>Returns the inverse hyperbolic cosine of x (x ≥ 1).</summary>
        public static double Acosh(double x)
        {
            if (x < 1.0) return double.NaN;
            if (x > 1e8) return Math.Log(x) + Math.Log(2.0);
            double t = x - 1.0;
            return Log1PlusX(t + Math.Sqrt(t * (x + 1.0)));
        }

        /// <summary>Returns the inverse hyperbolic sine of x.</summary>
        public static double Asinh(double x)
        {
            double a = Math.Abs(x);
            double result = a > 1e8
                ? Math.Log(a) + Math.Log(2.0)
                : Log1PlusX(a + a * a / (1.0 + Math.Sqrt(1.0 + a * a)));
            return x < 0 ? -result : result;
        }

        /// <summary>Returns the inverse hyperbolic tangent of x (|x| ≤ 1).</summary>
        public static double Atanh(double x)
        {
            return 0.5 * Log1PlusX(2.0 * x / (1.0 - x));
        }
    }
}
