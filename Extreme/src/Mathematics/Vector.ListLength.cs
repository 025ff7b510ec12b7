using System.Collections.Generic;

namespace Extreme.Mathematics
{
    public abstract partial class Vector
    {
        /// <summary>
        /// The length of a list that may be <c>null</c>, for constructors that check the list
        /// in their body.
        /// </summary>
        internal static int GetLength<T>(IList<T> values)
        {
            return values == null ? 0 : values.Count;
        }

        /// <summary>
        /// The length of an array that may be <c>null</c>: an array argument matches this overload
        /// exactly, so it does not stand between GetLength(Array) and the list overload.
        /// </summary>
        internal static int GetLength<T>(T[] values)
        {
            return values == null ? 0 : values.Length;
        }
    }
}
