using System;

namespace Extreme
{
    /// <summary>
    /// Array helpers: arrays filled by a function, and a search in a sorted range.
    /// </summary>
    internal static partial class ArrayHelpers
    {
        /// <summary>
        /// A new array whose element i is <paramref name="initializer"/>(i).
        /// </summary>
        public static T[] Create<T>(int length, Func<int, T> initializer)
        {
            var result = new T[length];
            for (int i = 0; i < length; i++)
                result[i] = initializer(i);
            return result;
        }

        /// <summary>
        /// A new array with <paramref name="map"/> applied to each element of
        /// <paramref name="values"/>.
        /// </summary>
        public static U[] Map<T, U>(T[] values, Func<T, U> map)
        {
            var result = new U[values.Length];
            for (int i = 0; i < values.Length; i++)
                result[i] = map(values[i]);
            return result;
        }

        /// <summary>
        /// Sorts keys[start .. start + length - 1] ascending and moves values[i] along with
        /// keys[i].
        /// </summary>
        public static void SortByKeys<T>(int[] keys, T[] values, int start, int length)
        {
            Array.Sort(keys, values, start, length);
        }

        /// <summary>
        /// The whole array as a slice from index 0 with stride 1.
        /// </summary>
        public static Extreme.Collections.ArraySlice<T> AsSlice<T>(T[] values)
        {
            return new Extreme.Collections.ArraySlice<T>(values);
        }

        /// <summary>
        /// Binary search for <paramref name="value"/> in the ascending elements
        /// values[start .. start + length - 1]. Returns whether it is there; the position is its
        /// index, or else the index where it would be inserted.
        /// </summary>
        public static bool BinarySearch(int[] values, int start, int length, int value, out int position)
        {
            int low = start;
            int high = start + length - 1;
            while (low <= high)
            {
                int middle = low + ((high - low) >> 1);
                int current = values[middle];
                if (current == value)
                {
                    position = middle;
                    return true;
                }
                if (current < value)
                    low = middle + 1;
                else
                    high = middle - 1;
            }
            position = low;
            return false;
        }
    }
}
