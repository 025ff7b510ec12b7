using System;
using System.Collections.Generic;
using Extreme.Mathematics;

namespace Extreme.Collections
{
    /// <summary>
    /// Implements an exact (dictionary-based) index.
    /// </summary>
    partial class ExactIndex<T> : Index<T>
    {
        /// <summary>
        /// Initializes a new instance of the ExactIndex class.
        /// </summary>
        public ExactIndex()
            : this(ElementType<T>.EqualityComparer)
        {
        }

        /// <summary>
        /// Initializes a new instance of the ExactIndex class.
        /// </summary>
        /// <param name="equalityComparer">An equality comparer.</param>
        public ExactIndex(IEqualityComparer<T> equalityComparer)
            : base(0)
        {
            // Ordering uses the element type's default comparer, which is separate from the
            // equality comparer used for missing-value checks.
            comparer = ElementType<T>.Comparer;
            indexDictionary = new Dictionary<T, Int32>();
            // A null comparer falls back to the element type's default.
            this.equalityComparer = equalityComparer ?? ElementType<T>.EqualityComparer;
        }

        /// <summary>
        /// Initializes a new instance of the ExactIndex class with the 
        /// values from a specified sequence. 
        /// </summary>
        /// <param name="values">The values to use as keys.</param>
        public ExactIndex(Index<T> values)
            : base(0)
        {
            comparer = ElementType<T>.Comparer;
            equalityComparer = ElementType<T>.EqualityComparer;
            indexDictionary = new Dictionary<T, Int32>();
            // values must also implement IList<T>, or this cast throws. Duplicates keep the
            // position of their first occurrence, and missing values are indexed too.
            CreateIndexes((IList<T>)values, false);
        }

        /// <summary>
        /// Creates an index from a list of (possibly indirectly indexed) keys.
        /// </summary>
        /// <param name="keys">The keys.</param>
        /// <returns>A newly created index.</returns>
        /// <remarks>
        /// The returned object can be written to, in which case additional new keys are
        /// appended at the end to the newly created index, but not back to the collection
        /// from which the keys are retrieved.
        /// </remarks>
        public static ExactIndex<T> Create(IList<T> keys)
        {
            // Passing false indexes missing values like any other key.
            ExactIndex<T> newIndex = new ExactIndex<T>(ElementType<T>.EqualityComparer);
            newIndex.CreateIndexes(keys, false);
            return newIndex;
        }

        /// <inheritdoc />
        public override Boolean TryLookup(T key, out Int32 index)
        {
            // This only reads the dictionary and never adds the key, unlike Lookup with
            // ignoreMissing.
            return indexDictionary.TryGetValue(key, out index);
        }

        /// <inheritdoc />
        public override bool TryLookupNearest(T key, Direction direction, out Int32 index)
        {
            // The search runs on keyArray, which is in position order, so the result depends on
            // that order.
            bool got_keys = EnsureKeyArrayIsAvailable();
            return IndexMath.FindNearest(keyArray, key, direction, out index);
        }


        /// <summary>
        /// Looks up indexes from a collection of values.
        /// </summary>
        /// <param name="values">The values to look up.</param>
        /// <returns>An array containing the index of each value.</returns>
        public Int32[] GetIndexes(IList<T> values)
        {
            ArgumentCheck.NotNull(values, "values");

            // Don't add new indexes, just look them up.
            Int32[] indexes = new Int32[values.Count];
            T[] keyArray;
            // An array is accessed directly, avoiding interface calls in the loop.
            if ((keyArray = values as T[]) != null)
            {
                for (Int32 i = 0; i < indexes.Length; ++i)
                {
                    indexes[i] = Lookup(keyArray[i]);
                }
            }
            else
            {
                for (Int32 i = 0; i < indexes.Length; ++i)
                {
                    indexes[i] = Lookup(values[i]);
                }
            }
            return indexes;
        }

        /// <summary>
        /// Creates an index of a collection of values.
        /// </summary>
        /// <param name="values">The values to index.</param>
        /// <param name="ignoreMissing">Whether missing values are left out of the index.</param>
        /// <returns>An array containing the index of each value.</returns>
        public Int32[] CreateIndexes(IList<T> values, Boolean ignoreMissing = true)
        {
            ArgumentCheck.NotNull(values, "values");

            Int32[] indexes = new Int32[values.Count];
            return CreateIndexes(values, ignoreMissing, indexes, 0);
        }

        /// <summary>
        /// Creates an index of a collection of values, storing the result in
        /// a pre-existing array, starting at a specified offset.
        /// </summary>
        /// <param name="values">The values to index.</param>
        /// <param name="ignoreMissing">Whether missing values are left out of the index.</param>
        /// <param name="indexes">The array that receives the indexes.</param>
        /// <param name="indexesOffset">The position in <paramref name="indexes"/> of the first index.</param>
        /// <returns><paramref name="indexes"/>.</returns>
        public Int32[] CreateIndexes(IList<T> values, Boolean ignoreMissing, Int32[] indexes, Int32 indexesOffset)
        {
            ArgumentCheck.NotNull(values, "values");
            ArgumentCheck.NotNull(indexes, "indexes");

            // Count is read once, so values must not change size during the loop.
            Int32 count = values.Count;
            // Only the missing value is checked here. Any other new key gets the next position.
            T missingValue = ElementType<T>.MissingValue;
            IEqualityComparer<T> compare = equalityComparer;

            for (Int32 i = 0; i < count; ++i)
            {
                T value = values[i];
                Int32 key;
                // A key already present keeps its first position, so duplicates map to the same
                // index.
                if (!indexDictionary.TryGetValue(value, out key))
                {
                    // Not found. Add it, unless it is a missing value to be left out.
                    if (!ignoreMissing || !compare.Equals(value, missingValue))
                    {
                        indexDictionary[value] = key = indexDictionary.Count;
                        keyArray = null;
                    }
                    else
                        key = -1;
                }
                // indexes must have room for indexesOffset + count entries.
                indexes[indexesOffset + i] = key;
            }

            return indexes;
        }

        /// <summary>
        /// Gets the length of the index.
        /// </summary>
        public override Int32 Length
        {
            // Missing values left out are not counted.
            get { return indexDictionary.Count; }
        }

        /// <summary>
        /// Gets an array of the elements of the index.
        /// </summary>
        internal T[] Keys
        {
            get
            {
                // Builds keyArray on first use.
                EnsureKeyArrayIsAvailable();
                return keyArray;
            }
        }

        /// <summary>
        /// Creates the array of keys if it is not present, or appends pending keys to it.
        /// </summary>
        /// <returns>true if the key array was created or extended; otherwise false.</returns>
        bool EnsureKeyArrayIsAvailable()
        {
            // Positions run from 0 to Count - 1 with no gaps, so each key has a slot. For example,
            // keys "a" at 0 and "b" at 1 give ["a", "b"].
            if (keyArray == null)
            {
                // Create an array of available keys.
                KeyValuePair<T, Int32> item;
                keyArray = new T[indexDictionary.Count];
                using (Dictionary<T, Int32>.Enumerator e = indexDictionary.GetEnumerator())
                {
                    while (e.MoveNext())
                    {
                        item = e.Current;
                        keyArray[item.Value] = item.Key;
                    }
                }
                return true;
            }

            // false means the array was already current.
            if (missingKeys == null || missingKeys.Count == 0)
                return false;

            // Append missing keys.
            lock (missingKeys)
            {
                T[] newKeyArray = keyArray;
                Array.Resize(ref newKeyArray, newKeyArray.Length + missingKeys.Count);
                missingKeys.CopyTo(newKeyArray, keyArray.Length);
                missingKeys.Clear();
                keyArray = newKeyArray;
                return true;
            }
        }

        /// <summary>
        /// Returns a compact representation of the index.
        /// </summary>
        /// <param name="writableIndexes">Whether the new index gets its own copies of the keys and the lookup dictionary.</param>
        /// <returns>The compact representation.</returns>
        public Index<T> GetCompactRepresentation(bool writableIndexes = true)
        {
            EnsureKeyArrayIsAvailable();

            // When false, the returned index shares this index's array and dictionary, so later
            // additions here are visible to it.
            if (writableIndexes)
                return Extreme.Collections.Index.CreateIndex<T>((T[])keyArray.Clone(), new Dictionary<T, Int32>(indexDictionary));
            else
                return Extreme.Collections.Index.CreateIndex<T>(keyArray, indexDictionary);
        }

        /// <summary>
        /// Creates a copy of the index.
        /// </summary>
        /// <returns>A copy of the current instance.</returns>
        public ExactIndex<T> Copy()
        {
            ExactIndex<T> copy = new ExactIndex<T>(this.equalityComparer);
            // The copy gets its own array and dictionary. Pending missingKeys are not carried
            // over.
            copy.keyArray = keyArray == null ? null : (T[])keyArray.Clone();
            copy.indexDictionary = new Dictionary<T, int>(indexDictionary);
            return copy;
        }

        /// <summary>
        /// Looks up the index of a key and adds it if not found.
        /// </summary>
        /// <param name="key">The key to look for.</param>
        /// <param name="ignoreMissing">Whether a missing value is left out of the index.</param>
        /// <returns>The index of the key, or -1 if the key is a missing value that was left out.</returns>
        public Int32 Lookup(T key, Boolean ignoreMissing)
        {
            Int32 result;

            if (indexDictionary.TryGetValue(key, out result))
            {
                return result;
            }

            // A new key gets position Count, which keeps positions dense and in insertion order.
            if (!ignoreMissing || !equalityComparer.Equals(key, ElementType<T>.MissingValue))
            {
                keyArray = null;
                return indexDictionary[key] = indexDictionary.Count;
            }
            else
                return -1;
        }

        /// <summary>
        /// Gets the value at a specified position in the array.
        /// </summary>
        public override T GetValue(Int32 index)
        {
            EnsureKeyArrayIsAvailable();
            // An index outside 0 to Length - 1 throws from the array access.
            return keyArray[index];
        }
    }
}
