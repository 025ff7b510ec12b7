using System;
using System.Collections.Generic;
using Extreme.Collections;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Statistics;

namespace Extreme.Mathematics.Generic
{
    // The members a data frame calls on its columns.
    public abstract partial class Vector<T> : IList<T>
    {
        /// <summary>
        /// Creates a vector of the values, labelled by <paramref name="index"/>.
        /// </summary>
        public static DenseVector<T> Create<R>(IList<T> values, Index<R> index)
        {
            ArgumentCheck.NotNull(values, "values");
            var result = Create(values.Count);
            for (int i = 0; i < values.Count; i++)
                result.SetValue(values[i], i);
            result.Index = index;
            return result;
        }

        /// <summary>
        /// Looks up the element with the specified label.
        /// </summary>
        /// <returns><see langword="true"/> if the vector has labels of type
        /// <typeparamref name="K"/> and one of them is <paramref name="key"/>.</returns>
        public bool TryGet<K>(K key, out T value)
        {
            var index = Index as Index<K>;
            int position;
            if (index != null && index.TryLookup(key, out position))
            {
                value = GetValue(position);
                return true;
            }
            value = default(T);
            return false;
        }

        /// <summary>
        /// result[i] = function(this[i]); a new vector when <paramref name="result"/> is
        /// <see langword="null"/>.
        /// </summary>
        public Vector<U> MapInto<U>(Func<T, U> function, Vector<U> result)
        {
            return MapCore(function, result);
        }

        /// <summary>
        /// Marks a new vector as one whose missing values aggregators must look for, when it
        /// holds missing values put in here or taken from a vector so marked.
        /// </summary>
        private static DenseVector<T> WithMissingValuesChecked(DenseVector<T> result, bool check)
        {
            if (check)
                result.Attributes = result.Attributes.WithMissingValueCheck(true);
            return result;
        }

        private T GetValueOrMissing(int index)
        {
            return index < 0 ? ElementType<T>.MissingValue : GetValue(index);
        }

        IVector IVector.GetValues(int[] indexes)
        {
            // A join gives no positions (null) for a side whose keys are the join's keys.
            int count = indexes == null ? length : indexes.Length;
            var result = Create(count);
            for (int i = 0; i < count; i++)
                result.SetValue(indexes == null ? GetValue(i) : GetValueOrMissing(indexes[i]), i);
            return WithMissingValuesChecked(result, Attributes.CheckForMissingValues
                || (indexes != null && Array.Exists(indexes, (k) => k < 0)));
        }

        IVector IVector.AppendMissingValues(int count, bool atStart)
        {
            var result = Create(length + count);
            int offset = atStart ? count : 0;
            for (int i = 0; i < result.Length; i++)
                result.SetValue(ElementType<T>.MissingValue, i);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i), offset + i);
            return WithMissingValuesChecked(result, Attributes.CheckForMissingValues || count > 0);
        }

        IVector IVector.Append(IVector other)
        {
            ArgumentCheck.NotNull(other, "other");
            var tail = other.As<T>();
            var result = Create(length + tail.Length);
            for (int i = 0; i < length; i++)
                result.SetValue(GetValue(i), i);
            for (int i = 0; i < tail.Length; i++)
                result.SetValue(tail.GetValue(i), length + i);
            return WithMissingValuesChecked(result, Attributes.CheckForMissingValues || tail.Attributes.CheckForMissingValues);
        }

        IVector IVector.FillMissingValues(Direction direction, int limit)
        {
            return FillMissingValuesInto(direction, null, limit);
        }

        Permutation IVector.Sort(SortOrder sortOrder)
        {
            var positions = new int[length];
            for (int i = 0; i < positions.Length; i++)
                positions[i] = i;
            if (sortOrder != SortOrder.None)
            {
                var comparer = ElementType<T>.Comparer;
                int sign = sortOrder == SortOrder.Descending ? -1 : 1;
                // Equal elements keep their order.
                Array.Sort(positions, (a, b) =>
                {
                    int c = sign * comparer.Compare(GetValue(a), GetValue(b));
                    return c != 0 ? c : a.CompareTo(b);
                });
            }
            return new Permutation(positions);
        }

        ICategoricalVector IVector.AsCategorical()
        {
            return new CategoricalView(this);
        }

        /// <summary>
        /// The elements as levels: the different elements in sorted order, and for each element
        /// the index of its level (-1 for a missing element).
        /// </summary>
        private sealed class CategoricalView : ICategoricalVector
        {
            private readonly object[] categories;
            private readonly Vector<int> levelIndexes;

            public CategoricalView(Vector<T> vector)
            {
                var levels = new List<T>();
                for (int i = 0; i < vector.Length; i++)
                    if (!vector.IsMissing(i) && !levels.Contains(vector.GetValue(i)))
                        levels.Add(vector.GetValue(i));
                levels.Sort(ElementType<T>.Comparer);
                categories = new object[levels.Count];
                for (int k = 0; k < categories.Length; k++)
                    categories[k] = levels[k];
                levelIndexes = Vector<int>.Create(vector.Length);
                for (int i = 0; i < vector.Length; i++)
                    levelIndexes.SetValue(vector.IsMissing(i) ? -1 : levels.IndexOf(vector.GetValue(i)), i);
            }

            public object[] CategoryIndex
            {
                get { return categories; }
            }

            public Vector<int> LevelIndexes
            {
                get { return levelIndexes; }
            }
        }

        #region IList<T> Members

        int ICollection<T>.Count
        {
            get { return length; }
        }

        bool ICollection<T>.IsReadOnly
        {
            get { return false; }
        }

        int IList<T>.IndexOf(T item)
        {
            var comparer = ElementType<T>.EqualityComparer;
            for (int i = 0; i < length; i++)
                if (comparer.Equals(GetValue(i), item))
                    return i;
            return -1;
        }

        bool ICollection<T>.Contains(T item)
        {
            return ((IList<T>)this).IndexOf(item) >= 0;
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
