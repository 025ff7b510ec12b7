namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Statistics;

    public abstract partial class Index<T>
    {
        /// <summary>
        /// Gets the number of levels of the keys: 1, or the number of components of a key of a
        /// multi-level index.
        /// </summary>
        public virtual int Depth
        {
            get { return 1; }
        }

        /// <summary>
        /// Gets the component at the specified level of the key at the specified position.
        /// </summary>
        public virtual object this[int index, int level]
        {
            get
            {
                if (level != 0)
                    throw new ArgumentOutOfRangeException("level");
                return GetValue(index);
            }
        }

        /// <summary>
        /// Gets the order of the keys: ascending or descending when every key compares so
        /// with the one before it, otherwise <see cref="Statistics.SortOrder.None"/>.
        /// </summary>
        public SortOrder SortOrder
        {
            get
            {
                var comparer = Extreme.Mathematics.ElementType<T>.Comparer;
                bool ascending = true, descending = true;
                for (int i = 1; i < Length && (ascending || descending); i++)
                {
                    int c = comparer.Compare(GetValue(i - 1), GetValue(i));
                    if (c > 0) ascending = false;
                    if (c < 0) descending = false;
                }
                return ascending ? SortOrder.Ascending : descending ? SortOrder.Descending : SortOrder.None;
            }
        }

        /// <summary>Gets whether the keys are in ascending or descending order.</summary>
        public bool IsSorted
        {
            get { return SortOrder != SortOrder.None; }
        }

        /// <summary>Returns a new index without the key at the specified position.</summary>
        public Index<T> RemoveAt(int index)
        {
            if (index < 0 || index >= Length)
                throw new ArgumentOutOfRangeException("index");
            var keys = new T[Length - 1];
            for (int i = 0, k = 0; i < Length; i++)
                if (i != index)
                    keys[k++] = GetValue(i);
            return new SmallIndex<T>(keys, false, false);
        }

        /// <summary>
        /// Returns the two-level index that pairs each key of this index with every key of
        /// <paramref name="other"/>: (a, x), (a, y), (b, x), (b, y) for keys a, b and x, y.
        /// </summary>
        public Index<Tuple<T, U>> Nest<U>(Index<U> other)
        {
            ArgumentCheck.NotNull(other, "other");
            var level1 = new T[Length * other.Length];
            var level2 = new U[level1.Length];
            for (int i = 0, k = 0; i < Length; i++)
                for (int j = 0; j < other.Length; j++, k++)
                {
                    level1[k] = GetValue(i);
                    level2[k] = other.GetValue(j);
                }
            return new IndexerTier2<T, U>(level1, level2);
        }

        /// <summary>
        /// Joins this index with another: returns the keys of the join, and for each of them its
        /// position in this index (<paramref name="headerLeft"/>) and in
        /// <paramref name="other"/> (<paramref name="headerRight"/>), -1 where it is absent.
        /// </summary>
        /// <remarks>A header is <see langword="null"/> when the positions are those of the keys
        /// themselves.</remarks>
        public Index<T> Union(Index<T> other, JoinType joinType, out int[] headerLeft, out int[] headerRight)
        {
            ArgumentCheck.NotNull(other, "other");
            var join = JoinTable<T>.Create(this, other, joinType);
            headerLeft = join.LeftMap;
            headerRight = join.RightMap;
            return join.Index;
        }

        /// <summary>
        /// Returns the union of the keys of several indexes, the keys of the first index first,
        /// and for each index the position in it of each key of the union (-1 where the key is
        /// absent), or <see langword="null"/> for an index that is the union itself.
        /// </summary>
        /// <param name="indexes">The indexes.</param>
        /// <param name="verified">What the data frame passes when some of its columns have no
        /// index; the union of the keys does not depend on it.</param>
        /// <param name="headers">On return, the positions, one array for each index.</param>
        public static Index<T> Union(IList<Index<T>> indexes, bool verified, out List<int[]> headers)
        {
            ArgumentCheck.NotNull(indexes, "indexes");
            var union = indexes[0];
            for (int i = 1; i < indexes.Count; i++)
                union = Collections.Index.Union(union, indexes[i]);
            headers = new List<int[]>(indexes.Count);
            foreach (var index in indexes)
                headers.Add(ReferenceEquals(index, union) ? null : index.Lookup(union));
            return union;
        }
    }

    internal sealed partial class IndexerTier2<T1, T2>
    {
        public override int Depth
        {
            get { return 2; }
        }

        public override object this[int index, int level]
        {
            get
            {
                var key = GetValue(index);
                switch (level)
                {
                    case 0: return key.Item1;
                    case 1: return key.Item2;
                    default: throw new ArgumentOutOfRangeException("level");
                }
            }
        }

        /// <summary>
        /// Creates the index of the pairs (level1[i], level2[i]) with the rows grouped by their
        /// first-level key (the groups in the order their keys first occur, rows of one group
        /// keeping their order); <paramref name="indexes"/>[k] is the row that comes k-th.
        /// </summary>
        public static Index<Tuple<T1, T2>> Create(IList<T1> level1, IList<T2> level2, out int[] indexes)
        {
            indexes = IndexerTier.GroupedOrder(level1);
            var keys1 = new T1[indexes.Length];
            var keys2 = new T2[indexes.Length];
            for (int k = 0; k < indexes.Length; k++)
            {
                keys1[k] = level1[indexes[k]];
                keys2[k] = level2[indexes[k]];
            }
            return new IndexerTier2<T1, T2>(keys1, keys2);
        }
    }

    internal sealed partial class IndexerTier3<T1, T2, T3>
    {
        public override int Depth
        {
            get { return 3; }
        }

        public override object this[int index, int level]
        {
            get
            {
                var key = GetValue(index);
                switch (level)
                {
                    case 0: return key.Item1;
                    case 1: return key.Item2;
                    case 2: return key.Item3;
                    default: throw new ArgumentOutOfRangeException("level");
                }
            }
        }

        /// <summary>
        /// Creates the index of the triples with the rows grouped by their first-level key (see
        /// <see cref="IndexerTier2{T1, T2}.Create"/>).
        /// </summary>
        public static Index<Tuple<T1, T2, T3>> Create(IList<T1> level1, IList<T2> level2, IList<T3> level3, out int[] indexes)
        {
            indexes = IndexerTier.GroupedOrder(level1);
            var keys1 = new T1[indexes.Length];
            var keys2 = new T2[indexes.Length];
            var keys3 = new T3[indexes.Length];
            for (int k = 0; k < indexes.Length; k++)
            {
                keys1[k] = level1[indexes[k]];
                keys2[k] = level2[indexes[k]];
                keys3[k] = level3[indexes[k]];
            }
            return new IndexerTier3<T1, T2, T3>(keys1, keys2, keys3);
        }
    }

    internal static partial class IndexerTier
    {
        /// <summary>
        /// Returns the rows grouped by key, the groups in the order their keys first occur and
        /// the rows of one group in their order: element k is the row that comes k-th.
        /// </summary>
        public static int[] GroupedOrder<T>(IList<T> keys)
        {
            var values = new T[keys.Count];
            keys.CopyTo(values, 0);
            var index = new SmallIndex<T>(values, false, true);
            var position = IndexerTier.GroupPermutation(index, values);
            var order = new int[position.Length];
            for (int i = 0; i < position.Length; i++)
                order[position[i]] = i;
            return order;
        }
    }
}
