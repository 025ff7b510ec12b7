using System;
using System.Linq;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents the base class for sparse matrices.
    /// </summary>
    /// <typeparam name="T">The generic type parameter of the matrix class.
    /// </typeparam>
    public abstract class SparseMatrix<T> : Matrix<T>
    {
        #region Internal members

        internal int nonzeroCount;

        #endregion

        /// <summary>
        /// Gets an array containing all nonzero elements of the matrix.
        /// </summary>
        /// <param name="rows">The row indices of the nonzero elements.</param>
        /// <param name="columns">The column indices of the
        /// nonzero elements</param>
        /// <returns>All nonzero elements of the matrix.</returns>
        /// <remarks>
        /// <para>
        /// The <paramref name="rows"/> and <paramref name="columns"/>
        /// parameters are standard output parameters that are used to return
        /// row and column indices, respectively, for the values in the
        /// sparse array.
        /// </para>
        /// </remarks>
        public abstract T[] GetNonzeroComponents(
            out int[] rows, out int[] columns);

        /// <summary>
        /// Gets the value of the matrix at the specified row and column,
        /// taking the matrix structure into account.
        /// </summary>
        /// <param name="row">The row for which the value should be
        /// retrieved.</param>
        /// <param name="column">The column for which the value should be
        /// retrieved.</param>
        /// <returns>The value at the specified row and column taking
        /// the matrix structure into account.</returns>
        protected abstract T SparseGetValue(int row, int column);

        /// <summary>
        /// Sets the value of the matrix at the specified index.
        /// </summary>
        /// <param name="value">The new value of the nonzero component.
        /// </param>
        /// <param name="row">The row at which the value should be set.
        /// </param>
        /// <param name="column">The column at which the value should be set.
        /// </param>
        protected abstract void SparseSetValue(T value, int row, int column);

        /// <summary>
        /// Inserts a new element in the sparse matrix.
        /// </summary>
        /// <param name="value">The value of the element.</param>
        /// <param name="row">The row index of the new element.</param>
        /// <param name="column">The column index of the new element.</param>
        /// <exception cref="InvalidOperationException">
        /// Thrown when an attempt is made to insert an entry in a line that
        /// is already full.
        /// </exception>
        public abstract void InsertEntry(T value, int row, int column);

        /// <summary>
        /// Initializes a new instance of the Matrix class.
        /// </summary>
        /// <param name="rowCount">The number of rows.</param>
        /// <param name="columnCount">The number of columns.</param>
        /// <param name="attributes">The attributes of the matrix.</param>
        protected SparseMatrix(int rowCount, int columnCount,
            ArrayAttributes attributes)
            : base(rowCount, columnCount, attributes)
        { }

        /// <summary>
        /// Initializes a new instance of the Matrix class that uses
        /// serialization.
        /// </summary>
        /// <param name="info">The SerializationInfo object containing the
        /// information required to serialize the Matrix object.</param>
        /// <param name="context">The StreamingContext object containing the
        /// source of the serialized stream associated with the Matrix
        /// object.</param>
        protected SparseMatrix(System.Runtime.Serialization.SerializationInfo
            info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context) { }

        #region Protected instance methods

        /// <summary>
        /// Increments the nonzero count, to be called from implementing
        /// methods in derived classes.
        /// </summary>
        protected void IncrementNonzeroCount(int amount)
        {
            // The amount may be negative, so derived classes can lower the count when entries are
            // removed.
            nonzeroCount += amount;
        }

        #endregion

        #region Public instance properties

        /// <summary>
        /// Gets a value indicating whether the matrix is sparse.
        /// </summary>
        /// <value>
        /// This property always returns <b>true</b>.
        /// </value>
        public sealed override bool IsSparse
        {
            get { return true; }
        }

        /// <summary>
        /// Gets the number of nonzero elements in the matrix.
        /// </summary>
        public virtual int NonzeroCount
        {
            get { return nonzeroCount; }
        }

        /// <summary>
        /// Gets the fraction of nonzero components in the matrix.
        /// </summary>
        public double FillFactor
        {
            // The fraction is computed in double, which keeps RowCount*ColumnCount from
            // overflowing int. A 0x0 matrix gives NaN.
            get { return nonzeroCount / ((double)RowCount * (double)ColumnCount); }
        }

        #region Obsolete properties

        /// <summary>
        /// Gets the type of the triangle specified for the matrix.
        /// </summary>
        /// <value>
        /// The triangle marker for the matrix.
        /// </value>
        [Obsolete ("Use the MatrixDiagonal property instead.")]
        public MatrixDiagonal DiagonalMode
        {
            get { return MatrixDiagonal; }
        }
        /// <summary>
        /// Gets the triangle specified for the matrix (upper or lower).
        /// </summary>
        /// <value>
        /// The triangle marker for the matrix.
        /// </value>
        [Obsolete ("Use the MatrixTriangle property instead.")]
        public MatrixTriangle TriangleMode
        {
            get { return MatrixTriangle; }
        }
        #endregion

        #endregion

        #region Public instance methods

        /// <summary>
        /// Gets the value of the matrix at the specified row and column,
        /// taking the matrix structure into account.
        /// </summary>
        /// <param name="row">The row for which the value should be retrieved.
        /// </param>
        /// <param name="column">The column for which the value should be
        /// retrieved.</param>
        /// <returns>The value at the specified row and column taking
        /// the matrix structure into account.</returns>
        public sealed override T GetValue(int row, int column)
        {
            switch (Structure)
            {
                case MatrixStructure.Diagonal:
                    if (row == column)
                        return SparseGetValue(row, column);
                    else return Operations<T>.Zero;

                case MatrixStructure.LowerTriangular:
                case MatrixStructure.UpperTriangular:
                    if (row == column)
                    {
                        // A unit-diagonal triangular matrix reports one on the diagonal whatever
                        // is held in storage.
                        if (IsUnitDiagonal)
                            return Operations<T>.One;
                        else
                            return SparseGetValue(row, column);
                    }
                    else if ((MatrixTriangle == MatrixTriangle.Upper) ^ (row > column))
                        return SparseGetValue(row, column);
                    else return Operations<T>.Zero;

                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    // Only one triangle of a symmetric or Hermitian matrix is stored, and the
                    // diagonal counts as part of it. With upper storage, (2,5) is read directly
                    // while (5,2) is read from (2,5). For a Hermitian matrix the mirrored read
                    // returns the conjugate of the stored value.
                    if ((Attributes.StorageTriangle == MatrixTriangle.Upper) ^ (row >= column))
                        return SparseGetValue(row, column);
                    else if (Structure == MatrixStructure.Hermitian)
                        return Operations<T>.Conjugate(SparseGetValue(column, row));
                    else return SparseGetValue(column, row);

                case MatrixStructure.SkewSymmetric:
                    // Skew-symmetric entries outside the stored triangle are read as the negation
                    // of their mirror. With an upper triangle, (4,1) returns -(1,4). The diagonal
                    // goes through SparseGetValue directly.
                    if ((MatrixTriangle == MatrixTriangle.Upper) ^ (row >= column))
                        return SparseGetValue(row, column);
                    else return Operations<T>.Negate(SparseGetValue(column, row));

                case MatrixStructure.General:
                    return SparseGetValue(row, column);

                default:
                    // Any structure value not listed above is treated as an internal failure. The
                    // return only satisfies the compiler.
                    ThrowHelper.ThrowInvalidOperation();
                    return default(T);
            }
        }

        /// <summary>
        /// Sets the value of the matrix at the specified index.
        /// </summary>
        /// <param name="value">The new value of the nonzero component.
        /// </param>
        /// <param name="row">The row at which the value should be set.
        /// </param>
        /// <param name="column">The column at which the value should be set.
        /// </param>
        public sealed override void SetValue(T value, int row, int column)
        {
            switch (Structure)
            {
                case MatrixStructure.Diagonal:
                    // Off-diagonal components of a diagonal matrix are structurally zero and
                    // cannot be written.
                    if (row == column)
                        SparseSetValue(value, row, column);
                    else
                        throw new ComponentReadOnlyException();
                    break;

                case MatrixStructure.LowerTriangular:
                case MatrixStructure.UpperTriangular:
                    if (row == column)
                    {
                        // Diagonal entries of a unit-diagonal matrix are fixed at one, and
                        // off-diagonal entries outside the triangle are fixed at zero, so writing
                        // either one throws instead of being ignored.
                        if (!IsUnitDiagonal)
                            SparseSetValue(value, row, column);
                        else
                            throw new ComponentReadOnlyException();
                    }
                    else if ((MatrixTriangle == MatrixTriangle.Upper) ^ (row > column))
                        SparseSetValue(value, row, column);
                    else
                        throw new ComponentReadOnlyException();
                    break;

                case MatrixStructure.Symmetric:
                    if ((Attributes.StorageTriangle == MatrixTriangle.Upper) ^ (row >= column))
                        SparseSetValue(value, row, column);
                    else
                        SparseSetValue(value, column, row);
                    break;

                case MatrixStructure.Hermitian:
                    // Writes below the stored triangle of a Hermitian matrix are conjugated and
                    // mirrored, so setting (5,2) to a+bi stores a-bi at (2,5), and reading (5,2)
                    // then returns a+bi.
                    if ((Attributes.StorageTriangle == MatrixTriangle.Upper) ^ (row >= column))
                        SparseSetValue(value, row, column);
                    else
                        SparseSetValue(Operations<T>.Conjugate(value), column, row);
                    break;

                case MatrixStructure.SkewSymmetric:
                    // Writes outside the stored triangle are negated and mirrored, so setting
                    // (4,1) to 3 stores -3 at (1,4).
                    if ((MatrixTriangle == MatrixTriangle.Upper) ^ (row >= column))
                        SparseSetValue(value, row, column);
                    else
                        SparseSetValue(Operations<T>.Negate(value), column, row);
                    break;

                case MatrixStructure.General:
                    SparseSetValue(value, row, column);
                    break;
            }
        }

        /// <summary>
        /// Inserts a set of new entries in the sparse matrix.
        /// </summary>
        /// <param name="values">The values of the new entries.</param>
        /// <param name="rows">The row indices of the new entries.</param>
        /// <param name="columns">The column indices of the new entries.
        /// </param>
        public virtual void InsertEntries(T[] values, int[] rows, int[] columns)
        {
            // All three arrays must be non-null and equal in length, because entry i is built from
            // values[i], rows[i] and columns[i].
            if (values == null) throw new ArgumentNullException("values");
            if (rows == null) throw new ArgumentNullException("rows");
            if (columns == null) throw new ArgumentNullException("columns");
            if (values.Length != rows.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "rows");
            if (values.Length != columns.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "columns");

            // Insertion is not atomic. If InsertEntry throws partway through, the entries inserted
            // before it remain in the matrix.
            for (int i = 0; i < values.Length; i++)
                InsertEntry(values[i], rows[i], columns[i]);
        }

        /// <summary>
        /// Inserts the specified values, arranged in a column, in the sparse
        /// matrix.
        /// </summary>
        /// <param name="column">The column of the new entries.</param>
        /// <param name="values">The values of the new entries.</param>
        /// <param name="rows">The row indices of the new entries.</param>
        public virtual void InsertColumn(int column, T[] values, int[] rows)
        {
            if (values == null) throw new ArgumentNullException("values");
            if (rows == null) throw new ArgumentNullException("rows");
            if (values.Length != rows.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "rows");

            for (int i = 0; i < values.Length; i++)
                InsertEntry(values[i], rows[i], column);
        }

        /// <summary>
        /// Inserts the specified values, arranged in a row, in the sparse
        /// matrix.
        /// </summary>
        /// <param name="row">The row of the new entries.</param>
        /// <param name="values">The values of the new entries.</param>
        /// <param name="columns">The column indices of the new entries.</param>
        public virtual void InsertRow(int row, T[] values, int[] columns)
        {
            if (values == null) throw new ArgumentNullException("values");
            if (columns == null) throw new ArgumentNullException("columns");
            if (values.Length != columns.Length)
                ThrowHelper.ThrowDimensionMismatch("values", "columns");

            for (int i = 0; i < values.Length; i++)
                InsertEntry(values[i], row, columns[i]);
        }

        /// <summary>
        /// Inserts the specified values, stored column by column in an array,
        /// as a clique (dense submatrix) in the sparse matrix.
        /// </summary>
        /// <param name="values">The values of the new entries.</param>
        /// <param name="rows">The row indices of the new entries.</param>
        /// <param name="columns">The column indices of the new entries.</param>
        private void InsertClique(T[] values, int[] rows, int[] columns)
        {
            if (values == null) throw new ArgumentNullException("values");
            if (rows == null) throw new ArgumentNullException("rows");
            if (columns == null) throw new ArgumentNullException("columns");
            // The values array is read column by column: entry (rows[j], columns[i]) is taken from
            // index i*rows.Length + j. For 2 rows and 3 columns it needs at least 6 values, and
            // any values beyond that are ignored.
            if (values.Length < rows.Length * columns.Length)
                throw new ArgumentException("The values array is not long enough.");

            for (int i = 0; i < columns.Length; i++)
                for (int j = 0; j < rows.Length; j++)
                    InsertEntry(values[i * rows.Length + j], rows[j], columns[i]);
        }

        /// <summary>
        /// Inserts the specified values, arranged in a clique (dense submatrix),
        /// in the sparse matrix.
        /// </summary>
        /// <param name="values">The values of the new entries.</param>
        /// <param name="rows">The row indices of the new entries.</param>
        /// <param name="columns">The column indices of the new entries.</param>
        public virtual void InsertClique(Matrix<T> values, int[] rows, int[] columns)
        {
            if (values == null) throw new ArgumentNullException("values");
            if (rows == null) throw new ArgumentNullException("rows");
            if (columns == null) throw new ArgumentNullException("columns");
            if (values.RowCount != rows.Length)
                throw new DimensionMismatchException(DimensionType.Row, "values",
                    DimensionType.Length, "rows");
            if (values.ColumnCount != columns.Length)
                throw new DimensionMismatchException(DimensionType.Column, "values",
                    DimensionType.Length, "columns");

            // Entries are inserted column by column, so the local position (j,i) of values goes to
            // (rows[j], columns[i]).
            for (int i = 0; i < columns.Length; i++)
                for (int j = 0; j < rows.Length; j++)
                    InsertEntry(values.GetValue(j, i), rows[j], columns[i]);
        }

        /// <summary>
        /// Adds the specified value to the value at the specified row and column.
        /// </summary>
        /// <param name="row">The row in which to add the value.</param>
        /// <param name="column">The column in which to add the value.</param>
        /// <param name="value">The value to add to the matrix component.</param>
        public virtual void AddAt(int row, int column, T value)
        {
            // Adding zero returns early, so no entry is created for a structural zero and
            // read-only positions are not touched.
            if (Operations<T>.IsZero(value))
                return;
            SetValue(Operations<T>.Add(GetValue(row, column), value), row, column);
        }

        /// <summary>
        /// Multiplies the value at the specified row and column with the
        /// specified value, and assigns the result to the matrix component.
        /// </summary>
        /// <param name="row">The row of the matrix component to modify.</param>
        /// <param name="column">The column of the matrix component to modify.</param>
        /// <param name="value">The value with which the value in the matrix is
        /// multiplied.</param>
        public virtual void MultiplyAt(int row, int column, T value)
        {
            // There is no early return for a factor of one here, so even a no-op multiply goes
            // through SetValue and can throw on read-only positions.
            SetValue(Operations<T>.Multiply(GetValue(row, column), value), row,
                column);
        }

        /// <summary>
        /// Divides the value at the specified row and column with the
        /// specified value, and assigns the result to the matrix component.
        /// </summary>
        /// <param name="row">The row of the matrix component to modify.</param>
        /// <param name="column">The column of the matrix component to modify.</param>
        /// <param name="value">The value with which the value in the matrix is
        /// divided.</param>
        public virtual void DivideAt(int row, int column, T value)
        {
            SetValue(Operations<T>.Divide(GetValue(row, column), value), row, column);
        }

        /// <summary>
        /// Subtracts the specified value from the value at the specified row and
        /// column.
        /// </summary>
        /// <param name="row">The row from which to subtract the value.</param>
        /// <param name="column">The column from which to subtract the value.</param>
        /// <param name="value">The value to subtract from the matrix component.</param>
        public virtual void SubtractAt(int row, int column, T value)
        {
            // Subtracting zero returns early for the same reason as in AddAt.
            if (Operations<T>.IsZero(value)) return;
            
            SetValue(Operations<T>.Subtract(GetValue(row, column), value), row, column);
        }

        /// <summary>
        /// Swaps two rows of the matrix.
        /// </summary>
        /// <param name="row1">The first row to swap.</param>
        /// <param name="row2">The second row to swap.</param>
        /// <returns>The matrix itself.</returns>
        public override Matrix<T> SwapRows(int row1, int row2)
        {
            // Swapping a row with itself is skipped, which saves a full pass over the columns.
            if (row1 == row2)
                return this;

            // Rows are swapped through SparseGetValue and SparseSetValue on the raw storage, not
            // GetValue and SetValue, so structure rules such as read-only triangles, symmetric
            // mirroring and unit diagonals are not applied here.
            for (int column = 0; column < ColumnCount; column++)
            {
                T temp = SparseGetValue(row1, column);
                SparseSetValue(SparseGetValue(row2, column), row1, column);
                SparseSetValue(temp, row2, column);
            }
            return this;
        }

        /// <summary>
        /// Gets the determinant of the matrix.
        /// </summary>
        /// <returns>The determinant of the matrix.</returns>
        public override T GetDeterminant()
        {
            // The determinant is defined only for square matrices, so the check runs before any
            // factorization work.
            CheckSquare();

            // Use an LU factorization to compute the determinant of the matrix
            LUDecomposition<T> factorization = DecompositionFactory<T>.Instance.CreateSparseLU(this, false);

            return factorization.GetDeterminant();
        }
        #endregion

        #region Overridden methods

        /// <summary>
        /// Adds the specified multiple of the specified matrix to the current
        /// matrix, and returns the result in the current matrix or the
        /// specified result matrix.
        /// </summary>
        /// <param name="leftOperation">The operation applied to the current
        /// matrix before scaling with <paramref name="factor"/>.</param>
        /// <param name="factor">The scale factor by which <paramref name="other"/>
        /// is multiplied.</param>
        /// <param name="other">The matrix added to the current matrix after
        /// scaling with <paramref name="factor"/>.</param>
        /// <param name="rightOperation">The operation applied to the
        /// <paramref name="other"/> matrix before scaling with
        /// <paramref name="factor"/>.</param>
        /// <param name="result">The matrix to which the result of the addition
        /// should be written.</param>
        /// <returns>The matrix resulting from the addition.</returns>
        protected override Matrix<T> AddScaledAsLeftCore(TransposeOperation leftOperation,
            T factor, Matrix<T> other, TransposeOperation rightOperation, Matrix<T> result)
        {
            // With a zero factor the result is a copy of this matrix. leftOperation and the result
            // argument are not applied on this path.
            if (Operations<T>.IsZero(factor))
                return this.Clone();

            var otherSparseMatrix = other as SparseMatrix<T>;
            // The sparse path below is used only when other is sparse and result is null or
            // sparse. In every other case the base implementation handles the addition. The result
            // argument is never written on the sparse path, and the sum is always returned as a
            // new matrix.
            if (otherSparseMatrix == null || !(result == null || result is SparseMatrix<T>))
                return base.AddScaledAsLeftCore(leftOperation, factor, other, rightOperation, result);

            ThrowHelper.CheckDimensionsAdd(this, leftOperation, rightOperation, other);

            SparseMatrix<T> sparseMatrix;
            // Conjugate is treated the same as NoTranspose here, so no conjugation is applied to
            // either operand.
            if (leftOperation == TransposeOperation.None ||
                leftOperation == TransposeOperation.Conjugate)
                sparseMatrix = (SparseMatrix<T>)Clone();
            else
                sparseMatrix = (SparseMatrix<T>)Transpose();

            if (rightOperation == TransposeOperation.None ||
                rightOperation == TransposeOperation.Conjugate)
            {
                // Each nonzero of other is added through AddAt, which goes through SetValue. A
                // target that is structurally read-only at that position will throw.
                foreach (var triplet in otherSparseMatrix.NonzeroComponents)
                    sparseMatrix.AddAt(triplet.Row, triplet.Column,
                        Operations<T>.Multiply(factor, triplet.Value));
            }
            else
            {
                // A transposed right operand is handled by swapping row and column for each
                // nonzero instead of building its transpose.
                foreach (var triplet in otherSparseMatrix.NonzeroComponents)
                    sparseMatrix.AddAt(triplet.Column, triplet.Row,
                        Operations<T>.Multiply(factor, triplet.Value));
            }
            return sparseMatrix;
        }
        #endregion

        /// <summary>
        /// Computes the componentwise multiplication of a sparse and
        /// a general matrix.
        /// </summary>
        /// <param name="sparseMatrix">The sparse matrix.</param>
        /// <param name="matrix">The general matrix.</param>
        /// <returns>The result, a new componentwise multiplicated,
        /// sparse matrix.</returns>
        /// <remarks>
        /// This static method implements componentwise multiplication as
        /// defined in the<see cref="Matrix{T}.ComponentwiseMultiply"/> method
        /// and can be used to override the default behavior of returning a dense matrix.
        /// </remarks>
        public static Matrix<T> ComponentwiseMultiply(SparseMatrix<T> sparseMatrix, Matrix<T> matrix)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            if (sparseMatrix == null) throw new ArgumentNullException("sparseMatrix{T}");

            // Use best performance if there are few nonzeros in the matrix argument
            SparseMatrix<T> sparseArgument = matrix as SparseMatrix<T>;
            // The operand with fewer nonzeros becomes the one iterated, because only its stored
            // entries can give a nonzero product. When the counts are equal no swap happens, so
            // the recursion cannot loop.
            if (sparseArgument != null && sparseArgument.NonzeroCount < sparseMatrix.NonzeroCount)
                return SparseMatrix<T>.ComponentwiseMultiply(sparseArgument, (Matrix<T>)sparseMatrix);

            if (matrix.RowCount != sparseMatrix.RowCount)
                throw ThrowHelper.RowCountMismatch("matrix", "sparseMatrix{T}");
            if (matrix.ColumnCount != sparseMatrix.ColumnCount)
                throw ThrowHelper.ColumnCountMismatch("matrix", "sparseMatrix{T}");

            // The result keeps the sparsity pattern and structure of the sparse operand. Products
            // that come out as zero may still take up stored entries.
            var result = (SparseMatrix<T>)sparseMatrix.Clone();

            // Each stored entry is overwritten in place while NonzeroComponents is enumerated.
            // This relies on SetValue over existing positions leaving that enumeration valid.
            foreach (var triplet in result.NonzeroComponents)
                result.SetValue(
                    Operations<T>.Multiply(triplet.Value, matrix.GetValue(triplet.Row, triplet.Column)),
                        triplet.Row, triplet.Column);

            return result;
        }

        /// <summary>
        /// Computes the componentwise multiplication of a sparse and
        /// a general matrix.
        /// </summary>
        /// <param name="matrix">The multiplicant.</param>
        /// <param name="sparseMatrix">The sparse multiplicant.</param>
        /// <returns>The result of the componentwise multiplication.</returns>
        public static Matrix<T> ComponentwiseMultiply(
            Matrix<T> matrix, SparseMatrix<T> sparseMatrix)
        {
            return SparseMatrix<T>.ComponentwiseMultiply(sparseMatrix, matrix);
        }

        /// <summary>
        /// Sums the matrix elements by rows and returns the
        /// result in form of a vector.
        /// </summary>
        /// <returns>The elementwise sum by rows.</returns>
        public override DenseVector<T> GetRowSums()
        {
            var result = Vector<T>.Create(RowCount);

            // Only stored nonzeros are summed. For symmetric, skew or unit-diagonal structures
            // these may not match the logical entries, depending on what NonzeroComponents yields.
            foreach (var item in NonzeroComponents)
            {
                result.SetValue(Operations<T>.Add(result.GetValue(item.Row), item.Value),
                    item.Row);
            }

            return result;
        }

        /// <summary>
        /// Sums the matrix elements by columns and returns the
        /// result in form of a vector.
        /// </summary>
        /// <returns>The elementwise sum by columns.</returns>
        public override DenseVector<T> GetColumnSums()
        {
            var result = Vector<T>.Create(ColumnCount);

            foreach (var item in NonzeroComponents)
            {
                result.SetValue(Operations<T>.Add(result.GetValue(item.Column), item.Value),
                    item.Column);
            }

            return result;
        }
    }
}
