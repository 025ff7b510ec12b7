using System;
using System.Runtime.Serialization;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Provides a base for implementations of the <a 
    /// href="http://en.wikipedia.org/wiki/Sparse_matrix">sparse matrix</a> concept.
    /// </summary>
    /// <remarks>
    /// <para>
    /// <img alt="Class diagram for SparseMatrix"
    /// src="ClassDiagrams/LinearAlgebra/SparseMatrix.png" />
    /// </para>
    /// </remarks>
    /// <conceptualLink target="6b1c63e4-0082-4608-871b-b779ffafd923" />
    /// <threadsafety static="true" instance="false" />
    /// <seealso cref="Matrix" />
    /// <seealso cref="DenseMatrix" />
    [Serializable]
    public abstract class SparseMatrix : Matrix
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SparseMatrix"/> class.
        /// </summary>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="columnCount">Number of columns.</param>
        /// <param name="structure">Structural mode.</param>
        /// <param name="triangleMode">Mode describing which components are allowed to be non-zero
        /// when the structure is triangular.</param>
        /// <param name="diagonalMode">Diagonal mode.</param>
        protected SparseMatrix(int rowCount, int columnCount, MatrixStructure structure,
            MatrixTriangle triangleMode, MatrixDiagonal diagonalMode)
            : base(rowCount, columnCount)
        {
            // The three modes are stored as given and not checked against each other; GetValue and
            // SetValue read triangleMode and diagonalMode only for the structures that use them.
            this.structure = structure;
            this.triangleMode = triangleMode;
            this.diagonalMode = diagonalMode;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SparseMatrix"/> class from serialized data.
        /// </summary>
        /// <param name="info">
        /// A <see cref="SerializationInfo" /> object containing the information required to serialize
        /// the new <see cref="Extreme.Mathematics.LinearAlgebra.SparseMatrix" /> instance.
        /// </param>
        /// <param name="context">
        /// A <see cref="StreamingContext" />
        /// structure containing the source and destination of the serialized stream associated with the new
        /// <see cref="Extreme.Mathematics.LinearAlgebra.SparseMatrix" /> instance.
        /// </param>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="info" /> parameter is <see langword="null" />.</para>
        /// </exception>
        [System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags =
        System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
        protected SparseMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // This check runs only after the base constructor has already received info, so a null
            // info reaches the base first.
            if (Object.ReferenceEquals(info, null))
                throw new ArgumentNullException("info");
            // These keys and the int encoding must match GetObjectData exactly, or deserialization
            // fails or casts the wrong mode.
            this.structure = (MatrixStructure)info.GetValue("structure", typeof(int));
            this.diagonalMode = (MatrixDiagonal)info.GetValue("diagonal", typeof(int));
            this.triangleMode = (MatrixTriangle)info.GetValue("triangle", typeof(int));
        }

        #region Fields and properties

        /// <summary>
        /// Derived classes keep this count in step with their storage, either directly or through
        /// IncrementNonzeroCount; NonzeroCount, FillFactor and the operand swap in
        /// ComponentwiseMultiply all rely on it.
        /// </summary>
        internal int nonzeroCount;
        MatrixStructure structure;
        MatrixDiagonal diagonalMode;
        MatrixTriangle triangleMode;

        #endregion
        #region Methods

        /// <summary>
        /// Increments the number of nonzero elements by the specified value.
        /// </summary>
        /// <param name="amount">Amount by which to increment.</param>
        protected void IncrementNonzeroCount(int amount)
        {
            // The amount may be negative so that removals can decrease the count; nothing here
            // keeps the result from going below zero.
            nonzeroCount += amount;
        }

        /// <summary>
        /// Populates a <see cref="SerializationInfo" /> object with the data needed to serialize
        /// the current object.
        /// </summary>
        /// <param name="info">
        /// The <see cref="SerializationInfo" /> object to populate with serialization information
        /// for the object.
        /// </param>
        /// <param name="context">
        /// The destination for the serialization.
        /// </param>
        [System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags =
        System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            // Each enum is written as an int under a fixed key that the serialization constructor
            // reads back; renaming a key breaks streams written earlier.
            info.AddValue("structure", structure, typeof(int));
            info.AddValue("diagonal", diagonalMode, typeof(int));
            info.AddValue("triangle", triangleMode, typeof(int));
        }

        /// <summary>
        /// Gets a value indicating that the component is sparse.
        /// </summary>
        /// <value>
        /// <see langword="true" /> in all current implementations of this class.
        /// </value>
        public sealed override bool IsSparse
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating that the implicit diagonal elements are unit (equal to the one element
        /// of the component set) for matrices with <see cref="IsSparse" /> equal to
        /// <see langword="true" />.
        /// </summary>
        /// <value>
        /// A value indicating that the implicit diagonal elements are unit.
        /// </value>
        /// <seealso cref="DiagonalMode" />
        public sealed override bool IsUnitDiagonal
        {
            get { return this.diagonalMode == MatrixDiagonal.UnitDiagonal; }
        }

        /// <summary>
        /// Gets the number of nonzero elements in the matrix.
        /// </summary>
        /// <value>
        /// The number of nonzero elements in the matrix.
        /// </value>
        public virtual int NonzeroCount { get { return this.nonzeroCount; } }

        /// <summary>
        /// Gets a value that specifies the fraction of non-zero elements to the total number of elements.
        /// </summary>
        /// <value>
        /// A value between 0 and 1.
        /// </value>
        public double FillFactor
        {
            // Each factor is cast to double before multiplying so that the product cannot overflow
            // int and the division is not integer division. For example, 30 nonzeros in a 10 x 20
            // matrix gives 30 / 200 = 0.15. A matrix with zero rows or columns gives 0/0, which is
            // NaN.
            get { return (double)this.nonzeroCount / ((double)this.RowCount * (double)this.ColumnCount); }
        }

        /// <summary>
        /// Gets the structural mode of the matrix.
        /// </summary>
        /// <value>
        /// A <see cref="MatrixStructure" /> value describing structural mode of the matrix.
        /// </value>
        public MatrixStructure Structure
        {
            get { return this.structure; }
            // The setters are internal, so code in this assembly can change the structure after
            // entries have been stored; the stored entries are not remapped when that happens.
            internal set { this.structure = value; }
        }

        /// <summary>
        /// Gets the diagonal mode of the matrix, describing the behavior of any implicit
        /// diagonal elements.
        /// </summary>
        /// <value>
        /// A <see cref="MatrixDiagonal" /> describing the behavior of
        /// any implicit diagonal elements.
        /// </value>
        public MatrixDiagonal DiagonalMode
        {
            get { return this.diagonalMode; }
            internal set { this.diagonalMode = value; }
        }

        /// <summary>
        /// Gets the triangle mode of the matrix, indicating which triangle contains the explicit
        /// components.
        /// </summary>
        /// <value>
        /// The triangle mode of the matrix.
        /// </value>
        public MatrixTriangle TriangleMode
        {
            get { return this.triangleMode; }
            internal set { this.triangleMode = value; }
        }

        /// <summary>
        /// Gets the value in a specified position.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <returns>The value at the specified <paramref name="row" /> and <paramref name="column" />.</returns>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// <para>The <paramref name="row" /> value is less than zero or greater than or equal to
        /// <see cref="Matrix.RowCount" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="column" /> value is less than zero or greater than or equal to
        /// <see cref="Matrix.ColumnCount" />.</para>
        /// </exception>
        public sealed override double GetValue(int row, int column)
        {
            // Only one triangle of a symmetric-like or triangular matrix is stored, so each
            // request is mapped onto stored positions before SparseGetValue is called.
            switch(this.structure)
            {
            case MatrixStructure.General:
                return this.SparseGetValue(row, column);
            case MatrixStructure.Symmetric:
            case MatrixStructure.Hermitian:
                // The XOR selects the stored triangle. With Upper, a position with row < column is
                // read directly, and (3,1) becomes a read of (1,3). With Lower, the directly read
                // positions are those with row >= column. A diagonal position always resolves to
                // itself.
                if((this.triangleMode == MatrixTriangle.Upper) ^ (row >= column))
                    return this.SparseGetValue(row, column);
                return this.SparseGetValue(column, row);
            case MatrixStructure.SkewSymmetric:
                if((this.triangleMode == MatrixTriangle.Upper) ^ (row >= column))
                    return this.SparseGetValue(row, column);
                // The mirror entry is negated because a skew-symmetric matrix has a(i,j) =
                // -a(j,i).
                return -this.SparseGetValue(column, row);
            case MatrixStructure.UpperTriangular:
            case MatrixStructure.LowerTriangular:
                // The diagonal is handled first, which is why the test below can use a strict
                // comparison.
                if(row == column)
                {
                    if(this.diagonalMode == MatrixDiagonal.NonUnitDiagonal)
                        return this.SparseGetValue(row, column);
                    // With a unit diagonal, the diagonal entries are implicit and always read as
                    // 1.0, whatever is stored there.
                    return 1.0;
                }
                // Off-diagonal entries outside the stored triangle are structurally zero and are
                // never read from storage.
                if((this.triangleMode == MatrixTriangle.Upper) ^ (row > column))
                    return this.SparseGetValue(row, column);
                return 0.0;
            case MatrixStructure.Diagonal:
                // For a diagonal matrix, only diagonal positions reach storage; every other
                // position reads as 0.0.
                if(row == column)
                    return this.SparseGetValue(row, column);
                return 0.0;
            }

            // Every MatrixStructure case returns above, so this is reached only for a value
            // outside those cases; the NaN return exists only to satisfy the compiler.
            ThrowHelper.ThrowInvalidOperation();
            return Double.NaN;
        }

        /// <summary>
        /// Sets the value in a specified position.
        /// </summary>
        /// <param name="value">New value.</param>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// <para>The <paramref name="row" /> value is less than zero or greater than or equal to
        /// <see cref="Matrix.RowCount" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="column" /> value is less than zero or greater than or equal to
        /// <see cref="Matrix.ColumnCount" />.</para>
        /// </exception>
        /// <exception cref="ComponentReadOnlyException">
        /// The element at the specified <paramref name="row" /> and <paramref name="column" />
        /// is readonly because the matrix is a matrix with a special structure.  The reason for the
        /// element being read-only can be found in the <see cref="Exception.Message" /> property.
        /// </exception>
        public sealed override void SetValue(double value, int row, int column)
        {
            // Writes go through the same mapping as GetValue, so a value set at (i,j) reads back
            // unchanged from (i,j).
            switch(this.structure)
            {
            case MatrixStructure.General:
                this.SparseSetValue(value, row, column);
                break;
            case MatrixStructure.Symmetric:
            case MatrixStructure.Hermitian:
                // Setting either (i,j) or (j,i) writes one shared stored cell, so the later write
                // to either position wins.
                if((this.triangleMode == MatrixTriangle.Upper) ^ (row >= column))
                    this.SparseSetValue(value, row, column);
                else
                    this.SparseSetValue(value, column, row);
                break;
            case MatrixStructure.SkewSymmetric:
                if((this.triangleMode == MatrixTriangle.Upper) ^ (row >= column))
                    this.SparseSetValue(value, row, column);
                else
                    this.SparseSetValue(-value, column, row);
                break;
            case MatrixStructure.UpperTriangular:
            case MatrixStructure.LowerTriangular:
                if(row == column)
                {
                    // A unit diagonal is implicit, so writing to it throws even when the value is
                    // 1.0.
                    if(this.diagonalMode == MatrixDiagonal.NonUnitDiagonal)
                        this.SparseSetValue(value, row, column);
                    else
                        throw new ComponentReadOnlyException();
                }
                else if((this.triangleMode == MatrixTriangle.Upper) ^ (row > column))
                    this.SparseSetValue(value, row, column);
                else
                    throw new ComponentReadOnlyException();
                break;
            case MatrixStructure.Diagonal:
                // For a diagonal structure, any off-diagonal write throws, even a write of zero.
                if(row == column)
                    this.SparseSetValue(value, row, column);
                else
                    throw new ComponentReadOnlyException();
                break;
            }
        }

        /// <summary>
        /// When overridden in a derived class, gets all nonzero components.
        /// </summary>
        /// <param name="columns">
        /// When this method returns, contains a <see cref="Int32" /> array
        /// with the column coordinates of the nonzero elements.
        /// </param>
        /// <param name="rows">
        /// When this method returns, contains a <see cref="Int32" /> array
        /// with the row coordinates of the nonzero elements.
        /// </param>
        /// <returns>
        /// A <see cref="Double" /> array containing the nonzero elements of the matrix.
        /// </returns>
        public abstract double[] GetNonzeroComponents(out int[] rows, out int[] columns);

        /// <summary>
        /// When overridden in a derived class, gets the value in the specified position, disregarding
        /// structure mode.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <returns>The value at the specified <paramref name="row" /> and <paramref name="column" />.</returns>
        protected abstract double SparseGetValue(int row, int column);

        /// <summary>
        /// When overridden in a derived class, sets the value in a specified position, disregarding
        /// structure mode.
        /// </summary>
        /// <param name="value">New value.</param>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        protected abstract void SparseSetValue(double value, int row, int column);

        /// <summary>
        /// When overridden in a derived class, inserts a new nonzero entry at the specified position.
        /// </summary>
        /// <param name="value">Value of the component to insert.</param>
        /// <param name="row">Row of the component to insert.</param>
        /// <param name="column">Column of the component to insert.</param>
        /// <remarks>
        /// <para>
        /// The <see cref="InsertEntry" /> method does not check if the entry
        /// is existing; it just inserts it.
        /// If an entry already exists at the position, the result is undefined, and the
        /// index may become corrupted.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertEntry" /> method accepts any value not equal to one,
        /// including zeros.
        /// </para>
        /// </remarks>
        public abstract void InsertEntry(double value, int row, int column);

        /// <summary>
        /// Inserts the specified nonzero entries.
        /// </summary>
        /// <param name="values">Component values to insert.</param>
        /// <param name="rows">Rows of the component values to insert.</param>
        /// <param name="columns">Columns of the component values to insert.</param>
        /// <exception cref="System.ArgumentException">
        /// <para>The <paramref name="rows" /> array is not of the same length as
        /// the <paramref name="values" /> array.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="columns" /> array is not of the same length as
        /// the <paramref name="values" /> array.</para>
        /// </exception>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="values" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="rows" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="columns" /> parameter is
        /// <see langword="null" />.</para>
        /// </exception>
        /// <conceptualLink target="6b1c63e4-0082-4608-871b-b779ffafd923" />
        /// <remarks>
        /// <para>
        /// The values, rows, and columns arrays are parallel, i.e., the value at
        /// <c>values[i]</c> will be inserted at row position <c>row[i]</c> and column
        /// position <c>column[i]</c>.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertEntries(Double[],Int32[],Int32[])" /> method does
        /// not check if any of the entries are existing; it just inserts them.
        /// If an entry already exists at the position, the result is undefined, and the
        /// index may become corrupted. If the same position is specified more than once, the last will
        /// take effect.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertEntries(Double[],Int32[],Int32[])" /> method accepts
        /// any value not equal to one, including zeros.
        /// </para>
        /// </remarks>
        public virtual void InsertEntries(double[] values, int[] rows, int[] columns)
        {
            // The nulls are checked before the lengths so that a null array gives
            // ArgumentNullException rather than a null dereference.
            if(Object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            if(Object.ReferenceEquals(rows, null))
                throw new ArgumentNullException("rows");
            if(Object.ReferenceEquals(columns, null))
                throw new ArgumentNullException("columns");
            if(values.Length != rows.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "rows");
            if(values.Length != columns.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "columns");

            // Entries are inserted one at a time in array order, so an exception partway through
            // leaves the earlier entries inserted.
            for(int i=0; i<values.Length; ++i)
                InsertEntry(values[i], rows[i], columns[i]);
        }

        /// <summary>
        /// Inserts values in the specified column.
        /// </summary>
        /// <param name="column">The column index.</param>
        /// <param name="values">Component values to insert.</param>
        /// <param name="rows">Rows of the component values to insert.</param>
        /// <remarks>
        /// <para>
        /// The values array and the rows array are parallel, i.e., the value at
        /// <c>values[i]</c> will be inserted at row position <c>row[i]</c>.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertColumn" /> method does
        /// not check if any of the entries are existing; it just inserts them.
        /// If an entry already exists at the position, the result is undefined, and the
        /// index may become corrupted. If the same position is specified more than once, the last will
        /// take effect.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertColumn" /> method accepts
        /// any value not equal to one, including zeros.
        /// </para>
        /// </remarks>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="values" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="rows" /> parameter is
        /// <see langword="null" />.</para>
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <para>The <paramref name="rows" /> array is not of the same length as
        /// the <paramref name="values" /> array.</para>
        /// </exception>
        public virtual void InsertColumn(int column, double[] values, int[] rows)
        {
            if(Object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            if(Object.ReferenceEquals(rows, null))
                throw new ArgumentNullException("rows");
            if(values.Length != rows.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "rows");

            // The column index is shared by every entry; rows[i] supplies each row.
            for(int i=0; i<values.Length; ++i)
                InsertEntry(values[i], rows[i], column);
        }

        /// <summary>
        /// Inserts values in the specified row.
        /// </summary>
        /// <param name="row">The row index.</param>
        /// <param name="values">Component values to insert.</param>
        /// <param name="columns">Columns of the component values to insert.</param>
        /// <remarks>
        /// <para>
        /// The values array and the columns array are parallel, i.e., the value at
        /// <c>values[i]</c> will be inserted at column position <c>column[i]</c>.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertRow" /> method does not check if any of the entries are
        /// existing; it just inserts them.
        /// If an entry already exists at the position, the result is undefined, and the
        /// index may become corrupted. If the same position is specified more than once, the last will
        /// take effect.
        /// </para>
        ///
        /// <para>
        /// The <see cref="InsertRow" /> method accepts
        /// any value not equal to one, including zeros.
        /// </para>
        /// </remarks>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="values" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="columns" /> parameter is
        /// <see langword="null" />.</para>
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// <para>The <paramref name="columns" /> array is not of the same length as
        /// the <paramref name="values" /> array.</para>
        /// </exception>
        public virtual void InsertRow(int row, double[] values, int[] columns)
        {
            if(Object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            if(Object.ReferenceEquals(columns, null))
                throw new ArgumentNullException("columns");
            if(values.Length != columns.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "columns");

            // The row index is shared by every entry; columns[i] supplies each column.
            for(int i=0; i<values.Length; ++i)
                InsertEntry(values[i], row, columns[i]);
        }

        /// <summary>
        /// Inserts a clique at the specified position.
        /// </summary>
        /// <param name="values">Component values to insert.</param>
        /// <param name="rows">Rows of the component values to insert.</param>
        /// <param name="columns">Columns of the component values to insert.</param>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="values" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="rows" /> parameter is
        /// <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="columns" /> array is
        /// <see langword="null" />.</para>
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// <para>The <paramref name="values" />.<see cref="Matrix.RowCount" />
        /// is not equal to the length of the <paramref name="rows" /> array.</para>
        /// <para>-or-</para>
        /// <para>The <paramref name="values" />.<see cref="Matrix.ColumnCount" />
        /// is not equal to the length of the <paramref name="columns" /> array.</para>
        /// </exception>
        public virtual void InsertClique(Matrix values, int[] rows, int[] columns)
        {
            if(Object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");
            if(Object.ReferenceEquals(rows, null))
                throw new ArgumentNullException("rows");
            if(Object.ReferenceEquals(columns, null))
                throw new ArgumentNullException("columns");
            // The sizes of the values matrix must equal the index array lengths: a k x m values
            // matrix needs k rows and m columns.
            if(values.RowCount != rows.Length)
                throw new DimensionMismatchException(DimensionType.Row, "values", DimensionType.Length, "rows");
            if(values.ColumnCount != columns.Length)
                throw new DimensionMismatchException(DimensionType.Column, "values", DimensionType.Length, "columns");

            // Insertion runs column by column. The entry values(j,i) is placed at (rows[j],
            // columns[i]); for example, values(1,0) with rows = {4,7} and columns = {2,9} lands at
            // (7,2).
            for(int i=0; i<columns.Length; ++i)
            {
                for(int j=0; j<rows.Length; ++j)
                    InsertEntry(values.GetValue(j, i), rows[j], columns[i]);
            }
        }

        /// <summary>
        /// Adds a value to the value in a specified position.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <param name="value">Value to add.</param>
        public virtual void AddAt(int row, int column, double value)
        {
            // Adding zero returns early, which also keeps SetValue from throwing on a read-only
            // position or writing a zero into storage.
            if(value == 0) return;
            this.SetValue(this.GetValue(row, column) + value, row, column);
        }

        /// <summary>
        /// Multiplies the value in a specified position with a specified value.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <param name="value">Value to multiply with.</param>
        public virtual void MultiplyAt(int row, int column, double value)
        {
            // There is no early return here, so multiplying by 1 or 0 still goes through SetValue
            // and can throw on a read-only position.
            this.SetValue(this.GetValue(row, column) * value, row, column);
        }

        /// <summary>
        /// Divides the value in a specified position by a specified value.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <param name="value">Value to divide by.</param>
        public virtual void DivideAt(int row, int column, double value)
        {
            // Dividing by zero follows double arithmetic and gives infinity or NaN rather than
            // throwing.
            this.SetValue(this.GetValue(row, column) / value, row, column);
        }

        /// <summary>
        /// Subtracts a value from the value in a specified position.
        /// </summary>
        /// <param name="row">Row of the value.</param>
        /// <param name="column">Column of the value.</param>
        /// <param name="value">Value to subtract.</param>
        public virtual void SubtractAt(int row, int column, double value)
        {
            // Subtracting zero returns early for the same reason as AddAt.
            if(value == 0) return;
            this.SetValue(this.GetValue(row, column) - value, row, column);
        }

        /// <summary>
        /// Swaps two rows.
        /// </summary>
        /// <param name="row1">Index of one of the rows to swap.</param>
        /// <param name="row2">Index of the other row to swap.</param>
        /// <returns>Returns a reference to the current object. The method modifies the current matrix.</returns>
        public override Matrix SwapRows(int row1, int row2)
        {
            // Swapping a row with itself returns early, which also skips a full pass over the
            // columns.
            if(row1 == row2) return this;

            // The swap works on stored positions through SparseGetValue and SparseSetValue,
            // bypassing the structure mapping, and visits every column, including zero ones, so it
            // costs ColumnCount reads and writes per row.
            for(int i=0; i<this.ColumnCount; ++i)
            {
                // The first value is saved before row1 is overwritten, because the second write
                // needs it.
                double v = this.SparseGetValue(row1, i);
                this.SparseSetValue(this.SparseGetValue(row2, i), row1, i);
                this.SparseSetValue(v, row2, i);
            }

            return this;
        }

        /// <summary>
        /// Computes the determinant of a matrix.
        /// </summary>
        /// <returns>The determinant of the matrix.</returns>
        /// <exception cref="System.Exception">The matrix is not square.</exception>
        /// <value>A <see cref="Double" /> value specifying the determinant of the current matrix.</value>
        public override double GetDeterminant()
        {
            // The squareness check runs before the LU factorization is built.
            if(this.ColumnCount != this.RowCount)
                throw new MatrixNotSquareException();

            // The determinant is computed from an LU factorization of this matrix.
            SparseSingularLUDecomposition decomp = new SparseSingularLUDecomposition(this, false);
            return decomp.GetDeterminant();
        }

        /// <summary>
        /// Adds a matrix, optionally transposed, multiplied by a factor to the current matrix, optionally
        /// transposed, and returns the result.
        /// </summary>
        /// <param name="transposeA">Transpose operation on the current matrix.</param>
        /// <param name="transposeB">Transpose operation on the other matrix.</param>
        /// <param name="factor">Factor by which to multiply the other matrix.</param>
        /// <param name="matrix">Matrix to multiply and add to the current matrix.</param>
        /// <returns>
        /// Returns a new matrix containing the sum of the current matrix, optionally transposed,
        /// and the <paramref name="matrix" /> parameter, optionally transposed, multiplied by the
        /// <paramref name="factor" />.
        /// </returns>
        /// <exception cref="System.ArgumentNullException">
        /// The matrix <paramref name="matrix" /> is <see langword="null" />.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// <para>The dimensions of the two matrices are incompatible.</para>
        /// </exception>
        public override Matrix Add(TransposeOperation transposeA, TransposeOperation transposeB, double factor, Matrix matrix)
        {
            // When factor is zero, this method returns a copy of the current matrix without
            // reading matrix, so a null matrix or mismatched dimensions raise no exception in that
            // case.
            if(factor == 0.0) return this.Clone();

            // Check if other matrix is sparse
            SparseMatrix mat = matrix as SparseMatrix;
            // A non-sparse operand is handed to the base implementation, and only sparse operands
            // continue on the nonzero-only path below.
            if(Object.ReferenceEquals(mat, null))
                return base.Add(transposeA, transposeB, factor, matrix);

            // Check dimensions
            ThrowHelper.CheckDimensionsAdd(this, transposeA, transposeB, matrix);

            SparseMatrix result;

            // If this matrix is sparse, we'll use it as values as well
            if(transposeA == TransposeOperation.None ||
                transposeA == TransposeOperation.Conjugate)
            {
                result = (SparseMatrix)this.Clone();
            }
            else
                result = (SparseMatrix)this.Transpose();

            // Only the nonzeros of the other matrix are visited, so the cost scales with
            // mat.NonzeroCount rather than with the full size.
            if(transposeB == TransposeOperation.None ||
                transposeB == TransposeOperation.Conjugate)
            {
                foreach(RowColumnValueTriplet nzc in mat.NonzeroComponents)
                    result.AddAt(nzc.Row, nzc.Column, factor * nzc.Value);
            }
            else
            {
                // Swapping Row and Column applies the transpose of the other matrix without
                // building it.
                foreach(RowColumnValueTriplet nzc in mat.NonzeroComponents)
                    result.AddAt(nzc.Column, nzc.Row, factor * nzc.Value);
            }

            return result;
        }

        /// <summary>
        /// Returns the element-wise product of the sparse matrix with another matrix.
        /// </summary>
        /// <param name="sparseMatrix">A sparse matrix.</param>
        /// <param name="matrix">The matrix to compute the element-wise product with.</param>
        /// <returns>
        /// A matrix whose components are the products of the corresponding components of
        /// <paramref name="sparseMatrix" /> and <paramref name="matrix" />.
        /// </returns>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="matrix" /> parameter is <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>the <paramref name="sparseMatrix" /> parameter is <see langword="null" />.</para>
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// <paramref name="matrix" /> and <paramref name="sparseMatrix" /> don't have the same
        /// <see cref="Matrix.RowCount" /> and <see cref="Matrix.ColumnCount" />.
        /// </exception>
        public static Matrix ComponentwiseMultiply(SparseMatrix sparseMatrix, Matrix matrix)
        {
            if(Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if(Object.ReferenceEquals(sparseMatrix, null))
                throw new ArgumentNullException("sparseMatrix");

            // Check if other matrix is also sparse
            SparseMatrix mat = matrix as SparseMatrix;
            // The loop below walks the nonzeros of its first argument, so the operand with fewer
            // nonzeros is put first. For example, counts of 20 and 5 swap so that only 5 products
            // are computed. The strict less-than test means the recursive call never swaps back.
            if(!Object.ReferenceEquals(mat, null) && mat.NonzeroCount < sparseMatrix.NonzeroCount)
                return ComponentwiseMultiply(mat, (Matrix)sparseMatrix);

            // Dimension checking
            if(matrix.RowCount != sparseMatrix.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Row, "sparseMatrix");
            // Dimensions are checked after the possible swap, so the parameter names in the
            // exception refer to the operands as they are at this point.
            if(matrix.ColumnCount != sparseMatrix.ColumnCount)
                throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Column, "sparseMatrix");

            // The result starts as a copy of the sparse operand, so positions where that operand
            // is zero stay zero without being visited.
            SparseMatrix result = (SparseMatrix)sparseMatrix.Clone();
            // Values are overwritten through SetValue while the nonzero components of the same
            // matrix are being enumerated.
            foreach(RowColumnValueTriplet nzc in result.NonzeroComponents)
            {
                // The product goes through SetValue, so the structure mapping of the result
                // applies; a product of zero is written through SetValue rather than removed.
                result.SetValue(nzc.Value * matrix.GetValue(nzc.Row, nzc.Column), nzc.Row, nzc.Column);
            }

            return result;
        }

        /// <summary>
        /// Returns the element-wise product of a matrix with a sparse matrix.
        /// </summary>
        /// <param name="matrix">The matrix to compute the element-wise product with.</param>
        /// <param name="sparseMatrix">A sparse matrix.</param>
        /// <returns>
        /// A matrix whose components are the products of the corresponding components of
        /// <paramref name="matrix" /> and <paramref name="sparseMatrix" />.
        /// </returns>
        /// <exception cref="System.ArgumentNullException">
        /// <para>The <paramref name="matrix" /> parameter is <see langword="null" />.</para>
        /// <para>-or-</para>
        /// <para>the <paramref name="sparseMatrix" /> parameter is <see langword="null" />.</para>
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// <paramref name="matrix" /> and <paramref name="sparseMatrix" /> don't have the same
        /// <see cref="Matrix.RowCount" /> and <see cref="Matrix.ColumnCount" />.
        /// </exception>
        public static Matrix ComponentwiseMultiply(Matrix matrix, SparseMatrix sparseMatrix)
        {
            return ComponentwiseMultiply(sparseMatrix, matrix);
        }

        /// <summary>
        /// Returns the sum of all the rows in the matrix.
        /// </summary>
        /// <returns>A dense column vector with the sum of all rows in the current matrix.</returns>
        /// <remarks>
        /// <para>The returned matrix is a dense column vector with length equal to the number
        /// of rows (<see cref="Matrix.RowCount" />) in the current matrix.
        /// Each component in the returned vector is the sum of all the elements in the
        /// corresponding row in the current matrix.</para>
        /// </remarks>
        public override DenseVector GetRowSums()
        {
            DenseVector result = Vector.Create(this.RowCount);
            // Only the nonzero components are accumulated, since zero components add nothing to a
            // sum.
            foreach(RowColumnValueTriplet nzc in this.NonzeroComponents)
            {
                // Several nonzeros in the same row accumulate into one slot. For example, the
                // values 2 and 3 in row 4 give result[4] = 5.
                result.SetValue(result.GetValue(nzc.Row) + nzc.Value, nzc.Row);
            }

            return result;
        }

        /// <summary>
        /// Returns the sum of all the columns in the matrix.
        /// </summary>
        /// <returns>A dense row vector with the sum of all columns in the current matrix.</returns>
        /// <remarks>
        /// <para>The returned matrix is a dense row vector with length equal to the number
        /// of columns (<see cref="Matrix.ColumnCount" />) in the current matrix.
        /// Each component in the returned vector is the sum of all the elements in the
        /// corresponding column in the current matrix.</para>
        /// </remarks>
        public override DenseVector GetColumnSums()
        {
            DenseVector result = Vector.Create(this.ColumnCount);
            foreach(RowColumnValueTriplet nzc in this.NonzeroComponents)
            {
                // Nonzeros in the same column accumulate into that column's slot, just as the row
                // sums do for rows.
                result.SetValue(result.GetValue(nzc.Column) + nzc.Value, nzc.Column);
            }

            return result;
        }

        #endregion
    }
}
