using System;

namespace Extreme.Mathematics.LinearAlgebra
{
    public sealed partial class SparseCompressedColumnMatrix
    {
        /// <summary>
        /// Prepares an empty matrix for writing its entries column by column with
        /// <see cref="SetValueAtFilling"/>.
        /// </summary>
        internal void BeginFill()
        {
            data.InitializeWriting();
        }

        /// <summary>
        /// Writes an entry while filling: columns in non-decreasing order, rows ascending within a column.
        /// </summary>
        internal void SetValueAtFilling(double value, int row, int column)
        {
            data.WriteValue(value, row, column);
            nonzeroCount = data.NonzeroCount;
        }

        /// <summary>
        /// Adds a column at the right with the entries of <paramref name="column"/>.
        /// </summary>
        internal void AppendColumn(Vector column)
        {
            if (column.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "column", DimensionType.Row);
            ((Extreme.Mathematics.Generic.LinearAlgebra.IResizableMatrix<double>)data).AppendColumn();
            columnCount++;
            foreach (IndexValuePair entry in column.NonzeroComponents)
                data.InsertEntry(entry.Value, entry.Index, columnCount - 1);
            nonzeroCount = data.NonzeroCount;
        }

        /// <summary>
        /// The number of stored entries in each row.
        /// </summary>
        internal int[] GetRowCounts()
        {
            return data.GetRowCounts();
        }

        /// <summary>
        /// A whole column is returned as a sparse vector of its stored entries; other parts of a
        /// column as the base class gives them.
        /// </summary>
        public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");
            if (startRow != 0 || endRow != RowCount - 1 || rowStride != 1)
                return base.GetColumn(column, startRow, endRow, rowStride, intent);
            var storage = data.GetStorage();
            int start = storage.Pattern.PointerB[column];
            int count = storage.Pattern.PointerE[column] - start;
            double[] values = new double[count];
            int[] rows = new int[count];
            Array.Copy(storage.Values, start, values, 0, count);
            Array.Copy(storage.Pattern.RowIndexes, start, rows, 0, count);
            return new SparseVector(RowCount, values, rows);
        }
    }
}
