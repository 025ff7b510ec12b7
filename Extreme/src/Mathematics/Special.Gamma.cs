namespace Extreme.Mathematics
{
    using System;

    // The gamma family of Special: gamma, log-gamma, digamma, factorial, Pochhammer, the
    // regularized incomplete gamma and beta functions, and the error function built on them.
    public static partial class Special
    {
        private static readonly double[] lanczosCoefficients = {
            0.99999999999980993, 676.5203681218851, -1259.1392167224028,
            771.32342877765313, -176.61502916214059, 12.507343278686905,
            -0.13857109526572012, 9.9843695780195716e-6, 1.5056327351493116e-7 };

        /// <summary>
        /// Gets the gamma function of the specified value.
        /// </summary>
        public static double Gamma(double x)
        {
            if (Double.IsNaN(x)) return x;
            if (x <= 0 && x == Math.Floor(x)) return Double.NaN;
            if (x < 0.5)
                return Math.PI / (Math.Sin(Math.PI * x) * Gamma(1.0 - x));
            if (x > 171.0) return Double.PositiveInfinity;
            if (x == Math.Floor(x) && x <= 171) return Factorial((int)x - 1);
            return Math.Exp(LogGamma(x));
        }

        /// <summary>
        /// Gets the natural logarithm of the absolute value of the gamma function.
        /// </summary>
        public static double LogGamma(double x)
        {
            if (Double.IsNaN(x)) return x;
            if (x <= 0 && x == Math.Floor(x)) return Double.PositiveInfinity;
            if (x < 0.5)
                return Math.Log(Math.PI / Math.Abs(Math.Sin(Math.PI * x))) - LogGamma(1.0 - x);
            x -= 1.0;
            double sum = lanczosCoefficients[0];
            double t = x + 7.5;
            for (int i = 1; i < lanczosCoefficients.Length; i++)
                sum += lanczosCoefficients[i] / (x + i);
            return 0.5 * Math.Log(2 * Math.PI) + (x + 0.5) * Math.Log(t) - t + Math.Log(sum);
        }

        /// <summary>
        /// Gets the digamma function (the derivative of the log-gamma function).
        /// </summary>
        public static double Digamma(double x)
        {
            if (Double.IsNaN(x)) return x;
            if (x <= 0 && x == Math.Floor(x)) return Double.NaN;
            double result = 0.0;
            if (x < 0)
            {
                // Reflection: psi(1-x) - psi(x) = pi cot(pi x).
                result = -Math.PI / Math.Tan(Math.PI * x);
                x = 1.0 - x;
            }
            while (x < 10.0)
            {
                result -= 1.0 / x;
                x += 1.0;
            }
            double f = 1.0 / (x * x);
            double series = f * (1.0 / 12 - f * (1.0 / 120 - f * (1.0 / 252 - f * (1.0 / 240 - f * (1.0 / 132 - f * (691.0 / 32760 - f * (1.0 / 12)))))));
            return result + Math.Log(x) - 0.5 / x - series;
        }

        /// <summary>
        /// Gets the factorial of the specified integer.
        /// </summary>
        public static double Factorial(int n)
        {
            if (n < 0) throw new ArgumentOutOfRangeException("n");
            if (n > 170) return Double.PositiveInfinity;
            double result = 1.0;
            for (int i = 2; i <= n; i++)
                result *= i;
            return result;
        }

        /// <summary>
        /// Gets the number of ways to choose <paramref name="k"/> items out of <paramref name="n"/>.
        /// </summary>
        public static double Combinations(int n, int k)
        {
            if (k < 0 || k > n) return 0.0;
            if (k > n - k) k = n - k;
            double result = 1.0;
            for (int i = 1; i <= k; i++)
                result = result * (n - k + i) / i;
            return Math.Round(result);
        }

        /// <summary>
        /// Gets the Pochhammer symbol (rising factorial) (a)_x = Gamma(a+x)/Gamma(a).
        /// </summary>
        public static double Pochhammer(double a, double x)
        {
            if (x == 0) return 1.0;
            if (x > 0 && x == Math.Floor(x) && x < 1000)
            {
                double product = 1.0;
                for (int i = 0; i < x; i++)
                    product *= a + i;
                return product;
            }
            double ax = a + x;
            // 1/Gamma vanishes at the nonpositive integers.
            if (ax <= 0 && ax == Math.Floor(ax)) return a <= 0 && a == Math.Floor(a) ? PochhammerOfPoles(a, x) : 0.0;
            if (a <= 0 && a == Math.Floor(a)) return Double.PositiveInfinity;
            double sign = GammaSign(ax) * GammaSign(a);
            return sign * Math.Exp(LogGamma(ax) - LogGamma(a));
        }

        // (a)_x when both a and a+x are nonpositive integers, as the limit
        // Gamma(-m+e)/Gamma(-n+e) -> (-1)^(n-m) n!/m! as e -> 0 (a = -n, a+x = -m).
        private static double PochhammerOfPoles(double a, double x)
        {
            int n = (int)-a, m = (int)-(a + x);
            double sign = ((n - m) % 2 == 0) ? 1.0 : -1.0;
            return sign * Math.Exp(LogGamma(n + 1) - LogGamma(m + 1));
        }

        private static double GammaSign(double x)
        {
            if (x > 0) return 1.0;
            return ((int)Math.Floor(x) % 2 == 0) ? 1.0 : -1.0;
        }

        /// <summary>
        /// Gets ((a)_x - 1) / x, accurate for small x, where it tends to the digamma function of a.
        /// </summary>
        public static double Pochhammer1(double a, double x)
        {
            if (x == 0) return Digamma(a);
            if (a > 0 && a + x > 0)
                return Elementary.ExpMinus1(LogGamma(a + x) - LogGamma(a)) / x;
            return (Pochhammer(a, x) - 1.0) / x;
        }

        /// <summary>
        /// Gets the upper incomplete gamma function Gamma(a, x), the integral of t^(a-1) e^-t from x
        /// to infinity, for x &gt; 0 and any real a.
        /// </summary>
        public static double IncompleteGamma(double a, double x)
        {
            if (Double.IsNaN(a) || Double.IsNaN(x)) return Double.NaN;
            if (x < 0) return Double.NaN;
            if (a > 0)
                return x == 0 ? Gamma(a) : Math.Exp(LogGamma(a)) * RegularizedGammaQ(a, x);
            if (x == 0) return Double.PositiveInfinity;
            // Gamma(a, x) = (Gamma(a+1, x) - x^a e^-x) / a, from the first order at or above zero.
            double top = a - Math.Floor(a);
            double value = top == 0 ? ExponentialIntegralE1(x) : Math.Exp(LogGamma(top)) * RegularizedGammaQ(top, x);
            for (double order = top - 1; order >= a - 0.5; order -= 1)
                value = (value - Math.Exp(order * Math.Log(x) - x)) / order;
            return value;
        }

        // E1(x) = Gamma(0, x): the power series below 1, a continued fraction above.
        private static double ExponentialIntegralE1(double x)
        {
            if (x < 1.0)
            {
                double sum = 0.0, term = 1.0;
                for (int k = 1; k < 200; k++)
                {
                    term *= -x / k;
                    double add = term / k;
                    sum += add;
                    if (Math.Abs(add) < 1e-17 * Math.Abs(sum)) break;
                }
                return -0.5772156649015329 - Math.Log(x) - sum;
            }
            const double tiny = 1e-300;
            double b = x + 1.0, c = 1.0 / tiny, d = 1.0 / b, h = d;
            for (int i = 1; i < 1000; i++)
            {
                double an = -(double)i * i;
                b += 2.0;
                d = 1.0 / (an * d + b);
                c = b + an / c;
                double delta = c * d;
                h *= delta;
                if (Math.Abs(delta - 1.0) < 1e-16) break;
            }
            return h * Math.Exp(-x);
        }

        /// <summary>
        /// Gets the regularized lower incomplete gamma function P(a, x).
        /// </summary>
        public static double RegularizedGammaP(double a, double x)
        {
            if (Double.IsNaN(a) || Double.IsNaN(x)) return Double.NaN;
            if (a <= 0) throw new ArgumentOutOfRangeException("a");
            if (x <= 0) return 0.0;
            if (Double.IsPositiveInfinity(x)) return 1.0;
            if (x < a + 1.0)
                return IncompleteGammaSeries(a, x);
            return 1.0 - IncompleteGammaContinuedFraction(a, x);
        }

        /// <summary>
        /// Gets the regularized upper incomplete gamma function Q(a, x) = 1 - P(a, x).
        /// </summary>
        public static double RegularizedGammaQ(double a, double x)
        {
            if (Double.IsNaN(a) || Double.IsNaN(x)) return Double.NaN;
            if (a <= 0) throw new ArgumentOutOfRangeException("a");
            if (x <= 0) return 1.0;
            if (Double.IsPositiveInfinity(x)) return 0.0;
            if (x < a + 1.0)
                return 1.0 - IncompleteGammaSeries(a, x);
            return IncompleteGammaContinuedFraction(a, x);
        }

        private static double IncompleteGammaSeries(double a, double x)
        {
            double term = 1.0 / a;
            double sum = term;
            for (int n = 1; n < 1000; n++)
            {
                term *= x / (a + n);
                sum += term;
                if (Math.Abs(term) < Math.Abs(sum) * 1e-16) break;
            }
            return sum * Math.Exp(-x + a * Math.Log(x) - LogGamma(a));
        }

        private static double IncompleteGammaContinuedFraction(double a, double x)
        {
            // Modified Lentz evaluation of the continued fraction for Q(a, x).
            const double tiny = 1e-300;
            double b = x + 1.0 - a;
            double c = 1.0 / tiny;
            double d = 1.0 / b;
            double h = d;
            for (int i = 1; i < 1000; i++)
            {
                double an = -i * (i - a);
                b += 2.0;
                d = an * d + b;
                if (Math.Abs(d) < tiny) d = tiny;
                c = b + an / c;
                if (Math.Abs(c) < tiny) c = tiny;
                d = 1.0 / d;
                double delta = d * c;
                h *= delta;
                if (Math.Abs(delta - 1.0) < 1e-16) break;
            }
            return Math.Exp(-x + a * Math.Log(x) - LogGamma(a)) * h;
        }

        /// <summary>
        /// Gets the regularized incomplete beta function I_x(a, b).
        /// </summary>
        public static double RegularizedBeta(double a, double b, double x)
        {
            if (Double.IsNaN(a) || Double.IsNaN(b) || Double.IsNaN(x)) return Double.NaN;
            if (x <= 0) return 0.0;
            if (x >= 1) return 1.0;
            double front = Math.Exp(LogGamma(a + b) - LogGamma(a) - LogGamma(b)
                + a * Math.Log(x) + b * Math.Log(1.0 - x));
            if (x < (a + 1.0) / (a + b + 2.0))
                return front * BetaContinuedFraction(a, b, x) / a;
            return 1.0 - front * BetaContinuedFraction(b, a, 1.0 - x) / b;
        }

        private static double BetaContinuedFraction(double a, double b, double x)
        {
            const double tiny = 1e-300;
            double qab = a + b, qap = a + 1.0, qam = a - 1.0;
            double c = 1.0;
            double d = 1.0 - qab * x / qap;
            if (Math.Abs(d) < tiny) d = tiny;
            d = 1.0 / d;
            double h = d;
            for (int m = 1; m < 1000; m++)
            {
                int m2 = 2 * m;
                double aa = m * (b - m) * x / ((qam + m2) * (a + m2));
                d = 1.0 + aa * d;
                if (Math.Abs(d) < tiny) d = tiny;
                c = 1.0 + aa / c;
                if (Math.Abs(c) < tiny) c = tiny;
                d = 1.0 / d;
                h *= d * c;
                aa = -(a + m) * (qab + m) * x / ((a + m2) * (qap + m2));
                d = 1.0 + aa * d;
                if (Math.Abs(d) < tiny) d = tiny;
                c = 1.0 + aa / c;
                if (Math.Abs(c) < tiny) c = tiny;
                d = 1.0 / d;
                double delta = d * c;
                h *= delta;
                if (Math.Abs(delta - 1.0) < 1e-16) break;
            }
            return h;
        }

        /// <summary>
        /// The asymptotic series U(a,b,x) ~ x^-a sum (a)_n (a-b+1)_n / n! (-1/x)^n for large x.
        /// Returns false when the terms start to grow before they fall below the precision
        /// (the series terminates, and is exact, when a or a-b+1 is a nonpositive integer).
        /// </summary>
        private static bool UAsymptoticForLargeArguments(double a, double b, double x, out double result)
        {
            result = Double.NaN;
            if (!(x > 0)) return false;
            double c = a - b + 1;
            double term = 1.0, sum = 1.0;
            for (int n = 0; n < 1000; n++)
            {
                double next = term * (a + n) * (c + n) / ((n + 1) * -x);
                if (next == 0.0)
                {
                    result = sum * Math.Pow(x, -a);
                    return true;
                }
                if (Math.Abs(next) > Math.Abs(term)) return false;
                term = next;
                sum += term;
                if (Math.Abs(term) < 1.1102230246251565e-16 * Math.Abs(sum))
                {
                    result = sum * Math.Pow(x, -a);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Gets the error function of the specified value.
        /// </summary>
        public static double Erf(double x)
        {
            if (Double.IsNaN(x)) return x;
            if (x == 0) return 0.0;
            double p = RegularizedGammaP(0.5, x * x);
            return x < 0 ? -p : p;
        }

        /// <summary>
        /// Gets the complementary error function 1 - erf(x), accurate in the tails.
        /// </summary>
        public static double Erfc(double x)
        {
            if (Double.IsNaN(x)) return x;
            if (x < 0) return 1.0 + RegularizedGammaP(0.5, x * x);
            return RegularizedGammaQ(0.5, x * x);
        }
    }
}
