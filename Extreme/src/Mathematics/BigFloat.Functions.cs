using System;
using System.Numerics;

namespace Extreme.Mathematics
{
    // Infinities, comparison, rounding and the elementary functions of BigFloat. Results are
    // rounded (to nearest, ties to even) to the bits of the default accuracy goal; a goal that
    // inherits from its operands uses the longest operand mantissa, at least the initial goal.
    // The functions work in fixed point (an integer over 2^w) with guard bits.
    public sealed partial class BigFloat : IComparable<BigFloat>
    {
        // +1 or -1 for the infinities, 0 for every other value.
        private readonly int infinity;

        private const int GuardBits = 32;

        private BigFloat(sbyte infinitySign)
        {
            mantissa = BigInteger.Zero;
            exponent = 0;
            isNaN = false;
            infinity = infinitySign;
        }

        /// <summary>Creates a BigFloat with the exact value of a double.</summary>
        public BigFloat(double value)
        {
            if (double.IsNaN(value))
            {
                isNaN = true;
                return;
            }
            if (double.IsInfinity(value))
            {
                infinity = value > 0 ? 1 : -1;
                return;
            }
            long bits = BitConverter.DoubleToInt64Bits(value);
            int e = (int)((bits >> 52) & 0x7FF);
            long m = bits & 0xFFFFFFFFFFFFFL;
            if (e == 0)
                e = 1;
            else
                m |= 1L << 52;
            mantissa = value < 0 ? -(BigInteger)m : (BigInteger)m;
            exponent = e - 1075;
        }

        /// <summary>The value 0.</summary>
        public static readonly BigFloat Zero = new BigFloat(0);
        /// <summary>Positive infinity.</summary>
        public static readonly BigFloat PositiveInfinity = new BigFloat((sbyte)1);
        /// <summary>Negative infinity.</summary>
        public static readonly BigFloat NegativeInfinity = new BigFloat((sbyte)-1);

        /// <summary>Gets the accuracy goal in force before any other is set (100 bits).</summary>
        public static AccuracyGoal InitialAccuracyGoal
        {
            get { return new AccuracyGoal(100); }
        }

        /// <summary>The largest finite value at the current goal's precision.</summary>
        public static BigFloat MaxValue
        {
            get
            {
                int bits = GoalBits();
                return new BigFloat((BigInteger.One << bits) - 1, int.MaxValue - bits, false);
            }
        }

        /// <summary>The most negative finite value at the current goal's precision.</summary>
        public static BigFloat MinValue
        {
            get { return -MaxValue; }
        }

        public static bool IsNaN(BigFloat x) { return x.isNaN; }
        public static bool IsInfinity(BigFloat x) { return x.infinity != 0; }
        public static bool IsPositiveInfinity(BigFloat x) { return x.infinity > 0; }
        public static bool IsNegativeInfinity(BigFloat x) { return x.infinity < 0; }

        private bool IsZero
        {
            get { return !isNaN && infinity == 0 && mantissa.IsZero; }
        }

        private int Sign
        {
            get { return infinity != 0 ? infinity : mantissa.Sign; }
        }

        #region Precision and rounding

        private static int GoalBits()
        {
            AccuracyGoal goal = DefaultAccuracyGoal;
            if (goal.InheritFromOperands)
                goal = InitialAccuracyGoal;
            return goal.BinaryPrecision;
        }

        private static int ResultBits(BigFloat a, BigFloat b)
        {
            AccuracyGoal goal = DefaultAccuracyGoal;
            if (!goal.InheritFromOperands)
                return goal.BinaryPrecision;
            int bits = InitialAccuracyGoal.BinaryPrecision;
            if (a != null) bits = Math.Max(bits, BitLength(a.mantissa));
            if (b != null) bits = Math.Max(bits, BitLength(b.mantissa));
            return bits;
        }

        private static int BitLength(BigInteger n)
        {
            if (n.Sign < 0) n = -n;
            int length = 0;
            byte[] bytes = n.ToByteArray();
            int top = bytes.Length - 1;
            while (top > 0 && bytes[top] == 0) top--;
            length = 8 * top;
            for (int b = bytes[top]; b != 0; b >>= 1) length++;
            return length;
        }

        // n / 2^shift rounded to nearest, ties to even.
        private static BigInteger ShiftRound(BigInteger n, int shift)
        {
            if (shift <= 0)
                return n << -shift;
            bool negative = n.Sign < 0;
            if (negative) n = -n;
            BigInteger q = n >> shift;
            BigInteger r = n - (q << shift);
            BigInteger half = BigInteger.One << (shift - 1);
            if (r > half || (r == half && !q.IsEven))
                q += 1;
            return negative ? -q : q;
        }

        // m 2^e rounded to the given number of bits.
        private static BigFloat Rounded(BigInteger m, long e, int bits)
        {
            int length = BitLength(m);
            if (length > bits)
            {
                int shift = length - bits;
                m = ShiftRound(m, shift);
                e += shift;
            }
            if (m.IsZero)
                return Zero;
            if (e > int.MaxValue)
                return m.Sign > 0 ? PositiveInfinity : NegativeInfinity;
            if (e < int.MinValue)
                return Zero;
            return new BigFloat(m, (int)e, false);
        }

        // x as an integer over 2^w (rounded).
        private static BigInteger ToFixed(BigFloat x, int w)
        {
            return ShiftRound(x.mantissa, -(x.exponent + w));
        }

        private static BigFloat FromFixed(BigInteger v, int w, int bits)
        {
            return Rounded(v, -(long)w, bits);
        }

        // The binary order of magnitude: 2^(order-1) <= |x| < 2^order.
        private static long Order(BigFloat x)
        {
            return (long)x.exponent + BitLength(x.mantissa);
        }

        #endregion

        #region Arithmetic

        public static BigFloat operator -(BigFloat a)
        {
            if (a.isNaN) return NaN;
            if (a.infinity != 0) return a.infinity > 0 ? NegativeInfinity : PositiveInfinity;
            return new BigFloat(-a.mantissa, a.exponent, false);
        }

        public static BigFloat operator -(BigFloat a, BigFloat b)
        {
            return a + (-b);
        }

        public static BigFloat operator *(BigFloat a, BigFloat b)
        {
            if (a.isNaN || b.isNaN) return NaN;
            if (a.infinity != 0 || b.infinity != 0)
            {
                int sign = a.Sign * b.Sign;
                return sign == 0 ? NaN : (sign > 0 ? PositiveInfinity : NegativeInfinity);
            }
            return Rounded(a.mantissa * b.mantissa, (long)a.exponent + b.exponent, ResultBits(a, b));
        }

        public static BigFloat operator /(BigFloat a, BigFloat b)
        {
            if (a.isNaN || b.isNaN) return NaN;
            if (a.infinity != 0)
                return b.infinity != 0 ? NaN : (a.infinity * Math.Max(b.Sign, 1) > 0 ? PositiveInfinity : NegativeInfinity);
            if (b.infinity != 0) return Zero;
            if (b.mantissa.IsZero)
                return a.mantissa.IsZero ? NaN : (a.mantissa.Sign > 0 ? PositiveInfinity : NegativeInfinity);
            if (a.mantissa.IsZero) return Zero;
            int bits = ResultBits(a, b);
            // The quotient gets bits + 2 bits and a sticky bit for the remainder before rounding.
            int shift = Math.Max(0, bits + 2 + BitLength(b.mantissa) - BitLength(a.mantissa));
            BigInteger remainder;
            BigInteger q = BigInteger.DivRem(a.mantissa << shift, b.mantissa, out remainder);
            q = q << 1;
            if (!remainder.IsZero)
                q += a.mantissa.Sign * b.mantissa.Sign;
            return Rounded(q, (long)a.exponent - b.exponent - shift - 1, bits);
        }

        /// <summary>Returns 1/x.</summary>
        public static BigFloat Inverse(BigFloat x)
        {
            return One / x;
        }

        public static BigFloat Abs(BigFloat x)
        {
            return x.Sign < 0 ? -x : x;
        }

        public static BigFloat Floor(BigFloat x)
        {
            if (x.isNaN || x.infinity != 0 || x.exponent >= 0) return x;
            return new BigFloat(x.mantissa >> -x.exponent, 0, false);
        }

        public static BigFloat Ceiling(BigFloat x)
        {
            return -Floor(-x);
        }

        /// <summary>
        /// Rounds to the given number of decimal digits after the point (to nearest, ties to even).
        /// </summary>
        public static BigFloat Round(BigFloat x, int digits, RoundingMode mode)
        {
            if (x.isNaN || x.infinity != 0) return x;
            BigInteger numerator = x.mantissa, denominator = BigInteger.One;
            if (x.exponent >= 0)
                numerator <<= x.exponent;
            else
                denominator <<= -x.exponent;
            BigInteger power = BigInteger.Pow(10, Math.Abs(digits));
            if (digits >= 0)
                numerator *= power;
            else
                denominator *= power;
            BigInteger remainder;
            BigInteger q = BigInteger.DivRem(numerator, denominator, out remainder);
            BigInteger twice = 2 * BigInteger.Abs(remainder);
            if (twice > denominator || (twice == denominator && !q.IsEven))
                q += numerator.Sign;
            if (digits >= 0)
                return new BigFloat(q, 0, false) / new BigFloat(power, 0, false);
            return new BigFloat(q * power, 0, false);
        }

        public static explicit operator int(BigFloat x)
        {
            if (x.isNaN || x.infinity != 0)
                throw new OverflowException();
            BigInteger n = x.exponent >= 0 ? x.mantissa << x.exponent : BigInteger.Divide(x.mantissa, BigInteger.One << -x.exponent);
            return (int)n;
        }

        #endregion

        #region Comparison

        public int CompareTo(BigFloat other)
        {
            if ((object)other == null) return 1;
            if (isNaN) return other.isNaN ? 0 : -1;
            if (other.isNaN) return 1;
            if (infinity != 0 || other.infinity != 0)
                return infinity == other.infinity ? 0 : (infinity != 0 ? infinity : -other.infinity);
            if (Sign != other.Sign) return Sign.CompareTo(other.Sign);
            if (Sign == 0) return 0;
            long order = Order(this), otherOrder = Order(other);
            if (order != otherOrder)
                return Sign * order.CompareTo(otherOrder);
            int e = Math.Min(exponent, other.exponent);
            return (mantissa << (exponent - e)).CompareTo(other.mantissa << (other.exponent - e));
        }

        public static bool operator ==(BigFloat a, BigFloat b)
        {
            if ((object)a == null || (object)b == null) return (object)a == (object)b;
            return !a.isNaN && !b.isNaN && a.CompareTo(b) == 0;
        }

        public static bool operator !=(BigFloat a, BigFloat b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj)
        {
            BigFloat other = obj as BigFloat;
            return (object)other != null && (this == other || (isNaN && other.isNaN));
        }

        public override int GetHashCode()
        {
            if (isNaN) return -1;
            if (infinity != 0) return infinity;
            if (mantissa.IsZero) return 0;
            // Equal values have the same odd mantissa and exponent once trailing zero bits go.
            BigInteger m = mantissa;
            int e = exponent;
            while (m.IsEven) { m >>= 1; e++; }
            return m.GetHashCode() ^ e;
        }

        #endregion

        #region Elementary functions

        public static BigFloat Sqrt(BigFloat x)
        {
            if (x.isNaN || x.Sign < 0) return NaN;
            if (x.infinity != 0 || x.mantissa.IsZero) return x;
            int bits = ResultBits(x, null);
            // m 2^e with an even e and at least 2 bits + 4 bits in m.
            int shift = Math.Max(0, 2 * bits + 4 - BitLength(x.mantissa));
            if (((x.exponent - shift) & 1) != 0) shift++;
            BigInteger m = x.mantissa << shift;
            BigInteger root = IntegerSqrt(m);
            BigInteger twice = root << 1;
            if (root * root != m) twice += 1;
            return Rounded(twice, ((long)x.exponent - shift) / 2 - 1, bits);
        }

        private static BigInteger IntegerSqrt(BigInteger n)
        {
            if (n.IsZero) return n;
            BigInteger x = BigInteger.One << ((BitLength(n) + 1) / 2);
            while (true)
            {
                BigInteger y = (x + n / x) >> 1;
                if (y >= x) return x;
                x = y;
            }
        }

        public static BigFloat Exp(BigFloat x)
        {
            return Exp(x, ResultBits(x, null));
        }

        private static BigFloat Exp(BigFloat x, int bits)
        {
            if (x.isNaN) return NaN;
            if (x.infinity != 0) return x.infinity > 0 ? PositiveInfinity : Zero;
            if (x.mantissa.IsZero) return One;
            long order = Order(x);
            if (order > 40)
                return x.Sign > 0 ? PositiveInfinity : Zero;
            int w = bits + GuardBits + (int)Math.Max(0, order);
            BigInteger fx = ToFixed(x, w);
            BigInteger ln2 = Ln2(w);
            // x = k ln 2 + r with |r| <= ln 2 / 2, then exp(r) = exp(r/2^s)^(2^s).
            BigInteger k = ShiftRound((fx << 1) / ln2, 1);
            if (BigInteger.Abs(k) > int.MaxValue / 2)
                return k.Sign > 0 ? PositiveInfinity : Zero;
            BigInteger r = fx - k * ln2;
            BigInteger e = ExpFixed(r, w, (int)Math.Sqrt(w) / 2 + 1);
            return Rounded(e, (long)k - w, bits);
        }

        // exp(r) for |r| < 1 (r over 2^w) as an integer over 2^w: the series at r/2^s, squared
        // s times, carried with s + 8 more bits.
        private static BigInteger ExpFixed(BigInteger r, int w, int s)
        {
            int wide = w + s + 8;
            BigInteger y = r << 8;
            BigInteger one = BigInteger.One << wide;
            BigInteger sum = one, term = one;
            for (int n = 1; !term.IsZero; n++)
            {
                term = ((term * y) >> wide) / n;
                sum += term;
            }
            for (int i = 0; i < s; i++)
                sum = (sum * sum) >> wide;
            return ShiftRound(sum, s + 8);
        }

        public static BigFloat Log(BigFloat x)
        {
            return Log(x, ResultBits(x, null));
        }

        private static BigFloat Log(BigFloat x, int bits)
        {
            if (x.isNaN || x.Sign < 0) return NaN;
            if (x.infinity != 0) return PositiveInfinity;
            if (x.mantissa.IsZero) return NegativeInfinity;
            // x = f 2^n with 3/4 <= f < 3/2; ln x = n ln 2 + 2 atanh((f - 1)/(f + 1)).
            int length = BitLength(x.mantissa);
            long n = (long)x.exponent + length;
            BigFloat f = new BigFloat(x.mantissa, -length, false);
            if (f.CompareTo(new BigFloat(3, -2, false)) < 0)
            {
                f = new BigFloat(x.mantissa, -length + 1, false);
                n--;
            }
            // Near 1 the result is small: extra bits keep its relative accuracy.
            BigFloat d = f - One;
            int extra = d.mantissa.IsZero ? 0 : (int)Math.Max(0, -Order(d));
            int w = bits + GuardBits + extra + BitLength(new BigInteger(Math.Abs(n)));
            BigInteger ff = ToFixed(f, w);
            BigInteger one = BigInteger.One << w;
            BigInteger t = ((ff - one) << w) / (ff + one);
            BigInteger t2 = (t * t) >> w;
            BigInteger sum = t, power = t;
            for (int k = 3; !power.IsZero; k += 2)
            {
                // Division truncates towards zero, so a negative power also runs out.
                power = BigInteger.Divide(power * t2, one);
                sum += power / k;
            }
            BigInteger result = 2 * sum + n * Ln2(w);
            return FromFixed(result, w, bits);
        }

        public static BigFloat Sin(BigFloat x)
        {
            return SinCos(x, true);
        }

        public static BigFloat Cos(BigFloat x)
        {
            return SinCos(x, false);
        }

        private static BigFloat SinCos(BigFloat x, bool sine)
        {
            if (x.isNaN || x.infinity != 0) return NaN;
            if (x.mantissa.IsZero) return sine ? Zero : One;
            int bits = ResultBits(x, null);
            long order = Order(x);
            int w = bits + 2 * GuardBits + (int)Math.Max(0, order) + (int)Math.Max(0, -order);
            BigInteger fx = ToFixed(x, w);
            BigInteger halfPi = PiFixed(w) >> 1;
            // x = q pi/2 + r with |r| <= pi/4.
            BigInteger q = ShiftRound((fx << 1) / halfPi, 1);
            BigInteger r = fx - q * halfPi;
            int quadrant = (int)(((q % 4) + 4) % 4);
            if (!sine) quadrant = (quadrant + 1) % 4;
            // sin(r + quadrant pi/2)
            BigInteger value;
            switch (quadrant)
            {
                case 0: value = SinFixed(r, w); break;
                case 1: value = CosFixed(r, w); break;
                case 2: value = -SinFixed(r, w); break;
                default: value = -CosFixed(r, w); break;
            }
            return FromFixed(value, w, bits);
        }

        private static BigInteger SinFixed(BigInteger r, int w)
        {
            BigInteger r2 = (r * r) >> w;
            BigInteger sum = r, term = r;
            for (int n = 1; !term.IsZero; n++)
            {
                term = -((term * r2) >> w) / ((2 * n) * (2 * n + 1));
                sum += term;
            }
            return sum;
        }

        private static BigInteger CosFixed(BigInteger r, int w)
        {
            BigInteger r2 = (r * r) >> w;
            BigInteger one = BigInteger.One << w;
            BigInteger sum = one, term = one;
            for (int n = 1; !term.IsZero; n++)
            {
                term = -((term * r2) >> w) / ((2 * n - 1) * (2 * n));
                sum += term;
            }
            return sum;
        }

        public static BigFloat Atan2(BigFloat y, BigFloat x)
        {
            if (x.isNaN || y.isNaN) return NaN;
            int bits = ResultBits(x, y);
            int w = bits + GuardBits;
            BigInteger pi = PiFixed(w);
            if (y.infinity != 0 || x.infinity != 0)
            {
                BigInteger angle;
                if (y.infinity != 0 && x.infinity != 0)
                    angle = x.infinity > 0 ? pi >> 2 : 3 * pi >> 2;
                else if (y.infinity != 0)
                    angle = pi >> 1;
                else
                    angle = x.infinity > 0 ? BigInteger.Zero : pi;
                return FromFixed(y.Sign < 0 ? -angle : angle, w, bits);
            }
            if (y.mantissa.IsZero)
                return x.Sign < 0 ? FromFixed(pi, w, bits) : Zero;
            if (x.mantissa.IsZero)
                return FromFixed(y.Sign > 0 ? pi >> 1 : -(pi >> 1), w, bits);
            BigFloat ax = Abs(x), ay = Abs(y);
            bool swap = ay.CompareTo(ax) > 0;
            // t = min/max in [0, 1]; a small t needs the bits below its order too.
            BigFloat numerator = swap ? ax : ay, denominator = swap ? ay : ax;
            int wide = w + (int)Math.Min(Order(denominator) - Order(numerator), 100000);
            long shift = (long)numerator.exponent - denominator.exponent + wide;
            BigInteger t = shift >= 0
                ? (numerator.mantissa << (int)shift) / denominator.mantissa
                : numerator.mantissa / (denominator.mantissa << (int)-shift);
            BigInteger angleFixed = AtanFixed(t, wide);
            BigInteger piWide = PiFixed(wide);
            if (swap) angleFixed = (piWide >> 1) - angleFixed;
            if (x.Sign < 0) angleFixed = piWide - angleFixed;
            if (y.Sign < 0) angleFixed = -angleFixed;
            return FromFixed(angleFixed, wide, bits);
        }

        // atan(t) for 0 <= t <= 1 over 2^w: two halvings t -> t/(1 + sqrt(1 + t^2)), then Taylor.
        private static BigInteger AtanFixed(BigInteger t, int w)
        {
            BigInteger one = BigInteger.One << w;
            for (int i = 0; i < 2; i++)
            {
                BigInteger root = IntegerSqrt((one << w) + t * t);
                t = (t << w) / (one + root);
            }
            BigInteger t2 = (t * t) >> w;
            BigInteger sum = t, power = t;
            for (int k = 3; !power.IsZero; k += 2)
            {
                power = -((power * t2) >> w);
                sum += power / k;
            }
            return sum << 2;
        }

        public static BigFloat Sinh(BigFloat x)
        {
            if (x.isNaN || x.infinity != 0 || x.mantissa.IsZero) return x;
            int bits = ResultBits(x, null);
            // e^x - e^-x loses the bits above the order of x when x is small.
            int extra = (int)Math.Max(0, -Order(x)) + 8;
            BigFloat e = Exp(x, bits + extra);
            return Half(e - Inverse(e, bits + extra), bits);
        }

        public static BigFloat Cosh(BigFloat x)
        {
            if (x.isNaN) return NaN;
            if (x.infinity != 0) return PositiveInfinity;
            int bits = ResultBits(x, null);
            BigFloat e = Exp(x, bits + 8);
            return Half(e + Inverse(e, bits + 8), bits);
        }

        private static BigFloat Half(BigFloat x, int bits)
        {
            if (x.isNaN || x.infinity != 0) return x;
            return Rounded(x.mantissa, (long)x.exponent - 1, bits);
        }

        private static BigFloat Inverse(BigFloat x, int bits)
        {
            if (x.isNaN) return NaN;
            if (x.infinity != 0) return Zero;
            int shift = bits + 2 + BitLength(x.mantissa);
            return Rounded((BigInteger.One << shift) / x.mantissa, -(long)x.exponent - shift, bits);
        }

        public static BigFloat Pow(BigFloat x, int n)
        {
            if (n == 0) return One;
            if (x.isNaN) return NaN;
            int bits = ResultBits(x, null);
            int wide = bits + BitLength(new BigInteger(Math.Abs((long)n))) + 8;
            BigFloat result = One, power = x;
            long m = Math.Abs((long)n);
            while (m > 0)
            {
                if ((m & 1) != 0) result = Multiply(result, power, wide);
                m >>= 1;
                if (m > 0) power = Multiply(power, power, wide);
            }
            if (n < 0)
            {
                if (result.isNaN) return NaN;
                if (result.infinity != 0) return Zero;
                if (result.mantissa.IsZero) return x.Sign < 0 && (n & 1) != 0 ? NegativeInfinity : PositiveInfinity;
                return Inverse(result, bits);
            }
            return result.isNaN || result.infinity != 0 ? result : Rounded(result.mantissa, result.exponent, bits);
        }

        private static BigFloat Multiply(BigFloat a, BigFloat b, int bits)
        {
            if (a.isNaN || b.isNaN || a.infinity != 0 || b.infinity != 0) return a * b;
            return Rounded(a.mantissa * b.mantissa, (long)a.exponent + b.exponent, bits);
        }

        public static BigFloat Pow(BigFloat x, BigFloat y)
        {
            if (x.isNaN || y.isNaN) return NaN;
            if (y.infinity == 0 && Floor(y) == y && Order(y) <= 31)
                return Pow(x, (int)y);
            if (x.Sign < 0) return NaN;
            if (x.mantissa.IsZero && x.infinity == 0)
                return y.Sign > 0 ? Zero : PositiveInfinity;
            int bits = ResultBits(x, y);
            // x^y = exp(y ln x); the bits of the integer part of y ln x are needed on top.
            BigFloat logarithm = Log(x, bits + GuardBits + (int)Math.Max(0, Math.Min(Order(y), 64)));
            BigFloat product = Multiply(logarithm, y, bits + GuardBits + 64);
            return Exp(product, bits);
        }

        /// <summary>Returns pi to the given accuracy goal.</summary>
        public static BigFloat GetPi(AccuracyGoal accuracyGoal)
        {
            int bits = accuracyGoal.InheritFromOperands ? InitialAccuracyGoal.BinaryPrecision : accuracyGoal.BinaryPrecision;
            int w = bits + GuardBits;
            return FromFixed(PiFixed(w), w, bits);
        }

        // ln 2 = 2 atanh(1/3) over 2^w.
        private static BigInteger Ln2(int w)
        {
            int wide = w + 16;
            BigInteger third = (BigInteger.One << wide) / 3;
            BigInteger sum = BigInteger.Zero, power = third;
            for (int k = 1; !power.IsZero; k += 2)
            {
                sum += power / k;
                power /= 9;
            }
            return ShiftRound(2 * sum, 16);
        }

        // pi = 16 atan(1/5) - 4 atan(1/239) over 2^w.
        private static BigInteger PiFixed(int w)
        {
            int wide = w + 16;
            BigInteger pi = 16 * AtanInverse(5, wide) - 4 * AtanInverse(239, wide);
            return ShiftRound(pi, 16);
        }

        private static BigInteger AtanInverse(int n, int w)
        {
            BigInteger power = (BigInteger.One << w) / n;
            BigInteger sum = BigInteger.Zero;
            int n2 = n * n;
            for (int k = 1; !power.IsZero; k += 2)
            {
                BigInteger term = power / k;
                sum += ((k / 2) % 2 == 0) ? term : -term;
                power /= n2;
            }
            return sum;
        }

        #endregion
    }
}
