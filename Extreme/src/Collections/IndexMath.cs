namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics;

    /// <summary>
    /// Searches in the keys of an index.
    /// </summary>
    internal static class IndexMath
    {
        /// <summary>
        /// Finds the key nearest to <paramref name="key"/> in keys that are in ascending order:
        /// going forward, the first key that is not less than it; going backward, the last key
        /// that is not greater than it.
        /// </summary>
        /// <returns><see langword="true"/> if there is such a key; otherwise <see langword="false"/>,
        /// and <paramref name="index"/> is -1.</returns>
        public static bool FindNearest<T>(T[] keys, T key, Direction direction, out int index)
        {
            var comparer = ElementType<T>.Comparer;
            // lo ends as the number of keys less than key, hi as the number not greater.
            int lo = 0, hi = keys.Length;
            while (lo < hi)
            {
                int mid = (lo + hi) / 2;
                if (comparer.Compare(keys[mid], key) < 0) lo = mid + 1; else hi = mid;
            }
            int firstNotLess = lo;
            hi = keys.Length;
            while (lo < hi)
            {
                int mid = (lo + hi) / 2;
                if (comparer.Compare(keys[mid], key) <= 0) lo = mid + 1; else hi = mid;
            }
            int lastNotGreater = lo - 1;
            index = direction == Direction.Forward
                ? (firstNotLess < keys.Length ? firstNotLess : -1)
                : lastNotGreater;
            return index >= 0;
        }
    }

    /// <summary>
    /// Creates collections.
    /// </summary>
    internal static class CollectionOperations
    {
        /// <summary>
        /// Returns an array whose element i is <paramref name="valueFunction"/>(i).
        /// </summary>
        public static T[] Create<T>(int length, Func<int, T> valueFunction)
        {
            var result = new T[length];
            for (int i = 0; i < length; i++)
                result[i] = valueFunction(i);
            return result;
        }
    }
}
