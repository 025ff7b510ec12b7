using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Elementary functions on <see cref="decimal"/> values.
    /// </summary>
    public static class DecimalMath
    {
        /// <summary>
        /// Returns the square root of a decimal number.
        /// </summary>
        /// <param name="value">A non-negative number.</param>
        /// <returns>The square root of <paramref name="value"/>.</returns>
        public static decimal Sqrt(decimal value)
        {
            if (value < 0)
                throw new ArgumentOutOfRangeException("value");
            if (value == 0)
                return 0;
            // Newton's iteration from the double estimate, until it no longer changes.
            decimal x = (decimal)Math.Sqrt((double)value);
            for (int i = 0; i < 10; i++)
            {
                decimal next = (x + value / x) / 2;
                if (next == x)
                    break;
                x = next;
            }
            return x;
        }
    }
}
