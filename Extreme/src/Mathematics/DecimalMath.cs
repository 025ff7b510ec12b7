using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Elementary functions on <see cref="decimal"/> values.
    /// </summary>
    public static class DecimalMath
    {
        /// <summary>
        /// Returns the square root of a non-negative decimal to decimal precision: the double
        /// square root refined by Newton steps.
        /// </summary>
        public static decimal Sqrt(decimal value)
        {
            if (value == 0m) return 0m;
            decimal x = (decimal)Math.Sqrt((double)value);
            for (int i = 0; i < 4; i++)
            {
                decimal next = (x + value / x) / 2m;
                if (next == x) break;
                x = next;
            }
            return x;
        }
    }
}
