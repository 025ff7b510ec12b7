using System;
using System.Numerics;

namespace Extreme.Mathematics
{
    /// <summary>
    /// A quadruple precision (IEEE binary128) number: a 113-bit significand and binary exponents
    /// from -16382 to 16383, with subnormal values below that. Every result is rounded to the
    /// nearest representable value, ties to even.
    /// </summary>
    public struct Quad
    {
        private const int Precision = 113;
        private const int MinExponent = -16382;
        private const int MaxExponent = 16383;
        // Exponent of the last significand bit of the smallest subnormal value, 2^-16494.
        private const int MinScale = MinExponent - Precision + 1;

        // The value is significand * 2^scale; kind 0 is finite, 1 infinite (sign of significand), 2 NaN.
        private readonly BigInteger significand;
        private readonly int scale;
        private readonly byte kind;

        private Quad(BigInteger significand, int scale, byte kind)
        {
            this.significand = significand;
            this.scale = scale;
            this.kind = kind;
        }

        /// <summary>The distance from 1 to the next larger value, 2^-112.</summary>
        public static readonly Quad Epsilon = new Quad(BigInteger.One, 1 - Precision, 0);
        /// <summary>The value 1.</summary>
        public static readonly Quad One = new Quad(BigInteger.One, 0, 0);
        /// <summary>The smallest positive value, the subnormal 2^-16494.</summary>
        public static readonly Quad MinPositiveValue = new Quad(BigInteger.One, MinScale, 0);
        /// <summary>The smallest positive normalized value, 2^-16382.</summary>
        public static readonly Quad MinNormalizedValue = new Quad(BigInteger.One, MinExponent, 0);
        /// <summary>The largest finite value, (2 - 2^-112) 2^16383.</summary>
        public static readonly Quad MaxValue = new Quad((BigInteger.One << Precision) - 1, MaxExponent - Precision + 1, 0);
        /// <summary>Not a number.</summary>
        public static readonly Quad NaN = new Quad(BigInteger.Zero, 0, 2);

        private static int BitLength(BigInteger m)
        {
            byte[] bytes = m.ToByteArray();
            int top = bytes.Length - 1;
            while (top > 0 && bytes[top] == 0) top--;
            int bits = top * 8;
            for (int b = bytes[top]; b != 0; b >>= 1) bits++;
            return bits;
        }

        // Rounds s * 2^e to 113 bits (fewer for subnormals); too large a value becomes an infinity.
        private static Quad Round(BigInteger s, int e)
        {
            if (s.IsZero) return new Quad(BigInteger.Zero, 0, 0);
            int sign = s.Sign;
            BigInteger m = BigInteger.Abs(s);
            int shift = Math.Max(BitLength(m) - Precision, MinScale - e);
            if (shift > 0)
            {
                BigInteger q = m >> shift;
                BigInteger rest = m - (q << shift);
                BigInteger half = BigInteger.One << (shift - 1);
                if (rest > half || (rest == half && !q.IsEven)) q += 1;
                m = q;
                e += shift;
                if (BitLength(m) > Precision) { m >>= 1; e++; }
            }
            if (!m.IsZero && e + BitLength(m) - 1 > MaxExponent) return new Quad(sign, 0, 1);
            return new Quad(sign * m, e, 0);
        }

        public static explicit operator Quad(double value)
        {
            if (double.IsNaN(value)) return NaN;
            if (double.IsInfinity(value)) return new Quad(Math.Sign(value), 0, 1);
            long bits = BitConverter.DoubleToInt64Bits(value);
            int exponent = (int)((bits >> 52) & 0x7FF);
            long mantissa = bits & 0xFFFFFFFFFFFFFL;
            if (exponent == 0) exponent = 1; else mantissa |= 1L << 52;
            return Round(bits < 0 ? -mantissa : mantissa, exponent - 1075);
        }

        public static explicit operator Quad(int value)
        {
            return Round(value, 0);
        }

        public static Quad operator *(Quad a, Quad b)
        {
            if (a.kind == 2 || b.kind == 2) return NaN;
            if (a.kind == 1 || b.kind == 1)
            {
                int sign = a.significand.Sign * b.significand.Sign;
                return sign == 0 ? NaN : new Quad(sign, 0, 1);
            }
            return Round(a.significand * b.significand, a.scale + b.scale);
        }

        public static Quad operator +(Quad a, Quad b)
        {
            if (a.kind == 2 || b.kind == 2) return NaN;
            if (a.kind == 1 && b.kind == 1) return a.significand.Sign == b.significand.Sign ? a : NaN;
            if (a.kind == 1) return a;
            if (b.kind == 1) return b;
            int e = Math.Min(a.scale, b.scale);
            return Round((a.significand << (a.scale - e)) + (b.significand << (b.scale - e)), e);
        }
    }
}
