/*
 * Renders a BigInteger as text for the standard numeric format letters C, D, G, N, F and X, using
 * a NumberFormatInfo for separators, group sizes, signs and currency layout. ParseFormatSpecifier
 * splits the format into a letter and a digit count. FormatBigIntegerUsingSystem then picks a
 * radix and flags from that letter and asks the value for its digits. It inserts group separators,
 * appends zero decimals and pads, in that order. Last, it hands the text to one of the two
 * FormatNumberUsingSystem overloads, which place the currency symbol or negative sign.
 */
using System;
using System.Text;
using System.Globalization;
using System.Numerics;
using Extreme.Mathematics;

namespace Extreme
{
    static class BigIntegerFormatting
    {
        /// <summary>
        /// Reads the format letter and the decimal count after it; format must be non-empty, since
        /// format[0] is read directly. For "N12" this returns 'N' with useExtendedPrecision true
        /// and precision 12. For "N1x" the flag ends false, which the caller rejects as a custom
        /// format.
        /// </summary>
        public static char ParseFormatSpecifier(string format, out bool useExtendedPrecision, out int precision)
        {
            var c = format[0];
            useExtendedPrecision = false;
            precision = 0;

            // A first character that is not an ASCII letter leaves the flag false and precision 0.
            if ((c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z'))
            {
                useExtendedPrecision = true;
                var i = 1;
                while (i < format.Length)
                {
                    var d = format[i];
                    if (d < '0' || d > '9')
                    {
                        useExtendedPrecision = false;
                        break;
                    }
                    precision = 10 * precision + (d - '0');
                    i++;
                }
            }
            return c;
        }

        public static String FormatBigIntegerUsingSystem(BigInteger value, String format, NumberFormatInfo nfi)
        {
            bool useExtendedPrecision;
            int precision;
            var specifier = ParseFormatSpecifier(format, out useExtendedPrecision, out precision);
            if (!useExtendedPrecision)
                throw new NotSupportedException("Custom number formats are not supported.");

            var useGrouping = false;
            var formatAsCurrency = false;
            var padWithZeros = false;
            var appendDecimals = false;
            int radix;
            switch (specifier)
            {
                case 'C':
                case 'D':
                case 'G':
                case 'N':
                case 'c':
                case 'd':
                case 'g':
                case 'n':
                    radix = 10;
                    padWithZeros = true;
                    // Currency and N turn off zero padding and turn on decimals, so for them
                    // precision counts digits after the separator rather than a minimum width.
                    if (specifier == 'c' || specifier == 'C')
                    {
                        formatAsCurrency = true;
                        useGrouping = true;
                    }
                    if (specifier == 'n' || specifier == 'N')
                        useGrouping = true;
                    if (useGrouping)
                    {
                        padWithZeros = false;
                        appendDecimals = true;
                    }
                    break;

                case 'F':
                case 'f':
                    radix = 10;
                    appendDecimals = true;
                    break;

                case 'X':
                case 'x':
                    radix = 16;
                    padWithZeros = true;
                    break;

                default:
                    throw new NotSupportedException(String.Format("The format specifier '{0}' is not supported.", specifier));
            }

            StringBuilder sb = value.ToStringBuilder(radix, Char.IsUpper(specifier));

            if (useGrouping)
            {
                var separator = formatAsCurrency ? nfi.CurrencyGroupSeparator : nfi.NumberGroupSeparator;
                var groupSizes = formatAsCurrency ? nfi.CurrencyGroupSizes : nfi.NumberGroupSizes;
                // Groups are counted from the right end of the text. Inserting at position leaves
                // the text to its left unmoved, so walking leftwards keeps each earlier position
                // valid. The last size repeats for all remaining digits, and a size of 0 stops
                // grouping. With sizes {3,2}, "1234567" becomes "1234,567" and then "12,34,567".
                var position = sb.Length;
                for (var i = 0; i < groupSizes.Length; i++)
                {
                    var size = groupSizes[i];
                    if (size == 0)
                        break;
                    position -= size;
                    if (position <= 0)
                        break;
                    if (i < groupSizes.Length - 1)
                    {
                        sb.Insert(position, separator);
                    }
                    else
                    {
                        while (position > 0)
                        {
                            sb.Insert(position, separator);
                            position -= size;
                        }
                    }
                }
            }

            // Appends precision zeros after the decimal separator, so "N2" on 1234 with a comma
            // group separator and a dot decimal separator yields "1,234.00".
            if (appendDecimals && precision > 0)
            {
                sb.Append(formatAsCurrency ? nfi.CurrencyDecimalSeparator : nfi.NumberDecimalSeparator);
                sb.Append('0', precision);
            }

            // For D, G and X, precision is a minimum total width, counted after separators
            // are inserted, and is filled with leading zeros.
            if (padWithZeros)
                sb.Insert(0, new string('0', Math.Max(0, precision - sb.Length)));

            // Currency text gets its symbol and sign from the currency patterns, with zero counted
            // as positive. Other negatives use NumberNegativePattern, and other non-negative
            // values are returned unchanged.
            if (formatAsCurrency)
                return FormatNumberUsingSystem(sb.ToString(), value.Sign >= 0, nfi);
            if (value.Sign < 0)
                return FormatNumberUsingSystem(sb.ToString(), nfi);
            return sb.ToString();
        }

        /// <summary>
        /// Indexed by CurrencyNegativePattern. In each entry {0} is the formatted number, {1} the
        /// negative sign and {2} the currency symbol, so entry 1 turns "5" into "-$5" for sign "-"
        /// and symbol "$".
        /// </summary>
        private static string[] negativeCurrencyPatterns = {
			"({2}{0})",
			"{1}{2}{0}",
			"{2}{1}{0}",
			"{2}{0}{1}",
			"({0}{2})",
			"{1}{0}{2}",
			"{0}{1}{2}",
			"{0}{2}{1}",
			"{1}{0} {2}",
			"{1}{2} {0}",
			"{0} {2}{1}",
			"{2} {0}{1}",
			"{2} {1}{0}",
			"{0}{1} {2}",
			"({2} {0})",
			"({0} {2})"
			};

        /// <summary>
        /// Positive amounts follow CurrencyPositivePattern 0 to 3; any other pattern value returns
        /// the text with no symbol.
        /// </summary>
        public static String FormatNumberUsingSystem(String str, Boolean isPositive, NumberFormatInfo nfi)
        {
            Int32 index;
            if (isPositive)
            {
                switch (nfi.CurrencyPositivePattern)
                {
                        case 0:
                        return nfi.CurrencySymbol + str;
                        
                        case 1:
                        return str + nfi.CurrencySymbol;
                        
                        case 2:
                        return nfi.CurrencySymbol + ' ' + str;
                        
                        case 3:
                        return str + ' ' + nfi.CurrencySymbol;
                        
                        default:
                        return (str);
                }
            }
            else
            {
                index = nfi.CurrencyNegativePattern;
                // A pattern outside the table falls back to entry 0, the parenthesised form.
                if (index < 0 || (index >= negativeCurrencyPatterns.Length))
                    index = 0;
                return String.Format(negativeCurrencyPatterns[index], str, nfi.NegativeSign,
                                                                    nfi.CurrencySymbol);
            }
        }

        /// <summary>
        /// Marks a negative number per NumberNegativePattern 0 to 4, so pattern 0 wraps "5" as
        /// "(5)". Any other pattern value returns the text with no sign.
        /// </summary>
        public static String FormatNumberUsingSystem(String str, NumberFormatInfo nfi)
        {
            switch (nfi.NumberNegativePattern)
            {
                case 0:
                    return '(' + str + ')';

                case 1:
                    return nfi.NegativeSign + str;

                case 2:
                    return nfi.NegativeSign + ' ' + str;

                case 3:
                    return str + nfi.NegativeSign;

                case 4:
                    return str + ' ' + nfi.NegativeSign;

                default:
                    return str;
            }
        }
    }
}
