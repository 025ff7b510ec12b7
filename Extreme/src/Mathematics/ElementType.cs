using System;
using System.Collections.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// What the library knows about a type of element: how a missing value is represented,
    /// and how elements are compared.
    /// </summary>
    /// <typeparam name="T">The element type.</typeparam>
    public static class ElementType<T>
    {
        /// <summary>
        /// Gets whether the type has a value that stands for a missing value: NaN for the
        /// floating-point types, DateTime.MinValue for dates, null for reference and nullable
        /// types.
        /// </summary>
        public static readonly bool HasMissingValueRepresentation;

        /// <summary>
        /// Gets the value that stands for a missing value, or the default value when the type
        /// has none.
        /// </summary>
        public static readonly T MissingValue;

        /// <summary>
        /// Gets the equality comparer for the type.
        /// </summary>
        public static readonly IEqualityComparer<T> EqualityComparer = EqualityComparer<T>.Default;

        /// <summary>
        /// Gets the comparer that orders values of the type.
        /// </summary>
        public static readonly IComparer<T> Comparer = Comparer<T>.Default;

        static ElementType()
        {
            object missing = null;
            if (typeof(T) == typeof(double))
                missing = double.NaN;
            else if (typeof(T) == typeof(float))
                missing = float.NaN;
            else if (typeof(T) == typeof(DateTime))
                missing = DateTime.MinValue;
            if (missing != null)
            {
                MissingValue = (T)missing;
                HasMissingValueRepresentation = true;
            }
            else
            {
                MissingValue = default(T);
                HasMissingValueRepresentation = !typeof(T).IsValueType
                    || Nullable.GetUnderlyingType(typeof(T)) != null;
            }
        }
    }
}
