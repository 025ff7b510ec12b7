using System;

namespace Extreme
{
    /// <summary>
    /// Values that several parts of the library share.
    /// </summary>
    internal static class Constants
    {
        /// <summary>An empty array of types, for looking up parameterless constructors.</summary>
        public static readonly Type[] EmptyTypeArray = Type.EmptyTypes;

        /// <summary>π.</summary>
        public const double Pi = Math.PI;

        /// <summary>The natural logarithm of 2π.</summary>
        public const double Ln2Pi = 1.8378770664093454836;
    }

    /// <summary>
    /// Makes the exceptions of the time series code.
    /// </summary>
    internal static class Exceptions
    {
        /// <summary>A range of dates and times is empty or runs backwards.</summary>
        public static ArgumentException InvalidDateTimeRange()
        {
            return new ArgumentException(StringResources.GetString("tsInvalidDateTimeRange"));
        }
    }
}
