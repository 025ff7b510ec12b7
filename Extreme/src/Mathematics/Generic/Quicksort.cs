using System;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Sorts elements of an array in ascending order, in the order that
    /// <see cref="Operations{T}.Compare"/> gives.
    /// </summary>
    internal static class Quicksort<T>
    {
        /// <summary>
        /// Sorts values[offset .. offset + length - 1].
        /// </summary>
        public static void Sort(T[] values, int offset, int length)
        {
            Array.Sort(values, offset, length, Comparer.Instance);
        }

        /// <summary>
        /// Sorts the <paramref name="length"/> elements values[offset + i * stride].
        /// </summary>
        public static void Sort(T[] values, int offset, int length, int stride)
        {
            if (stride == 1)
            {
                Sort(values, offset, length);
                return;
            }
            var copy = new T[length];
            for (int i = 0; i < length; i++)
                copy[i] = values[offset + i * stride];
            Array.Sort(copy, Comparer.Instance);
            for (int i = 0; i < length; i++)
                values[offset + i * stride] = copy[i];
        }

        private sealed class Comparer : System.Collections.Generic.IComparer<T>
        {
            public static readonly Comparer Instance = new Comparer();

            public int Compare(T x, T y)
            {
                return Operations<T>.Compare(x, y);
            }
        }
    }

    /// <summary>
    /// Operations on the order of the elements of a vector.
    /// </summary>
    internal static class Algorithms
    {
        /// <summary>
        /// Reverses the order of the elements of the vector in place.
        /// </summary>
        public static void Reverse<T>(Vector<T> vector)
        {
            for (int i = 0, j = vector.Length - 1; i < j; i++, j--)
            {
                T value = vector.GetValue(i);
                vector.SetValue(vector.GetValue(j), i);
                vector.SetValue(value, j);
            }
        }
    }
}
