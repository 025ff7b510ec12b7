namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics;

    /// <summary>
    /// An index that keeps its keys in an array and looks them up in a dictionary.
    /// </summary>
    /// <remarks>A key that occurs more than once keeps the position of its first occurrence;
    /// the later ones are left out.</remarks>
    internal sealed class SmallIndex<T> : Index<T>
    {
        private readonly T[] keys;
        private readonly Dictionary<T, int> keyLookup;

        /// <summary>
        /// Creates an index from a sequence of keys.
        /// </summary>
        /// <param name="values">The keys.</param>
        /// <param name="ignoreMissing">Whether missing values are left out.</param>
        public SmallIndex(IEnumerable<T> values, bool ignoreMissing)
            : this(new List<T>(values).ToArray(), ignoreMissing, false)
        {
        }

        /// <summary>
        /// Creates an index from an array of keys.
        /// </summary>
        /// <param name="values">The keys.</param>
        /// <param name="ignoreMissing">Whether missing values are left out.</param>
        /// <param name="copy">Whether the index gets its own copy of the array when it keeps
        /// all its elements.</param>
        public SmallIndex(T[] values, bool ignoreMissing, bool copy)
            : this(Distinct(values, ignoreMissing, copy))
        {
        }

        /// <summary>
        /// Creates an index from an array of keys and a dictionary that maps each of them to its
        /// position in the array.
        /// </summary>
        public SmallIndex(T[] keys, Dictionary<T, int> keyLookup)
            : base(keys.Length)
        {
            this.keys = keys;
            this.keyLookup = keyLookup;
        }

        private SmallIndex(System.Tuple<T[], Dictionary<T, int>> parts)
            : this(parts.Item1, parts.Item2)
        {
        }

        private static System.Tuple<T[], Dictionary<T, int>> Distinct(T[] values, bool ignoreMissing, bool copy)
        {
            ArgumentCheck.NotNull(values, "values");
            var comparer = ElementType<T>.EqualityComparer;
            var lookup = new Dictionary<T, int>(comparer);
            var kept = new List<T>(values.Length);
            bool hasNull = false;
            foreach (var value in values)
            {
                if (value == null)
                {
                    // A dictionary takes no null key: at most one null is kept, without lookup.
                    if (hasNull || ignoreMissing)
                        continue;
                    hasNull = true;
                    kept.Add(value);
                    continue;
                }
                if (lookup.ContainsKey(value))
                    continue;
                if (ignoreMissing && comparer.Equals(value, ElementType<T>.MissingValue))
                    continue;
                lookup.Add(value, kept.Count);
                kept.Add(value);
            }
            T[] keys = kept.Count == values.Length && !copy ? values : kept.ToArray();
            return System.Tuple.Create(keys, lookup);
        }

        public override T GetValue(int index)
        {
            return keys[index];
        }

        public override bool TryLookup(T key, out int index)
        {
            if (key == null)
            {
                index = Array.IndexOf(keys, key);
                return index >= 0;
            }
            if (keyLookup.TryGetValue(key, out index))
                return true;
            index = -1;
            return false;
        }

        public override bool TryLookupNearest(T key, Direction direction, out int index)
        {
            return IndexMath.FindNearest(keys, key, direction, out index);
        }
    }
}
