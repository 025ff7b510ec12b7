namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// The positions of the stored elements of a sparse matrix in compressed column form: column
    /// c's row indexes are RowIndexes[PointerB[c]] up to, not including, RowIndexes[PointerE[c]].
    /// The arrays are shared, not copied.
    /// </summary>
    internal sealed class CompressedColumnPattern
    {
        private readonly int[] pointerB;
        private readonly int[] pointerE;
        private readonly int[] rowIndexes;

        public CompressedColumnPattern(int[] pointerB, int[] pointerE, int[] rowIndexes)
        {
            this.pointerB = pointerB;
            this.pointerE = pointerE;
            this.rowIndexes = rowIndexes;
        }

        /// <summary>The start of each column in <see cref="RowIndexes"/>.</summary>
        public int[] PointerB
        {
            get { return pointerB; }
        }

        /// <summary>The end (exclusive) of each column in <see cref="RowIndexes"/>.</summary>
        public int[] PointerE
        {
            get { return pointerE; }
        }

        /// <summary>The row index of each stored element.</summary>
        public int[] RowIndexes
        {
            get { return rowIndexes; }
        }

        /// <summary>
        /// The number of stored elements in the first <paramref name="columnCount"/> columns.
        /// </summary>
        public int GetNonzeroCount(int columnCount)
        {
            int count = 0;
            for (int column = 0; column < columnCount; column++)
                count += pointerE[column] - pointerB[column];
            return count;
        }
    }

    /// <summary>
    /// The stored elements of a sparse matrix in compressed column form: the pattern, and the
    /// value of each stored element in the same order. Both are shared, not copied.
    /// </summary>
    internal sealed class CompressedColumnData<T>
    {
        private readonly CompressedColumnPattern pattern;
        private readonly T[] values;

        public CompressedColumnData(CompressedColumnPattern pattern, T[] values)
        {
            this.pattern = pattern;
            this.values = values;
        }

        public CompressedColumnPattern Pattern
        {
            get { return pattern; }
        }

        public T[] Values
        {
            get { return values; }
        }
    }
}
