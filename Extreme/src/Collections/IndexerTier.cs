namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// A two-level index: its keys are the pairs (level1[i], level2[i]).
    /// </summary>
    internal sealed partial class IndexerTier2<T1, T2> : Index<Tuple<T1, T2>>
    {
        private readonly Index<Tuple<T1, T2>> keys;

        public IndexerTier2(IList<T1> level1, IList<T2> level2)
            : this(new SmallIndex<Tuple<T1, T2>>(IndexerTier.Zip(level1, level2, (a, b) => new Tuple<T1, T2>(a, b)), false))
        {
        }

        private IndexerTier2(Index<Tuple<T1, T2>> keys)
            : base(keys.Length)
        {
            this.keys = keys;
        }

        /// <summary>
        /// Creates the index of the different pairs (level1[i], level2[i]), in the order they
        /// first occur, and the permutation that groups the rows: <paramref name="permutation"/>[k]
        /// is the position of row k when the rows are ordered by their pair's position in the
        /// index, rows of one pair keeping their order.
        /// </summary>
        public static Index<Tuple<T1, T2>> CreateGrouped(IList<T1> level1, IList<T2> level2, out int[] permutation)
        {
            var rows = IndexerTier.Zip(level1, level2, (a, b) => new Tuple<T1, T2>(a, b));
            var index = new IndexerTier2<T1, T2>(new SmallIndex<Tuple<T1, T2>>(rows, false));
            permutation = IndexerTier.GroupPermutation(index, rows);
            return index;
        }

        public override Tuple<T1, T2> GetValue(int index)
        {
            return keys.GetValue(index);
        }

        public override bool TryLookup(Tuple<T1, T2> key, out int index)
        {
            return keys.TryLookup(key, out index);
        }
    }

    /// <summary>
    /// A three-level index: its keys are the triples (level1[i], level2[i], level3[i]).
    /// </summary>
    internal sealed partial class IndexerTier3<T1, T2, T3> : Index<Tuple<T1, T2, T3>>
    {
        private readonly Index<Tuple<T1, T2, T3>> keys;

        public IndexerTier3(IList<T1> level1, IList<T2> level2, IList<T3> level3)
            : this(new SmallIndex<Tuple<T1, T2, T3>>(IndexerTier.Zip3(level1, level2, level3), false))
        {
        }

        private IndexerTier3(Index<Tuple<T1, T2, T3>> keys)
            : base(keys.Length)
        {
            this.keys = keys;
        }

        /// <summary>
        /// Creates the index of the different triples, in the order they first occur, and the
        /// permutation that groups the rows (see <see cref="IndexerTier2{T1,T2}.CreateGrouped"/>).
        /// </summary>
        public static Index<Tuple<T1, T2, T3>> CreateGrouped(IList<T1> level1, IList<T2> level2,
            IList<T3> level3, out int[] permutation)
        {
            var rows = IndexerTier.Zip3(level1, level2, level3);
            var index = new IndexerTier3<T1, T2, T3>(new SmallIndex<Tuple<T1, T2, T3>>(rows, false));
            permutation = IndexerTier.GroupPermutation(index, rows);
            return index;
        }

        public override Tuple<T1, T2, T3> GetValue(int index)
        {
            return keys.GetValue(index);
        }

        public override bool TryLookup(Tuple<T1, T2, T3> key, out int index)
        {
            return keys.TryLookup(key, out index);
        }
    }

    internal static partial class IndexerTier
    {
        public static R[] Zip<T1, T2, R>(IList<T1> level1, IList<T2> level2, Func<T1, T2, R> f)
        {
            ArgumentCheck.NotNull(level1, "level1");
            ArgumentCheck.NotNull(level2, "level2");
            if (level1.Count != level2.Count)
                throw new ArgumentException("The levels must have the same length.", "level2");
            var result = new R[level1.Count];
            for (int i = 0; i < result.Length; i++)
                result[i] = f(level1[i], level2[i]);
            return result;
        }

        public static Tuple<T1, T2, T3>[] Zip3<T1, T2, T3>(IList<T1> level1, IList<T2> level2, IList<T3> level3)
        {
            var pairs = Zip(level1, level2, (a, b) => new Tuple<T1, T2>(a, b));
            return Zip(pairs, level3, (p, c) => new Tuple<T1, T2, T3>(p.Item1, p.Item2, c));
        }

        public static int[] GroupPermutation<T>(Index<T> index, T[] rows)
        {
            // Count the rows of each group, then give each row the next place in its group.
            var start = new int[index.Length + 1];
            var group = new int[rows.Length];
            for (int i = 0; i < rows.Length; i++)
            {
                group[i] = index.Lookup(rows[i]);
                start[group[i] + 1]++;
            }
            for (int g = 0; g < index.Length; g++)
                start[g + 1] += start[g];
            var permutation = new int[rows.Length];
            for (int i = 0; i < rows.Length; i++)
                permutation[i] = start[group[i]]++;
            return permutation;
        }
    }
}
