#region Using directives

using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;
using System.Diagnostics;
using System;
using Extreme.Mathematics.Implementation;
using Extreme.Collections;
using System.Collections.Generic;
using Extreme.Mathematics;

using System.Runtime.Serialization;

#endregion

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a hermitian matrix.
    /// </summary>
    /// <typeparam name="T">The matrix element type.</typeparam>
    /// <remarks>
    /// <para>A hermitian matrix is a complex square matrix with 
    /// the additional property that
    /// the component A<sub>k,l</sub> at (k, l) is the complex 
    /// conjugate of the component at (l, k).
    /// Note that the diagonal elements of a hermitian matrix thus
    /// must have real values (imaginary parts of zero).</para>
    /// <para>If the type parameter <typeparamref name="T"/> is not <see cref="Complex"/>,
    /// support for hermitian matrices is not provided.</para>
    /// </remarks>
    [Serializable]
    [DebuggerDisplay("{RowCount}x{ColumnCount} {GetType().Name}")]
    [DebuggerTypeProxy(typeof(HermitianMatrix<>.DebugView))]
    public sealed class HermitianMatrix<T> : Matrix<T>, ISerializable
    {
        #region Public constructors

#pragma warning disable CS0618 // Type or member is obsolete
        /// <summary>
        /// Initializes a new empty hermitian matrix.
        /// </summary>
        /// <param name="dimension">
        /// Specifies the number of columns and rows for the matrix.
        /// </param>
        /// <remarks>
        /// <para>
        /// The constructors supporting the creation of hermitian matrices
        /// are obsolete. Use the factory methods in <see cref="Matrix{T}"/>
        /// to create new instances.
        /// </para>
        /// </remarks>
        [Obsolete("Use the corresponding Matrix<T>.CreateHermitian() method instead.")]
        public HermitianMatrix(int dimension) : base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Hermitian)
        {
            // Allocates a full dimension-by-dimension column-major block although only one
            // triangle is read; triangleMode keeps its field default of Upper.
            storage = new Array2D<T>(dimension, dimension);
        }

        /// <summary>
        /// Initializes a new hermitian matrix with the specified dimension, elements,
        /// element order and triangle mode.
        /// </summary>
        /// <param name="dimension">The number of columns and rows in
        /// the matrix.</param>
        /// <param name="values">The array containing the matrix elements.</param>
        /// <param name="triangleMode">Specifies whether the upper triangle
        /// of the matrix's elements is stored in the array, or whether the lower
        /// triangle is stored.</param>
        /// <remarks>
        /// <para>Contrary to most other methods and constructors in the classes
        /// implementing <see cref="Matrix{T}"/>, no copy of the array
        /// is made in this constructor. Consequently, if an array
        /// of a different order is passed (for example, not a triangle
        /// as specified by <paramref name="triangleMode"/>), the results are unpredictable.</para>
        /// <para>
        /// The constructors supporting the creation of hermitian matrices
        /// are obsolete. Use the factory methods in <see cref="Matrix{T}"/>
        /// to create new instances.
        /// </para>
        /// </remarks>
        [Obsolete("Use the corresponding Matrix<T>.CreateHermitian() method instead.")]
        public HermitianMatrix(int dimension, T[] values, MatrixTriangle triangleMode) :
            this(dimension, values, triangleMode, true) { }

        /// <summary>
        /// Initializes a new hermitian matrix with specified dimension, elements,
        /// element order, triangle mode, and the option to reuse the element
        /// array without copying it.
        /// </summary>
        /// <param name="dimension">The number of columns and rows in the
        /// matrix.</param>
        /// <param name="values">The elements of the matrix as a one-dimensional
        /// array.</param>
        /// <param name="triangleMode">Specifies whether the upper triangle
        /// of the matrix's elements is stored in the array, or whether the lower
        /// triangle is stored.</param>
        /// <param name="reuseComponentArray">Determines whether the component
        /// array should be reused.</param>
        /// <remarks>
        /// <para>Contrary to most other methods and constructors in the classes
        /// implementing <see cref="Matrix{T}"/>, no copy of the array
        /// is made in this constructor if <paramref name="reuseComponentArray"/> is true.
        /// Consequently, if an array
        /// of a different order is passed (for example, not a triangle
        /// as specified by <paramref name="triangleMode"/>), the results are unpredictable.</para>
        /// <para>
        /// The constructors supporting the creation of hermitian matrices
        /// are obsolete. Use the factory methods in <see cref="Matrix{T}"/>
        /// to create new instances.
        /// </para>
        /// </remarks>
        [Obsolete("Use the corresponding Matrix<T>.CreateHermitian() method instead.")]
        public HermitianMatrix(int dimension, T[] values, MatrixTriangle triangleMode, bool reuseComponentArray) :
            base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Hermitian)
        {
            // Leading dimension equals RowCount, so values must hold at least dimension*dimension
            // elements laid out column-major starting at index 0.
            storage = new Array2D<T>(values, 0, RowCount);
            this.triangleMode = triangleMode;
            // When the array is reused, later writes through SetValue go straight into the
            // caller's array.
            if (!reuseComponentArray)
                CloneData();
        }
#pragma warning restore CS0618 // Type or member is obsolete

        /// <summary>
        /// Lets a hermitian view sit inside a larger column-major block: offset is the index of
        /// element (0,0) and leadingDimension is the stride between columns.
        /// </summary>
        internal HermitianMatrix(int dimension, T[] values, MatrixTriangle triangleMode,
            int offset, int leadingDimension, bool reuseComponentArray) :
            base(dimension, dimension, ArrayAttributes.Default | ArrayAttributes.Hermitian)
        {
            storage = new Array2D<T>(values, offset, leadingDimension);
            this.triangleMode = triangleMode;
            if (!reuseComponentArray)
                CloneData();
        }

        /// <summary>
        /// Restores the state written by GetObjectData. "values" is the full array from ToArray and
        /// is read back with leading dimension RowCount, so it must hold RowCount*RowCount
        /// elements.
        /// </summary>
        private HermitianMatrix(SerializationInfo info, StreamingContext context) :
            base(info, context)
        {
            triangleMode = (MatrixTriangle)info.GetInt32("uplo");
            T[] values = (T[])info.GetValue("values", typeof(T[]));
            storage = new Array2D<T>(values, 0, RowCount);
        }
        #endregion


        #region Public methods
        /// <summary>
        /// Returns a triangular view that shares this matrix's array, with no copy made.
        /// </summary>
        public TriangularMatrix<T> ExtractLowerTriangle()
        {
            return ExtractLowerTriangle(MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// Both triangles map onto the one stored triangle. When Lower is stored, the view reads it
        /// column-major. When Upper is stored, it reads the same array row-major, which turns the
        /// stored upper half into the lower half. Reading row-major transposes without conjugating,
        /// so off-diagonal values of the view are the stored values, not their conjugates.
        /// </summary>
        public TriangularMatrix<T> ExtractLowerTriangle(MatrixDiagonal unitDiagonal)
        {
            return new TriangularMatrix<T>(MatrixTriangle.Lower,
                RowCount, ColumnCount,
                Storage.Values, Storage.Offset, Storage.LeadingDimension,
                unitDiagonal,
                triangleMode == MatrixTriangle.Lower ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor, true);
        }

        /// <summary>
        /// Returns a triangular view that shares this matrix's array, with no copy made.
        /// </summary>
        public TriangularMatrix<T> ExtractUpperTriangle()
        {
            return ExtractUpperTriangle(MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// This mirrors ExtractLowerTriangle: a stored Lower triangle read row-major serves as the
        /// upper half.
        /// </summary>
        public TriangularMatrix<T> ExtractUpperTriangle(MatrixDiagonal unitDiagonal)
        {
            return new TriangularMatrix<T>(MatrixTriangle.Upper,
                RowCount, ColumnCount,
                Storage.Values, Storage.Offset, Storage.LeadingDimension,
                unitDiagonal,
                (triangleMode == MatrixTriangle.Upper ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor), true);
        }

        /// <summary>
        /// Extracts a hermitian matrix from the upper or lower triangle of the specified matrix.
        /// </summary>
        /// <param name="triangleMode">The matrix triangle to copy.</param>
        /// <param name="reuseComponentArray">If true, the returned matrix will use the
        /// array of the specified matrix, otherwise, a new copy is created.</param>
        public static HermitianMatrix<T> Extract(
            DenseMatrix<T> matrix,
            MatrixTriangle triangleMode,
            bool reuseComponentArray)
        {
            // Uses matrix.RowCount as the dimension, so a matrix with fewer columns than rows
            // fails the column-count check below.
            return HermitianMatrix<T>.Extract(matrix, matrix.RowCount, 0, 0,
                triangleMode, reuseComponentArray);
        }

        /// <summary>
        /// The dimension-by-dimension block at (startRow, startColumn) must lie inside matrix. A
        /// dimension of 0 still needs valid start indices.
        /// </summary>
        public static HermitianMatrix<T> Extract(
            DenseMatrix<T> matrix, int dimension,
            int startRow, int startColumn,
            MatrixTriangle triangleMode,
            bool reuseComponentArray)
        {
            if (matrix == null)
                throw new ArgumentNullException("matrix");
            if (dimension < 0)
                throw new ArgumentOutOfRangeException("dimension");
            if (startRow < 0 || startRow >= matrix.RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (startColumn < 0 || startColumn >= matrix.ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (startRow + dimension > matrix.RowCount)
                throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
            if (startColumn + dimension > matrix.ColumnCount)
                throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

            // A shared array cannot have its diagonal adjusted, so a reused block is refused
            // unless every diagonal element equals its own conjugate.
            if (reuseComponentArray)
            {
                // This loop reads the diagonal of the block at startRow and startColumn, which
                // holds the elements the result will use.
                for (int i = 0; i < dimension; ++i)
                    if (!Operations<T>.EqualTo(matrix[startRow + i, startColumn + i], Operations<T>.Conjugate(matrix[startRow + i, startColumn + i])))
                        throw new InvalidOperationException("All diagonal elements must be real.");
            }

            HermitianMatrix<T> result;
            // For column-major storage, element (startRow, startColumn) sits at offset + startRow
            // + ld*startColumn. For example, with ld=5, startRow=1 and startColumn=2, that is
            // offset+11.
            if (matrix.ElementOrder == MatrixElementOrder.ColumnMajor)
            {
                result = new HermitianMatrix<T>(dimension, matrix.Storage.Values, triangleMode,
                    matrix.Storage.Offset + startRow + matrix.Storage.LeadingDimension * startColumn,
                    matrix.Storage.LeadingDimension, true);
            }
            else
            {
                // Storage transposed, swap upper and lower triangles
                triangleMode = (triangleMode == MatrixTriangle.Upper ?
                    MatrixTriangle.Lower : MatrixTriangle.Upper);
                // Row-major storage is the transpose of a column-major layout with the same
                // leading dimension, so the start index swaps roles: offset + startRow*ld +
                // startColumn.
                result = new HermitianMatrix<T>(dimension, matrix.Storage.Values, triangleMode,
                    matrix.Storage.Offset + startRow * matrix.Storage.LeadingDimension + startColumn,
                    matrix.Storage.LeadingDimension, true);
            }

            // A copy owns its own data, so its diagonal can be forced real.
            if (!reuseComponentArray)
            {
                result.CloneData();
                // Replaces each diagonal value d with (d + conj(d)) / 2, its real part. For
                // example, 3+4i becomes 3. ScaleByPowerOfTwo with -1 halves the value.
                for (int i = 0; i < dimension; ++i)
                    result[i, i] = Operations<T>.ScaleByPowerOfTwo(Operations<T>.Add(result[i, i], Operations<T>.Conjugate(result[i, i])), -1);
            }
            return result;
        }

        /// <summary>
        /// Extracts a hermitian matrix from the upper or lower triangle of the specified matrix.
        /// </summary>
        /// <param name="triangleMode">The matrix triangle to extract.</param>
        public static HermitianMatrix<T> Extract(
            Matrix<T> matrix, int dimension,
            int startRow, int startColumn,
            MatrixTriangle triangleMode)
        {
            // This overload works on any Matrix type and always copies the data.
            if (matrix == null)
                throw new ArgumentNullException("matrix");
            if (dimension < 0)
                throw new ArgumentOutOfRangeException("dimension");
            if (startRow < 0 || startRow >= matrix.RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (startColumn < 0 || startColumn >= matrix.ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (startRow + dimension > matrix.RowCount)
                throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
            if (startColumn + dimension > matrix.ColumnCount)
                throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

            // Starts from a zero-filled column-major array of dimension*dimension elements, so the
            // unused triangle holds zeros.
            var result = Matrix<T>.CreateHermitian(dimension, new T[dimension * dimension], triangleMode);

            // Upper mode: the row segment of source row startRow+i, taken from the diagonal to the
            // block's last column, becomes stored column i from the diagonal down. Column i of a
            // hermitian matrix from the diagonal down is the lower half, so the source's upper row
            // lands there.
            if (triangleMode == MatrixTriangle.Upper)
                for (int i = 0; i < dimension; i++)
                    matrix.GetRow(startRow + i, startColumn + i, startColumn + dimension - 1).CopyTo(
                        result.GetColumn(i, i, dimension - 1));
            else
                for (int i = 0; i < dimension; i++)
                    matrix.GetColumn(startColumn + i, startRow + i, startRow + dimension - 1).CopyTo(
                        result.GetColumn(i, i, dimension - 1));

            // Forces the diagonal real by keeping only the real part, for example 5-2i becomes 5.
            for (int i = 0; i < dimension; i++)
                result[i, i] = Operations<T>.ScaleByPowerOfTwo(Operations<T>.Add(result[i, i], Operations<T>.Conjugate(result[i, i])), -1);

            return result;
        }

        /// <summary>
        /// With Left, the result is n-by-n where n is matrix.ColumnCount.
        /// </summary>
        public static HermitianMatrix<T> FromOuterProduct(Matrix<T> matrix)
        {
            return FromOuterProduct(matrix, MatrixOperationSide.Left);
        }

        /// <summary>
        /// Left builds the conjugate transpose of A times A (n = ColumnCount, summed over k =
        /// RowCount). Right builds A times the conjugate transpose of A (n = RowCount, summed over
        /// k = ColumnCount).
        /// </summary>
        public static HermitianMatrix<T> FromOuterProduct(Matrix<T> matrix, MatrixOperationSide side)
        {
            if (matrix == null)
                throw new ArgumentNullException("matrix");

            int n = side == MatrixOperationSide.Left ? matrix.ColumnCount : matrix.RowCount;
            int k = side == MatrixOperationSide.Left ? matrix.RowCount : matrix.ColumnCount;
            var result = Matrix<T>.CreateHermitian(n);

            DenseMatrix<T> dense = matrix as DenseMatrix<T>;
            if (dense != null)
            {
                var storage = dense.GetRawStorage();
                if (side == MatrixOperationSide.Left)
                {
                    // The mask reduces ConjugateTranspose to what the element type supports, which
                    // is plain Transpose for a real T.
                    var transposeOp = TransposeOperation.ConjugateTranspose & Operations<T>.TransposeMask;
                    CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                        result.triangleMode, transposeOp, n, k, Operations<T>.One, storage, Operations<T>.Zero, result.Storage);
                }
                else
                {
                    // This call passes the same storage as the Left branch, with
                    // TransposeOperation.None and n and k swapped.
                    CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                        result.triangleMode, TransposeOperation.None, n, k, Operations<T>.One, storage, Operations<T>.Zero, result.Storage);
                }
            }
            else
            {
                // The non-dense path fills each row of the result from its diagonal to the right,
                // one column or row of matrix at a time.
                int row = 0;
                if (side == MatrixOperationSide.Left)
                {
                    foreach (var col in matrix.Columns)
                    {
                        // The diagonal entry is the squared norm, which is real.
                        result[row, row] = col.NormSquared();
                        // Bounded by n, the dimension of result.
                        for (int colIndex = row + 1; colIndex < n; colIndex++)
                            result[row, colIndex] = col.ConjugateDotProduct(matrix.GetColumn(colIndex));
                        ++row;
                    }
                }
                else
                {
                    // Each row of matrix supplies one row of the result.
                    foreach (var r_o_w in matrix.Rows)
                    {
                        result[row, row] = r_o_w.NormSquared();
                        for (int col = row + 1; col < n; col++)
                            result[row, col] = matrix.GetRow(col).ConjugateDotProduct(r_o_w);
                        ++row;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Outer product with middle matrix
        /// </summary>
        public static HermitianMatrix<T> FromOuterProduct(Matrix<T> matrix, Matrix<T> middleMatrix, MatrixOperationSide side)
        {
            if (matrix == null)
                throw new ArgumentNullException("matrix");

            // n and k are chosen the same way as in the two-argument FromOuterProduct.
            int n = side == MatrixOperationSide.Left ? matrix.ColumnCount : matrix.RowCount,
                k = side == MatrixOperationSide.Left ? matrix.RowCount : matrix.ColumnCount;

            var result = Matrix<T>.CreateHermitian(n);

            DenseMatrix<T> dense = matrix as DenseMatrix<T>;
            if (dense != null)
            {
                // A row-major dense matrix is the transpose of its column-major reading, so the
                // side is flipped to compensate.
                if (dense.ElementOrder == MatrixElementOrder.RowMajor)
                    side = side == MatrixOperationSide.Left ? MatrixOperationSide.Right : MatrixOperationSide.Left;

                if (side == MatrixOperationSide.Left)
                {
                    // middleMatrix is not used on the dense path; only matrix reaches the rank
                    // update.
                    CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(result.triangleMode,
                        TransposeOperation.Transpose, n, k, Operations<T>.One, dense.Storage, Operations<T>.Zero, result.Storage);
                }
                else
                {
                    CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(result.triangleMode,
                        TransposeOperation.None, n, k, Operations<T>.One, dense.Storage, Operations<T>.Zero, result.Storage);
                }
            }
            else
            {
                // The non-dense path computes middleMatrix times each column, then matrix
                // transposed times that product, and writes the result into row row.
                int row = 0;
                // Both buffers have length k.
                var vector = Vector<T>.Create(k);
                var resultVector = Vector<T>.Create(k);

                // Both branches below are identical, so side does not change this path.
                if (side == MatrixOperationSide.Left)
                {
                    foreach (var col in matrix.Columns)
                    {
                        middleMatrix.MultiplyInto(col, vector);
                        // row is advanced in the inner loop and again in the outer loop, so the
                        // outer loop visits fewer rows than there are columns.
                        for (int cols = row; cols < k; cols++)
                        {
                            matrix.MultiplyInto(TransposeOperation.Transpose, vector, resultVector);
                            for (int i = row; i < k; i++)
                                result[row, i] = resultVector[i];
                            ++row;
                        }
                        ++row;
                    }
                }
                else
                {
                    foreach (var col in matrix.Columns)
                    {
                        middleMatrix.MultiplyInto(col, vector);
                        for (int cols = row; cols < k; cols++)
                        {
                            matrix.MultiplyInto(TransposeOperation.Transpose, vector, resultVector);
                            for (int i = row; i < k; i++)
                                result[row, i] = resultVector[i];
                            ++row;
                        }
                        ++row;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Backs the debugger display. It shows the full rows and columns, whose values come
        /// through GetValue, with the stored mode listed next to them.
        /// </summary>
        private class DebugView
        {
            private HermitianMatrix<T> matrix;
            public DebugView(HermitianMatrix<T> matrix)
            {
                this.matrix = matrix;
            }

            public RowCollection<T> Rows
            {
                get { return this.matrix.Rows; }
            }
            public ColumnCollection<T> Columns
            {
                get { return this.matrix.Columns; }
            }
            public MatrixTriangle TriangleMode
            {
                get { return this.matrix.TriangleMode; }
            }
        }
        #endregion

        #region Public properties

        /// <summary>
        /// This is the triangle that the storage actually holds. The other triangle is derived by
        /// conjugation.
        /// </summary>
        public MatrixTriangle TriangleMode
        {
            get { return triangleMode; }
        }

        /// <summary>
        /// Storage is always read column-major, even when a view is built over a row-major source
        /// array.
        /// </summary>
        public override MatrixElementOrder ElementOrder
        {
            get { return MatrixElementOrder.ColumnMajor; }
        }

        /// <summary>
        /// Determines whether the specified element can be changed.
        /// </summary>
        /// <param name="row">The row of the element to check.</param>
        /// <param name="column">The column of the element to check.</param>
        /// <returns>True if the element can be changed using a <c>SetValue</c> method,
        /// false otherwise.</returns>
        public override bool IsElementWritable(int row, int column)
        {
            return true;
        }

        public override bool IsSparse
        {
            get { return false; }
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Maps (row, column) into the column-major backing array.
        /// </summary>
        private int GetIndex(int row, int column)
        {
            return storage.Offset + row + column * storage.LeadingDimension;
        }
        #endregion

        #region Methods
        /// <summary>
        /// Returns the value of the element at the specified row and column.
        /// </summary>
        /// <param name="row">The row of the element whose value to return.</param>
        /// <param name="column">The column of the element whose value to return.</param>
        /// <returns>The value of the element at the specified
        /// row and column in the array.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="row"/> or <paramref name="column"/> are less than zero or
        /// greater than or equal to the number of rows or columns in the matrix,
        /// respectively.</exception>
        public override T GetValue(int row, int column)
        {
            // An element outside the stored triangle is read as the conjugate of its mirror
            // element. For example, with Upper stored, (2,0) returns conj(storage[0,2]). The
            // diagonal is read directly.
            if (row > column)
                if (triangleMode == MatrixTriangle.Upper)
                    return Operations<T>.Conjugate(storage[column, row]);
                else
                    return storage[row, column];
            else if (row < column)
                if (triangleMode == MatrixTriangle.Upper)
                    return storage[row, column];
                else
                    return Operations<T>.Conjugate(storage[column, row]);
            else
                return storage[row, column];
        }

        /// <summary>
        /// Modifies the value of the element at the specified row and column.
        /// </summary>
        /// <param name="value">The new value of the element at the specified
        /// row and column.</param>
        /// <param name="row">The row of the element whose value to modify.</param>
        /// <param name="column">The column of the element whose value to modify.</param>
        /// <exception cref="ArgumentException">
        /// The specified element cannot be changed.</exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="row"/> or <paramref name="column"/> are less than zero or
        /// greater than or equal to the number of rows or columns in the matrix,
        /// respectively.</exception>
        public override void SetValue(T value, int row, int column)
        {
            // A write outside the stored triangle goes to the mirror position as its conjugate,
            // so a later read of (row, column) returns the written value. The
            // diagonal value is stored as given, without forcing it real.
            if (triangleMode == MatrixTriangle.Upper)
                if (row > column)
                    storage[column, row] = Operations<T>.Conjugate(value);
                else
                    storage[row, column] = value;
            else
            // Lower mode
                if (row >= column)
                    storage[row, column] = value;
                else
                    storage[column, row] = Operations<T>.Conjugate(value);
        }

        /// <summary>
        /// Swaps the contents of the specified rows and columns.
        /// </summary>
        /// <param name="index1">The index of the first row (and column) to swap.</param>
        /// <param name="index2">The index of the second row (and column) to swap.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="index1"/> or <paramref name="index2"/> are less than zero or
        /// greater than or equal to the number of rows or columns in the matrix,
        /// respectively.</exception>
        public void SwapRowsAndColumns(int index1, int index2)
        {
            // Swaps row and column index1 with row and column index2 at once, which keeps the
            // matrix hermitian. Works only on the stored triangle.
            if (index1 < 0 || index1 >= RowCount)
                throw new ArgumentOutOfRangeException("index1");
            if (index2 < 0 || index2 >= RowCount)
                throw new ArgumentOutOfRangeException("index2");
            // After this step index1 < index2 always holds, and the segment lengths below depend
            // on it.
            if (index1 == index2)
                return;
            if (index2 < index1)
            {
                int temp = index1;
                index1 = index2;
                index2 = temp;
            }

            // The two diagonal entries trade places directly.
            int elementIndex1 = storage.GetIndex(index1, index1);
            int elementIndex2 = storage.GetIndex(index2, index2);
            T t = storage.Values[elementIndex1];
            storage.Values[elementIndex1] = storage.Values[elementIndex2];
            storage.Values[elementIndex2] = t;

            // The stored triangle splits into three segments. Entries above index1 are swapped
            // between columns index1 and index2. Entries strictly between the two indices pair row
            // index1 with column index2. Entries after index2 pair the two rows. For example, with
            // n=5, index1=1 and index2=3, the segment lengths are 1, 1 and 1.
            if (TriangleMode == MatrixTriangle.Upper)
            {
                CoreImplementations<T>.LinearAlgebra.Swap(index1, storage.Column(index1), storage.Column(index2));
                CoreImplementations<T>.LinearAlgebra.Swap(index2 - index1 - 1, storage.RowFrom(index1, index1 + 1), storage.ColumnFrom(index1 + 1, index2));
                CoreImplementations<T>.LinearAlgebra.Swap(this.ColumnCount - 1 - index2, storage.RowFrom(index1, index2 + 1), storage.RowFrom(index2, index2 + 1));
            }
            else
            {
                // Lower mode uses the mirrored segments: rows before index1, then the middle band,
                // then the columns below index2.
                CoreImplementations<T>.LinearAlgebra.Swap(index1, storage.Row(index1), storage.Row(index2));
                CoreImplementations<T>.LinearAlgebra.Swap(index2 - index1 - 1, storage.ColumnFrom(index1 + 1, index1), storage.RowFrom(index2, index1 + 1));
                CoreImplementations<T>.LinearAlgebra.Swap(this.ColumnCount - 1 - index2, storage.ColumnFrom(index2 + 1, index1), storage.ColumnFrom(index2 + 1, index2));
            }
        }

        /// <summary>
        /// Returns part of the matrix.
        /// </summary>
        /// <param name="startRow">The row index of the top left corner of the returned part.</param>
        /// <param name="endRow">The row index of the lower right corner of the returned part.</param>
        /// <param name="rowStride">Specifies the increment between indices of the rows to return.</param>
        /// <param name="startColumn">The column index of the top left corner of the returned part.</param>
        /// <param name="endColumn">The column index of the lower right corner of the returned part.</param>
        /// <param name="columnStride">Specifies the increment between indices of the columns to return.</param>
        public override Matrix<T> GetSubmatrix(int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            // Only a contiguous square block on the diagonal is itself hermitian. Any other
            // request, including a reversed range or a stride, falls back to the general base
            // implementation.
            if (startRow != startColumn || endRow != endColumn || rowStride != 1 || columnStride != 1 || startRow > endRow)
                return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);

            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");

            // The block's top-left element is (startRow, startRow), at offset + startRow*(1+ld).
            // The result is a view that shares this array.
            return new HermitianMatrix<T>(1 + endRow - startRow, storage.Values, triangleMode,
                storage.Offset + startRow * (1 + storage.LeadingDimension), storage.LeadingDimension, true);
        }

        /// <summary>
        /// Returns a vector containing elements of a specified row of the matrix.
        /// </summary>
        /// <param name="row">The index of the row whose elements to return.</param>
        /// <returns>A brand new vector containing the values in the specified row.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="row"/> is less than zero or greater than
        /// or equal to the number of columns in the matrix.</exception>
        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            // Delegates to the base class, which reads each element through GetValue, so both
            // triangles are returned.
            return base.GetRow(row, startColumn, endColumn, columnStride, intent);
        }

        /// <summary>
        /// Returns a vector containing elements of a specified column of the matrix.
        /// </summary>
        /// <param name="column">The index of the column whose elements to return.</param>
        /// <returns>A brand new vector containing the values in the specified column.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="column"/> is less than zero or greater than
        /// or equal to the number of columns in the matrix.</exception>
        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            // Delegates to the base class, which reads each element through GetValue.
            return base.GetColumn(column, startRow, endRow, rowStride, intent);
        }

        /// <summary>
        /// Returns a vector containing the elements of a specified
        /// diagonal.
        /// </summary>
        /// <param name="index">Specifies the diagonal that is returned.
        /// If zero, the main diagonal is returned. If greater than zero, the
        /// matrix returns the diagonal that is above the main diagonal. If less
        /// than zero, the method returns the diagonal below the main diagonal.</param>
        /// <returns>A vector containing the elements of the
        /// specified diagonal.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="index"/> is greater than or equal to the number of
        /// columns in the matrix or less than or equal to the additive inverse
        /// of the number of rows in the matrix.</exception>
        public override Vector<T> GetDiagonal(int index, Intent intent)
        {
            // Superdiagonal k and subdiagonal -k are conjugates of each other, so both are served
            // from the stored triangle.
            DenseVector<T> result;

            // Valid indices run from -(RowCount-1) to ColumnCount-1.
            if (index <= -RowCount)
                throw new ArgumentOutOfRangeException("index");
            if (index >= ColumnCount)
                throw new ArgumentOutOfRangeException("index");


            // The stored diagonal is read, and it is conjugated when the requested side is not
            // the stored one.
            bool conjugate = triangleMode == MatrixTriangle.Upper ? index < 0 : index > 0;
            index = Math.Abs(index);
            
            // In Lower mode the stored copy of that diagonal lies below the main diagonal.
            if (triangleMode == MatrixTriangle.Lower)
                index = -index;
            
            // Superdiagonal k starts at element (0,k), at offset + k*ld, and steps by ld+1.
            // Subdiagonal k starts at offset + k. For example, with n=4 and k=1, the result has 3
            // elements.
            if (index > 0)
                result = Vector<T>.Create(Math.Min(RowCount, ColumnCount - index),
                    storage.Values, storage.Offset + index * storage.LeadingDimension, 
                    1 + storage.LeadingDimension);
            else
                result = Vector<T>.Create(Math.Min(RowCount + index, ColumnCount),
                    storage.Values, storage.Offset - index, 1 + storage.LeadingDimension);

            // Without a copy the returned vector shares the matrix storage, so writes to it change
            // the matrix.
            if (intent == Intent.Copy || conjugate)
                result = (DenseVector<T>)result.Clone();
            if (conjugate)
                result.ConjugateInPlace();

            return result;
        }

        /// <summary>
        /// Calculates a matrix function of the current hermitian matrix
        /// using its eigenvalue decomposition.
        /// </summary>
        /// <param name="function">A function that processes a matrix eigenvalue.</param>
        /// <remarks>
        /// The <paramref name="function"/> argument must be a function that corresponds to
        /// a function of the matrix.
        /// </remarks>
        public HermitianMatrix<T> ApplyMatrixFunction(Func<T, T> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");

            // Builds f(A) as the sum over i of f(lambda_i) times the outer product of v_i with
            // itself, starting from a zero matrix. For example, squaring each eigenvalue gives A
            // squared.
            var eigenDecomposition = this.GetEigenvalueDecomposition();
            var vectors = eigenDecomposition.Eigenvectors;
            var values = eigenDecomposition.Eigenvalues;
            var result = Matrix<T>.CreateHermitian(RowCount);
            for (int i = 0; i < RowCount; i++)
                result.AddOuterProduct(function(values[i]), vectors.GetColumn(i));
            return result;
        }

        /// <summary>
        /// Copies only the stored triangle into a new, compact RowCount-by-RowCount array. This
        /// detaches the matrix from a shared or offset source, and the leading dimension becomes
        /// RowCount.
        /// </summary>
        public override void CloneData()
        {
            var newStorage = new Array2D<T>(RowCount, ColumnCount);
            CoreImplementations<T>.LinearAlgebra.Copy(this.triangleMode, RowCount, RowCount, storage, newStorage);
            storage = newStorage;
        }

        #region Rank operations
        /// <summary>
        /// Subtracts the outer product of the specified vector with itself
        /// from this hermitian matrix.
        /// </summary>
        /// <param name="vector">The vector to perform the outer product
        /// operation with.</param>
        /// <returns>A reference to this <see cref="HermitianMatrix{T}"/> instance.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="vector"/> is not of the same dimensions as the matrix.</exception>
        public HermitianMatrix<T> SubtractOuterProduct(Vector<T> vector)
        {
            // This is AddOuterProduct with a factor of -1.
            return AddOuterProduct(Operations<T>.MinusOne, vector);
        }

        /// <summary>
        /// Adds the outer product of the current matrix and the specified
        /// vector to this matrix.
        /// </summary>
        /// <param name="vector">The vector to perform the outer product
        /// operation with.</param>
        /// <returns>A <see cref="HermitianMatrix{T}"/> object representing the sum of
        /// the specified matrix and the outer product of the specified vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="vector"/> is not of the same dimensions as the matrix.</exception>
        public HermitianMatrix<T> AddOuterProduct(Vector<T> vector)
        {
            return AddOuterProduct(Operations<T>.One, vector);
        }

        /// <summary>
        /// Adds the scaled outer product of the current matrix and the specified
        /// vector to this matrix.
        /// </summary>
        /// <param name="vector">The vector to perform the outer product
        /// operation with.</param>
        /// <param name="factor">The factor to multiply the outer product with.</param>
        /// <returns>A <see cref="HermitianMatrix{T}"/> object representing the sum of
        /// the specified matrix and the outer product of the specified vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="vector"/> is not of the same dimensions as the matrix.</exception>
        public HermitianMatrix<T> AddOuterProduct(T factor, Vector<T> vector)
        {
            // The factor goes straight to the rank update.
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (vector.Length != this.RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Row);
            // A zero factor changes nothing, so the call returns at once without touching storage.
            if (Operations<T>.IsZero(factor))
                return this;

            var denseVector = vector as DenseVector<T>;
            // A dense vector uses the packed hermitian rank-1 kernel on the stored triangle.
            if (denseVector != null)
            {
                CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                    this.triangleMode, this.RowCount, factor, denseVector.Storage, this.storage);
                return this;
            }

            var bandVector = vector as BandVector<T>;
            // A band vector is nonzero only in the range from startIndex to endIndex, so only that
            // diagonal block of the matrix is updated.
            if (bandVector != null)
            {
                CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                    this.triangleMode, bandVector.endIndex - bandVector.startIndex, factor,
                    bandVector.Storage, this.storage.From(bandVector.startIndex, bandVector.startIndex));
                return this;
            }

            // The fallback updates one stored column segment at a time while shrinking both
            // vectors. Each update takes the conjugate of one of the two vector elements.
            denseVector = vector.ToDenseVector();
            DenseVector<T> vec;

            if (this.triangleMode == MatrixTriangle.Upper)
            {
                // Upper triangle
                vec = Vector<T>.Create(this.RowCount, this.storage.Values, this.storage.Offset, this.storage.LeadingDimension);
                denseVector.ConjugateInPlace();
                for (int i = 0; i < vector.Length; ++i)
                {
                    vec.AddScaledInPlace(Operations<T>.Multiply(factor, vector[i]), denseVector);
                    // Moves to the next diagonal element, which is one step down plus one
                    // leading-dimension step right, and drops one from the length.
                    vec.Storage = new ArraySlice<T>(vec.Storage.Values, vec.Storage.Offset + 1 + vec.Storage.Stride, vec.Storage.Stride);
                    vec.Length -= 1;
                    denseVector.Storage = denseVector.Storage.Increment();
                    denseVector.Length -= 1;
                }
            }
            else
            {
                // Lower triangle
                vec = Vector<T>.Create(this.RowCount, this.storage.Values, this.storage.Offset, 1);
                for (int i = 0; i < vector.Length; ++i)
                {
                    // The Lower branch walks columns with stride 1 and steps to the next diagonal
                    // element by 1 + leading dimension.
                    vec.AddScaledInPlace(Operations<T>.Multiply(factor, Operations<T>.Conjugate(vector[i])), denseVector);
                    vec.Storage = new ArraySlice<T>(vec.Storage.Values, vec.Storage.Offset + 1 + this.storage.LeadingDimension, vec.Storage.Stride);
                    vec.Length -= 1;
                    denseVector.Storage = denseVector.Storage.Increment();
                    denseVector.Length -= 1;
                }
            }
            return this;
        }

        /// <summary>
        /// Adds the hermitian outer product of the specified arguments to this matrix.
        /// </summary>
        /// <param name="left">The first vector in the hermitian outer product operation.</param>
        /// <param name="right">The second vector in the hermitian outer product operation.</param>
        public HermitianMatrix<T> AddHermitianOuterProduct(T factor, Vector<T> left, Vector<T> right)
        {
            // The two vectors form a symmetric pair, so the result stays hermitian.
            if (left == null)
                throw new ArgumentNullException("left");
            if (right == null)
                throw new ArgumentNullException("right");
            if (left.Length != this.RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "left", DimensionType.Row);
            if (right.Length != this.RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "right", DimensionType.Row);
            if (Operations<T>.IsZero(factor))
                return this;

            // A non-dense argument is converted to a dense copy first.
            var leftDense = left as DenseVector<T>;
            if (leftDense == null)
                leftDense = left.ToDenseVector();

            var rightDense = right as DenseVector<T>;
            if (rightDense == null)
                rightDense = right.ToDenseVector();

            CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                triangleMode, RowCount, factor, leftDense.Storage, rightDense.Storage, this.storage);
            return this;
        }

        /// <summary>
        /// Adds the hermitian outer product of the specified arguments to this matrix.
        /// </summary>
        /// <param name="matrix1">The first matrix in the hermitian outer product operation.</param>
        /// <param name="matrix2">The second matrix in the hermitian outer product operation.</param>
        public HermitianMatrix<T> AddHermitianOuterProduct(T factor, Matrix<T> matrix1, Matrix<T> matrix2)
        {
            // Both matrices must have RowCount rows and the same number of columns. That column
            // count is the inner dimension k of the update.
            if (matrix1 == null)
                throw new ArgumentNullException("matrix1");
            if (matrix2 == null)
                throw new ArgumentNullException("matrix2");
            if (matrix1.ColumnCount != matrix2.ColumnCount)
                throw new DimensionMismatchException(DimensionType.Column, "matrix1", DimensionType.Column, "matrix2");
            if (matrix1.RowCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix1", DimensionType.Row);
            if (matrix2.RowCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix2", DimensionType.Row);
            if (Operations<T>.IsZero(factor))
                return this;

            var dense1 = matrix1.AsDenseMatrix();
            var dense2 = matrix2.AsDenseMatrix();
            // The kernel expects column-major storage, so a row-major argument is converted first.
            if (dense1.ElementOrder == MatrixElementOrder.RowMajor)
                dense1 = dense1.ToDenseMatrix();
            if (dense2.ElementOrder == MatrixElementOrder.RowMajor)
                dense2 = dense2.ToDenseMatrix();

            // The call passes One as the existing-matrix scale, so the product is added to the
            // current contents.
            CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                triangleMode, TransposeOperation.None, RowCount, matrix1.ColumnCount, factor, dense1.Storage, dense2.Storage,
                Operations<T>.One, this.storage);
            return this;
        }

        /// <summary>
        /// Subtracts the outer product of the specified matrix with itself
        /// from this hermitian matrix.
        /// </summary>
        /// <param name="matrix">The matrix to perform the outer product
        /// operation with.</param>
        /// <returns>A reference to this <see cref="HermitianMatrix{T}"/> instance.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="matrix"/> does not have the correct number of rows.</exception>
        public HermitianMatrix<T> SubtractOuterProduct(Matrix<T> matrix)
        {
            // This is AddOuterProduct with a factor of -1 for a matrix.
            return AddOuterProduct(Operations<T>.MinusOne, matrix);
        }

        /// <summary>
        /// Adds the outer product of the current matrix and the specified
        /// matrix to this matrix.
        /// </summary>
        /// <param name="matrix">The matrix to perform the outer product
        /// operation with.</param>
        /// <returns>A <see cref="HermitianMatrix{T}"/> object representing the sum of
        /// the specified matrix and the outer product of the specified vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="matrix"/> does not have the correct number of rows.</exception>
        public HermitianMatrix<T> AddOuterProduct(Matrix<T> matrix)
        {
            return AddOuterProduct(Operations<T>.One, matrix);
        }

        /// <summary>
        /// Adds the scaled outer product of the current matrix and the specified
        /// vector to this matrix.
        /// </summary>
        /// <param name="matrix">The matrix to perform the outer product
        /// operation with.</param>
        /// <param name="factor">The factor by which to multiply the outer product.</param>
        /// <returns>A <see cref="HermitianMatrix{T}"/> object representing the sum of
        /// the specified matrix and the outer product of the specified vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> is null.</exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="matrix"/> does not have the correct number of rows.</exception>
        public HermitianMatrix<T> AddOuterProduct(T factor, Matrix<T> matrix)
        {
            // Adds factor times M times the conjugate transpose of M, where M has RowCount rows
            // and any number of columns.
            if (matrix == null)
                throw new ArgumentNullException("matrix");
            if (matrix.RowCount != this.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix");
            if (Operations<T>.IsZero(factor))
                return this;

            // A non-dense argument is converted first. A row-major dense argument is passed
            // through as it is.
            var denseMatrix = matrix as DenseMatrix<T>;
            if (denseMatrix == null)
                denseMatrix = matrix.ToDenseMatrix();

            var storage = denseMatrix.GetRawStorage();
            CoreImplementations<T>.LinearAlgebra.HermitianRankUpdate(
                this.triangleMode, TransposeOperation.None, RowCount, denseMatrix.ColumnCount,
                factor, storage, Operations<T>.One, this.storage);
            return this;
        }
        #endregion

        #region Multiplication
        /// <summary>
        /// Calculates the product of the conjugate transpose of <paramref name="vector"/>,
        /// the current matrix and <paramref name="vector"/>
        /// and returns the result as a scalar.
        /// </summary>
        public T MultiplyHermitian(Vector<T> vector)
        {
            // Computes the conjugate transpose of x times A times x. For a hermitian A the exact
            // value is real, although the returned type is T.
            if (vector.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length,
                    "vector", DimensionType.Row);

            // A temporary holds the product of A and x.
            DenseVector<T> result = Vector<T>.Create(vector.Length);
            this.MultiplyInto(vector, result);
            return vector.ConjugateDotProduct(result);
        }

        /// <summary>
        /// Multiply the rows (and columns) of the matrix by the corresponding components of a vector.
        /// </summary>
        /// <param name="factors">The vector of factors to use in the row and column multiplications.</param>
        /// <returns>The current matrix.</returns>
        public HermitianMatrix<T> ScaleRowsAndColumns(Vector<T> factors)
        {
            // Computes D*A*D with D diagonal. Each stored entry (i,j) is multiplied once by f_i
            // through its row and once by f_j through its column. The factors are used without
            // conjugation.
            if (triangleMode == MatrixTriangle.Lower)
            {
                // Lower: column i is scaled from the diagonal down, then row i up to and including
                // the diagonal, so the diagonal gets factor squared.
                for (int i = 0; i < ColumnCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i, factors[i], storage.ColumnFrom(i, i));
                for (int i = 0; i < RowCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, factors[i], storage.Row(i));
            }
            else
            {
                // Upper: column i is scaled from the top down to the diagonal, then row i from the
                // diagonal onward, so the diagonal is scaled twice.
                for (int i = 0; i < ColumnCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, factors[i], storage.Column(i));
                for (int i = 0; i < RowCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(RowCount - i, factors[i], storage.RowFrom(i, i));
            }
            return this;
        }

        /// <summary>
        /// Divides every component of the current matrix by the corresponding component
        /// in the specified factors vector.
        /// </summary>
        public HermitianMatrix<T> UnscaleRowsAndColumns(Vector<T> factors)
        {
            // Applies the reverse of ScaleRowsAndColumns by using each factor's reciprocal. A zero
            // factor has no reciprocal.
            if (triangleMode == MatrixTriangle.Lower)
            {
                for (int i = 0; i < ColumnCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i, Operations<T>.Reciprocal(factors[i]),
                        storage.ColumnFrom(i, i));
                for (int i = 0; i < RowCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, Operations<T>.Reciprocal(factors[i]), storage.Row(i));
            }
            else
            {
                // Upper: column i is scaled from the top down to the diagonal, then row i from the
                // diagonal onward.
                for (int i = 0; i < ColumnCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(i + 1, Operations<T>.Reciprocal(factors[i]), storage.Column(i));
                for (int i = 0; i < RowCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(RowCount - i, Operations<T>.Reciprocal(factors[i]),
                        storage.RowFrom(i, i));
            }
            return this;
        }

        /// <summary>
        /// Multiplies a hermitian matrix by a scalar factor.
        /// </summary>
        /// <remarks>
        /// This method is implemented because multiplication of a hermitian matrix
        /// by a scalar turns it into a non-hermitian matrix and violates
        /// storage invariances.
        /// </remarks>
        public override Matrix<T> MultiplyInPlace(T factor)
        {
            // A non-real factor would break the conjugate symmetry, so it is refused with an
            // exception.
            if (!Operations<T>.EqualTo(factor, Operations<T>.Conjugate(factor)))
                throw new ComponentReadOnlyException();
            // Multiplying by one is skipped.
            if (Operations<T>.IsOne(factor))
                return this;

            // Only the stored triangle is scaled: column segments from the diagonal down in Lower
            // mode, and from the top down to the diagonal in Upper mode.
            if (triangleMode == MatrixTriangle.Lower)
                for (int column = 0; column < ColumnCount; column++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - column, factor, storage.ColumnFrom(column, column));
            else
                for (int column = 0; column < ColumnCount; column++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(column + 1, factor, storage.Column(column));
            return this;
        }

        /// <summary>
        /// Multiplies each element in a matrix by the corresponding element in the
        /// specified matrix.
        /// </summary>
        public override Matrix<T> ElementwiseMultiplyInPlace(Matrix<T> matrix)
        {
            if (matrix == null)
                throw new ArgumentNullException("matrix");
            if (RowCount != matrix.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix");
            if (ColumnCount != matrix.ColumnCount)
                throw new DimensionMismatchException(DimensionType.Column, "matrix");

            // Each product is written back through SetValue, which stores the conjugate at the
            // mirror position, so a non-hermitian argument gives a result that is read back as hermitian.
            for (int i = 0; i < RowCount; ++i)
                for (int j = 0; j <= i; ++j)
                    // Setting (i, j) also sets (j, i), so we don't
                    // walk the full matrix.
                    SetValue(Operations<T>.Multiply(GetValue(i, j), matrix.GetValue(i, j)), i, j);
            return this;
        }

        /// <summary>
        /// Multiplies the specified matrices and adds the result to the
        /// matrix specified by the <paramref name="result"/> argument.
        /// </summary>
        /// <param name="side">The side on which to multiple.</param>
        /// <param name="matrix">The second matrix to multiplies with.</param>
        /// <param name="result">The resulting matrix.</param>
        /// <returns>A new matrix containing the product of the
        /// matrix multiplication.</returns>
        /// <exception cref="DimensionMismatchException">Matrix dimentions
        /// are wrong.</exception>
        protected internal override Matrix<T> MultiplyCore(
            MatrixOperationSide side, TransposeOperation leftOperation,
            Matrix<T> matrix, TransposeOperation rightOperation, Matrix<T> result)
        {
            // Computes this times matrix for the Right side, and matrix times this for the Left
            // side.
            if (matrix == null)
                throw new ArgumentNullException("matrix");
            // A triangular factor on the left is handed to its own multiplication routine with the
            // operand order swapped.
            if (matrix is TriangularMatrix<T>)
            {
                if (side == MatrixOperationSide.Left)
                    return Matrix<T>.MultiplyInto(matrix, rightOperation, this, leftOperation, result);
            }

            // The result order follows whether the right operand is transposed. It is column-major
            // when matrix is used as it is, or only conjugated.
            MatrixElementOrder resultOrder = (rightOperation == TransposeOperation.None ||
                rightOperation == TransposeOperation.Conjugate ? MatrixElementOrder.ColumnMajor :
                MatrixElementOrder.RowMajor);

            int newRows, newColumns;
            // Right: the result has this.RowCount rows. Its column count is matrix.ColumnCount, or
            // matrix.RowCount when matrix is transposed.
            if (side == MatrixOperationSide.Right)
            {
                newRows = this.RowCount;
                if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate)
                {
                    if (this.ColumnCount != matrix.RowCount)
                        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Column);
                    newColumns = matrix.ColumnCount;
                }
                else
                {
                    if (this.ColumnCount != matrix.ColumnCount)
                        throw new DimensionMismatchException(DimensionType.Column, "matrix");
                    newColumns = matrix.RowCount;
                }
            }
            else
            {
                // Left: the result has this.RowCount columns. Its row count comes from matrix,
                // taking any transpose into account.
                newColumns = this.RowCount;
                if ((rightOperation & TransposeOperation.Transpose) == 0)
                {
                    if (matrix.ColumnCount != RowCount)
                        throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Row);
                    newRows = matrix.RowCount;
                }
                else
                {
                    if (matrix.RowCount != this.RowCount)
                        throw new DimensionMismatchException(DimensionType.Row, "matrix");
                    newRows = matrix.ColumnCount;
                }
            }

            // The kernel needs column-major dense data. A transposed matrix is
            // transposed explicitly here, and rightOperation is then reset to None.
            var dense = matrix as DenseMatrix<T>;
            if (dense != null)
            {
                if ((rightOperation & TransposeOperation.Transpose) != 0)
                {
                    dense = matrix.Transpose().ToDenseMatrix();
                    rightOperation = TransposeOperation.None;
                    resultOrder = MatrixElementOrder.ColumnMajor;
                }
                else if (dense.ElementOrder == MatrixElementOrder.RowMajor)
                    dense = dense.ToDenseMatrix();
            }
            else
            {
                if ((rightOperation & TransposeOperation.Transpose) == 0)
                    dense = matrix.ToDenseMatrix();
                else
                {
                    dense = matrix.Transpose().ToDenseMatrix();
                    rightOperation = TransposeOperation.None;
                    resultOrder = MatrixElementOrder.ColumnMajor;
                }
            }

            // The returned matrix is always newly allocated. The result argument is not written.
            DenseMatrix<T> newResult = new DenseMatrix<T>(newRows, newColumns, resultOrder);
            // The side is flipped when dense is column-major, and the dimensions are swapped in
            // the other branch.
            if (dense.ElementOrder == MatrixElementOrder.ColumnMajor)
            {
                side = side == MatrixOperationSide.Left ? MatrixOperationSide.Right :
                    MatrixOperationSide.Left;
                CoreImplementations<T>.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                    side, this.triangleMode, newRows, newColumns, Operations<T>.One, this.storage,
                    dense.Storage, Operations<T>.Zero, newResult.Storage);
            }
            else
                CoreImplementations<T>.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                    side, this.triangleMode, newColumns, newRows, Operations<T>.One, this.storage,
                    dense.Storage, Operations<T>.Zero, newResult.Storage);
            return newResult;
        }


        /// <summary>
        /// Multiplies the specified vector by the current matrix and places the result in the specified
        /// output vector.
        /// </summary>
        /// <param name="transpose">Specifies whether to multiply with the transpose
        /// of the matrix.</param>
        /// <param name="right">The vector to be multiplied.</param>
        /// <param name="result">The vector in which to store the result of the multiplication.</param>
        /// <returns>A vector containing the result of the matrix-vector multiplication.</returns>
        /// <remarks>
        /// The result vector is optional and does not have to be provided.
        /// </remarks>
        /// <seealso cref="MultiplyInto(TransposeOperation, Vector{T}, Vector{T})"/>
        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose,
            Vector<T> right, Vector<T> result)
        {
            // A plain transpose is handled by the base class.
            if (transpose == TransposeOperation.Transpose)
                return base.MultiplyAsLeftCore(transpose, right, result);
            ThrowHelper.CheckProductDimensions(this, right, transpose, result);
            var denseRight = right.AsDenseVector();
            var denseResult = result as DenseVector<T>;
            if (denseResult == null)
                denseResult = Vector<T>.Create(RowCount);
            // Conjugate is sent to the general multiply kernel with one right-hand column, applied
            // to the conjugated vector, and the product is conjugated back. Other operations use
            // the matrix-vector kernel.
            if (transpose == TransposeOperation.Conjugate || transpose == TransposeOperation.Transpose)
            {
                var conjugateRight = (DenseVector<T>)denseRight.Conjugate();
                CoreImplementations<T>.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                    MatrixOperationSide.Left, this.triangleMode, RowCount, 1, Operations<T>.One, this.storage, conjugateRight.Storage.AsArray2D(conjugateRight.Length),
                    Operations<T>.Zero, denseResult.Storage.AsArray2D(denseResult.Length));
                denseResult.ConjugateInPlace();
            }
            else
                CoreImplementations<T>.LinearAlgebra.HermitianMultiplyAndAddInPlace(this.triangleMode, RowCount, Operations<T>.One, this.storage, denseRight.Storage,
                    Operations<T>.Zero, denseResult.Storage);

            // When result is not dense, the answer is computed in a temporary and copied into it.
            return denseResult.CopyTo(result);
        }

        /// <summary>
        /// Multiplies the specified matrix and vector and adds the result to the
        /// specified output vector to the current matrix and places the result in the specified
        /// output vector.
        /// </summary>
        /// <param name="leftFactor">The factor by which to multiply <paramref name="left"/>.</param>
        /// <param name="left">The vector to add to the product.</param>
        /// <param name="productFactor">The factor by which to multiply the product of the
        /// current matrix and the vector.</param>
        /// <param name="transpose">Specifies whether to take the transpose of
        /// the current matrix.</param>
        /// <param name="rightFactor">The vector to transform.</param>
        /// <param name="result">The vector in which to store the result.</param>
        /// <returns>The output vector.</returns>
        /// <remarks>
        /// The result vector is optional and does not have to be provided.
        /// </remarks>
        /// <seealso cref="LinearOperator{T}.MultiplyAndAddInto(TransposeOperation, T, Vector{T}, T, Vector{T}, Vector{T})"/>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(
            T leftFactor, Vector<T> left, T productFactor,
            TransposeOperation transpose,
            Vector<T> rightFactor, Vector<T> result)
        {
            // Computes leftFactor times left plus productFactor times A times rightFactor. The
            // transpose argument is checked but not otherwise applied.
            ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);
            var denseV = rightFactor.AsDenseVector();
            var denseW = result as DenseVector<T>;
            // With no dense result, the kernel writes into a copy of the dense form of left.
            if (object.ReferenceEquals(denseW, null))
                denseW = (DenseVector<T>)left.AsDenseVector().Clone();
            else
                left.CopyTo(denseW);

            CoreImplementations<T>.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                this.triangleMode,RowCount, productFactor, this.storage, denseV.Storage, leftFactor, denseW.Storage);
            return denseW.CopyTo(result);
        }

        #endregion

        #region Transformations

        /// <summary>
        /// Calculates the conjugate transpose of the current hermitian matrix.
        /// </summary>
        /// <returns>The conjugate transpose of the current matrix.</returns>
        /// <remarks>
        /// The return value is a shallow copy of the current instance. Because the conjugate
        /// transpose of a hermitian matrix is equal to the original matrix, no change is made.
        /// </remarks>
        public override Matrix<T> ConjugateTranspose()
        {
            // A hermitian matrix equals its conjugate transpose, so a shallow copy is enough.
            return ShallowCopy();
        }
        #endregion

        /// <summary>
        /// Returns a lazy evaluation wrapper around a Cholesky decomposition of the matrix.
        /// </summary>
        public override CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateCholesky(this, overwriteMatrix);
        }

        /// <summary>
        /// Returns a lazy evaluation wrapper around an indefinite decomposition of the matrix.
        /// </summary>
        public override IndefiniteDecomposition<T> GetHermitianIndefiniteDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateHermitianIndefinite(this, overwriteMatrix);
        }

        public override EigenvalueDecomposition<T> GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            return DecompositionFactory<T>.Instance.CreateEigenvalue(this, overwriteMatrix);
        }

        /// <summary>
        /// Cholesky is tried first, and the indefinite factorization is used only when Cholesky
        /// fails, for example when A is not positive definite.
        /// </summary>
        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            var chol = GetCholeskyDecomposition();
            if (chol.TryDecompose())
                return chol.SolveInto(operation, rightHandSide, result);
            else
                return GetHermitianIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
        }

        /// <summary>
        /// This uses the same Cholesky-first, indefinite-fallback strategy for a matrix right-hand
        /// side.
        /// </summary>
        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            var chol = GetCholeskyDecomposition();
            if (chol.TryDecompose())
                return chol.SolveInto(operation, rightHandSide, result);
            else
                return GetHermitianIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
        }

        /// <summary>
        /// Calculates the determinant of the current matrix.
        /// </summary>
        /// <returns>The determinant of the current matrix.</returns>
        /// <exception cref="ComputationFailedException">
        /// The determinant cannot be calculated, for example because the matrix is singular.</exception>
        public override T GetDeterminant()
        {
            // Cholesky is tried first, falling back to the indefinite factorization.
            var chol = GetCholeskyDecomposition();
            if (chol.TryDecompose())
                return chol.GetDeterminant();
            else
                return GetHermitianIndefiniteDecomposition().GetDeterminant();
        }

        public override Matrix<T> GetInverse(bool overwrite)
        {
            // The overwrite flag is passed to both factorizations, so a failed Cholesky attempt
            // may already have changed the storage before the fallback runs.
            var chol = GetCholeskyDecomposition(overwrite);
            if (chol.TryDecompose())
                return chol.GetInverse(true);
            else
            {
                var dec = GetHermitianIndefiniteDecomposition(overwrite);
                return dec.GetInverse(true);
            }
        }

        /// <summary>
        /// Indicates whether the current matrix is singular.
        /// </summary>
        public override bool IsSingular()
        {
            // Cholesky is tried first, falling back to the indefinite factorization.
            var chol = GetCholeskyDecomposition();
            if (chol.TryDecompose())
                return chol.IsSingular();
            else
                return GetHermitianIndefiniteDecomposition().IsSingular();
        }

        /// <summary>
        /// Estimates the reciprocal condition number of the current matrix.
        /// </summary>
        public override T EstimateConditionNumber()
        {
            // Cholesky is tried first, falling back to the indefinite factorization.
            var chol = GetCholeskyDecomposition();
            if (chol.TryDecompose())
                return chol.EstimateConditionNumber();
            else
                return GetHermitianIndefiniteDecomposition().EstimateConditionNumber();
        }

        /// <summary>
        /// Calculates the eigenvalues of the current matrix.
        /// </summary>
        /// <returns>A representing the eigenvalues of this matrix.</returns>
        /// <exception cref="InvalidOperationException">
        /// The matrix is not square.</exception>
        /// <exception cref="ComputationFailedException">Result not computed.</exception>
        public DenseVector<T> GetEigenvalues()
        {
            return this.GetEigenvalueDecomposition().Eigenvalues.AsDenseVector();
        }

        #endregion

        #region Internal and private properties

        internal Array2D<T> Storage
        {
            get { return storage; }
        }

        #endregion

        #region Fields

        private Array2D<T> storage;
        /// <summary>
        /// Defaults to Upper when no triangle mode is given.
        /// </summary>
        internal MatrixTriangle triangleMode = MatrixTriangle.Upper;
        
        #endregion

        #region ISerializable Members

        /// <summary>
        /// Reads the object data from the specified serialization info object.
        /// </summary>
        /// <param name="info">A reference to the serialization information object.</param>
        /// <param name="context">The streaming context from which the object is deserialized.</param>
        [System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Serializes the full array from ToArray together with the triangle mode, under the
            // names that the serialization constructor reads back.
            if (info == null)
                throw new ArgumentNullException("info");

            base.GetObjectData(info, context);

            var values = ToArray();
            info.AddValue("uplo", (int)this.triangleMode);
            info.AddValue("values", values, values.GetType());
        }
        #endregion
    }
}
