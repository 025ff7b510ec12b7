using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a view of all or part of a matrix.
    /// </summary>
    /// <typeparam name="T">
    /// The type of the elements in the matrix.
    /// </typeparam>
    [Serializable]
    public sealed class MatrixView<T> : Matrix<T>, ISerializable
    {
        /// <summary>
        /// Element (r, c) of the view maps to base element (startRow + rowStride*r, startColumn +
        /// columnStride*c), with the two base indices swapped when the Transpose bit is set.
        /// </summary>
        private Matrix<T> matrix;
        private int startRow;
        private int startColumn;
        private int rowStride;
        private int columnStride;
        private TransposeOperation transpose;

        /// <summary>
        /// Creates a new <see cref="MatrixView{T}" /> instance as a view
        /// of all of a given matrix.
        /// </summary>
        /// <param name="matrix">
        /// The base matrix of which to create a view.</param>
        /// <param name="transposeOperation">
        /// One of the <see cref="TransposeOperation"></see> values, specifying how the
        /// view differs from the base matrix.
        /// </param>
        public MatrixView(Matrix<T> matrix, TransposeOperation transposeOperation)
            : this(matrix, 0, 0, 1, 0, 0, 1, transposeOperation)
        {
            // This check runs only after the chained constructor has read matrix.Attributes, so a null
            // base matrix fails there first.
            ArgumentCheck.NotNull(matrix, "matrix");

            // The field transpose is set by the chained constructor, which has already swapped the
            // dimensions; they are set again here from the base matrix.
            if (transpose == TransposeOperation.Transpose || transpose == TransposeOperation.ConjugateTranspose)
            {
                // swap dimensions of base matrix
                this.RowCount = matrix.ColumnCount;
                this.ColumnCount = matrix.RowCount;
            }
            else
            {
                // dimensions are the same
                this.RowCount = matrix.RowCount;
                this.ColumnCount = matrix.ColumnCount;
            }
            // Row and column index objects are crossed over only when the Transpose bit is set.
            bool crossIndexes = (transpose & TransposeOperation.Transpose) != 0;
            this.RowIndex = crossIndexes ? matrix.ColumnIndex : matrix.RowIndex;
            this.ColumnIndex = crossIndexes ? matrix.RowIndex : matrix.ColumnIndex;
        }

        #region Serialization

#pragma warning disable 1591

        /// <summary>
        /// A deserialized view owns a dense column-major copy of its values, with zero offsets and
        /// unit strides; transpose keeps its default value.
        /// </summary>
        private MatrixView(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The array was written in GetObjectData from this view's values, already transposed
            // and conjugated.
            T[] data = (T[])info.GetValue("data", typeof(T[]));

            // Create a dense matrix as the base matrix.
            this.matrix = Matrix<T>.Create(
                this.RowCount, this.ColumnCount, data, MatrixElementOrder.ColumnMajor, true);
            // Set strides.
            this.rowStride = this.columnStride = 1;
        }

#pragma warning restore 1591

        #endregion

        #region Constructors

        #region MatrixView(Matrix<T>, int, int, int, int, int, int, TransposeOperation)
        /// <summary>
        /// Creates a new <see cref="MatrixView{T}" /> instance as a view with given 
        /// row and column indexes of a given matrix.
        /// </summary>
        /// <param name="matrix">
        /// The base matrix of which to create a view.</param>
        /// <param name="startRow">
        /// The index of the first row of the base matrix to include.
        /// </param>
        /// <param name="endRow">
        /// The index of the last row of the base matrix to include.
        /// </param>
        /// <param name="rowStride">
        /// The number of rows to skip while moving to the next row in the base matrix.
        /// </param>
        /// <param name="startColumn">
        /// The index of the first column of the base matrix to include.
        /// </param>
        /// <param name="endColumn">
        /// The index of the last column of the base matrix to include.
        /// </param>
        /// <param name="columnStride">
        /// The number of columns to skip while moving to the next column in the base matrix.
        /// </param>
        /// <param name="transposeOperation">
        /// One of the <see cref="TransposeOperation"></see> values, specifying how the
        /// component values in the sub-matrix differ from those in the base matrix.
        /// </param>
        public MatrixView(Matrix<T> matrix,
            int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride,
            TransposeOperation transposeOperation
        ) :
                base(1 + (endRow - startRow) / rowStride, 1 + (endColumn - startColumn) / columnStride,
                    matrix.Attributes.Transpose(transposeOperation))
        {
            // The view keeps a reference, not a copy, so writes through the view change the base
            // matrix and the other way round.
            this.matrix = matrix;

            // Store bounds info.
            this.startRow = startRow;
            this.startColumn = startColumn;
            this.rowStride = rowStride;
            this.columnStride = columnStride;

            // Store view information.
            this.transpose = transposeOperation;

            // The Transpose bit is tested with a mask, so ConjugateTranspose swaps dimensions too.
            // Example: rows 0..4 stride 2 and columns 1..3 stride 1 give 3 x 3; rows 0..5 stride 2
            // give 1 + 5/2 = 3 rows.
            if ((this.transpose & TransposeOperation.Transpose) != 0)
            {
                // interchange dimensions
                int temp = RowCount;
                RowCount = ColumnCount;
                ColumnCount = temp;
            }
        }
        #endregion

        #region MatrixView(Matrix<T>, int, int, int, int, int, int, TransposeOperation, bool)
        /// <summary>
        /// Used by Transpose, ConjugateTranspose and Conjugate, whose bounds are already in view
        /// order, so the caller says directly whether to swap.
        /// </summary>
        private MatrixView(Matrix<T> matrix,
            int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride,
            TransposeOperation transposeOperation, bool swapDimensions
        ) :
                base(1 + (endRow - startRow) / rowStride, 1 + (endColumn - startColumn) / columnStride,
                    matrix.Attributes.Transpose(transposeOperation))
        {
            this.matrix = matrix;

            // Store bounds info.
            this.startRow = startRow;
            this.startColumn = startColumn;
            this.rowStride = rowStride;
            this.columnStride = columnStride;

            // Store view information.
            this.transpose = transposeOperation;
            // Base bounds are passed in; the swap makes the shape follow the new transpose state.
            if (swapDimensions)
            {
                int temp = RowCount;
                RowCount = ColumnCount;
                ColumnCount = temp;
            }
        }
        #endregion

        #endregion

        #region Overriden methods

        /// <summary>
        /// Gets whether the base matrix of this view is sparse.
        /// </summary>
        public override bool IsSparse
        {
            get { return matrix.IsSparse; }
        }

        /// <summary>
        /// Determines if the component at the specified <paramref name="row"></paramref>
        /// and <paramref name="column"></paramref> can be written to by callers of this method.
        /// </summary>
        /// <param name="row">
        /// The row-index of the component to test.
        /// </param>
        /// <param name="column">
        /// The column-index of the component to test.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if the component in the specified row and
        /// column can be written to; otherwise, <see langword="false"/>.
        /// </returns>
        public override bool IsElementWritable(int row, int column)
        {
            // Check bounds.
            if ((row < 0) || (row >= RowCount))
                ThrowHelper.ThrowArgumentOutOfRange("row");
            if ((column < 0) || (column >= ColumnCount))
                ThrowHelper.ThrowArgumentOutOfRange("column");

            // Direct the call to the base matrix.
            if ((transpose & TransposeOperation.Transpose) == 0)
            {
                // With no Transpose bit, the view row maps to a base row.
                return matrix.IsElementWritable(
                    startRow + rowStride * row, startColumn + columnStride * column);
            }
            else
            {
                // With the Transpose bit, the view row index moves along base columns.
                return matrix.IsElementWritable(
                    startRow + rowStride * column, startColumn + columnStride * row);
            }
        }

        /// <summary>
        /// Retrieves the value of an individual component in the matrix.
        /// </summary>
        /// <param name="row">
        /// The index of the row containing the component.
        /// </param>
        /// <param name="column">
        /// The index of the column containing the component.
        /// </param>
        /// <returns>
        /// A <typeparamref name="T"/> object containing the value stored
        /// at the specified location in the matrix.
        /// </returns>
        public override T GetValue(int row, int column)
        {
            // Only these four exact values are handled; any other value throws rather than being
            // read bit by bit.
            switch (transpose)
            {
                case TransposeOperation.None:
                    return matrix.GetValue(
                        startRow + rowStride * row, startColumn + columnStride * column);
                case TransposeOperation.Transpose:
                    return matrix.GetValue(
                        startRow + rowStride * column, startColumn + columnStride * row);
                case TransposeOperation.Conjugate:
                    // Reads return the conjugate of the stored value.
                    return Operations<T>.Conjugate(
                        matrix.GetValue(
                            startRow + rowStride * row, startColumn + columnStride * column));
                case TransposeOperation.ConjugateTranspose:
                    return Operations<T>.Conjugate(
                        matrix.GetValue(
                            startRow + rowStride * column, startColumn + columnStride * row));
                default:
                    throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// Sets the value of an individual component in the matrix.
        /// </summary>
        /// <param name="value">
        /// A <typeparamref name="T"/> object containing the value to assign to
        /// the specified location in the matrix.
        /// </param>
        /// <param name="row">
        /// The index of the row containing the component.
        /// </param>
        /// <param name="column">
        /// The index of the column containing the component.
        /// </param>
        public override void SetValue(T value, int row, int column)
        {
            switch (transpose)
            {
                case TransposeOperation.None:
                    matrix.SetValue(
                        value,
                        startRow + rowStride * row, startColumn + columnStride * column);
                    break;
                case TransposeOperation.Transpose:
                    matrix.SetValue(
                        value,
                        startRow + rowStride * column, startColumn + columnStride * row);
                    break;
                case TransposeOperation.Conjugate:
                    // The value is conjugated on write, so that reading it back through the same
                    // view gives the original value.
                    matrix.SetValue(
                        Operations<T>.Conjugate(value),
                        startRow + rowStride * row, startColumn + columnStride * column);
                    break;
                case TransposeOperation.ConjugateTranspose:
                    matrix.SetValue(
                        Operations<T>.Conjugate(value),
                        startRow + rowStride * column, startColumn + columnStride * row);
                    break;
                default:
                    throw new InvalidOperationException();
            }
        }

        /// <summary>
        /// Gets a sequence that enumerates over the nonzero elements of
        /// the current instance.
        /// </summary>
        /// <value>
        /// A <see cref="System.Collections.Generic.IEnumerable{RowColumnValueTriplet}"/> that
        /// provides access to the nonzero-valued components in the matrix.
        /// </value>
        /// <remarks>
        /// If the <see cref="IsSparse"/> property is <see langword="false"/>, the
        /// base implementation is used. Otherwise, the nonzero elements of the
        /// base matrix that lie within the view are returned.
        /// </remarks>
        public override IEnumerable<RowColumnValueTriplet<T>> NonzeroComponents
        {
            get
            {
                // A dense base is enumerated through the element accessors in the base class; only
                // a sparse base is walked by its stored nonzeros.
                if (!IsSparse)
                    return base.NonzeroComponents;
                else
                    return NonzeroComponentsIterator;
            }
        }

        /// <summary>
        /// Visits every nonzero of the whole base matrix and keeps the ones on the view's grid, so
        /// the time grows with the base's nonzero count, not the view's size.
        /// </summary>
        IEnumerable<RowColumnValueTriplet<T>> NonzeroComponentsIterator
        {
            get
            {
                // Iterate over the columns of the base matrix.
                int baseColumnIndex = 0;
                foreach (Vector<T> baseColumn in matrix.Columns)
                {
                    foreach (IndexValuePair<T> element in baseColumn.NonzeroComponents)
                    {
                        // Offsets are measured in base coordinates, before any swap for
                        // transposition.
                        int rowOffset = element.Index - startRow;
                        int columnOffset = baseColumnIndex - startColumn;

                        // Skip elements that lie before the view or between strides.
                        if ((rowOffset < 0) || (columnOffset < 0)
                            || (rowOffset % rowStride != 0) || (columnOffset % columnStride != 0))
                            continue;

                        int row = rowOffset / rowStride;
                        int column = columnOffset / columnStride;
                        // Base row and column are swapped into view order before the bounds test
                        // below, which uses the view's dimensions.
                        if ((transpose & TransposeOperation.Transpose) != 0)
                        {
                            int temp = row;
                            row = column;
                            column = temp;
                        }

                        // Skip elements that lie beyond the view.
                        if ((row >= RowCount) || (column >= ColumnCount))
                            continue;

                        // Conjugate if requested
                        if ((transpose & TransposeOperation.Conjugate) != 0)
                        {
                            yield return new RowColumnValueTriplet<T>(
                                row, column, Operations<T>.Conjugate(element.Value));
                        }
                        else
                        {
                            yield return new RowColumnValueTriplet<T>(row, column, element.Value);
                        }
                    }
                    // Counts base columns, since base column vectors do not carry their own index.
                    baseColumnIndex++;
                }
            }
        }

        /// <summary>
        /// Returns the transpose of the <see cref="Matrix{T}" />.
        /// </summary>
        /// <returns>
        /// A matrix that contains the transpose of the current instance.
        /// </returns>
        public override Matrix<T> Transpose()
        {
            // The base matrix can be returned directly only when the view covers all of it with
            // exactly a plain transpose; strides are not part of this test.
            if ((startRow == 0) && (RowCount == matrix.ColumnCount) &&
                (startColumn == 0) && (ColumnCount == matrix.RowCount) &&
                (transpose == TransposeOperation.Transpose))
            {
                // The entire matrix is viewed in transposed form. But this is
                // simply the base matrix.
                return matrix;
            }
            else
            {
                // Toggling the bit with XOR turns None into Transpose and Transpose back into
                // None, and toggles the Transpose bit within the conjugate pair.
                return new MatrixView<T>(
                    matrix,
                    startRow, startRow + rowStride * (RowCount - 1), rowStride,
                    startColumn, startColumn + columnStride * (ColumnCount - 1), columnStride,
                    transpose ^ TransposeOperation.Transpose,
                    true
                    );
            }
        }

        /// <summary>
        /// Gets the conjugate transpose of the current matrix.
        /// </summary>
        /// <returns>
        /// A matrix that contains the conjugate transpose of the current instance.
        /// </returns>
        public override Matrix<T> ConjugateTranspose()
        {
            // Same shortcut as Transpose, but only for a plain conjugate-transpose view.
            if ((startRow == 0) && (RowCount == matrix.ColumnCount) &&
                (startColumn == 0) && (ColumnCount == matrix.RowCount) &&
                (transpose == TransposeOperation.ConjugateTranspose))
            {
                // The entire matrix is viewed in complex conjugate transposed form.
                // But this is simply the base matrix.
                return matrix;
            }
            else
            {
                return new MatrixView<T>(
                    matrix,
                    startRow, startRow + rowStride * (RowCount - 1), rowStride,
                    startColumn, startColumn + columnStride * (ColumnCount - 1), columnStride,
                    transpose ^ TransposeOperation.ConjugateTranspose,
                    true
                    );
            }
        }

        /// <summary>
        /// Gets the elementwise complex conjugate of the current matrix.
        /// </summary>
        /// <returns>
        /// A matrix that contains the complex conjugate of the current instance.
        /// </returns>
        public override Matrix<T> Conjugate()
        {
            // A conjugate view over the whole base, without transpose, is undone by returning the
            // base itself.
            if ((startRow == 0) && (RowCount == matrix.RowCount) &&
                (startColumn == 0) && (ColumnCount == matrix.ColumnCount) &&
                (transpose == TransposeOperation.Conjugate))
            {
                // The entire matrix is viewed in complex conjugate form.
                // But this is simply the base matrix.
                return matrix;
            }
            else
            {
                return new MatrixView<T>(
                    matrix,
                    startRow, startRow + rowStride * (RowCount - 1), rowStride,
                    startColumn, startColumn + columnStride * (ColumnCount - 1), columnStride,
                    transpose ^ TransposeOperation.Conjugate,
                    false
                    );
            }
        }

        #region GetRow
        /// <summary>
        /// Gets the specified row of this instance.
        /// </summary>
        /// <param name="row">The index of the row</param>
        /// <param name="startColumn">The index of the column to begin at.</param>
        /// <param name="endColumn">The index of the column to end at.</param>
        /// <param name="intent">
        /// An <see cref="Intent"></see> value indicating what you will use the
        /// matrix view for.
        /// </param>
        /// <param name="columnStride">The number of columns to skip.</param>
        /// <returns>
        /// A <see cref="Vector{T}" /> value that enumerates the values in
        /// the specified row of the matrix.
        /// </returns>
        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            // Row and stride indices are mapped to base indices; the strides multiply, for example
            // a view column stride 2 and a requested stride 3 read every 6th base column.
            switch (transpose)
            {
                case TransposeOperation.None:
                    // The intent argument is not passed on to the base matrix.
                    return matrix.GetRow(startRow + rowStride * row,
                        this.startColumn + this.columnStride * startColumn,
                        this.startColumn + this.columnStride * endColumn,
                        this.columnStride*columnStride);
                case TransposeOperation.Transpose:
                    // A row of a transposed view is a base column, indexed from startColumn and
                    // stepped by rowStride.
                    return matrix.GetColumn(this.startColumn + this.columnStride * row,
                        startRow + rowStride * startColumn,
                        startRow + rowStride * endColumn,
                        rowStride*columnStride);
                case TransposeOperation.Conjugate:
                    return matrix.GetRow(startRow + rowStride * row,
                        this.startColumn + this.columnStride * startColumn,
                        this.startColumn + this.columnStride * endColumn,
                        this.columnStride*columnStride).Conjugate();
                case TransposeOperation.ConjugateTranspose:
                    return matrix.GetColumn(this.startColumn + this.columnStride * row,
                        startRow + rowStride * startColumn,
                        startRow + rowStride * endColumn,
                        rowStride*columnStride).Conjugate();
                default:
                    throw new InvalidOperationException();
            }
        }
        #endregion

        #region GetColumn
        /// <summary>
        /// Gets the specified column of this instance.
        /// </summary>
        /// <param name="column">The index of the column</param>
        /// <param name="startRow">The index of the row to begin at.</param>
        /// <param name="endRow">The index of the row to end at.</param>
        /// <param name="intent">
        /// An <see cref="Intent"></see> value indicating what you will use the
        /// matrix view for.
        /// </param>
        /// <param name="rowStride">The number of rows to skip.</param>
        /// <returns>
        /// A <see cref="Vector{T}" /> value that enumerates the values in
        /// the specified column of the matrix.
        /// </returns>
        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            // Mirror of GetRow: under transpose, a view column is a base row.
            switch (transpose)
            {
                case TransposeOperation.None:
                    return matrix.GetColumn(startColumn + columnStride * column,
                        this.startRow + this.rowStride * startRow,
                        this.startRow + this.rowStride * endRow,
                        this.rowStride*rowStride);
                case TransposeOperation.Transpose:
                    return matrix.GetRow(this.startRow + this.rowStride * column,
                        startColumn + columnStride * startRow,
                        startColumn + columnStride * endRow,
                        columnStride * rowStride);
                case TransposeOperation.Conjugate:
                    return matrix.GetColumn(startColumn + columnStride * column,
                        this.startRow + this.rowStride * startRow,
                        this.startRow + this.rowStride * endRow,
                        this.rowStride*rowStride).Conjugate();
                case TransposeOperation.ConjugateTranspose:
                    return matrix.GetRow(this.startRow + this.rowStride * column,
                        startColumn + columnStride * startRow,
                        startColumn + columnStride * endRow,
                        columnStride * rowStride).Conjugate();
                default:
                    throw new InvalidOperationException();
            }
        }
        #endregion

        #region CloneData
        /// <summary>
        /// Makes the matrix independent from the data it was created from.
        /// </summary>
        public override void CloneData()
        {
            // Reads this view's values into a new dense matrix first, then resets the mapping to
            // the identity so the view addresses that copy directly.
            matrix = this.ToDenseMatrix();
            startRow = startColumn = 0;
            rowStride = columnStride = 1;
            transpose = TransposeOperation.None;
        }
        #endregion

        /// <summary>
        /// Populates a <see cref="SerializationInfo"></see> with all the of data of
        /// this instance.
        /// </summary>
        /// <param name="info">
        /// The <see cref="SerializationInfo"></see> to populate with data.
        /// </param>
        /// <param name="context">
        /// The destination for this serialization.
        /// </param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            ArgumentCheck.NotNull(info, "info");

            base.GetObjectData(info, context);

            // Only this view's values are written, never the whole base matrix, so deserializing
            // gives an independent dense matrix.
            T[] data = this.ToArray();
            info.AddValue("data", data, data.GetType());
        }

        #endregion
    }
}
