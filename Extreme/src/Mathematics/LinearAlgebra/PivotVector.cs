using System;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The row interchanges of a pivoted factorization as LAPACK returns them: in step i, row i
    /// was interchanged with row Pivots[i] - 1 (one-based entries).
    /// </summary>
    internal sealed class PivotVector
    {
        private readonly int length;
        private readonly int[] pivots;

        /// <param name="length">The number of rows that the interchanges act on.</param>
        /// <param name="pivots">The array that receives the interchanges.</param>
        public PivotVector(int length, int[] pivots)
        {
            this.length = length;
            this.pivots = pivots;
        }

        public int[] Pivots
        {
            get { return pivots; }
        }

        /// <summary>The same array as <see cref="Pivots"/>.</summary>
        public int[] O
        {
            get { return pivots; }
        }

        /// <summary>The same array as <see cref="Pivots"/>.</summary>
        public int[] Storage
        {
            get { return pivots; }
        }

        /// <summary>
        /// The permutation that the interchanges make, in order: applied to a vector it gives the
        /// vector with the same interchanges done.
        /// </summary>
        public Permutation ToPermutation()
        {
            // source[i] is the original index of the row that ends up at i.
            var source = new int[length];
            for (int i = 0; i < length; i++)
                source[i] = i;
            for (int i = 0; i < pivots.Length; i++)
            {
                int j = pivots[i] - 1;
                int t = source[i];
                source[i] = source[j];
                source[j] = t;
            }
            return Permutation.FromColumnPivots(source);
        }
    }
}
