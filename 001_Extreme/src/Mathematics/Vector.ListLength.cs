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
    }
}
