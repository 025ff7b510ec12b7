/*
 * Formats a run of vector elements into strings and returns the longest string length.
 */
namespace Extreme
{
    using System;

    using Extreme.Collections;
    using Extreme.Mathematics;

    internal static class VectorFormatting
    {
        /// <summary>
        /// Writes labels[0] through labels[count - 1] for elements start through start + count - 1.
        /// It returns 0 when count is 0.
        /// </summary>
        public static int FormatValues(this IVector vector, ArraySlice<string> labels, int start,
            int count, string formatString, IFormatProvider formatProvider)
        {
            var missingValueLabel =
                Collections.DataFrame.DefaultMissingValueLabel;

            // The format string is chosen in order: the explicit argument first, then the vector's
            // own FormatString, then, for double or decimal only, the configured summary number
            // format.
            bool hasFormatString =
                typeof(IFormattable).IsAssignableFrom(vector.ElementType);
            if (hasFormatString && string.IsNullOrEmpty(formatString))
                formatString = vector.FormatString;
            if (hasFormatString && (string.IsNullOrEmpty(formatString))
                && (vector.ElementType == typeof(double) || vector.ElementType == typeof(decimal)))
                formatString = NumericsConfiguration.SummaryOptions.NumberFormat;

            int maxStringLength = 0;
            for (int i = 0; i < count; i++)
            {
                string content;
                // Missing elements get the default missing-value label and are never read with
                // GetValue.
                if (vector.IsMissing(start + i))
                    content = missingValueLabel;
                else
                {
                    var value = vector.GetValue(start + i);
                    // Elements that do not implement IFormattable use plain ToString, so both the
                    // format string and the provider are ignored for them.
                    content = hasFormatString ?
                        ((IFormattable)value).ToString(formatString, formatProvider) :
                        value.ToString();
                }
                labels[i] = content;
                maxStringLength = Math.Max(maxStringLength, content.Length);
            }

            return maxStringLength;
        }
    }
}
