using System.Numerics;
using System.Text;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Writes the digits of a <see cref="BigInteger"/>, as the number formatting of BigIntegerFormatting reads them.
    /// </summary>
    internal static class BigIntegerDigits
    {
        /// <summary>
        /// Returns the digits of the absolute value of <paramref name="value"/> in base
        /// <paramref name="radix"/> (10 or 16), with no sign; hexadecimal letters are upper case
        /// when <paramref name="upperCase"/> is <see langword="true"/>.
        /// </summary>
        public static StringBuilder ToStringBuilder(this BigInteger value, int radix, bool upperCase)
        {
            var digits = upperCase ? "0123456789ABCDEF" : "0123456789abcdef";
            var sb = new StringBuilder();
            var n = BigInteger.Abs(value);
            if (n.IsZero)
                return sb.Append('0');
            while (!n.IsZero)
            {
                BigInteger remainder;
                n = BigInteger.DivRem(n, radix, out remainder);
                sb.Insert(0, digits[(int)remainder]);
            }
            return sb;
        }
    }
}
