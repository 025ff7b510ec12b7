namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    ///   Represents a (joined) map between two sets.
    /// </summary>
    /// <remarks>
    ///   The set objects are represented by their <see cref="Index{T}"/>es.
    /// </remarks>
    internal class JoinTable<T>
    {
        private Index<T> index;

        /// <summary>
        ///   Returns the index.
        /// </summary>
        public Index<T> Index
        {
            get { return this.index; }
        }

        private int[] leftMap;

        /// <summary>
        ///   Returns the left map.
        /// </summary>
        public int[] LeftMap
        {
            get { return this.leftMap; }
        }

        private int[] rightMap;

        /// <summary>
        ///   Returns the right map.
        /// </summary>
        public int[] RightMap
        {
            get { return this.rightMap; }
        }

        private JoinType joinType;

        /// <summary>
        ///   Returns the join type.
        /// </summary>
        public JoinType JoinType
        {
            get { return this.joinType; }
        }

        private JoinTable(JoinType joinType)
        {
            this.joinType = joinType;
        }

        public static JoinTable<T> Create(IList<T> left, IList<T> right, JoinType joinType)
        {
            switch (joinType)
            {
                case JoinType.Left:
                    return JoinTable<T>.Left(left, right);
                case JoinType.Right:
                    return JoinTable<T>.Right(left, right);
                case JoinType.Inner:
                    return JoinTable<T>.Inner(left, right);
                case JoinType.Outer:
                    return JoinTable<T>.Outer(left, right);
                default:
                    throw new ArgumentOutOfRangeException("joinType");
            }
        }

        /// <summary>
        /// Creates a Left Join table.
        /// </summary>
        /// <param name="left">The left array being joined.</param>
        /// <param name="right">The right array being joined.</param>
        /// <returns>A <see cref="JoinTable&lt;IComparable&gt;"/>.</returns>
        public static JoinTable<T> Left(IList<T> left, IList<T> right)
        {
            var joinTable = new JoinTable<T>(JoinType.Left);
            // The second argument of Index.Create is not read, so the left list becomes an index
            // with no key check. When left is already an Index, that object itself is used.
            var leftIndex = Extreme.Collections.Index.Create(left, true);

            // The left map is null when left has no repeated keys, meaning position equals row.
            // Otherwise it maps every left row to its index position.
            joinTable.leftMap = leftIndex.Length == left.Count ?
                null : leftIndex.Lookup(left);
            
            var rightMap = new int[leftIndex.Length];
            for (int i = 0; i < rightMap.Length; i++)
                rightMap[i] = -1;
            for (int i = 0; i < right.Count; i++)
            {
                // Only positions of left keys get a right row. When right repeats a key, its last
                // row wins, and right-only keys are dropped.
                var position = leftIndex.Lookup(right[i]);
                if (position >= 0)
                    rightMap[position] = i;
            }
            joinTable.rightMap = rightMap;
            joinTable.index = leftIndex;

            return joinTable;
        }

        /// <summary>
        /// Creates a Right Join table.
        /// </summary>
        /// <param name="left">The left array being joined.</param>
        /// <param name="right">The right array being joined.</param>
        /// <returns>A <see cref="JoinTable&lt;IComparable&gt;"/>.</returns>
        public static JoinTable<T> Right(IList<T> left, IList<T> right)
        {
            // This mirrors Left with the sides swapped. The result index is built from right's
            // keys.
            var joinTable = new JoinTable<T>(JoinType.Right);

            var rightIndex = Extreme.Collections.Index.Create(right, true);
            joinTable.rightMap = rightIndex.Length == right.Count ?
                null : rightIndex.Lookup(right);

            var leftMap = new int[rightIndex.Length];
            for (int i = 0; i < leftMap.Length; i++)
                leftMap[i] = -1;
            for (int i = 0; i < left.Count; i++)
            {
                var position = rightIndex.Lookup(left[i]);
                // When left repeats a key, its last row wins.
                if (position >= 0)
                    leftMap[position] = i;
            }
            joinTable.leftMap = leftMap;
            joinTable.index = rightIndex;

            return joinTable;
        }

        /// <summary>
        /// Creates an OUTER join table.
        /// </summary>
        /// <param name="left">Left array being joined.</param>
        /// <param name="right">Right array being joined.</param>
        /// <returns>A <see cref="JoinTable&lt;IComparable&gt;"/>.</returns>
        public static JoinTable<T> Outer(IList<T> left, IList<T> right)
        {
            var joinTable = new JoinTable<T>(JoinType.Outer);

            // Both lists feed one lookup, so the union index holds left's keys first and then keys
            // found only in right. The bool arguments say whether missing values are left out.
            var indexer = new ExactIndex<T>();
            indexer.CreateIndexes(left, false);
            indexer.CreateIndexes(right, true);
            joinTable.index = indexer.GetCompactRepresentation(true);
            // As in Left and Right, each map gives for every result row its row on that side, -1
            // where that side lacks the key.
            joinTable.leftMap = Extreme.Collections.Index.Create(left).Lookup(joinTable.index);
            joinTable.rightMap = Extreme.Collections.Index.Create(right).Lookup(joinTable.index);

            return joinTable;
        }

        /// <summary>
        /// Creates an INNER join table.
        /// </summary>
        /// <param name="left">Left array being joined.</param>
        /// <param name="right">Right array being joined.</param>
        /// <returns>A <see cref="JoinTable&lt;IComparable&gt;"/>.</returns>
        public static JoinTable<T> Inner(IList<T> left, IList<T> right)
        {
            var joinTable = new JoinTable<T>(JoinType.Inner);

            // Left keys are looked up without being copied when left is already an index.
            var leftIndex = left as Index<T> ??
                Extreme.Collections.Index.Create(left);
            var count1 = right.Count;
            var indexer = new ExactIndex<T>();

            for (int i = 0; i < count1; i++)
            {
                var v = right[i];
                var k = leftIndex.Lookup(v);

                // Right keys that are also in left get a slot in the new index, in right's order.
                if (k >= 0)
                    indexer.Lookup(v, false);
            }

            var newIndex = indexer.GetCompactRepresentation(true);
            // As in Left and Right, each map gives for every result row its row on that side.
            joinTable.leftMap = leftIndex.Lookup(newIndex);
            joinTable.rightMap = Extreme.Collections.Index.Create(right).Lookup(newIndex);
            joinTable.index = newIndex;

            return joinTable;
        }
    }
}
