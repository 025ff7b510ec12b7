using System;

namespace Extreme
{
    /// <summary>
    /// Sorting helpers.
    /// </summary>
    internal static class SortHelper
    {
        /// <summary>
        /// Sorts <paramref name="keys"/> in ascending order and moves each item with its key.
        /// </summary>
        public static void Sort<T>(T[] keys, int[] items)
        {
            Array.Sort(keys, items);
        }
    }
}
