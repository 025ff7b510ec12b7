namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// A grouping of the positions of two key vectors into the cells of a table: one row for
    /// each different row key, one column for each different column key. The cells are in
    /// column-major order: cell r + c * (number of rows) holds the positions with row key r and
    /// column key c.
    /// </summary>
    public sealed class Pivot<R, C> : IGrouping
    {
        private readonly Index<R> rowIndex;
        private readonly Index<C> columnIndex;
        private readonly Grouping<Tuple<R, C>> cells;

        internal Pivot(IList<R> rowKeys, IList<C> columnKeys)
        {
            ArgumentCheck.NotNull(rowKeys, "rowKeys");
            ArgumentCheck.NotNull(columnKeys, "columnKeys");
            if (rowKeys.Count != columnKeys.Count)
                throw new ArgumentException("The key vectors must have the same length.", "columnKeys");
            rowIndex = Grouping.Group(rowKeys).Index;
            columnIndex = Grouping.Group(columnKeys).Index;
            int rowCount = rowIndex.Length;
            int cellCount = rowCount * columnIndex.Length;
            var cellRows = new R[cellCount];
            var cellColumns = new C[cellCount];
            for (int k = 0; k < cellCount; k++)
            {
                cellRows[k] = rowIndex[k % rowCount];
                cellColumns[k] = columnIndex[k / rowCount];
            }
            var levels = new int[rowKeys.Count];
            for (int i = 0; i < levels.Length; i++)
                levels[i] = rowIndex.Lookup(rowKeys[i]) + rowCount * columnIndex.Lookup(columnKeys[i]);
            cells = new Grouping<Tuple<R, C>>(new IndexerTier2<R, C>(cellRows, cellColumns), levels);
        }

        /// <summary>Gets the keys of the rows.</summary>
        public Index<R> RowIndex
        {
            get { return rowIndex; }
        }

        /// <summary>Gets the keys of the columns.</summary>
        public Index<C> ColumnIndex
        {
            get { return columnIndex; }
        }

        /// <summary>Gets the number of cells.</summary>
        public int Count
        {
            get { return cells.Count; }
        }

        /// <summary>Gets the (row key, column key) pairs of the cells, in cell order.</summary>
        public IIndex Index
        {
            get { return cells.Index; }
        }

        public Vector<U> AggregateInto<T, U>(Vector<T> values, Aggregator<T, U> aggregator, Vector<U> result)
        {
            return cells.AggregateInto(values, aggregator, result);
        }

        public Vector<U> AggregateInto<T, U>(Vector<T> values1, Vector<T> values2, Aggregator2<T, U> aggregator, Vector<U> result)
        {
            return cells.AggregateInto(values1, values2, aggregator, result);
        }
    }

    public static partial class Grouping
    {
        /// <summary>
        /// Groups the positions of two key vectors into the cells of a table (see
        /// <see cref="Pivot{R, C}"/>).
        /// </summary>
        public static Pivot<R, C> Pivot<R, C>(IList<R> rowKeys, IList<C> columnKeys)
        {
            return new Pivot<R, C>(rowKeys, columnKeys);
        }

        /// <summary>
        /// Groups the positions of a two-level index by the first level of its keys, the
        /// groups in the order their keys first occur, or in sorted order when
        /// <paramref name="sorted"/> is <see langword="true"/>.
        /// </summary>
        public static Grouping<T1> Create<T1, T2>(Index<Tuple<T1, T2>> index, bool sorted)
        {
            ArgumentCheck.NotNull(index, "index");
            var keys = new T1[index.Length];
            for (int i = 0; i < keys.Length; i++)
                keys[i] = index[i].Item1;
            return Group(keys, sorted);
        }

        /// <summary>
        /// Groups the positions of a three-level index by the first two levels of its keys (see
        /// <see cref="Create{T1, T2}"/>).
        /// </summary>
        public static Grouping<Tuple<T1, T2>> Create<T1, T2, T3>(Index<Tuple<T1, T2, T3>> index, bool sorted)
        {
            ArgumentCheck.NotNull(index, "index");
            var keys = new Tuple<T1, T2>[index.Length];
            for (int i = 0; i < keys.Length; i++)
                keys[i] = new Tuple<T1, T2>(index[i].Item1, index[i].Item2);
            return Group(keys, sorted);
        }

        private static Grouping<T> Group<T>(T[] keys, bool sorted)
        {
            if (!sorted)
                return Group(keys);
            var distinct = new SmallIndex<T>(keys, false, true);
            var sortedKeys = new T[distinct.Length];
            distinct.CopyTo(sortedKeys, 0);
            Array.Sort(sortedKeys, Extreme.Mathematics.ElementType<T>.Comparer);
            var index = new SmallIndex<T>(sortedKeys, false, false);
            var levels = new int[keys.Length];
            for (int i = 0; i < levels.Length; i++)
                levels[i] = index.Lookup(keys[i]);
            return new Grouping<T>(index, levels);
        }
    }
}
