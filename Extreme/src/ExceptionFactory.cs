using System;

namespace Extreme
{
    /// <summary>
    /// Makes exceptions that several parts of the library throw.
    /// </summary>
    internal static class ExceptionFactory
    {
        /// <summary>An enumeration held a value that the code does not handle.</summary>
        public static InvalidOperationException UnexpectedEnumValue(string name)
        {
            return new InvalidOperationException(StringResources.GetString("unexpectedEnumValue") + ": " + name);
        }
    }
}
