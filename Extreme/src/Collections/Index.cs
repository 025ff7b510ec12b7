namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;
    using SortOrder = Extreme.Statistics.SortOrder;

    /// <summary>
    ///   Provides methods for indexing data collections.
    /// </summary>
    public static partial class Index
    {
        /// <summary>
        ///   Creates a default 64-bit integer <see cref="Index{Int64}"/>.
        /// </summary>
        public static Index<Int64> Default(int length)
        {
            // The index has the given length; its labels come from IndexInt64, whose first value
            // is not passed here.
            return new IndexInt64(length);
        }

        public static Index<Int64> Default(int from, int to)
        {
            // Both ends are inclusive, so Default(3, 5) gives the three labels 3, 4 and 5; to
            // below from gives a negative length.
            return new IndexInt64(to - from + 1, from);
        }

        /// <summary>
        /// The key lookup is handed over with the array, so it must map each element of a to its
        /// position in a.
        /// </summary>
        internal static Index<T> CreateIndex<T>(T[] a, Dictionary<T, int> keyLookup)
        {
            return new SmallIndex<T>(a, keyLookup);
        }

        /// <summary>
        ///   Creates a two-level index.
        /// </summary>
        /// <param name="level1">
        ///   An array that contains the elements of the first level. Must
        ///   not contain duplicates.</param>
        /// <param name="level2">
        ///   An array that contains the elements of the second level for
        ///   each element of the first level. Must not contain duplicates
        ///   at each level.</param>
        public static Index<Tuple<T1, T2>> Create<T1, T2>(IList<T1> level1, IList<T2> level2)
        {
            return new Extreme.Collections.IndexerTier2<T1, T2>(level1, level2);
        }

        /// <summary>
        /// The permutation returned alongside the index comes from the raw int array filled in by
        /// IndexerTier2.CreateGrouped.
        /// </summary>
        public static Index<Tuple<T1, T2>> CreateGrouped<T1, T2>(IList<T1> level1, IList<T2> level2,
            out Permutation permutation)
        {
            int[] raw;
            var result = IndexerTier2<T1, T2>.CreateGrouped(level1, level2, out raw);
            permutation = new Permutation(raw);
            return result;
        }

        /// <summary>
        ///   Creates a three-level index.
        /// </summary>
        /// <param name="level1">An array that contains the elements of the first
        ///   level. Must not contain duplicates.</param>
        /// <param name="level2">An array that contains the elements of the second
        ///   level for each element of the first level. Must not contain duplicates
        ///   at each level.</param>
        /// <param name="level3">An array that contains the elements of the third
        ///   level for each combination of the first two levels. Must not contain
        ///   duplicates at each level.</param>
        public static Index<Tuple<T1, T2, T3>> Create<T1, T2, T3>(IList<T1> level1, IList<T2> level2, IList<T3> level3)
        {
            ArgumentCheck.NotNull(level1, "level1");
            ArgumentCheck.NotNull(level2, "level2");
            ArgumentCheck.NotNull(level3, "level3");

            return new IndexerTier3<T1, T2, T3>(level1, level2, level3);
        }

        public static Index<Tuple<T1, T2, T3>> CreateGrouped<T1, T2, T3>(IList<T1> level1, IList<T2> level2,
            IList<T3> level3, out Permutation permutation)
        {
            int[] raw;
            var result = IndexerTier3<T1, T2, T3>.CreateGrouped(level1, level2, level3, out raw);
            permutation = new Permutation(raw);
            return result;
        }

        /// <summary>
        ///   Creates a date index.
        /// </summary>
        /// <param name="startDate">The first date.</param>
        /// <param name="length">
        ///   The length of the index (number of dates).</param>
        public static Index<DateTime> CreateDateRange(DateTime startDate, int length, SortOrder sortOrder = SortOrder.Ascending)
        {
            return CreateDateRange(startDate, length, Recurrence.Daily, sortOrder);
        }

        /// <summary>
        ///   Creates a date index.
        /// </summary>
        public static Index<DateTime> CreateDateRange(DateTime startDate, int length,
            Recurrence recurrence)
        {
            return recurrence.CreateDateIndex(startDate, length, SortOrder.Ascending);
        }

        /// <summary>
        ///   Creates a date index.
        /// </summary>
        public static Index<DateTime> CreateDateRange(DateTime startDate, int length,
            Recurrence recurrence, SortOrder sortOrder = SortOrder.Ascending)
        {
            return recurrence.CreateDateIndex(startDate, length, sortOrder);
        }

        /// <summary>
        ///   Creates a date index.
        /// </summary>
        public static Index<DateTime> CreateDateRange(DateTime startDate, DateTime endDate)
        {
            return CreateDateRange(startDate, endDate, Recurrence.Daily);
        }

        /// <summary>
        ///   Creates a date index.
        /// </summary>
        public static Index<DateTime> CreateDateRange(DateTime startDate, DateTime endDate,
            Recurrence recurrence)
        {
            return recurrence.CreateDateIndex(startDate, endDate);
        }

        /// <summary>
        ///   Creates an <see cref="Index{T}"/> from the specified values.
        /// </summary>
        public static Index<T> Create<T>(IEnumerable<T> values, bool checkForMissingValues = false)
        {
            // An existing index is returned as it is, not copied, so callers share it.
            // checkForMissingValues is not read here.
            if (values is Index<T>)
                return (Index<T>)values;
            else
                return new SmallIndex<T>(values, false);
        }

        /// <summary>
        /// Both branches make the same call, so sortedPermutation has no effect on the result.
        /// </summary>
        internal static Index<T> CreateIndex<T>(ExactIndex<T> dictionary, int[] sortedPermutation)
        {
            if (sortedPermutation == null)
                return dictionary.GetCompactRepresentation(true);
            else
                return dictionary.GetCompactRepresentation(true);
        }

        /// <summary>
        ///   Merges two indices.
        /// </summary>
        public static Index<T> Intersect<T>(Index<T> left, Index<T> right)
        {
            long count1 = left.Length;
            // map1[i] is the position of left[i] in right, or negative when right lacks it.
            int[] map1 = right.Lookup(left);
            int count = 0;
            for (int i = 0; i < count1; i++)
                if (map1[i] >= 0)
                    count++;
            // When every left key is also in right, left itself is returned; when the count equals
            // right's length, right is returned.
            if (count == left.Length)
                return left;
            if (count == right.Length)
                return right;
            // Keys keep the order they have in left. With left (a, b, c) and right (c, a), the
            // result is (a, c).
            var vectorIndex = new T[count];
            count = 0;
            for (int i = 0; i < left.Length; i++)
                if (map1[i] >= 0)
                    vectorIndex[count++] = right[map1[i]];
            return new SmallIndex<T>(vectorIndex, false, false);
        }

        /// <summary>
        ///   Merges two indices.
        /// </summary>
        public static Index<T> Union<T>(Index<T> left, Index<T> right)
        {
            // length1 belongs to right and length2 to left; the loops below walk right.
            long length1 = right.Length;
            long length2 = left.Length;
            // map1[i] is the position of right[i] in left, or negative when left lacks it.
            var map1 = left.Lookup(right);

            long sum = 0;
            for (int i = 0; i < length1; i++)
                if (map1[i] < 0)
                    sum++;
            // When right adds no new keys, left itself is returned.
            if (sum == 0)
                return left;

            // Left's keys come first in their own order, then right's new keys in right's order.
            // With left (a, b) and right (b, c), the result is (a, b, c).
            var vectorIndex = new T[length2 + sum];
            left.CopyTo(vectorIndex, 0);
            // sum is reused as the write position, starting just after the copied left keys.
            sum = length2;
            for (int i = 0; i < length1; i++)
                if (map1[i] < 0)
                    vectorIndex[sum++] = right[i];
            return new SmallIndex<T>(vectorIndex, false, false);
        }
    }
}
