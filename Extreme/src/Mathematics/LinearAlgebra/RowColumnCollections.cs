using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The rows of a real matrix as vectors.
    /// </summary>
    public struct RowCollection : IEnumerable<Vector>
    {
        private readonly Matrix matrix;

        internal RowCollection(Matrix matrix)
        {
            this.matrix = matrix;
        }

        public int Count
        {
            get { return matrix.RowCount; }
        }

        /// <summary>
        /// The row with the given index; setting it copies the vector into the row.
        /// </summary>
        public Vector this[int index]
        {
            get
            {
                ArgumentCheck.InRange(index, 0, matrix.RowCount, "index");
                return matrix.GetRow(index);
            }
            set
            {
                ArgumentCheck.InRange(index, 0, matrix.RowCount, "index");
                ArgumentCheck.NotNull(value, "value");
                if (value.Length != matrix.ColumnCount)
                    ThrowHelper.ThrowDimensionMismatch("value");
                for (int j = 0; j < value.Length; j++)
                    matrix.SetValue(value.GetValue(j), index, j);
            }
        }

        public IEnumerator<Vector> GetEnumerator()
        {
            for (int i = 0; i < matrix.RowCount; i++)
                yield return matrix.GetRow(i);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// The columns of a real matrix as vectors.
    /// </summary>
    public struct ColumnCollection : IEnumerable<Vector>
    {
        private readonly Matrix matrix;

        internal ColumnCollection(Matrix matrix)
        {
            this.matrix = matrix;
        }

        public int Count
        {
            get { return matrix.ColumnCount; }
        }

        /// <summary>
        /// The column with the given index; setting it copies the vector into the column.
        /// </summary>
        public Vector this[int index]
        {
            get
            {
                ArgumentCheck.InRange(index, 0, matrix.ColumnCount, "index");
                return matrix.GetColumn(index);
            }
            set
            {
                ArgumentCheck.InRange(index, 0, matrix.ColumnCount, "index");
                ArgumentCheck.NotNull(value, "value");
                if (value.Length != matrix.RowCount)
                    ThrowHelper.ThrowDimensionMismatch("value");
                for (int i = 0; i < value.Length; i++)
                    matrix.SetValue(value.GetValue(i), i, index);
            }
        }

        public IEnumerator<Vector> GetEnumerator()
        {
            for (int j = 0; j < matrix.ColumnCount; j++)
                yield return matrix.GetColumn(j);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>
    /// An element of a real matrix that may be nonzero, with its position.
    /// </summary>
    public struct RowColumnValueTriplet
    {
        public readonly int Row;

        public readonly int Column;

        public readonly double Value;

        public RowColumnValueTriplet(int row, int column, double value)
        {
            Row = row;
            Column = column;
            Value = value;
        }
    }
}
