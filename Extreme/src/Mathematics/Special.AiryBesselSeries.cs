using System;
using System.Numerics;
using Extreme.Mathematics.Curves;

namespace Extreme.Mathematics
{
    // The series and helpers that Special.ZetaAiryBesselJ (zeta, Airy and Bessel J functions) reads. Where
    // Special.ZetaAiryBesselJ gives a Chebyshev series in full it only needs a field to hold it; the other
    // series are computed once, on first use, by interpolating the function they stand for at
    // Chebyshev points. Reference values come from the Maclaurin series evaluated in fixed-point
    // arithmetic (so the cancellation of large terms costs no accuracy) and, far out, from the
    // asymptotic expansions.
    public static partial class Special
    {
        #region Fields that Special.ZetaAiryBesselJ fills

        private static double[] avk;
        private static readonly object avl = new object();
        private static double[] avm;
        private static ChebyshevSeries avn, avo, avp, avq;
        private static ChebyshevSeries avs, avt, avu, avv, avw, avx, avy, avz, awa;
        private static ChebyshevSeries awr, aws;
        private static Func<double, double> axx;

        #endregion

        #region Computed series

        // Each computed series is built on first use; a race only builds a spare copy.
        private static readonly ChebyshevSeries[] computedSeries = new ChebyshevSeries[20];
        private static double[] modulusCoefficients;

        private static ChebyshevSeries ComputedSeries(int index, Func<double, double> function)
        {
            ChebyshevSeries series = computedSeries[index];
            if (series == null)
            {
                series = new ChebyshevSeries(ChebyshevCoefficients(function));
                computedSeries[index] = series;
            }
            return series;
        }

        /// <summary>
        /// Coefficients c of f(t) = c0/2 + sum c_k T_k(t) on [-1, 1], from f at the zeros of
        /// T_n; the trailing coefficients below the double precision of the sum are dropped.
        /// </summary>
        private static double[] ChebyshevCoefficients(Func<double, double> function)
        {
            const int n = 48;
            double[] values = new double[n];
            for (int k = 0; k < n; k++)
                values[k] = function(Math.Cos(Math.PI * (k + 0.5) / n));
            double[] c = new double[n];
            double largest = 0;
            for (int j = 0; j < n; j++)
            {
                double sum = 0;
                for (int k = 0; k < n; k++)
                    sum += values[k] * Math.Cos(Math.PI * j * (k + 0.5) / n);
                c[j] = 2.0 * sum / n;
                largest = Math.Max(largest, Math.Abs(c[j]));
            }
            int length = n;
            while (length > 1 && Math.Abs(c[length - 1]) < 1e-18 * Math.Max(largest, 1e-3))
                length--;
            Array.Resize(ref c, length);
            return c;
        }

        // Modulus sqrt(|x|)(Ai^2 + Bi^2) - 5/16 for x < -2, in t = 16/x^3 + 1.
        private static double[] avr
        {
            get
            {
                if (modulusCoefficients == null)
                    modulusCoefficients = ChebyshevCoefficients(t =>
                    {
                        double m, phase;
                        AiryModulusAndPhase(-Math.Pow(16.0 / (1.0 - t), 1.0 / 3.0), false, out m, out phase);
                        return m;
                    });
                return modulusCoefficients;
            }
        }

        // Ai'(x) = x^2 (1/8 + awb(x^3)) - awc(x^3) - 1/4 and
        // Bi'(x) = x^2 (awf(x^3) + 1/4) + awg(x^3) + 1/2 for |x| < 1; awh and awi the same for
        // 1 <= x < 2 in t = (2x^3 - 9)/7.
        private static ChebyshevSeries awb
        {
            get { return ComputedSeries(0, t => AiryC1 * AiryFPrimeFactor(t) - 0.125); }
        }

        private static ChebyshevSeries awc
        {
            get { return ComputedSeries(1, t => AiryC2 * AiryGPrimeFactor(t) - 0.25); }
        }

        private static ChebyshevSeries awf
        {
            get { return ComputedSeries(2, t => Sqrt3 * AiryC1 * AiryFPrimeFactor(t) - 0.25); }
        }

        private static ChebyshevSeries awg
        {
            get { return ComputedSeries(3, t => Sqrt3 * AiryC2 * AiryGPrimeFactor(t) - 0.5); }
        }

        private static ChebyshevSeries awh
        {
            get { return ComputedSeries(4, t => Sqrt3 * AiryC1 * AiryFPrimeFactor(0.5 * (7 * t + 9)) - 0.25); }
        }

        private static ChebyshevSeries awi
        {
            get { return ComputedSeries(5, t => Sqrt3 * AiryC2 * AiryGPrimeFactor(0.5 * (7 * t + 9)) - 0.5); }
        }

        // Ai'(x) = -exp(-zeta) x^(1/4) (9/32 + s) for x >= 1, zeta = 2/3 x^(3/2): awe for
        // x <= 4 in t = (16/x^(3/2) - 9)/7, awd beyond in t = 16/x^(3/2) - 1.
        private static ChebyshevSeries awe
        {
            get { return ComputedSeries(6, t => ScaledAiryPrime(Math.Pow(16.0 / (7 * t + 9), 2.0 / 3.0), false) - 0.28125); }
        }

        private static ChebyshevSeries awd
        {
            get { return ComputedSeries(7, t => ScaledAiryPrime(Math.Pow(16.0 / (t + 1), 2.0 / 3.0), false) - 0.28125); }
        }

        // Bi'(x) = exp(zeta) x^(1/4) (5/8 + s): awk for 2 <= x < 4 in
        // t = 8.7507.../x^(3/2) - 2.0938..., awj beyond in t = 16/x^(3/2) - 1.
        private static ChebyshevSeries awk
        {
            get
            {
                return ComputedSeries(8, t => ScaledAiryPrime(
                    Math.Pow(8.750690570848434 / (t + 2.0938363213560542), 2.0 / 3.0), true) - 0.625);
            }
        }

        private static ChebyshevSeries awj
        {
            get { return ComputedSeries(9, t => ScaledAiryPrime(Math.Pow(16.0 / (t + 1), 2.0 / 3.0), true) - 0.625); }
        }

        // For x < -1, Ai'(x) = N cos(phi) and Bi'(x) = N sin(phi) with
        // N^2 = sqrt(|x|)(5/16 + m) and phi = 3 pi/4 + |x|^(3/2) (-5/8 + p): m in awl, awm, awn and
        // p in awo, awp, awq for [-2, -1], [-4, -2] and below -4.
        private static ChebyshevSeries awl
        {
            get { return ComputedSeries(10, t => AiryPrimeModulus(Math.Pow(16.0 / (9 - 7 * t), 1.0 / 3.0), true)); }
        }

        private static ChebyshevSeries awm
        {
            get { return ComputedSeries(11, t => AiryPrimeModulus(Math.Pow(128.0 / (9 - 7 * t), 1.0 / 3.0), true)); }
        }

        private static ChebyshevSeries awn
        {
            get { return ComputedSeries(12, t => AiryPrimeModulus(Math.Pow(128.0 / (1 - t), 1.0 / 3.0), true)); }
        }

        private static ChebyshevSeries awo
        {
            get { return ComputedSeries(13, t => AiryPrimeModulus(Math.Pow(16.0 / (9 - 7 * t), 1.0 / 3.0), false)); }
        }

        private static ChebyshevSeries awp
        {
            get { return ComputedSeries(14, t => AiryPrimeModulus(Math.Pow(128.0 / (9 - 7 * t), 1.0 / 3.0), false)); }
        }

        private static ChebyshevSeries awq
        {
            get { return ComputedSeries(15, t => AiryPrimeModulus(Math.Pow(128.0 / (1 - t), 1.0 / 3.0), false)); }
        }

        // Modulus and phase of J0 and J1 for x > 4 in t = 32/x^2 - 1 (see Z and AB).
        private static ChebyshevSeries BesselSeries(int order, bool phase)
        {
            return ComputedSeries(16 + 2 * order + (phase ? 1 : 0), t =>
            {
                double m, p;
                BesselModulusAndPhase(order, Math.Sqrt(32.0 / (t + 1)), out m, out p);
                return phase ? p : m;
            });
        }

        #endregion

        #region Bessel helpers

        /// <summary>
        /// For x &gt; 4, the modulus and phase of J0: J0(x) = (3/4 + fx)/sqrt(x) cos(x - pi/4 + bx/x).
        /// </summary>
        private static void BesselJ0Asymptotic(double x, out double fx, out double bx)
        {
            double t = 32.0 / (x * x) - 1.0;
            fx = BesselSeries(0, false).ValueAt(t);
            bx = BesselSeries(0, true).ValueAt(t);
        }

        /// <summary>
        /// The phase factor of J0: cos(x - pi/4 + d).
        /// </summary>
        private static double BesselJ0Phase(double x, double d)
        {
            return Math.Cos(x - 0.25 * Math.PI + d);
        }

        /// <summary>
        /// For |x| &gt; 4, the modulus and phase of J1 at |x|:
        /// J1(|x|) = (3/4 + fx)/sqrt(|x|) cos(|x| - 3pi/4 + bx/|x|).
        /// </summary>
        private static void BesselJ1Asymptotic(double x, out double fx, out double bx)
        {
            x = Math.Abs(x);
            double t = 32.0 / (x * x) - 1.0;
            fx = BesselSeries(1, false).ValueAt(t);
            bx = BesselSeries(1, true).ValueAt(t);
        }

        /// <summary>
        /// The phase factor of J1: cos(x - 3pi/4 + d).
        /// </summary>
        private static double BesselJ1Phase(double x, double d)
        {
            return Math.Cos(x - 0.75 * Math.PI + d);
        }

        /// <summary>
        /// The Bessel function of the first kind (<paramref name="kind"/> -1) of real order
        /// <paramref name="nu"/> at 0 &lt; x &lt;= 25, from its power series summed in fixed point.
        /// </summary>
        private static double BesselJSeries(double nu, double x, int kind)
        {
            BigInteger half = ToFixed(0.5 * x);
            BigInteger step = -Multiply(half, half);
            BigInteger term = One, sum = One;
            for (int k = 1; !term.IsZero; k++)
            {
                // term *= -(x/2)^2 / (k (nu + k)); nu + k = m 2^e exactly.
                term = Multiply(term, step) / k;
                term = DivideByDouble(term, nu + k);
                sum += term;
            }
            double factor = nu + 1 <= 170
                ? Math.Pow(0.5 * x, nu) / Gamma(nu + 1)
                : Math.Exp(nu * Math.Log(0.5 * x) - LogGamma(nu + 1));
            return factor * ToDouble(sum);
        }

        /// <summary>
        /// sqrt(x)(J^2 + Y^2)^(1/2) - 3/4 (modulus) and x(theta - chi) (phase), where
        /// J = M cos(theta), Y = M sin(theta) and chi = x - (2 order + 1) pi/4.
        /// </summary>
        private static void BesselModulusAndPhase(int order, double x, out double modulus, out double phase)
        {
            double chi = x - (2 * order + 1) * 0.25 * Math.PI;
            if (x > 25)
            {
                // Hankel's expansion: P and Q with a_k = (mu - 1)(mu - 9)...(mu - (2k-1)^2)/(k! 8^k).
                double mu = 4.0 * order * order;
                double p = 1, q = 0, a = 1, previous = double.MaxValue;
                for (int k = 1; k < 60; k++)
                {
                    a *= (mu - (2 * k - 1) * (2 * k - 1)) / (k * 8.0 * x);
                    if (Math.Abs(a) >= previous || Math.Abs(a) < 1e-18)
                        break;
                    previous = Math.Abs(a);
                    int r = k % 4;
                    // (-1)^j a_2j for P, (-1)^j a_(2j+1) for Q.
                    if (r == 0) p += a;
                    else if (r == 1) q += a;
                    else if (r == 2) p -= a;
                    else q -= a;
                }
                modulus = Math.Sqrt(2.0 / Math.PI * (p * p + q * q)) - 0.75;
                phase = x * Math.Atan2(q, p);
                return;
            }
            double j, y;
            BesselJY(order, x, out j, out y);
            modulus = Math.Sqrt(x * (j * j + y * y)) - 0.75;
            double d = Math.Atan2(y, j) - chi;
            d -= 2 * Math.PI * Math.Round(d / (2 * Math.PI));
            phase = x * d;
        }

        /// <summary>
        /// J and Y of order 0 or 1 from their series, summed in fixed point.
        /// </summary>
        private static void BesselJY(int order, double x, out double j, out double y)
        {
            const double EulerGamma = 0.57721566490153286061;
            BigInteger half = ToFixed(0.5 * x);
            BigInteger quarterSquare = Multiply(half, half);
            BigInteger harmonic = BigInteger.Zero, nextHarmonic = One;
            BigInteger jSum, sSum;
            if (order == 0)
            {
                // J0 = sum (-1)^k t_k, S = sum_{k>=1} (-1)^(k+1) H_k t_k, t_k = (x^2/4)^k/(k!)^2.
                BigInteger t = One;
                jSum = One;
                sSum = BigInteger.Zero;
                for (int k = 1; !t.IsZero; k++)
                {
                    t = Multiply(t, quarterSquare) / ((long)k * k);
                    harmonic += One / k;
                    if (k % 2 == 1)
                    {
                        jSum -= t;
                        sSum += Multiply(harmonic, t);
                    }
                    else
                    {
                        jSum += t;
                        sSum -= Multiply(harmonic, t);
                    }
                }
                j = ToDouble(jSum);
                y = 2.0 / Math.PI * ((Math.Log(0.5 * x) + EulerGamma) * j + ToDouble(sSum));
                return;
            }
            // J1 = sum (-1)^k u_k, S = sum (-1)^k (H_k + H_(k+1)) u_k, u_k = (x/2)^(2k+1)/(k!(k+1)!).
            BigInteger u = half;
            jSum = u;
            sSum = u;
            for (int k = 1; !u.IsZero; k++)
            {
                u = Multiply(u, quarterSquare) / ((long)k * (k + 1));
                harmonic = nextHarmonic;
                nextHarmonic += One / (k + 1);
                BigInteger weighted = Multiply(harmonic + nextHarmonic, u);
                if (k % 2 == 1)
                {
                    jSum -= u;
                    sSum -= weighted;
                }
                else
                {
                    jSum += u;
                    sSum += weighted;
                }
            }
            j = ToDouble(jSum);
            y = 2.0 / Math.PI * (Math.Log(0.5 * x) + EulerGamma) * j - 2.0 / (Math.PI * x) - ToDouble(sSum) / Math.PI;
        }

        #endregion

        #region Airy reference values

        private const double AiryC1 = 0.35502805388781723926;  // Ai(0)
        private const double AiryC2 = 0.25881940379280679840;  // -Ai'(0)
        private static readonly double Sqrt3 = Math.Sqrt(3.0);
        private static BigInteger airyRatio;

        // f'(x) = x^2 F(x^3) with F(s) = sum_{k>=1} 3k a_k s^(k-1), a_k = a_(k-1)/((3k-1)3k).
        private static double AiryFPrimeFactor(double s)
        {
            double term = 0.5, sum = 0.5;
            for (int k = 2; Math.Abs(term) > 1e-18 * Math.Abs(sum); k++)
            {
                term *= s / ((3.0 * k - 1) * (3.0 * k - 3));
                sum += term;
            }
            return sum;
        }

        // g'(x) = G(x^3) with G(s) = sum (3k+1) b_k s^k, b_k = b_(k-1)/(3k(3k+1)).
        private static double AiryGPrimeFactor(double s)
        {
            double term = 1, sum = 1;
            for (int k = 1; Math.Abs(term) > 1e-18 * Math.Abs(sum); k++)
            {
                term *= s / (3.0 * k * (3.0 * k - 2));
                sum += term;
            }
            return sum;
        }

        /// <summary>
        /// The Maclaurin series f, f', g, g' of the Airy equation at x, in fixed point:
        /// Ai = c1 f - c2 g, Bi = sqrt(3)(c1 f + c2 g).
        /// </summary>
        private static void AiryMaclaurin(BigInteger x, out BigInteger f, out BigInteger fp, out BigInteger g, out BigInteger gp)
        {
            // f = sum A_k, A_k = A_(k-1) x^3/((3k-1)3k); f' = sum_{k>=1} S_k, S_1 = x^2/2,
            // S_k = S_(k-1) x^3/((3k-1)(3k-3)); g = sum B_k, B_0 = x, B_k = B_(k-1) x^3/(3k(3k+1));
            // g' = sum W_k, W_0 = 1, W_k = W_(k-1) x^3/(3k(3k-2)).
            BigInteger x3 = Multiply(Multiply(x, x), x);
            BigInteger a = One, s = Multiply(x, x) / 2, b = x, w = One;
            f = One;
            fp = s;
            g = b;
            gp = w;
            for (int k = 1; k < 5000; k++)
            {
                a = Multiply(a, x3) / ((3L * k - 1) * 3L * k);
                f += a;
                if (k > 1)
                {
                    s = Multiply(s, x3) / ((3L * k - 1) * (3L * k - 3));
                    fp += s;
                }
                b = Multiply(b, x3) / (3L * k * (3L * k + 1));
                g += b;
                w = Multiply(w, x3) / (3L * k * (3L * k - 2));
                gp += w;
                if (k > 1 && a.IsZero && s.IsZero && b.IsZero && w.IsZero)
                    break;
            }
        }

        /// <summary>
        /// c1/c2 = lim g/f (Ai decays), in fixed point: at x = 20 the error is of order exp(-120).
        /// </summary>
        private static BigInteger AiryRatio()
        {
            if (airyRatio.IsZero)
            {
                BigInteger f, fp, g, gp;
                AiryMaclaurin(ToFixed(20), out f, out fp, out g, out gp);
                airyRatio = (g << Precision) / f;
            }
            return airyRatio;
        }

        /// <summary>
        /// Ai, Ai', Bi, Bi' at x, from the Maclaurin series (|x| up to about 15).
        /// </summary>
        private static void AiryValues(double x, out double ai, out double aip, out double bi, out double bip)
        {
            BigInteger f, fp, g, gp;
            AiryMaclaurin(ToFixed(x), out f, out fp, out g, out gp);
            BigInteger r = AiryRatio();
            ai = AiryC2 * ToDouble(Multiply(r, f) - g);
            aip = AiryC2 * ToDouble(Multiply(r, fp) - gp);
            bi = Sqrt3 * AiryC2 * ToDouble(Multiply(r, f) + g);
            bip = Sqrt3 * AiryC2 * ToDouble(Multiply(r, fp) + gp);
        }

        /// <summary>
        /// For x &gt;= 1: -Ai'(x) exp(zeta) x^(-1/4), or Bi'(x) exp(-zeta) x^(-1/4) when
        /// <paramref name="bi"/>, with zeta = 2/3 x^(3/2).
        /// </summary>
        private static double ScaledAiryPrime(double x, bool bi)
        {
            double zeta = 2.0 / 3.0 * x * Math.Sqrt(x);
            if (zeta > 30)
            {
                // -Ai' ~ x^(1/4) e^-zeta/(2 sqrt(pi)) sum (-1)^k v_k zeta^-k,
                // Bi' ~ x^(1/4) e^zeta/sqrt(pi) sum v_k zeta^-k.
                double sum = 0;
                AsymptoticSums(zeta, bi ? 1 : -1, true, out sum);
                return bi ? sum / Math.Sqrt(Math.PI) : sum / (2 * Math.Sqrt(Math.PI));
            }
            double ai, aip, b, bip;
            AiryValues(x, out ai, out aip, out b, out bip);
            double quarter = Math.Sqrt(Math.Sqrt(x));
            return bi ? bip * Math.Exp(-zeta) / quarter : -aip * Math.Exp(zeta) / quarter;
        }

        /// <summary>
        /// sum s^k c_k zeta^-k with c = v (derivatives) or u, stopping at the smallest term.
        /// </summary>
        private static void AsymptoticSums(double zeta, int s, bool derivative, out double sum)
        {
            double u = 1, term = 1, previous = double.MaxValue;
            sum = 1;
            for (int k = 1; k < 200; k++)
            {
                u *= (6.0 * k - 5) * (6.0 * k - 3) * (6.0 * k - 1) / ((2.0 * k - 1) * 216.0 * k);
                double c = derivative ? -u * (6.0 * k + 1) / (6.0 * k - 1) : u;
                term = c * Math.Pow(s / zeta, k);
                if (Math.Abs(term) >= previous || Math.Abs(term) < 1e-18)
                    break;
                previous = Math.Abs(term);
                sum += term;
            }
        }

        /// <summary>
        /// For x &lt; -1: with Ai = M cos(theta), Bi = M sin(theta) (or Ai', Bi' when
        /// <paramref name="derivative"/>), modulus = M^2 sqrt(|x|) - 5/16 (M^2/sqrt(|x|) - 5/16 for
        /// the derivatives) and phase = (theta - theta0)/|x|^(3/2) + 5/8, theta0 = pi/4 (3pi/4).
        /// </summary>
        private static void AiryModulusAndPhase(double x, bool derivative, out double modulus, out double phase)
        {
            double z = -x;
            double z32 = z * Math.Sqrt(z);
            double zeta = 2.0 / 3.0 * z32;
            if (z > 15)
            {
                // P = sum (-1)^k c_2k zeta^-2k, Q = sum (-1)^k c_(2k+1) zeta^-(2k+1): the modulus
                // is (P^2 + Q^2)/pi times the power of z, and the phase is theta0 - zeta + atan(Q/P).
                double p = 1, q = 0, u = 1, previous = double.MaxValue;
                for (int k = 1; k < 200; k++)
                {
                    u *= (6.0 * k - 5) * (6.0 * k - 3) * (6.0 * k - 1) / ((2.0 * k - 1) * 216.0 * k);
                    double c = derivative ? -u * (6.0 * k + 1) / (6.0 * k - 1) : u;
                    double term = c * Math.Pow(zeta, -k);
                    if (Math.Abs(term) >= previous || Math.Abs(term) < 1e-18)
                        break;
                    previous = Math.Abs(term);
                    int r = k % 4;
                    if (r == 0) p += term;
                    else if (r == 1) q += term;
                    else if (r == 2) p -= term;
                    else q -= term;
                }
                modulus = (p * p + q * q) / Math.PI - 0.3125;
                // (theta - theta0)/z^(3/2) + 5/8 = -2/3 + 5/8 + atan(Q/P)/z^(3/2).
                phase = -1.0 / 24.0 + Math.Atan2(q, p) / z32;
                return;
            }
            double ai, aip, bi, bip;
            AiryValues(x, out ai, out aip, out bi, out bip);
            double a = derivative ? aip : ai, b = derivative ? bip : bi;
            double theta0 = derivative ? 0.75 * Math.PI : 0.25 * Math.PI;
            modulus = derivative ? (a * a + b * b) / Math.Sqrt(z) - 0.3125 : (a * a + b * b) * Math.Sqrt(z) - 0.3125;
            // The phase follows theta0 - zeta closely; the branch of atan2 is chosen next to it.
            double estimate = theta0 - zeta;
            double theta = Math.Atan2(b, a);
            theta += 2 * Math.PI * Math.Round((estimate - theta) / (2 * Math.PI));
            phase = (theta - theta0) / z32 + 0.625;
        }

        private static double AiryPrimeModulus(double absoluteX, bool modulus)
        {
            double m, p;
            AiryModulusAndPhase(-absoluteX, true, out m, out p);
            return modulus ? m : p;
        }

        #endregion

        #region Fixed point

        // Numbers are held as N / 2^Precision.
        private const int Precision = 600;
        private static readonly BigInteger One = BigInteger.One << Precision;

        private static BigInteger Multiply(BigInteger a, BigInteger b)
        {
            return (a * b) >> Precision;
        }

        private static BigInteger ToFixed(double x)
        {
            if (x == 0)
                return BigInteger.Zero;
            long bits = BitConverter.DoubleToInt64Bits(x);
            int exponent = (int)((bits >> 52) & 0x7FF);
            long mantissa = bits & 0xFFFFFFFFFFFFFL;
            if (exponent == 0)
                exponent = 1;
            else
                mantissa |= 1L << 52;
            int shift = exponent - 1075 + Precision;
            BigInteger result = shift >= 0 ? (BigInteger)mantissa << shift : (BigInteger)mantissa >> -shift;
            return x < 0 ? -result : result;
        }

        private static double ToDouble(BigInteger n)
        {
            if (n.IsZero)
                return 0;
            bool negative = n.Sign < 0;
            if (negative)
                n = -n;
            int length = (int)Math.Ceiling(BigInteger.Log(n, 2));
            int drop = Math.Max(0, length - 64);
            double result = (double)(n >> drop) * Math.Pow(2, drop - Precision);
            return negative ? -result : result;
        }

        // n / d for a double d = m 2^e, exactly up to the last bit.
        private static BigInteger DivideByDouble(BigInteger n, double d)
        {
            BigInteger fixedD = ToFixed(d);
            return (n << Precision) / fixedD;
        }

        #endregion
    }
}
