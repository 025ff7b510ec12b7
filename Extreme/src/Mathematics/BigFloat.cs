using System;
using System.Numerics;

namespace Extreme.Mathematics
{
    /// <summary>
    /// An arbitrary precision binary floating-point number: an integer mantissa times a power of
    /// two. Sums and scalings by powers of two are exact.
    /// </summary>
    public sealed partial class BigFloat
    {
        // The value is mantissa * 2^exponent; isNaN marks "not a number".
        private readonly BigInteger mantissa;
        private readonly int exponent;
        private readonly bool isNaN;

        private BigFloat(BigInteger mantissa, int exponent, bool isNaN)
        {
            this.mantissa = mantissa;
            this.exponent = exponent;
            this.isNaN = isNaN;
        }

        /// <summary>Creates a BigFloat with the value of an integer.</summary>
        public BigFloat(int value) : this(value, 0, false)
        {
        }

        /// <summary>The value 1.</summary>
        public static readonly BigFloat One = new BigFloat(1);
        /// <summary>Not a number.</summary>
        public static readonly BigFloat NaN = new BigFloat(BigInteger.Zero, 0, true);

        /// <summary>Holds the accuracy goal that calculations use when none is given (100 bits).</summary>
        internal static class QH
        {
            internal sealed class Setting
            {
                internal AccuracyGoal V;
            }

            internal static readonly Setting ig = new Setting { V = new AccuracyGoal(100) };
        }

        /// <summary>Gets the accuracy goal that calculations use when none is given.</summary>
        public static AccuracyGoal DefaultAccuracyGoal
        {
            get { return QH.ig.V; }
        }

        /// <summary>Returns x times 2^power.</summary>
        public static BigFloat ScaleByPowerOfTwo(BigFloat x, int power)
        {
            return x.isNaN ? NaN : new BigFloat(x.mantissa, x.exponent + power, false);
        }

        public static explicit operator BigFloat(int value)
        {
            return new BigFloat(value);
        }

        public static BigFloat operator +(BigFloat a, BigFloat b)
        {
            if (a.isNaN || b.isNaN) return NaN;
            if (a.infinity != 0 || b.infinity != 0)
                return a.infinity + b.infinity == 0 ? NaN : (a.infinity != 0 ? a : b);
            int e = Math.Min(a.exponent, b.exponent);
            return new BigFloat((a.mantissa << (a.exponent - e)) + (b.mantissa << (b.exponent - e)), e, false);
        }
    }
}
