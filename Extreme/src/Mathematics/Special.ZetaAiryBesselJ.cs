/*
 * Evaluates the Riemann zeta function, the Airy functions Ai and Bi and their derivatives, and
 * Bessel functions of the first kind for double arguments. Most routines split the real line into
 * ranges. In each range they either sum a series or evaluate a ChebyshevSeries at an argument
 * mapped onto [-1, 1], then combine that value with a fixed offset, a power of x, an exponential
 * or a sine or cosine phase. Coefficient tables live in static fields that are mostly built on
 * first use and published with Interlocked.CompareExchange (or, for one zeta table, under a lock),
 * so racing first callers may build duplicates but only the first stored instance is kept. The
 * public Airy methods forward to private workers, and the integer-order BesselJ dispatches by
 * order and argument size.
 */
using System;
using System.Threading;
using Extreme.Mathematics.Curves;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Provides methods to evaluate special functions.
    /// </summary>
    /// <remarks>
    /// <para>This class contains static methods to evaluate the most frequently used special
    /// functions in important fields of science and technology, such as gamma, beta, and other
    /// functions.</para>
    /// </remarks>
    public static partial class Special
    {
        #region Private fields

        /// <summary>
        /// Relative stopping tolerance shared by BesselJLc and BesselJLd: a series stops once its
        /// latest term is smaller than this times the running sum.
        /// </summary>
        private const double BesselJEpsilon = 2.220446049250313e-16;
        #endregion

        #region Zeta

        /// <summary>
        /// Gets the Zeta function.
        /// </summary>
        /// <param name="s">A double-precision floating-point number.</param>
        /// <returns>A double-precision floating-point number.</returns>
        public static double Zeta(double s)
        {
            if (!Elementary.IsFinite(s))
            {
                if (Double.IsNaN(s))
                    return Double.NaN;
                else
                    return -0.5;
            }
            // Reflection branch for s < -0.5: the result is built from Zeta(1 - s). Because 1 - s
            // > 1.5, that recursive call lands in a non-reflecting branch, so the recursion is one
            // level deep.
            if (s < -0.5)
            {
                // With i = ceil(s), n = s - i lies in (-1, 0] and is zero only for integer s; for
                // example s = -2.3 gives i = -2 and n = -0.3.
                double i = Math.Ceiling(s);
                double n = s - i;
                if (n == 0.0)
                {
                    // Negative even integers return exactly 0 instead of relying on the sine below
                    // to round to zero. For s = -4, -4 % 2 is -0, which compares equal to 0.
                    if (i % 2 == 0)
                        return 0.0;
                }
                // Reduces i into [0, 4) so the sine argument stays small. For example, i = -3
                // gives -3 - 4·floor(-0.75) = 1, and i = -4 gives 0.
                i = i - 4.0 * Math.Floor(0.25 * i);
                // Computes π^(s-1)·2^s·Γ(1-s)·sin(π(n+i)/2)·Zeta(1-s) in log form so that the
                // large Gamma value does not overflow before scaling. For s = -3 this becomes
                // π^-4·2^-3·6·Zeta(4).
                return Math.Exp(Math.Log(Math.PI) * (s - 1.0) 
                    + Math.Log(2.0) * s + LogGamma(1.0 - s))
                    * Math.Sin(0.5 * Math.PI * (n + i)) * Zeta(1.0 - s);
            }
            if (s == 0.0)
                return -0.5;
            // Near-pole branch covers s in (-0.01, 2.01) excluding s = 0. At s = 1, r = 0 and 1/r
            // makes the result +infinity.
            double r = s - 1.0;
            if (Math.Abs(r) < 1.01)
            {
                // The table is created at most once in effect: a racing thread's array is
                // discarded by CompareExchange, and every reader then uses the stored one.
                if (avm == null)
                {
                    Interlocked.CompareExchange(ref avm, new double[] {
                        0.5772156649015329, -0.07281584548367673, -0.00969036319287232,
                        0.002053834420303346, 0.0023253700654673, 0.0007933238173010627,
                        -0.0002387693454301996, -0.000527289567057751, -0.0003521233538030395,
                        -3.439477441808805e-05, 0.0002053328149090648, 0.0002701844395439035,
                        0.0001672729121051402, -2.7463806603760158e-05, -0.00020920926205929996,
                        -0.0002834686553202414 }, null);
                }
                double term = 1.0;
                // Sums 1/r plus avm[n]·(-r)^n/n! for n ≥ 0, with term carrying (-r)^n/n!. The
                // leading constant in this line is the same value as avm[0], which is why the loop
                // starts at n = 1.
                double partialSum = 1.0 / r + 0.5772156649015329;
                for (int n = 1; n < avm.Length; n++)
                {
                    double previousSum = partialSum;
                    term *= -r / n;
                    partialSum += avm[n] * term;
                    // Stops early once a term no longer changes the double sum; otherwise all
                    // remaining table entries are used.
                    if (partialSum == previousSum)
                        break;
                }
                return partialSum;
            }
            // For s > 8 the result is the Euler product over primes of 1/(1 - p^-s). For s = 9 the
            // first factor is 1/(1 - 1/512).
            if (s > 8.0)
            {
                // Above this bound the function returns 1 directly without entering the product
                // loop.
                if (s > 53.0)
                    return 1.0;
                double pi = 1;
                int n = 1;
                while (true)
                {
                    // Walks successive values from IntegerMath.NextPrime, starting from 1.
                    n = IntegerMath.NextPrime(n);
                    double x = 1.0 - Math.Pow(n, -s);
                    // The loop ends when p^-s is too small to change 1.0 in double precision, so
                    // later primes could not affect the product.
                    if (x == 1.0)
                        break;
                    pi /= x;
                }
                return pi;
            }
            // Double-checked initialisation under the avl lock. avk is assigned only after the
            // array is fully filled and normalised, so readers outside the lock see either null or
            // a complete table.
            if (avk == null)
            {
                lock (avl)
                {
                    if (avk == null)
                    {
                        double[] values = new double[22];
                        // n16 is the last index (21). values[n16] keeps the un-normalised total
                        // that the other entries are divided by.
                        int n16 = values.Length - 1;
                        double product = 1.0;
                        values[0] = product;
                        for (int i = 1; i < values.Length; i++)
                        {
                            // Builds the next product term from the previous one. For i = 1 it is
                            // 21·21·4/(1·2) = 882, so values[1] = 1 + 882 = 883. The first two
                            // factors are int arithmetic, but at most 21·41, so they cannot
                            // overflow.
                            product *= (n16 - i + 1) * (n16 + i - 1) * 4.0 / ((2 * i - 1) * 2 * i);
                            values[i] = values[i - 1] + product;
                        }
                        // Divides every entry except the last by the total, which is why
                        // values[n16] itself is never changed.
                        for (int i = 0; i < n16; i++)
                            values[i] /= values[n16];

                        avk = values;
                    }
                }
            }

            double[] numerators = avk;
            // Computes an accelerated alternating sum. Term k = i + 1 is weighted by (values[i] -
            // 1), starting from 1 - values[0]. The last table entry is not used as a weight.
            double sum = 1.0 - numerators[0];
            for (int i = 1; i < numerators.Length - 1; i++)
            {
                double term = (numerators[i] - 1.0) * Math.Pow(i + 1, -s);
                // Odd i adds and even i subtracts, giving alternating signs for k = 2, 3, 4, ….
                if ((i & 0x01) == 0)
                    sum -= term;
                else
                    sum += term;
            }
            // Converts the alternating sum into the zeta value. At s = 2 the divisor is 1 - 2^-1 =
            // 0.5.
            return sum / (1.0 - Math.Pow(2.0, 1.0 - s));
        }
        #endregion

        #region Airy functions

        /// <summary>
        /// Lazily creates the two series that AiryAi1 uses for x &lt; -2; avn is built from the avr
        /// coefficient array.
        /// </summary>
        private static void AiryAi1MoreThanMinus2()
        {
            if (avn == null)
            {
                Interlocked.CompareExchange(ref avn,
                    new ChebyshevSeries(avr), null);
            }
            if (avo == null)
            {
                Interlocked.CompareExchange(ref avo,
                    new ChebyshevSeries(new double[] {
                        -0.07125837815669366, -0.00590471979831451, -0.00012114544069499,
                        -9.8860854227e-06, -1.38084097352e-06, -2.6142640172e-07, -6.050432589e-08,
                        -1.618436223e-08, -4.83464911e-09, -1.57655272e-09, -5.5231518e-10,
                        -2.0545441e-10, -8.043412e-11, -3.291252e-11, -1.399875e-11, -6.16151e-12,
                        -2.79614e-12, -1.30428e-12, -6.2373e-13, -3.0512e-13, -1.5239e-13,
                        -7.758e-14, -4.02e-14, -2.117e-14, -1.132e-14, -6.14e-15, -3.37e-15,
                        -1.88e-15, -1.05e-15, -6e-16, -3.4e-16, -2e-16, -1.1e-16, -7e-17, -4e-17,
                        -2e-17}), null);
            }
        }

        /// <summary>
        /// Lazily creates the two series that AiryAi1 uses for -2 ≤ x ≤ -1.
        /// </summary>
        private static void AiryAi1MoreThanMinus1()
        {
            if (avp == null)
            {
                Interlocked.CompareExchange(ref avp,
                    new ChebyshevSeries(new double[] {
                        -0.01562844480625341, 0.00778336445239681, 0.00086705777047718,
                        0.00015696627315611, 3.563962571432e-05, 9.24598335425e-06,
                        2.6211016185e-06, 7.9188221651e-07, 2.5104152792e-07, 8.265223206e-08,
                        2.805711662e-08, 9.7682109e-09, 3.47407923e-09, 1.25828132e-09,
                        4.6298826e-10, 1.7272825e-10, 6.523192e-11, 2.490471e-11, 9.60156e-12,
                        3.73448e-12, 1.46417e-12, 5.7826e-13, 2.2991e-13, 9.197e-14, 3.7e-14,
                        1.496e-14, 6.08e-15, 2.48e-15, 1.01e-15, 4.1e-16, 1.7e-16, 7e-17,
                        2e-17}), null);
            }
            if (avq == null)
            {
                Interlocked.CompareExchange(ref avq,
                    new ChebyshevSeries(new double[] {
                        0.00440527345871877, -0.03042919452318455, -0.00138565328377179,
                        -0.00018044439089549, -3.380847108327e-05, -7.67818353522e-06,
                        -1.96783944371e-06, -5.4837271158e-07, -1.6254615505e-07, -5.053049981e-08,
                        -1.631580701e-08, -5.43420411e-09, -1.85739855e-09, -6.489512e-10,
                        -2.3105948e-10, -8.363282e-11, -3.071196e-11, -1.142367e-11, -4.29811e-12,
                        -1.63389e-12, -6.2693e-13, -2.426e-13, -9.461e-14, -3.716e-14, -1.469e-14,
                        -5.84e-15, -2.33e-15, -9.3e-16, -3.7e-16, -1.5e-16, -6e-17,
                        -2e-17}), null);
            }
        }

        /// <summary>
        /// Produces an amplitude e and phase f for x &lt; -1, so that AiryAi4 returns e·cos f and
        /// AiryBi3 returns e·sin f.
        /// </summary>
        private static void AiryAi1(double x, out double e, out double f)
        {
            // If neither branch runs (x > -1), e and f remain NaN through the formulas below. Both
            // callers only pass x < -1.
            e = f = Double.NaN;
            if (x < -2.0)
            {
                AiryAi1MoreThanMinus2();
                // Maps x < -2 onto (-1, 1]: x = -2 gives 16/(-8) + 1 = -1, and x → -∞ approaches
                // 1.
                double z = 16.0 / (x * x * x) + 1;
                e = avn.ValueAt(z);
                f = avo.ValueAt(z);
            }
            else if (x <= -1.0)
            {
                AiryAi1MoreThanMinus1();
                // Maps [-2, -1] onto [-1, 1]: x = -1 gives (-16 + 9)/7 = -1, and x = -2 gives (-2
                // + 9)/7 = 1.
                double z = (16.0 / (x * x * x) + 9.0) / 7.0;
                e = avp.ValueAt(z);
                f = avq.ValueAt(z);
            }

            // sqrtX is √(-x), which is real because x is negative here. The amplitude is divided
            // by it and the phase grows like (-x)^(3/2).
            double sqrtX = Math.Sqrt(-x);
            e = Math.Sqrt((0.3125 + e) / sqrtX);
            f = (Math.PI / 4.0) - x * sqrtX * (-0.625 + f);
        }

        /// <summary>
        /// Lazily creates the pair of series that AiryAi4 uses for |x| ≤ 1.
        /// </summary>
        private static void AiryAi4MoreThanMinus4()
        {
            if (avs == null)
            {
                Interlocked.CompareExchange(ref avs,
                    new ChebyshevSeries(new[] {
                        -0.03797135849667, 0.05919188853726364, 0.0009862928057727998,
                        6.84884381907656e-06, 2.594202596219e-08, 6.176612774e-11,
                        1.0092454e-13, 1.2014e-16, 1e-19}), null);
            }
            if (avt == null)
            {
                Interlocked.CompareExchange(ref avt,
                    new ChebyshevSeries(new double[] {
                        0.01815236558116127, 0.02157256316601076, 0.00025678356987483,
                        1.42652141197e-06, 4.57211492e-09, 9.52517e-12, 1.392e-14, 1e-17}), null);
            }
        }

        /// <summary>
        /// Lazily creates the single series that AiryAi4 uses for x &gt; 1.
        /// </summary>
        private static void AiryAi4MinusInfinityToMinus1()
        {
            if (avu == null)
                Interlocked.CompareExchange(ref avu,
                    new ChebyshevSeries(new double[] {
                        -0.018751929779386754, -0.0091443848250055, 0.0009010457337825075,
                        -0.00013941841272214914, 2.738158157852094e-05, -6.275042111995942e-06,
                        1.606484418483152e-06, -4.476392158510354e-07, 1.334635874651668e-07,
                        -4.20735334263215e-08, 1.39021990246364e-08, -4.7831848068048e-09,
                        1.7047897907465e-09, -6.268389576018e-10, 2.369824276612e-10,
                        -9.18641139267e-11, 3.64278543037e-11, -1.47475551725e-11,
                        6.0851006556e-12, -2.5552772234e-12, 1.090618725e-12, -4.725870319e-13,
                        2.076969064e-13, -9.24976214e-14, 4.17096723e-14, -1.90299093e-14,
                        8.7790676e-15, -4.0927557e-15, 1.9271068e-15, -9.160199e-16,
                        4.393567e-16, -2.125503e-16, 1.036735e-16, -5.09642e-17, 2.52377e-17,
                        -1.25793e-17}), null);
        }

        /// <summary>
        /// Ai(x) by range: x &lt; -1 uses the oscillatory amplitude and phase, |x| ≤ 1 uses series
        /// in x³, and x &gt; 1 uses an exponentially decaying form. NaN gives NaN and both
        /// infinities give 0.
        /// </summary>
        private static double AiryAi4(double x)
        {
            if (Elementary.IsFinite(x))
            {
                if (x < -1.0)
                {
                    double e, f;
                    AiryAi1(x, out e, out f);
                    return e * Elementary.Cos(f);
                }
                if (x <= 1.0)
                {
                    AiryAi4MoreThanMinus4();
                    // On [-1, 1], x³ also lies in [-1, 1], so it can serve directly as the series
                    // argument.
                    double z = x * x * x;
                    double e = avs.ValueAt(z);
                    double e1 = avt.ValueAt(z);
                    // Combines a constant, the avs series and x times a second shifted series.
                    return 0.375 + (e - x * (0.25 + e1));
                }
                AiryAi4MinusInfinityToMinus1();
                double sqrtX = Math.Sqrt(x);
                // Maps x > 1 onto (-1, 1]: x = 1 gives 2 - 1 = 1, and large x approaches -1.
                double ssz2 = 2 / (x * sqrtX) - 1;
                double b1 = 0.28125 + avu.ValueAt(ssz2);
                // Multiplies by exp(-2x^(3/2)/3) and divides by x^(1/4), because Math.Sqrt(sqrtX)
                // is the fourth root of x.
                return Math.Exp(-2.0 * x * sqrtX / 3.0) * b1 / Math.Sqrt(sqrtX);
            }
            else if (Double.IsNaN(x))
            {
                return Double.NaN;
            }
            else
            {
                return 0;
            }
        }

        #endregion

        #region AiryAi

        /// <summary>
        /// Gets the Airy Ai function.
        /// </summary>
        /// <param name="x">A double precision number.</param>
        /// <returns>The value of the Airy Ai function at the specified value.</returns>
        public static double AiryAi(double x)
        {
            return AiryAi4(x);
        }
        #endregion

        #region AiryBi functions

        /// <summary>
        /// Lazily creates the pair of series that AiryBi3 uses for |x| &lt; 1.
        /// </summary>
        private static void AiryBi1LessThanOne()
        {
            if (avv == null)
            {
                Interlocked.CompareExchange(ref avv,
                    new ChebyshevSeries(new double[] {
                        -0.01673021647198665, 0.10252335834249446, 0.0017083092507381517,
                        1.186254546774468e-05, 4.493290701779e-08, 1.0698207143e-10, 1.7480643e-13,
                        2.081e-16, 1.8e-19}), null);
            }
            if (avw == null)
            {
                Interlocked.CompareExchange(ref avw,
                    new ChebyshevSeries(new double[] {
                        0.02246622324857452, 0.03736477545301955, 0.00044476218957212,
                        2.47080756363e-06, 7.91913533e-09, 1.649807e-11, 2.411e-14, 2e-17}), null);
            }
        }

        /// <summary>
        /// Lazily creates the pair of series that AiryBi3 uses for 1 ≤ x ≤ 2.
        /// </summary>
        private static void AiryBi2MoreThanOne()
        {
            if (avx == null)
            {
                Interlocked.CompareExchange(ref avx,
                    new ChebyshevSeries(new double[] {
                        0.0998457269381604, 0.47862497786300556, 0.02515521196043301,
                        0.0005820693885232645, 7.4997659644377e-06, 6.13460287034e-08,
                        3.462753885e-10, 1.428891e-12, 4.4962e-15, 1.11e-17}), null);
            }
            if (avy == null)
            {
                Interlocked.CompareExchange(ref avy,
                    new ChebyshevSeries(new double[] {
                        0.03330566214551434, 0.16130921512319707, 0.006319007309613428,
                        0.0001187904568162517, 1.30453458862e-06, 9.3741259955e-09, 4.74580188e-11,
                        1.783107e-13, 5.167e-16, 1.1e-18}), null);
            }
        }

        /// <summary>
        /// Lazily creates the series that AiryBi3 uses for 2 &lt; x &lt; 4.
        /// </summary>
        private static void AiryBi3MoreThanOneLessThanFive()
        {
            if (avz == null)
            {
                Interlocked.CompareExchange(ref avz,
                    new ChebyshevSeries(new double[] {
                        -0.08322047477943446, 0.01146118927371174, 0.00042896440718911,
                        -0.0001490663937995, -1.307659726787e-05, 6.3275983961e-06,
                        -4.2226696982e-07, -1.9147186298e-07, 6.453106284e-08, -7.84485467e-09,
                        -9.6077216e-10, 7.0004713e-10, -1.7731789e-10, 2.272089e-11, 1.65404e-12,
                        -1.85171e-12, 5.9576e-13, -1.2194e-13, 1.334e-14, 1.72e-15, -1.45e-15, 4.9e-16,
                        -1.1e-16, 1e-17}), null);
            }
        }

        /// <summary>
        /// Lazily creates the series that AiryBi3 uses for x ≥ 4.
        /// </summary>
        private static void AiryBi3MoreThanFive()
        {
            if (awa == null)
            {
                Interlocked.CompareExchange(ref awa,
                    new ChebyshevSeries(new double[] {
                        -0.11359673758598868, 0.00413814739478816, 0.0001353470622119332,
                        1.04273166530153e-05, 1.3474954767849e-06, 1.696537405438e-07,
                        -1.00965008656e-08, -1.67291194937e-08, -4.5815364485e-09,
                        3.736681366e-10, 5.76693032e-10, 6.2181265e-11,
                        -6.32941202e-11, -1.49150479e-11, 7.8896213e-12,
                        2.4960513e-12, -1.2130075e-12, -3.740493e-13, 2.237727e-13,
                        4.74902e-14, -4.52616e-14, -3.0172e-15, 9.1058e-15, -9.814e-16,
                        -1.6429e-15, 5.533e-16, 2.175e-16, -1.737e-16, -1e-18}), null);
            }
        }

        /// <summary>
        /// Bi(x) by range: x &lt; -1 uses the sine of the shared phase, then |x| &lt; 1, [1, 2],
        /// (2, 4) and [4, ∞) each use their own series. -∞ gives 0 and +∞ gives +infinity.
        /// </summary>
        private static double AiryBi3(double x)
        {
            if (Elementary.IsFinite(x))
            {
                if (x < -1.0)
                {
                    double e, f;
                    AiryAi1(x, out e, out f);
                    return e * Math.Sin(f);
                }
                if (x < 1.0)
                {
                    // The null checks only skip the initialiser call; the initialiser repeats its
                    // own checks for each field.
                    if (avv == null || avw == null)
                        AiryBi1LessThanOne();
                    double z = x * x * x;
                    double f = avv.ValueAt(z);
                    double z1 = avw.ValueAt(z);
                    return 0.625 + f + x * (0.4375 + z1);
                }
                if (x <= 2.0)
                {
                    if (avx == null || avy == null)
                        AiryBi2MoreThanOne();
                    // Maps [1, 2] onto [-1, 1]: x = 1 gives (2 - 9)/7 = -1, and x = 2 gives (16 -
                    // 9)/7 = 1.
                    double z = (2.0 * x * x * x - 9.0) / 7.0;
                    double f = avx.ValueAt(z);
                    double z1 = avy.ValueAt(z);
                    return 1.125 + f + x * (0.625 + z1);
                }
                // fssz is 2x^(3/2)/3, the exponent of the growing factor. Above the threshold the
                // result is returned as +infinity without evaluating a series.
                double fssz = 2.0 * x * Math.Sqrt(x) / 3.0;
                if (fssz > 708.782712893384)
                    return Double.PositiveInfinity;
                double z2 = Math.Sqrt(x);
                if (x < 4.0)
                {
                    if (avz == null)
                        AiryBi3MoreThanOneLessThanFive();
                    // Maps (2, 4) onto [-1, 1]: x = 2 gives about 3.0938 - 2.0938 = 1, and x = 4
                    // gives about 1.0938 - 2.0938 = -1.
                    double ssz = 8.750690570848434 / (x * z2) - 2.0938363213560542;
                    return Math.Exp(fssz) * (0.625 + avz.ValueAt(ssz)) / Math.Sqrt(z2);
                }
                if (awa == null)
                    AiryBi3MoreThanFive();
                // Maps [4, ∞) onto (-1, 1]: x = 4 gives 16/8 - 1 = 1, and large x approaches -1.
                double ssz2 = 16.0 / (x * z2) - 1.0;
                return Math.Exp(fssz) * (0.625 + awa.ValueAt(ssz2)) / Math.Sqrt(z2);
            }
            else if (Double.IsNaN(x))
            {
                return Double.NaN;
            }
            else if (x < 0)
            {
                return 0;
            }
            else
            {
                return Double.PositiveInfinity;
            }
        }

        /// <summary>
        /// Amplitude and phase for the derivative functions at x ≤ -1. This overload is told apart
        /// from the single-argument AiryBi2 by its out parameters.
        /// </summary>
        private static void AiryBi2(double x, out double z1, out double z2)
        {
            z1 = z2 = Double.NaN;
            if (x <= -4)
            {
                // Maps x ≤ -4 onto (-1, 1]: x = -4 gives 128/(-64) + 1 = -1.
                double z = 128 / (x * x * x) + 1;
                z1 = awn.ValueAt(z);
                z2 = awq.ValueAt(z);
            }
            else if (x <= -2)
            {
                // Maps (-4, -2] onto [-1, 1): x = -2 gives (-16 + 9)/7 = -1, and x = -4 gives (-2
                // + 9)/7 = 1.
                double z = (128 / (x * x * x) + 9) / 7;
                z1 = awm.ValueAt(z);
                z2 = awp.ValueAt(z);
            }
            else if (x <= -1)
            {
                // Maps (-2, -1] onto [-1, 1): x = -1 gives (-16 + 9)/7 = -1.
                double z = (16 / (x * x * x) + 9) / 7;
                z1 = awl.ValueAt(z);
                z2 = awo.ValueAt(z);
            }

            double sqrtx = Math.Sqrt(-x);
            // Unlike AiryAi1, the amplitude is multiplied by √(-x) rather than divided by it, so
            // it grows as x becomes more negative.
            z1 = Math.Sqrt((0.3125 + z1) * sqrtx);
            z2 = 2.356194490192345 - x * sqrtx * (-0.625 + z2);
        }

        /// <summary>
        /// Worker behind AiryAiPrime. It uses the same range pattern as AiryAi4, with the amplitude
        /// and phase taken from the out-parameter AiryBi2 for x &lt; -1.
        /// </summary>
        private static double AiryAi2(double x)
        {
            if (Elementary.IsFinite(x))
            {
                if (x < -1.0)
                {
                    double z1, z2;
                    AiryBi2(x, out z1, out z2);
                    return z1 * Elementary.Cos(z2);
                }
                else if (x < 1.0)
                {
                    double x3 = x * x * x;
                    double z1 = awb.ValueAt(x3);
                    double z2 = awc.ValueAt(x3);
                    // In |x| < 1 both series take x³, and the first is scaled by x².
                    return x * x * (0.125 + z1) - z2 - 0.25;
                }
                else if (x <= 4.0)
                {
                    double sqrtx = Math.Sqrt(x);
                    // Maps [1, 4] onto [-1, 1]: x = 1 gives (16 - 9)/7 = 1, and x = 4 gives (2 -
                    // 9)/7 = -1.
                    double z0 = (16 / (x * sqrtx) - 9) / 7;
                    double fSqrtX = Math.Sqrt(sqrtx);
                    double sxSx = -2 * (x * Math.Sqrt(x) / 3.0);
                    double z = awe.ValueAt(z0);
                    // The negation makes the value negative for these positive x; the exp factor
                    // decays and x^(1/4) multiplies.
                    return Math.Exp(sxSx) * -(0.28125 + z) * fSqrtX;
                }
                else if (x * x * x < 1.2469297965352002E+06)
                {
                    double sqrtx = Math.Sqrt(x);
                    double z0 = (16 / (x * sqrtx) - 1);
                    double fSqrtX = Math.Sqrt(sqrtx);
                    double sxSx = -2 * (x * Math.Sqrt(x) / 3.0);
                    double z = awd.ValueAt(z0);
                    return Math.Exp(sxSx) * -(0.28125 + z) * fSqrtX;
                }
                else
                {
                    return 0;
                }
            }
            else if (Double.IsNaN(x))
            {
                return Double.NaN;
            }
            else
            {
                return 0;
            }
        }

        /// <summary>
        /// Worker behind AiryBiPrime. It uses the sine of the shared phase for z &lt; -1 and
        /// growing exponential forms for large z.
        /// </summary>
        private static double AiryBi2(double z)
        {
            if (Elementary.IsFinite(z))
            {
                if (z < -1.0)
                {
                    double z1, z2;
                    AiryBi2(z, out z1, out z2);
                    return z1 * Math.Sin(z2);
                }
                else if (z < 1.0)
                {
                    double z3 = z * z * z;
                    double zz = z * z;
                    double e1 = awf.ValueAt(z3);
                    double e2 = awg.ValueAt(z3);
                    return zz * (e1 + 0.25) + e2 + 0.5;
                }
                else if (z < 2.0)
                {
                    // Maps [1, 2) onto [-1, 1), the same mapping as in AiryBi3.
                    double ssz = (2 * z * z * z - 9) / 7;
                    double e1 = awh.ValueAt(ssz);
                    double e2 = awi.ValueAt(ssz);
                    return z * z * (e1 + 0.25) + e2 + 0.5;
                }
                else if (z < 4.0)
                {
                    double sqrtz = Math.Sqrt(z);
                    // Same (2, 4) mapping as in AiryBi3, but the fourth root multiplies instead of
                    // dividing.
                    double ssz = (8.750690570848434 / (z * sqrtz)) + -2.0938363213560542;
                    double fSqrtZ = Math.Sqrt(sqrtz);
                    double fssz = 2 * (z * Math.Sqrt(z) / 3.0);
                    double e1 = awk.ValueAt(ssz);
                    return Math.Exp(fssz) * fSqrtZ * (0.625 + e1);
                }
                else if (z < 104.323)
                {
                    double sqrtz = Math.Sqrt(z);
                    double ssz = (16 / (z * sqrtz)) - 1;
                    double fSqrtZ = Math.Sqrt(sqrtz);
                    double fssz = 2 * (z * Math.Sqrt(z) / 3.0);
                    double e1 = awj.ValueAt(ssz);
                    return Math.Exp(fssz) * fSqrtZ * (0.625 + e1);
                }
                else
                {
                    return Double.PositiveInfinity;
                }
            }
            else if (Double.IsNaN(z))
            {
                return Double.NaN;
            }
            else if (z < 0)
            {
                return 0;
            }
            else
            {
                return Double.PositiveInfinity;
            }
        }
        #endregion

        #region AiryBi

        /// <summary>
        /// Gets the Airy Bi function.
        /// </summary>
        /// <param name="x">A double precision number.</param>
        /// <returns>The value of the Airy Bi function at the specified value.</returns>
        public static double AiryBi(double x)
        {
            return AiryBi3(x);
        }
        #endregion

        #region AiryAiPrime

        /// <summary>
        /// Gets the AiryAi prime function.
        /// </summary>
        /// <param name="x">A double precision floating point number.</param>
        /// <returns>The derivative of the AiryAi function at the specified value.</returns>
        public static double AiryAiPrime(double x)
        {
            return AiryAi2(x);
        }
        #endregion

        #region AiryBiPrime

        /// <summary>
        /// Gets the AiryBi prime function.
        /// </summary>
        /// <param name="x">A double precision floating point number.</param>
        /// <returns>The derivative of the AiryBi function at the specified value.</returns>
        public static double AiryBiPrime(double x)
        {
            return AiryBi2(x);
        }
        #endregion

        #region besselJ

        /// <summary>
        /// Gets the BesselJ delegate of the specified order.
        /// </summary>
        /// <param name="n">An integer.</param>
        /// <returns>A delegate to a function that is a Bessel J function with the specified order.</returns>
        public static Func<double, double> BesselJ(int n)
        {
            // Orders 0 and 1 return the dedicated methods. Order -1 reuses one stored delegate,
            // and any other order gets a new closure capturing n.
            switch (n)
            {
                case 0:
                    return BesselJ0;
                case 1:
                    return BesselJ1;
                case -1:
                    if (axx == null)
                        axx = (x) => BesselJ(-1, x);
                    return axx;
                default:
                    return (x) => BesselJ(n, x);
            }
        }

        /// <summary>
        /// Gets the BesselJ delegate of the specified order.
        /// </summary>
        /// <param name="nu">An real number.</param>
        /// <returns>A delegate to a function that is a Bessel J function with the specified order.</returns>
        public static Func<double, double> BesselJ(double nu)
        {
            // The cast truncates, so only integral values take the integer path. For example, 2.0
            // goes to BesselJ(2), while 2.5 gives n = 2 ≠ 2.5 and yields a closure over nu.
            int n = (int)nu;
            if (nu == n) return BesselJ(n);

            return (x) => BesselJ(nu, x);
        }

        /// <summary>
        /// Gets the Bessel function of the first kind of order zero of the specified value.
        /// </summary>
        /// <param name="x">A double-precision floating point number.</param>
        /// <returns>A double-precision floating point number that is the Bessel J0 function's value at the
        /// specified value.</returns>
        public static double BesselJ0(double x)
        {
            if (Double.IsNaN(x))
                return x;
            // J0 is even, so negative arguments are evaluated at |x|.
            if (x < 0.0)
                x = -x;
            // Below this bound the function returns exactly 1.
            if (x < 2.9802322387695312e-08)
                return 1;
            else if (x <= 4.0)
            {
                if (awr == null)
                {
                    Interlocked.CompareExchange(ref awr,
                        new ChebyshevSeries(new double[] {
                            0.10025416196893913, -0.6652230077644051, 0.2489837034982813,
                            -0.03325272317003577, 0.0023114179304694017, -9.9112774199508e-05,
                            2.8916708643998e-06, -6.1210858663e-08, 9.838650793e-10, -1.24235515e-11,
                            1.265433e-13, -1.0619e-15, 7.4e-18 }), null);
                }
                // Maps [0, 4] onto [-1, 1]: x = 0 gives -1, and x = 4 gives 0.125·16 - 1 = 1.
                return awr.ValueAt(0.125 * x * x - 1.0);
            }

            double fx, bx;
            // For x > 4, the outputs fx and bx give the amplitude (0.75 + fx)/√x and the argument
            // bx/x that is passed with x to BesselJ0Phase.
            BesselJ0Asymptotic(x, out fx, out bx);

            return (0.75 + fx) / Math.Sqrt(x) * BesselJ0Phase(x, bx / x);
        }

        /// <summary>
        /// Power series for order a at argument b: (b/2)^a/Γ(1+a) times the sum of terms that start
        /// at 1. Each term is the previous one times -b²/(4(a+i)i).
        /// </summary>
        private static double BesselJLc(double a, double b)
        {
            double g = Math.Pow(b / 2, a) / Gamma(1 + a);
            double bb = b * b;
            double term0 = 1.0;
            double partialSum = 1.0;

            for (int i = 1; ; i++)
            {
                // For example a = 2, b = 1: g = 0.25/2 = 0.125, term1 = -1/12 and term2 = +1/384.
                // The sum is about 0.9193, giving about 0.1149.
                term0 *= (-bb / (4.0 * (a + i) * i));
                partialSum += term0;
                // The loop has no iteration cap. It ends only when a term falls below the relative
                // tolerance, which happens quickly for the small arguments it is called with.
                if (Math.Abs(term0) < BesselJEpsilon * Math.Abs(partialSum))
                    break;
            }

            return partialSum * g;
        }

        /// <summary>
        /// Large-argument expansion for order a at argument b. It computes two series p and q in
        /// powers of -1/b², combined with sin and cos of the shifted phase d and scaled by a
        /// constant over √b.
        /// </summary>
        private static double BesselJLd(double a, double b)
        {
            double c = 0.7978845608028654 / Math.Sqrt(b);
            double d = b - Math.PI * (2 * a + 1) / 4;

            // pc0 carries the (1 - 4a²)/(8b) factor that multiplies the sin(d)·q part.
            double pc0 = Math.Sin(d) * (1 - 4 * a * a) / (8 * b);

            double qc0 = Math.Cos(d);

            double om8z = -1 / (b * b);
            double q = 1.0;
            double p = 1.0;
            double term0 = 1;
            double qTerm0 = 1;

            for (int k = 1; ; k++)
            {
                // Each ratio is built from four rising quarter-shifted factors over a k-dependent
                // denominator. For a = 0, b = 30 at k = 1: (0.25·0.75·0.25·0.75)/0.5 times -1/900,
                // which is about -7.8e-5.
                double factor1 = 0.25 * (1.0 - 2 * a) + k - 1;
                double factor2 = 0.25 * (3.0 - 2 * a) + k - 1;
                double factor3 = 0.25 * (1.0 + 2 * a) + k - 1;
                double factor4 = 0.25 * (3.0 + 2 * a) + k - 1;
                double factor5 = k * 0.5 * (2 * k - 1);

                double ratio = om8z * factor1 * factor2 * factor3 * factor4 / factor5;
                term0 *= ratio;

                double qFactor1 = 0.25 * (5.0 - 2 * a) + k - 1;
                double qFactor2 = 0.25 * (3.0 - 2 * a) + k - 1;
                double qFactor3 = 0.25 * (5.0 + 2 * a) + k - 1;
                double qFactor4 = 0.25 * (3.0 + 2 * a) + k - 1;
                double qFactor5 = k * 0.5 * (2 * k + 1);

                double qRatio = om8z * qFactor1 * qFactor2 * qFactor3 * qFactor4 / qFactor5;
                qTerm0 *= qRatio;

                q += qTerm0;
                p += term0;

                // Stops once both series have converged to the shared tolerance.
                if (Math.Abs(qTerm0) < BesselJEpsilon * Math.Abs(q) &&
                    Math.Abs(term0) < BesselJEpsilon * Math.Abs(p))
                    break;

                // After three terms, a ratio above 1 in magnitude means the terms have started
                // growing. The loop then stops, but the term just multiplied in has already been
                // added to its sum.
                if (k > 2)
                {
                    if (Math.Abs(ratio) > 1.0)
                        break;
                    if (Math.Abs(qRatio) > 1.0)
                        break;
                }
            }
            return c * (pc0 * q + qc0 * p);
        }

        /// <summary>
        /// Gets the Bessel function of the first kind with the specified order.
        /// </summary>
        /// <param name="n">An integer.</param>
        /// <param name="x">A double-precision floating point number.</param>
        /// <returns>A double-precision floating point number that is the Bessel J function's value at the
        /// specified value.</returns>
        public static double BesselJ(int n, double x)
        {
            if (Double.IsNaN(x))
                return x;

            // Orders 0, 1 and -1 have direct routines, with J₋₁ = -J₁. Every other order returns 0
            // at x = 0.
            if (n == 0)
                return BesselJ0(x);

            if (n == 1)
                return BesselJ1(x);

            if (n == -1)
                return -BesselJ1(x);

            if (x == 0.0)
                return 0;

            bool nIsNegative = false;
            // The sign flag toggles once for an odd negative order and once for an odd order with
            // negative x. For example, n = -3, x = -2 toggles twice and returns +J3(2).
            if (n < 0)
            {
                if (n % 2 != 0)
                    nIsNegative = !nIsNegative;
                n = -n;
            }

            if (x < 0.0)
            {
                if (n % 2 != 0)
                    nIsNegative = !nIsNegative;
                x = -x;
            }

            double signFactor = nIsNegative ? -1 : 1;

            n = Math.Abs(n);

            // Chooses the method by size. The power series is used when x² < max(0.1n, 2), so n =
            // 30, x = 1.5 (2.25 < 3) uses it while n = 5, x = 1.5 does not. The asymptotic form is
            // used above 25, and BesselJSeries covers the rest.
            if (x * x < Math.Max(0.1 * n, 2.0))
                return signFactor * BesselJLc(n, x);

            if (x > 25.0)
                return signFactor * BesselJLd(n, x);

            return signFactor * BesselJSeries(n, x, -1);
        }

        /// <summary>
        /// Gets the Bessel function of the first kind with the specified order.
        /// </summary>
        /// <param name="nu">A real number.</param>
        /// <param name="x">A double-precision floating point number.</param>
        /// <returns>A double-precision floating point number that is the Bessel J function's value at the
        /// specified value.</returns>
        public static double BesselJ(double nu, double x)
        {
            if (Double.IsNaN(nu))
                return nu;

            if (Double.IsNaN(x))
                return x;

            // Integral orders reuse the integer routine, including its sign handling for negative
            // x.
            int n = (int)nu;
            if (n == nu)
                return BesselJ(n, x);

            // For non-integer order, negative x returns NaN.
            if (x < 0)
                return Double.NaN;

            // There is no small-argument power-series path here; everything up to 25 goes to
            // BesselJSeries.
            if (Math.Abs(x) > 25.0)
                return BesselJLd(nu, x);

            return BesselJSeries(nu, x, -1);
        }
        #endregion

        #region BesselJ1

        /// <summary>
        /// Gets the Bessel function of the first kind of order 1 of the specified value.
        /// </summary>
        /// <param name="x">A double-precision floating point number.</param>
        /// <returns>>A double-precision floating point number that is the Bessel J1 function's value at the
        /// specified value.</returns>
        public static double BesselJ1(double x)
        {
            if (Double.IsNaN(x))
                return x;

            // J1 is odd, so work is done on |x| and the sign is restored at the end.
            double ax = Math.Abs(x);
            // Arguments this close to zero return an exact 0, and up to the next bound the result
            // is x/2.
            if (ax < 1e-323)
            {
                return 0;
            }
            if (ax < 4.2146848510894035e-08)
                return 0.5 * x;
            if (ax < 4)
            {
                if (aws == null)
                {
                    Interlocked.CompareExchange(ref aws,
                        new ChebyshevSeries(new double[] {
                            -0.11726141513332787, -0.2536152183079064, 0.050127080984469566,
                            -0.004631514809625081, 0.000247996229415914, -8.678948686278e-06,
                            2.14293917143e-07, -3.936093079e-09, 5.5911823e-11, -6.32761e-13, 5.84e-15,
                            -4.4e-17 }), null);
                }
                // Uses the same [0, 4] → [-1, 1] mapping as BesselJ0, scaled by x, which keeps the
                // sign of x.
                return x * (0.25 + aws.ValueAt(0.125 * x * x - 1.0));
            }

            double fx, bx;
            BesselJ1Asymptotic(x, out fx, out bx);
            // For |x| ≥ 4 the amplitude and phase pieces come from BesselJ1Asymptotic and
            // BesselJ1Phase evaluated at |x|; the result is then negated for negative x.
            double v = (0.75 + fx) / Math.Sqrt(ax) * BesselJ1Phase(ax, bx / ax);
            return x < 0 ? -v : v;
        }

        #endregion
    }
}
