/*
 * Holds a complex matrix whose upper columns mirror the lower ones, storing only columns 0 through
 * HalfColumns. Each element in a higher column is read as the conjugate of a stored element
 * reflected in both row and column. Reads and writes at mirrored positions go to that partner, and
 * the in-place operations touch only the stored columns, so the mirrored half follows them.
 * FillConjugateColumns applies the same reflection to fill a full-width array.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics.Generic.LinearAlgebra;


namespace Extreme.Mathematics.Generic.SignalProcessing
{
    public sealed class ComplexConjugateSignalMatrix<T> : Matrix<Complex<T>>
    {
        /// <summary>
        /// Takes the stored half from the given dense matrix's storage, which needs RowCount rows
        /// and at least HalfColumns + 1 columns.
        /// </summary>
        internal ComplexConjugateSignalMatrix(
            int rowCount, int columnCount, DenseMatrix<Complex<T>> values)
            : base(rowCount, columnCount, ArrayAttributes.Default)
        {
            this.HalfColumns = columnCount / 2;
            storage = values.Storage;
        }

        #region Fields

        private Array2D<Complex<T>> storage;

        /// <summary>
        /// Index of the last stored column, ColumnCount / 2; 6 columns give 3 and 5 columns give 2,
        /// so the storage is 4 or 3 columns wide.
        /// </summary>
        private int HalfColumns;

        #endregion

        public ComplexConjugateSignalMatrix(int rowCount, int columnCount)
            : base(rowCount, columnCount, ArrayAttributes.HasWriteIndexChecking)
        {
            this.HalfColumns = columnCount / 2;
            storage = new Array2D<Complex<T>>(rowCount, HalfColumns + 1);
        }

        internal Array2D<Complex<T>> Storage
        {
            get { return storage; }
            set { storage = value; }
        }

        public override Complex<T> GetValue(int row, int column)
        {
            // A higher column c at row r reads the conjugate of column ColumnCount - c at row
            // RowCount - r, but row 0 pairs with itself because RowCount - 0 is outside the
            // storage. In a 4 by 6 matrix, (1, 5) reads conj(storage[3, 1]) and (0, 4) reads
            // conj(storage[0, 2]).
            if (column <= HalfColumns)
            {
                return storage[row, column];
            }
            if (row == 0)
            {
                return Operations<Complex<T>>.Conjugate(storage[0, ColumnCount - column]);
            }
            return Operations<Complex<T>>.Conjugate(storage[RowCount - row, ColumnCount - column]);
        }

        /// <summary>
        /// Fills the columns above HalfColumns of a ColumnCount-wide array from that array's own
        /// lower columns, so those lower columns must already hold their values.
        /// </summary>
        internal void FillConjugateColumns(Array2D<Complex<T>> array)
        {
            for (int column = HalfColumns + 1; column < ColumnCount; column++)
            {
                array[0, column] = Operations<Complex<T>>.Conjugate(array[0, ColumnCount - column]);
                for (int row = 1; row < RowCount; row++)
                {
                    array[row, column] = Operations<Complex<T>>.Conjugate(array[RowCount - row, ColumnCount - column]);
                }
            }
        }

        public override void SetValue(Complex<T> value, int row, int column)
        {
            if (column <= HalfColumns)
            {
                storage[row, column] = value;
            }
            else
            {
                // A write at a mirrored position stores the conjugate in its partner, so reading
                // the position gives back value, and the partner's own element changes with it.
                if (row == 0)
                {
                    storage[0, ColumnCount - column] = Operations<Complex<T>>.Conjugate(value);
                }
                else
                {
                    storage[RowCount - row, ColumnCount - column] = Operations<Complex<T>>.Conjugate(value);
                }
            }
        }

        public override Vector<Complex<T>> GetColumn(
            int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= ColumnCount)
            {
                throw new ArgumentOutOfRangeException("column");
            }

            if (startRow < 0 || startRow >= RowCount)
            {
                throw new ArgumentOutOfRangeException("startRow");
            }

            if (endRow < 0 || endRow >= RowCount)
            {
                throw new ArgumentOutOfRangeException("endRow");
            }

            // Counts the rows from startRow to endRow at the given stride; rows 1 to 7 at stride 3
            // give 1 + 6 / 3 = 3, which are rows 1, 4 and 7.
            int length;
            if (rowStride == 1)
            {
                length = endRow - startRow + 1;
            }
            else
            {
                length = 1 + (endRow - startRow) / rowStride;
            }

            if (column <= HalfColumns && rowStride == 1)
            {
                // Stored columns at unit stride are returned straight from storage, starting at
                // startRow; other requests go through the elementwise overload.
                return new DenseVector<Complex<T>>(length, storage.ColumnFrom(startRow, column));
            }

            return base.GetColumn(column, startRow, endRow, rowStride, intent);
        }

        public override Matrix<Complex<T>> ElementwiseMultiplyInPlace(Matrix<Complex<T>> matrix)
        {
            if (matrix == null)
            {
                throw new ArgumentNullException("matrix");
            }

            if (RowCount != matrix.RowCount)
            {
                throw ThrowHelper.RowCountMismatch("matrix");
            }

            if (ColumnCount != matrix.ColumnCount)
            {
                throw ThrowHelper.ColumnCountMismatch("matrix");
            }

            // Multiplies only the stored columns by the other matrix's elements at the same
            // positions, so the other matrix's upper columns are never read and the mirrored
            // columns follow their partners.
            for (int i = 0; i < RowCount; i++)
            {
                for (int j = 0; j < HalfColumns + 1; j++)
                {
                    this.SetValue(Operations<Complex<T>>.Multiply(this.GetValue(i, j), matrix.GetValue(i, j)), i, j);
                }
            }

            return this;
        }

        protected override Matrix<Complex<T>> MultiplyCore(Complex<T> value, Matrix<Complex<T>> result)
        {
            // When result is this matrix, the storage is scaled in place and an empty matrix comes
            // back unchanged; any other result is handled by the base implementation.
            if (object.ReferenceEquals(result, this))
            {
                if ((RowCount > 0) && (ColumnCount > 0))
                {
                    // Scaling covers columns 0 through HalfColumns of the storage.
                    for (int i = 0; i <= HalfColumns; i++)
                    {
                        CoreImplementations<Complex<T>>.LinearAlgebra.MultiplyInPlace(
                            RowCount, value, storage.Column(i));
                    }
                    return this;
                }
                return this;
            }
            return base.MultiplyCore(value, result);
        }
    }
}
