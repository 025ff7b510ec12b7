namespace Extreme.Collections
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using Extreme.Mathematics;
    using Extreme.Statistics;

    /// <summary>
    /// The keys of the rows or columns of a vector, matrix or data frame: a read-only list of
    /// unique keys that can be looked up by value.
    /// </summary>
    /// <typeparam name="T">The type of the keys.</typeparam>
    public abstract partial class Index<T> : IIndex, IList<T>
    {
        private readonly int length;

        /// <summary>
        /// Initializes an index with the specified number of keys.
        /// </summary>
        protected Index(int length)
        {
            this.length = length;
        }

        /// <summary>
        /// Gets the number of keys.
        /// </summary>
        public virtual int Length
        {
            get { return length; }
        }

        /// <summary>
        /// Gets the key at the specified position.
        /// </summary>
        public abstract T GetValue(int index);

        /// <summary>
        /// Looks up the position of a key.
        /// </summary>
        /// <returns><see langword="true"/> if the key was found; otherwise <see langword="false"/>,
        /// and <paramref name="index"/> is negative.</returns>
        public abstract bool TryLookup(T key, out int index);

        /// <summary>
        /// Looks up the position of the key nearest to a key in the specified direction, for an
        /// index whose keys are in ascending order.
        /// </summary>
        public virtual bool TryLookupNearest(T key, Direction direction, out int index)
        {
            var keys = new T[Length];
            CopyTo(keys, 0);
            return IndexMath.FindNearest(keys, key, direction, out index);
        }

        /// <summary>
        /// Returns the number of different keys.
        /// </summary>
        protected virtual int GetUniqueCount()
        {
            return new HashSet<T>(this, ElementType<T>.EqualityComparer).Count;
        }

        /// <summary>
        /// Returns the position of a key, or -1 if the key is not in the index.
        /// </summary>
        public int Lookup(T key)
        {
            int index;
            return TryLookup(key, out index) ? index : -1;
        }

        /// <summary>
        /// Returns the position of each of the keys, -1 for a key that is not in the index.
        /// </summary>
        public int[] Lookup(IEnumerable<T> keys)
        {
            ArgumentCheck.NotNull(keys, "keys");
            var result = new List<int>();
            foreach (var key in keys)
                result.Add(Lookup(key));
            return result.ToArray();
        }

        /// <summary>
        /// Returns the position of the key nearest to a key in the specified direction, or -1
        /// if there is none.
        /// </summary>
        public int LookupNearest(T key, Direction direction)
        {
            int index;
            return TryLookupNearest(key, direction, out index) ? index : -1;
        }

        /// <summary>
        /// Returns, for each of the keys, the position of the nearest key in the specified
        /// direction, or -1 if there is none.
        /// </summary>
        public int[] LookupNearest(IEnumerable<T> keys, Direction direction)
        {
            ArgumentCheck.NotNull(keys, "keys");
            var result = new List<int>();
            foreach (var key in keys)
                result.Add(LookupNearest(key, direction));
            return result.ToArray();
        }

        /// <summary>
        /// Gets the key at the specified position.
        /// </summary>
        public T this[int index]
        {
            get { return GetValue(index); }
            set { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Gets the keys at the specified positions, in the order listed.
        /// </summary>
        public virtual Index<T> this[IList<int> indexes]
        {
            get
            {
                ArgumentCheck.NotNull(indexes, "indexes");
                var keys = new T[indexes.Count];
                for (int i = 0; i < keys.Length; i++)
                    keys[i] = GetValue(indexes[i]);
                return new SmallIndex<T>(keys, false, false);
            }
        }

        /// <summary>
        /// Returns the keys from <paramref name="startIndex"/> to <paramref name="endIndex"/>
        /// (both included), taking every <paramref name="stride"/>-th key.
        /// </summary>
        public Index<T> GetSlice(int startIndex, int endIndex, int stride)
        {
            if (stride == 0)
                throw new ArgumentOutOfRangeException("stride");
            var positions = new List<int>();
            for (int i = startIndex; stride > 0 ? i <= endIndex : i >= endIndex; i += stride)
                positions.Add(i);
            return this[positions];
        }

        IIndex IIndex.GetSlice(int startIndex, int endIndex, int stride)
        {
            return GetSlice(startIndex, endIndex, stride);
        }

        /// <summary>
        /// Returns the permutation that puts the keys in the specified order: element i of the
        /// permutation is the position of the key that comes i-th.
        /// </summary>
        public Permutation Sort(SortOrder sortOrder)
        {
            var keys = new T[Length];
            CopyTo(keys, 0);
            var positions = new int[keys.Length];
            for (int i = 0; i < positions.Length; i++)
                positions[i] = i;
            if (sortOrder != SortOrder.None)
            {
                var comparer = ElementType<T>.Comparer;
                int sign = sortOrder == SortOrder.Descending ? -1 : 1;
                // Equal keys keep their order.
                Array.Sort(positions, (a, b) =>
                {
                    int c = sign * comparer.Compare(keys[a], keys[b]);
                    return c != 0 ? c : a.CompareTo(b);
                });
            }
            return new Permutation(positions);
        }

        /// <summary>
        /// Returns a new index with a key appended.
        /// </summary>
        public virtual Index<T> Append(T value)
        {
            var keys = new T[Length + 1];
            CopyTo(keys, 0);
            keys[Length] = value;
            return new SmallIndex<T>(keys, false, false);
        }

        /// <summary>
        /// Returns a new index with the keys of another index appended.
        /// </summary>
        /// <param name="other">The index whose keys are appended.</param>
        /// <param name="verify">Whether keys of <paramref name="other"/> that are already in
        /// this index are left out.</param>
        public virtual Index<T> Append(Index<T> other, bool verify)
        {
            ArgumentCheck.NotNull(other, "other");
            var keys = new List<T>(this);
            foreach (var key in other)
                if (!verify || Lookup(key) < 0)
                    keys.Add(key);
            return new SmallIndex<T>(keys.ToArray(), false, false);
        }

        /// <summary>
        /// Returns an enumerator over the keys.
        /// </summary>
        public virtual IEnumerator<T> GetEnumerator()
        {
            for (int i = 0; i < Length; i++)
                yield return GetValue(i);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        /// <summary>
        /// Copies the keys to an array, starting at the specified position in the array.
        /// </summary>
        public void CopyTo(T[] array, int arrayIndex)
        {
            ArgumentCheck.NotNull(array, "array");
            for (int i = 0; i < Length; i++)
                array[arrayIndex + i] = GetValue(i);
        }

        #region IList<T> Members

        int ICollection<T>.Count
        {
            get { return Length; }
        }

        bool ICollection<T>.IsReadOnly
        {
            get { return true; }
        }

        int IList<T>.IndexOf(T item)
        {
            return Lookup(item);
        }

        bool ICollection<T>.Contains(T item)
        {
            return Lookup(item) >= 0;
        }

        void IList<T>.Insert(int index, T item)
        {
            throw new NotSupportedException();
        }

        void IList<T>.RemoveAt(int index)
        {
            throw new NotSupportedException();
        }

        void ICollection<T>.Add(T item)
        {
            throw new NotSupportedException();
        }

        void ICollection<T>.Clear()
        {
            throw new NotSupportedException();
        }

        bool ICollection<T>.Remove(T item)
        {
            throw new NotSupportedException();
        }

        #endregion
    }
}
