using System;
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
        /// The pattern with room for <paramref name="columnCounts"/>[c] elements in column c, in
        /// one array; the row indexes are still to be filled.
        /// </summary>
        public static CompressedColumnPattern FromColumnCounts(int[] columnCounts)
        {
            int n = columnCounts.Length;
            var pointerB = new int[n + 1];
            var pointerE = new int[n];
            for (int c = 0; c < n; c++)
            {
                pointerE[c] = pointerB[c] + columnCounts[c];
                pointerB[c + 1] = pointerE[c];
            }
            return new CompressedColumnPattern(pointerB, pointerE, new int[pointerB[n]]);
        }

        /// <summary>
        /// The pattern of the transpose of the <paramref name="rowCount"/> by
        /// <paramref name="columnCount"/> matrix with this pattern.
        /// </summary>
        public CompressedColumnPattern dpj(int rowCount, int columnCount)
        {
            var counts = new int[rowCount];
            for (int c = 0; c < columnCount; c++)
                for (int p = pointerB[c]; p < pointerE[c]; p++)
                    counts[rowIndexes[p]]++;
            var result = FromColumnCounts(counts);
            var next = (int[])result.PointerB.Clone();
            for (int c = 0; c < columnCount; c++)
                for (int p = pointerB[c]; p < pointerE[c]; p++)
                    result.RowIndexes[next[rowIndexes[p]]++] = c;
            return result;
        }

        /// <summary>
        /// The upper triangle of P A Pᵀ for the symmetric matrix of order <paramref name="n"/> whose
        /// upper triangle has this pattern; <paramref name="inverse"/> gives the new position of
        /// each row and column. Elements below the diagonal are skipped.
        /// </summary>
        public CompressedColumnPattern dpk(int n, Permutation inverse)
        {
            var counts = new int[n];
            for (int c = 0; c < n; c++)
                for (int p = pointerB[c]; p < pointerE[c]; p++)
                {
                    int r = rowIndexes[p];
                    if (r > c) continue;
                    counts[Math.Max(inverse[r], inverse[c])]++;
                }
            var result = FromColumnCounts(counts);
            var next = (int[])result.PointerB.Clone();
            for (int c = 0; c < n; c++)
                for (int p = pointerB[c]; p < pointerE[c]; p++)
                {
                    int r = rowIndexes[p];
                    if (r > c) continue;
                    int r2 = inverse[r], c2 = inverse[c];
                    result.RowIndexes[next[Math.Max(r2, c2)]++] = Math.Min(r2, c2);
                }
            return result;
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
