using System.Collections.Generic;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class SparseCompressedColumnMatrix<T>
    {
        /// <summary>
        /// The stored elements with their positions, column by column and, within a column, in
        /// the order they are stored.
        /// </summary>
        private IEnumerable<RowColumnValueTriplet<T>> EnumerateNonzeroComponents()
        {
            for (int column = 0; column < ColumnCount; column++)
                for (int k = pointerB[column]; k < pointerE[column]; k++)
                    yield return new RowColumnValueTriplet<T>(rows[k], column, values[k]);
        }
    }
}
