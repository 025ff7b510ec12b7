/*
 * Stores a table's columns in one Matrix<T> and exposes each column as an IVector. Operations that
 * keep a single element type T return a new ImplMatrix over a new or sub-matrix. SelectRows with a
 * step other than one, ApplyToVectors, AppendColumn and SetColumn with a non-Vector<T> column
 * switch to ColumnListStorage, which holds separate column vectors. SetColumn with a matching
 * column writes into the current matrix and returns the same instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.Implementation;
namespace Extreme
{
    /// <summary>
    /// Provides an implementation of a table using a matrix as its
    /// storage mechanism.
    /// </summary>
    internal class ImplMatrix<T> : Impl, IEnumerable<IVector>
    {
        /// <summary>
        /// The wrapped matrix; Copy and CastInto hand out this same instance rather than a clone.
        /// </summary>
        Matrix<T> m;
        public ImplMatrix(Matrix<T> matrix)
        {
            this.m = matrix;
        }
        #region Indexer
        public IVector this[int index]
        {
            get { return m.Columns[index]; }
        }
        #endregion
        #region Impl implementation
        public Impl SetColumn(IVector column, int index)
        {
            var cc = column as Vector<T>;
            // A column that is not a Vector<T> cannot be written into the matrix, so the table is
            // rebuilt as a column list and the set is delegated to it.
            if (ReferenceEquals(cc, null)) {
                var impl = new ColumnListStorage(
                    VectorSequences.AsVectors<T>(m.Columns));
                return impl.SetColumn(column, index);
            }
            else {
                cc.CopyTo(m.Columns[index]);
                return this;
            }
        }
        public Impl Copy()
        {
            // Returns a new wrapper around the same matrix instance.
            return new ImplMatrix<T>(m);
        }
        public Matrix<TResult> CastInto<TResult>()
        {
            // The double cast through object is needed because the compiler cannot relate
            // Matrix<T> to Matrix<TResult> even when the runtime types match.
            if (typeof(TResult) == typeof(T))
                return (Matrix<TResult>)(object)m;
            else
                return ConvertInto<TResult>();
        }
        public Matrix<TResult> ConvertInto<TResult>()
        {
            if (typeof(TResult) == typeof(T))
                return (Matrix<TResult>)(object)m.Clone();
            // Converts column by column into a new dense matrix of the same shape through
            // As<TResult>.
            DenseMatrix<TResult> result = Matrix<TResult>.Create(m.RowCount, m.ColumnCount);
            for (int iCol = 0; iCol < result.ColumnCount; iCol++)
                m.Columns[iCol].As<TResult>().CopyTo(result.GetColumn(iCol));
            return result;
        }
        public Impl SelectRows(int startIndex, int endIndex, int step)
        {
            // A strided row selection cannot be expressed as one submatrix, so each column is cut
            // separately into a column list.
            if (step != 1)
                return ApplyToVectors(v => v.As<T>().GetSubvector(startIndex, endIndex, step));
            // The row bounds are passed like the column bounds 0 and ColumnCount - 1, so both
            // endIndex and startIndex rows are included.
            return new ImplMatrix<T>(
                m.GetSubmatrix(startIndex, endIndex, 0, m.ColumnCount - 1));
        }
        public Impl SelectRows(int[] indices)
        {
            // The loop variable iCol counts output rows: row indices[iCol] of the source becomes
            // row iCol of the result, and repeated indices give repeated rows.
            var storage = Matrix<T>.Create(indices.Length, m.ColumnCount);
            var m2 = m as DenseMatrix<T>;
            if (ReferenceEquals(m2, null)) {
                for (int iCol = 0; iCol < indices.Length; iCol++) {
                    m.Rows[indices[iCol]].CopyTo(storage.Rows[iCol]);
                }
            }
            else {
                var resultData = storage.Storage;
                var matrixData = m2.Storage;
                // For the dense path each row copy moves ColumnCount elements between the row
                // views of the two storages.
                int vectorLength = ColumnCount;
                var ops = CoreImplementations<T>.LinearAlgebra;
                for (int iCol = 0; iCol < indices.Length; iCol++) {
                    ops.Copy(vectorLength, matrixData.Row(indices[iCol]),
                        resultData.Row(iCol));
                }
            }
            return new ImplMatrix<T>(storage);
        }
        public Vector<TResult> GetRow<TResult>(int index)
        {
            return m.GetRow(index).As<TResult>();
        }
        public int ColumnCount
        {
            get
            {
                return m.ColumnCount;
            }
        }
        public Impl AppendColumn(IVector column)
        {
            // The new column may hold a different element type, so the result is a column list
            // rather than a matrix.
            var columns = new IVector[m.ColumnCount + 1];
            for (int i = 0; i < m.ColumnCount; i++)
                columns[i] = m.Columns[i];
            columns[columns.Length - 1] = column;
            return new ColumnListStorage(columns);
        }
        public Impl RemoveColumn(int index)
        {
            // Copies the columns before index into place and shifts those after it one slot left
            // into a matrix one column narrower.
            var storage = Matrix<T>.Create(
                m.RowCount, m.ColumnCount - 1);
            for (int i = 0; i < index; i++)
                m.Columns[i].CopyTo(storage.Columns[i]);
            for (int i = index + 1; i < m.ColumnCount; i++)
                m.Columns[i].CopyTo(storage.Columns[i - 1]);
            return new ImplMatrix<T>(storage);
        }
        public Type GetItemType()
        {
            return typeof(T);
        }
        public Impl ToColumnwiseFrame()
        {
            return this;
        }
        public Impl ApplyToVectors(Func<IVector, IVector> f)
        {
            return new ColumnListStorage(VectorSequences.AsVectors<T>(m.Columns).Select(f));
        }
        public IEnumerator<IVector> GetEnumerator()
        {
            return VectorSequences.AsVectors<T>(m.Columns).GetEnumerator();
        }
        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
        public Impl SetLabels<TLabel>(IIndex index, Index<TLabel> names)
        {
            // Assigns the shared row index and the name at the same position in names to each
            // column, in column order.
            for (int i = 0; i < ColumnCount; i++) {
                IVector column = this[i];
                column.Index = index;
                column.Name = new ObjectAsName<TLabel>(names[i]);
            }
            return this;
        }
        #endregion
    }
}
