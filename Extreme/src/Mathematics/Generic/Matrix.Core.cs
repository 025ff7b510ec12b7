using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Extreme.Collections;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class LinearOperator<T>
    {
        /// <summary>
        /// result = this * vector; a new vector when <paramref name="result"/> is <c>null</c>.
        /// </summary>
        public Vector<T> MultiplyInto(Vector<T> vector, Vector<T> result)
        {
            return MultiplyInto(this, TransposeOperation.None, vector, result);
        }

        /// <summary>
        /// result = op(this) * vector, where op is set by <paramref name="transpose"/>.
        /// </summary>
        public Vector<T> MultiplyInto(TransposeOperation transpose, Vector<T> vector, Vector<T> result)
        {
            return MultiplyInto(this, transpose, vector, result);
        }

        /// <summary>
        /// Which operand of an operation the shape of the result follows.
        /// </summary>
        internal enum ResultKind
        {
            SameAsFirst,
        }
    }
}

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// The members of <see cref="Matrix{T}"/> that create matrices, give views of their rows,
    /// columns and parts, and that the kinds of matrices override.
    /// </summary>
    public abstract partial class Matrix<T>
    {
        private ArrayAttributes attributes;

        protected Matrix(int rowCount, int columnCount, ArrayAttributes attributes)
            : base(rowCount, columnCount)
        {
            this.attributes = attributes;
        }

        protected Matrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            RowCount = info.GetInt32("rowCount");
            ColumnCount = info.GetInt32("columnCount");
            attributes = ArrayAttributes.Default;
        }

        #region Creation

        /// <summary>
        /// Creates a dense matrix of zeros.
        /// </summary>
        public static DenseMatrix<T> Create(int rowCount, int columnCount)
        {
            return new DenseMatrix<T>(rowCount, columnCount);
        }

        /// <summary>
        /// Creates a dense matrix whose elements all have the given value.
        /// </summary>
        public static DenseMatrix<T> Create(int rowCount, int columnCount, T value)
        {
            var result = new DenseMatrix<T>(rowCount, columnCount);
            var values = result.Storage.Values;
            for (int i = 0; i < values.Length; i++)
                values[i] = value;
            return result;
        }

        /// <summary>
        /// Creates a dense matrix that uses <paramref name="storage"/> for its elements.
        /// </summary>
        public static DenseMatrix<T> Create(int rowCount, int columnCount, Array2D<T> storage, MatrixElementOrder elementOrder)
        {
            return new DenseMatrix<T>(rowCount, columnCount, storage, elementOrder);
        }

        /// <summary>
        /// Creates a dense matrix from an array in the given order; with
        /// <paramref name="reuseValues"/> the array itself is the storage.
        /// </summary>
        public static DenseMatrix<T> Create(int rowCount, int columnCount, T[] values, MatrixElementOrder elementOrder, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            if (values.Length < rowCount * columnCount)
                throw new DimensionMismatchException();
            if (!reuseValues)
                values = (T[])values.Clone();
            int leadingDimension = elementOrder == MatrixElementOrder.RowMajor ? columnCount : rowCount;
            return new DenseMatrix<T>(rowCount, columnCount, new Array2D<T>(values, 0, Math.Max(1, leadingDimension)), elementOrder);
        }

        public static DenseMatrix<T> Create(int rowCount, int columnCount, T[] values, MatrixElementOrder elementOrder)
        {
            return Create(rowCount, columnCount, values, elementOrder, false);
        }

        /// <summary>
        /// Creates a dense matrix from a two-dimensional array.
        /// </summary>
        public static DenseMatrix<T> Create(T[,] values)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            int rowCount = values.GetLength(0);
            int columnCount = values.GetLength(1);
            var result = new DenseMatrix<T>(rowCount, columnCount);
            for (int i = 0; i < rowCount; i++)
                for (int j = 0; j < columnCount; j++)
                    result.SetValue(values[i, j], i, j);
            return result;
        }

        /// <summary>
        /// Creates a dense matrix whose columns are the given vectors.
        /// </summary>
        public static DenseMatrix<T> Create(params Vector<T>[] columns)
        {
            if (columns == null)
                throw new ArgumentNullException("columns");
            int rowCount = columns.Length == 0 ? 0 : columns[0].Length;
            var result = new DenseMatrix<T>(rowCount, columns.Length);
            for (int j = 0; j < columns.Length; j++)
            {
                if (columns[j].Length != rowCount)
                    ThrowHelper.ThrowDimensionMismatch("columns");
                columns[j].CopyTo(result.GetColumn(j));
            }
            return result;
        }

        /// <summary>
        /// Creates a sparse matrix with no nonzero elements.
        /// </summary>
        public static SparseCompressedColumnMatrix<T> CreateSparse(int rowCount, int columnCount)
        {
            return new SparseCompressedColumnMatrix<T>(rowCount, columnCount);
        }

        /// <summary>
        /// Creates a sparse matrix with room for the given number of nonzero elements.
        /// </summary>
        public static SparseCompressedColumnMatrix<T> CreateSparse(int rowCount, int columnCount, int nonzeroCount)
        {
            return new SparseCompressedColumnMatrix<T>(rowCount, columnCount, nonzeroCount);
        }

        /// <summary>
        /// Creates a sparse matrix with element (rowIndexes[k], columnIndexes[k]) equal to
        /// values[k].
        /// </summary>
        public static SparseCompressedColumnMatrix<T> CreateSparse(int rowCount, int columnCount, int[] rowIndexes, int[] columnIndexes, T[] values)
        {
            return new SparseCompressedColumnMatrix<T>(rowCount, columnCount, rowIndexes, columnIndexes, values);
        }

        /// <summary>
        /// Creates a square diagonal matrix with the given diagonal.
        /// </summary>
        public static DiagonalMatrix<T> CreateDiagonal(Vector<T> diagonal)
        {
            return new DiagonalMatrix<T>(diagonal);
        }

        public static DiagonalMatrix<T> CreateDiagonal(int rowCount, int columnCount, Vector<T> diagonal)
        {
            return new DiagonalMatrix<T>(rowCount, columnCount, diagonal);
        }

        /// <summary>
        /// The identity matrix of the given size, stored as a diagonal matrix.
        /// </summary>
        public static DiagonalMatrix<T> CreateIdentity(int dimension)
        {
            return new DiagonalMatrix<T>(Vector<T>.CreateConstant(dimension, Operations<T>.One).ToDenseVector());
        }

        /// <summary>
        /// The identity matrix of the given size, stored as a dense matrix.
        /// </summary>
        public static DenseMatrix<T> GetIdentity(int dimension)
        {
            return DenseMatrix<T>.GetIdentity(dimension);
        }

        /// <summary>
        /// Creates a symmetric matrix of zeros.
        /// </summary>
        public static SymmetricMatrix<T> CreateSymmetric(int dimension)
        {
            return new SymmetricMatrix<T>(dimension);
        }

        /// <summary>
        /// Creates a symmetric matrix from the triangle of a column-major array.
        /// </summary>
        public static SymmetricMatrix<T> CreateSymmetric(int dimension, T[] values, MatrixTriangle storedTriangle, bool reuseValues)
        {
            return new SymmetricMatrix<T>(dimension, values, storedTriangle, reuseValues);
        }

        /// <summary>
        /// Creates a band matrix of zeros with the given numbers of diagonals below and above the
        /// main diagonal.
        /// </summary>
        public static BandMatrix<T> CreateBanded(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth)
        {
            return new BandMatrix<T>(rowCount, columnCount, lowerBandwidth, upperBandwidth);
        }

        /// <summary>
        /// Creates a matrix whose elements all have the given value, which cannot be changed.
        /// </summary>
        public static ConstantMatrix<T> CreateConstant(int rowCount, int columnCount, T value)
        {
            return new ConstantMatrix<T>(rowCount, columnCount, value);
        }

        /// <summary>
        /// Creates a Hermitian matrix of zeros.
        /// </summary>
        public static HermitianMatrix<T> CreateHermitian(int dimension)
        {
            return new HermitianMatrix<T>(dimension);
        }

        /// <summary>
        /// Creates a Hermitian matrix from the given triangle of a column-major array.
        /// </summary>
        public static HermitianMatrix<T> CreateHermitian(int dimension, T[] values, MatrixTriangle storedTriangle)
        {
            return new HermitianMatrix<T>(dimension, values, storedTriangle);
        }

        /// <summary>
        /// Creates an upper triangular band matrix with <paramref name="bandwidth"/> diagonals
        /// above the main diagonal.
        /// </summary>
        public static BandMatrix<T> CreateUpperBanded(int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
        {
            return new BandMatrix<T>(MatrixTriangle.Upper, rowCount, columnCount, bandwidth, diagonalMode);
        }

        /// <summary>
        /// Creates a lower triangular band matrix with <paramref name="bandwidth"/> diagonals
        /// below the main diagonal.
        /// </summary>
        public static BandMatrix<T> CreateLowerBanded(int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
        {
            return new BandMatrix<T>(MatrixTriangle.Lower, rowCount, columnCount, bandwidth, diagonalMode);
        }

        /// <summary>
        /// Creates a symmetric band matrix with <paramref name="bandwidth"/> diagonals on each side
        /// of the main diagonal.
        /// </summary>
        public static BandMatrix<T> CreateSymmetricBanded(int dimension, int bandwidth)
        {
            return new BandMatrix<T>(dimension, bandwidth);
        }

        /// <summary>
        /// result = factor * matrix; a new dense matrix when <paramref name="result"/> is
        /// <c>null</c>.
        /// </summary>
        public static Matrix<T> MultiplyInto(T factor, Matrix<T> matrix, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.MultiplyCore(factor, result);
        }

        /// <summary>
        /// result = op(left) * op(right); a new dense matrix when <paramref name="result"/> is
        /// <c>null</c>.
        /// </summary>
        public static Matrix<T> MultiplyInto(Matrix<T> left, TransposeOperation leftOperation,
            Matrix<T> right, TransposeOperation rightOperation, Matrix<T> result)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.MultiplyCore(MatrixOperationSide.Left, leftOperation, right, rightOperation, result);
        }

        #endregion

        #region Properties

        /// <summary>
        /// The storage and access attributes of the matrix.
        /// </summary>
        public ArrayAttributes Attributes
        {
            get { return attributes; }
            internal set { attributes = value; }
        }

        /// <summary>
        /// The structure of the matrix: general, triangular, symmetric, diagonal ...
        /// </summary>
        public MatrixStructure Structure
        {
            get { return attributes.Structure; }
        }

        /// <summary>
        /// The triangle that may hold nonzero elements; Both for a general matrix.
        /// </summary>
        public MatrixTriangle MatrixTriangle
        {
            get { return attributes.Triangle; }
        }

        /// <summary>
        /// Whether the diagonal elements are ones that are not stored.
        /// </summary>
        public MatrixDiagonal MatrixDiagonal
        {
            get { return attributes.IsUnitDiagonal ? MatrixDiagonal.UnitDiagonal : MatrixDiagonal.NonUnitDiagonal; }
        }

        /// <summary>
        /// The triangle that holds the stored elements.
        /// </summary>
        public MatrixTriangle StorageTriangle
        {
            get { return attributes.StorageTriangle; }
        }

        public bool IsStoredInUpperTriangle
        {
            get { return attributes.IsStoredInUpperTriangle; }
        }

        public bool IsStoredInLowerTriangle
        {
            get { return attributes.IsStoredInLowerTriangle; }
        }

        /// <summary>
        /// The order in which the elements are stored.
        /// </summary>
        public virtual MatrixElementOrder ElementOrder
        {
            get { return MatrixElementOrder.ColumnMajor; }
        }

        /// <summary>
        /// Gets whether the matrix stores only some of its elements.
        /// </summary>
        public virtual bool IsSparse
        {
            get { return false; }
        }

        /// <summary>
        /// Which operand computes a binary operation: the one with the higher precedence, so a
        /// structured matrix can use its structure. Dense storage has the lowest.
        /// </summary>
        internal virtual int Precedence
        {
            get { return IsSparse ? 2 : 1; }
        }

        /// <summary>
        /// The elements that may be nonzero, with their positions, column by column.
        /// </summary>
        public virtual IEnumerable<RowColumnValueTriplet<T>> NonzeroComponents
        {
            get
            {
                for (int j = 0; j < ColumnCount; j++)
                    for (int i = 0; i < RowCount; i++)
                    {
                        T value = GetValue(i, j);
                        if (!Operations<T>.IsZero(value))
                            yield return new RowColumnValueTriplet<T>(i, j, value);
                    }
            }
        }

        public T this[int row, int column]
        {
            get
            {
                CheckRowIndex(row);
                CheckColumnIndex(column);
                return GetValue(row, column);
            }
            set
            {
                CheckRowIndex(row);
                CheckColumnIndex(column);
                SetValue(value, row, column);
            }
        }

        /// <summary>
        /// The columns of the matrix as vectors that share its elements.
        /// </summary>
        public ColumnCollection<T> Columns
        {
            get { return new ColumnCollection<T>(this); }
        }

        /// <summary>
        /// The rows of the matrix as vectors that share its elements.
        /// </summary>
        public RowCollection<T> Rows
        {
            get { return new RowCollection<T>(this); }
        }

        #endregion

        #region Writability

        public virtual bool IsElementWritable(int row, int column)
        {
            return !attributes.IsReadOnly;
        }

        public bool TryEnsureWritable(int row, int column)
        {
            return IsElementWritable(row, column);
        }

        /// <summary>
        /// Tries to make the elements in rows <paramref name="startRow"/> up to but not including
        /// <paramref name="endRow"/>, and the same columns, writable.
        /// </summary>
        public virtual bool TryEnsureWritable(int startRow, int endRow, int startColumn, int endColumn)
        {
            for (int j = startColumn; j < endColumn; j++)
                for (int i = startRow; i < endRow; i++)
                    if (!IsElementWritable(i, j))
                        return false;
            return true;
        }

        /// <summary>
        /// Throws when the elements cannot be made writable.
        /// </summary>
        public void EnsureWritable()
        {
            if (!TryEnsureWritable(0, RowCount, 0, ColumnCount))
                throw new ComponentReadOnlyException();
        }

        /// <summary>
        /// Gets whether the element is missing (NaN for floating-point types).
        /// </summary>
        public bool IsMissing(int row, int column)
        {
            return Operations<T>.IsNaN(GetValue(row, column));
        }

        /// <summary>
        /// Gets whether the diagonal elements are ones that are not stored.
        /// </summary>
        public virtual bool IsUnitDiagonal
        {
            get { return attributes.IsUnitDiagonal; }
        }

        public virtual bool IsSymmetrical
        {
            get
            {
                if (RowCount != ColumnCount)
                    return false;
                for (int j = 0; j < ColumnCount; j++)
                    for (int i = j + 1; i < RowCount; i++)
                        if (Operations<T>.NotEqualTo(GetValue(i, j), GetValue(j, i)))
                            return false;
                return true;
            }
        }

        /// <summary>
        /// Gets whether the matrix equals its conjugate transpose.
        /// </summary>
        public virtual bool IsHermitian
        {
            get
            {
                if (RowCount != ColumnCount)
                    return false;
                for (int j = 0; j < ColumnCount; j++)
                    for (int i = j; i < RowCount; i++)
                        if (Operations<T>.NotEqualTo(GetValue(i, j), Operations<T>.Conjugate(GetValue(j, i))))
                            return false;
                return true;
            }
        }

        /// <summary>
        /// Gets whether all elements above the diagonal are zero.
        /// </summary>
        public virtual bool IsLowerTriangular
        {
            get
            {
                for (int j = 1; j < ColumnCount; j++)
                    for (int i = 0; i < Math.Min(j, RowCount); i++)
                        if (!Operations<T>.IsZero(GetValue(i, j)))
                            return false;
                return true;
            }
        }

        /// <summary>
        /// Gets whether all elements below the diagonal are zero.
        /// </summary>
        public virtual bool IsUpperTriangular
        {
            get
            {
                for (int j = 0; j < ColumnCount; j++)
                    for (int i = j + 1; i < RowCount; i++)
                        if (!Operations<T>.IsZero(GetValue(i, j)))
                            return false;
                return true;
            }
        }

        /// <summary>
        /// A copy that shares the storage of this matrix.
        /// </summary>
        internal Matrix<T> ShallowCopy()
        {
            return (Matrix<T>)MemberwiseClone();
        }

        /// <summary>
        /// Gives the matrix storage of its own. A matrix that keeps no storage (a view) reads
        /// through to its source.
        /// </summary>
        public virtual void CloneData()
        {
        }

        #endregion

        #region Rows, columns and parts

        public Vector<T> GetColumn(int column)
        {
            return GetColumn(column, 0, RowCount - 1, 1, Intent.Writable);
        }

        public Vector<T> GetColumn(int column, Intent intent)
        {
            return GetColumn(column, 0, RowCount - 1, 1, intent);
        }

        public Vector<T> GetColumn(int column, int startRow, int endRow)
        {
            return GetColumn(column, startRow, endRow, 1, Intent.Writable);
        }

        public Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride)
        {
            return GetColumn(column, startRow, endRow, rowStride, Intent.Writable);
        }

        /// <summary>
        /// The elements of a column from <paramref name="startRow"/> to
        /// <paramref name="endRow"/> (inclusive), every <paramref name="rowStride"/>th one. The
        /// vector shares the elements unless the intent asks for a copy.
        /// </summary>
        public virtual Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            CheckColumnIndex(column);
            CheckRange(startRow, endRow, rowStride, RowCount, "startRow", "endRow");
            if (intent == Intent.Copy)
            {
                var copy = Vector<T>.Create(1 + (endRow - startRow) / rowStride);
                for (int k = 0; k < copy.Length; k++)
                    copy.SetValue(GetValue(startRow + k * rowStride, column), k);
                return copy;
            }
            return new ColumnView(this, column, startRow, endRow, rowStride, intent);
        }

        public Vector<T> GetRow(int row)
        {
            return GetRow(row, 0, ColumnCount - 1, 1, Intent.Writable);
        }

        public Vector<T> GetRow(int row, Intent intent)
        {
            return GetRow(row, 0, ColumnCount - 1, 1, intent);
        }

        public Vector<T> GetRow(int row, int startColumn, int endColumn)
        {
            return GetRow(row, startColumn, endColumn, 1, Intent.Writable);
        }

        public Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride)
        {
            return GetRow(row, startColumn, endColumn, columnStride, Intent.Writable);
        }

        public virtual Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            CheckRowIndex(row);
            CheckRange(startColumn, endColumn, columnStride, ColumnCount, "startColumn", "endColumn");
            if (intent == Intent.Copy)
            {
                var copy = Vector<T>.Create(1 + (endColumn - startColumn) / columnStride);
                for (int k = 0; k < copy.Length; k++)
                    copy.SetValue(GetValue(row, startColumn + k * columnStride), k);
                return copy;
            }
            return new RowView(this, row, startColumn, endColumn, columnStride, intent);
        }

        private static void CheckRange(int start, int end, int stride, int count, string startName, string endName)
        {
            if (stride <= 0)
                throw new ArgumentOutOfRangeException("stride");
            if (start < 0 || start > count)
                throw new ArgumentOutOfRangeException(startName);
            if (end < start - 1 || end >= count)
                throw new ArgumentOutOfRangeException(endName);
        }

        internal IEnumerator<Vector<T>> GetRowEnumerator(Intent intent)
        {
            for (int i = 0; i < RowCount; i++)
                yield return GetRow(i, intent);
        }

        internal IEnumerator<Vector<T>> GetColumnEnumerator(Intent intent)
        {
            for (int j = 0; j < ColumnCount; j++)
                yield return GetColumn(j, intent);
        }

        public Vector<T> GetDiagonal()
        {
            return GetDiagonal(0, Intent.Writable);
        }

        public Vector<T> GetDiagonal(int index)
        {
            return GetDiagonal(index, Intent.Writable);
        }

        /// <summary>
        /// A diagonal of the matrix: above the main diagonal for a positive
        /// <paramref name="index"/>, below it for a negative one.
        /// </summary>
        public virtual Vector<T> GetDiagonal(int index, Intent intent)
        {
            if (index <= -RowCount && RowCount > 0 || index >= ColumnCount && ColumnCount > 0)
                throw new ArgumentOutOfRangeException("index");
            int length = index >= 0 ? Math.Min(RowCount, ColumnCount - index) : Math.Min(RowCount + index, ColumnCount);
            Vector<T> diagonal = new DiagonalView { matrix = this, offset = index, Length = length };
            return intent == Intent.Copy ? diagonal.ToDenseVector() : diagonal;
        }

        /// <summary>
        /// The part of the matrix from (startRow, startColumn) to (endRow, endColumn), both
        /// inclusive, as a view that shares the elements.
        /// </summary>
        public Matrix<T> GetSubmatrix(int startRow, int endRow, int startColumn, int endColumn)
        {
            return GetSubmatrix(startRow, endRow, 1, startColumn, endColumn, 1, TransposeOperation.None);
        }

        /// <summary>
        /// The rows and columns in the given ranges, as a view.
        /// </summary>
        public Matrix<T> GetSubmatrix(Range rows, Range columns)
        {
            int endRow = rows.IsAll ? RowCount - 1 : rows.EndIndex;
            int endColumn = columns.IsAll ? ColumnCount - 1 : columns.EndIndex;
            return GetSubmatrix(rows.StartIndex, endRow, rows.Stride, columns.StartIndex, endColumn, columns.Stride, TransposeOperation.None);
        }

        public Matrix<T> GetSubmatrix(int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride)
        {
            return GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, TransposeOperation.None);
        }

        /// <summary>
        /// Every <paramref name="rowStride"/>th row from <paramref name="startRow"/> to
        /// <paramref name="endRow"/> and every <paramref name="columnStride"/>th column from
        /// <paramref name="startColumn"/> to <paramref name="endColumn"/>, transformed by
        /// <paramref name="transposeOperation"/>, as a view.
        /// </summary>
        public virtual Matrix<T> GetSubmatrix(int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            CheckRange(startRow, endRow, rowStride, RowCount, "startRow", "endRow");
            CheckRange(startColumn, endColumn, columnStride, ColumnCount, "startColumn", "endColumn");
            return new MatrixView<T>(this, startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
        }

        /// <summary>
        /// Gets whether <see cref="Reshape"/> can give a matrix that shares the elements.
        /// </summary>
        public virtual bool CanReshape
        {
            get { return false; }
        }

        /// <summary>
        /// The elements in one vector, column after column.
        /// </summary>
        public virtual Vector<T> ReshapeAsVector()
        {
            return Vector<T>.Create(ToArray(MatrixElementOrder.ColumnMajor), true);
        }

        /// <summary>
        /// Returns a matrix with the same elements in the given shape, in column-major order; it
        /// shares the elements where the storage allows, otherwise it is a copy.
        /// </summary>
        public virtual Matrix<T> Reshape(int rowCount, int columnCount)
        {
            if (rowCount * columnCount != RowCount * ColumnCount)
                throw new DimensionMismatchException();
            return Create(rowCount, columnCount, ToArray(MatrixElementOrder.ColumnMajor), MatrixElementOrder.ColumnMajor, true);
        }

        #endregion

        #region Copies and conversions

        public Matrix<T> Clone()
        {
            return Clone(CloningMethod.Exact);
        }

        /// <summary>
        /// Returns a copy of the matrix; the base implementation makes a dense copy.
        /// </summary>
        public virtual Matrix<T> Clone(CloningMethod method)
        {
            var result = Create(RowCount, ColumnCount);
            if (method != CloningMethod.ShapeOnly)
                CopyTo(result, TransposeOperation.None);
            return result;
        }

        public Matrix<T> CopyTo(Matrix<T> destination)
        {
            if (ReferenceEquals(destination, null))
                return Clone(CloningMethod.AllElementsWritable);
            return CopyTo(destination, TransposeOperation.None);
        }

        /// <summary>
        /// Copies the elements, transformed by <paramref name="operation"/>, to
        /// <paramref name="destination"/>.
        /// </summary>
        public virtual Matrix<T> CopyTo(Matrix<T> destination, TransposeOperation operation)
        {
            if (ReferenceEquals(destination, null))
                throw new ArgumentNullException("destination");
            bool transpose = (operation & TransposeOperation.Transpose) != 0;
            bool conjugate = (operation & TransposeOperation.Conjugate) != 0;
            if (destination.RowCount != (transpose ? ColumnCount : RowCount) || destination.ColumnCount != (transpose ? RowCount : ColumnCount))
                throw new DimensionMismatchException();
            if (ReferenceEquals(destination, this) && operation == TransposeOperation.None)
                return destination;
            var source = ReferenceEquals(destination, this) ? Clone() : this;
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                {
                    T value = source.GetValue(i, j);
                    if (conjugate)
                        value = Operations<T>.Conjugate(value);
                    if (transpose)
                        destination.SetValue(value, j, i);
                    else
                        destination.SetValue(value, i, j);
                }
            return destination;
        }

        /// <summary>
        /// The matrix as a <see cref="DenseMatrix{T}"/>: itself when it is one, otherwise a dense
        /// copy.
        /// </summary>
        public DenseMatrix<T> AsDenseMatrix()
        {
            return this as DenseMatrix<T> ?? ToDenseMatrix();
        }

        /// <summary>
        /// A dense copy of the matrix.
        /// </summary>
        public DenseMatrix<T> ToDenseMatrix()
        {
            var result = Create(RowCount, ColumnCount);
            CopyTo(result, TransposeOperation.None);
            return result;
        }

        public T[] ToArray()
        {
            return ToArray(MatrixElementOrder.ColumnMajor);
        }

        /// <summary>
        /// The elements in a new array, in the given order.
        /// </summary>
        public virtual T[] ToArray(MatrixElementOrder elementOrder)
        {
            var result = new T[RowCount * ColumnCount];
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    result[elementOrder == MatrixElementOrder.RowMajor ? i * ColumnCount + j : i + j * RowCount] = GetValue(i, j);
            return result;
        }

        /// <summary>
        /// The transpose; the base implementation makes a dense copy.
        /// </summary>
        public virtual Matrix<T> Transpose()
        {
            var result = Create(ColumnCount, RowCount);
            return CopyTo(result, TransposeOperation.Transpose);
        }

        public virtual Matrix<T> ConjugateTranspose()
        {
            if (Operations<T>.IsReal)
                return Transpose();
            var result = Create(ColumnCount, RowCount);
            return CopyTo(result, TransposeOperation.ConjugateTranspose);
        }

        public virtual Matrix<T> Conjugate()
        {
            if (Operations<T>.IsReal)
                return this;
            var result = Create(RowCount, ColumnCount);
            return CopyTo(result, TransposeOperation.Conjugate);
        }

        #endregion

        #region In-place operations

        public virtual Matrix<T> MultiplyInPlace(T factor)
        {
            return MultiplyCore(factor, this);
        }

        public Matrix<T> DivideInPlace(T divisor)
        {
            return MultiplyInPlace(Operations<T>.Reciprocal(divisor));
        }

        /// <summary>
        /// Reorders the rows: row k moves to row permutation[k].
        /// </summary>
        public virtual Matrix<T> PermuteRows(Permutation permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            foreach (var column in Columns)
                permutation.Apply((IPermutable)column);
            return this;
        }

        /// <summary>
        /// Reorders the columns: column k moves to column permutation[k].
        /// </summary>
        public virtual Matrix<T> PermuteColumns(Permutation permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            foreach (var row in Rows)
                permutation.Apply((IPermutable)row);
            return this;
        }

        public virtual Matrix<T> SwapRows(int row1, int row2)
        {
            CheckRowIndex(row1, "row1");
            CheckRowIndex(row2, "row2");
            for (int j = 0; j < ColumnCount; j++)
            {
                T value = GetValue(row1, j);
                SetValue(GetValue(row2, j), row1, j);
                SetValue(value, row2, j);
            }
            return this;
        }

        public virtual Matrix<T> SwapColumns(int column1, int column2)
        {
            CheckColumnIndex(column1, "column1");
            CheckColumnIndex(column2, "column2");
            for (int i = 0; i < RowCount; i++)
            {
                T value = GetValue(i, column1);
                SetValue(GetValue(i, column2), i, column1);
                SetValue(value, i, column2);
            }
            return this;
        }

        #endregion

        #region Products, scaling and norms

        /// <summary>
        /// result = factor * this; a new dense matrix when <paramref name="result"/> is
        /// <c>null</c>.
        /// </summary>
        protected virtual Matrix<T> MultiplyCore(T factor, Matrix<T> result)
        {
            return MapInto(x => Operations<T>.Multiply(factor, x), result);
        }

        /// <summary>
        /// The product of this matrix and <paramref name="matrix"/>: op(this) * op(matrix) when
        /// <paramref name="side"/> is Left, op(matrix) * op(this) when it is Right.
        /// <paramref name="leftOperation"/> applies to this matrix and
        /// <paramref name="rightOperation"/> to the other.
        /// </summary>
        protected internal virtual Matrix<T> MultiplyCore(MatrixOperationSide side, TransposeOperation leftOperation,
            Matrix<T> matrix, TransposeOperation rightOperation, Matrix<T> result)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            Matrix<T> left = this, right = matrix;
            TransposeOperation leftOp = leftOperation, rightOp = rightOperation;
            if (side == MatrixOperationSide.Right)
            {
                left = matrix; right = this;
                leftOp = rightOperation; rightOp = leftOperation;
            }
            ThrowHelper.CheckProductDimensions(left, leftOp, right, rightOp);
            int rowCount = left.GetRowCount(leftOp);
            int columnCount = right.GetColumnCount(rightOp);
            int inner = left.GetColumnCount(leftOp);
            if (ReferenceEquals(result, null))
                result = Create(rowCount, columnCount);
            else if (result.RowCount != rowCount || result.ColumnCount != columnCount)
                throw new DimensionMismatchException();
            else if (ReferenceEquals(result, left) || ReferenceEquals(result, right))
            {
                var product = MultiplyCore(side, leftOperation, matrix, rightOperation, null);
                return product.CopyTo(result, TransposeOperation.None);
            }
            for (int i = 0; i < rowCount; i++)
                for (int j = 0; j < columnCount; j++)
                {
                    T sum = Operations<T>.Zero;
                    for (int k = 0; k < inner; k++)
                        sum = Operations<T>.Add(sum, Operations<T>.Multiply(GetOperand(left, leftOp, i, k), GetOperand(right, rightOp, k, j)));
                    result.SetValue(sum, i, j);
                }
            return result;
        }

        /// <summary>
        /// Element (row, column) of op(matrix).
        /// </summary>
        private static T GetOperand(Matrix<T> matrix, TransposeOperation operation, int row, int column)
        {
            T value = operation.IsTransposed() ? matrix.GetValue(column, row) : matrix.GetValue(row, column);
            return (operation & TransposeOperation.Conjugate) != 0 ? Operations<T>.Conjugate(value) : value;
        }

        /// <summary>
        /// result = op(this) + factor * op(other).
        /// </summary>
        protected virtual Matrix<T> AddScaledAsLeftCore(TransposeOperation leftOperation, T factor,
            Matrix<T> other, TransposeOperation rightOperation, Matrix<T> result)
        {
            if (ReferenceEquals(other, null))
                throw new ArgumentNullException("other");
            int rowCount = GetRowCount(leftOperation);
            int columnCount = GetColumnCount(leftOperation);
            if (other.GetRowCount(rightOperation) != rowCount || other.GetColumnCount(rightOperation) != columnCount)
                throw new DimensionMismatchException(DimensionType.Row, "other", DimensionType.Row);
            if (ReferenceEquals(result, null))
                result = Create(rowCount, columnCount);
            else if (result.RowCount != rowCount || result.ColumnCount != columnCount)
                throw new DimensionMismatchException();
            var left = ReferenceEquals(result, this) && leftOperation != TransposeOperation.None ? Clone() : this;
            var right = ReferenceEquals(result, other) && rightOperation != TransposeOperation.None ? other.Clone() : other;
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result.SetValue(Operations<T>.Add(GetOperand(left, leftOperation, i, j),
                        Operations<T>.Multiply(factor, GetOperand(right, rightOperation, i, j))), i, j);
            return result;
        }

        public virtual Matrix<T> ElementwiseMultiplyInPlace(Matrix<T> matrix)
        {
            return MapInto(Operations<T>.Multiply, this, matrix, this);
        }

        public virtual Matrix<T> ElementwiseDivideInPlace(Matrix<T> matrix)
        {
            return MapInto(Operations<T>.Divide, this, matrix, this);
        }

        /// <summary>
        /// result(i, j) = factors[i] * this(i, j).
        /// </summary>
        protected virtual Matrix<T> ScaleRowsCore(Vector<T> factors, Matrix<T> result)
        {
            if (factors.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Row);
            if (ReferenceEquals(result, null))
                result = Create(RowCount, ColumnCount);
            else
                CheckSameDimensions("this", result, "result");
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    result.SetValue(Operations<T>.Multiply(factors.GetValue(i), GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// result(i, j) = factors[j] * this(i, j).
        /// </summary>
        protected virtual Matrix<T> ScaleColumnsCore(Vector<T> factors, Matrix<T> result)
        {
            if (factors.Length != ColumnCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Column);
            if (ReferenceEquals(result, null))
                result = Create(RowCount, ColumnCount);
            else
                CheckSameDimensions("this", result, "result");
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    result.SetValue(Operations<T>.Multiply(factors.GetValue(j), GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// Multiplies row i by factors[i], in place.
        /// </summary>
        [Obsolete("Use the ScaleRowsInPlace method instead.")]
        public Matrix<T> ScaleRows(Vector<T> factors)
        {
            return ScaleRowsInPlace(factors);
        }

        /// <summary>
        /// Multiplies column j by factors[j], in place.
        /// </summary>
        [Obsolete("Use the ScaleColumnsInPlace method instead.")]
        public Matrix<T> ScaleColumns(Vector<T> factors)
        {
            return ScaleColumnsInPlace(factors);
        }

        /// <summary>
        /// Multiplies row i by factors[i], in place.
        /// </summary>
        public Matrix<T> ScaleRowsInPlace(Vector<T> factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            return ScaleRowsCore(factors, this);
        }

        /// <summary>
        /// Multiplies column j by factors[j], in place.
        /// </summary>
        public Matrix<T> ScaleColumnsInPlace(Vector<T> factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            return ScaleColumnsCore(factors, this);
        }

        public T Norm(MatrixNorm norm)
        {
            return NormInternal(norm);
        }

        /// <summary>
        /// The largest sum of the absolute values in a column.
        /// </summary>
        public T OneNorm()
        {
            return NormInternal(MatrixNorm.OneNorm);
        }

        /// <summary>
        /// The largest sum of the absolute values in a row.
        /// </summary>
        public T InfinityNorm()
        {
            return NormInternal(MatrixNorm.InfinityNorm);
        }

        /// <summary>
        /// The square root of the sum of the squared absolute values.
        /// </summary>
        public T FrobeniusNorm()
        {
            return NormInternal(MatrixNorm.FrobeniusNorm);
        }

        protected virtual T NormInternal(MatrixNorm norm)
        {
            T result = Operations<T>.Zero;
            switch (norm)
            {
                case MatrixNorm.OneNorm:
                    for (int j = 0; j < ColumnCount; j++)
                    {
                        T sum = Operations<T>.Zero;
                        for (int i = 0; i < RowCount; i++)
                            sum = Operations<T>.Add(sum, Operations<T>.Abs(GetValue(i, j)));
                        result = Operations<T>.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.InfinityNorm:
                    for (int i = 0; i < RowCount; i++)
                    {
                        T sum = Operations<T>.Zero;
                        for (int j = 0; j < ColumnCount; j++)
                            sum = Operations<T>.Add(sum, Operations<T>.Abs(GetValue(i, j)));
                        result = Operations<T>.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.FrobeniusNorm:
                    for (int j = 0; j < ColumnCount; j++)
                        for (int i = 0; i < RowCount; i++)
                        {
                            T a = Operations<T>.Abs(GetValue(i, j));
                            result = Operations<T>.Add(result, Operations<T>.Multiply(a, a));
                        }
                    return Operations<T>.Sqrt(result);
                case MatrixNorm.Maximum:
                    for (int j = 0; j < ColumnCount; j++)
                        for (int i = 0; i < RowCount; i++)
                            result = Operations<T>.Max(result, Operations<T>.Abs(GetValue(i, j)));
                    return result;
                default:
                    throw new ArgumentOutOfRangeException("norm");
            }
        }

        /// <summary>
        /// A sparse matrix with the elements of one triangle of this matrix; with a unit diagonal
        /// the diagonal is left out and taken to be ones.
        /// </summary>
        public virtual SparseMatrix<T> ExtractTriangle(MatrixTriangle triangleMode, MatrixDiagonal diagonalMode)
        {
            var result = new SparseCompressedColumnMatrix<T>(RowCount, ColumnCount,
                triangleMode == MatrixTriangle.Upper ? MatrixStructure.UpperTriangular : MatrixStructure.LowerTriangular, triangleMode, diagonalMode);
            foreach (var element in NonzeroComponents)
            {
                bool inTriangle = triangleMode == MatrixTriangle.Upper ? element.Row <= element.Column : element.Row >= element.Column;
                if (inTriangle && !(element.Row == element.Column && diagonalMode == MatrixDiagonal.UnitDiagonal))
                    result.SetValue(element.Value, element.Row, element.Column);
            }
            return result;
        }

        #endregion

        #region Helpers of the element-wise operations

        /// <summary>
        /// result(i, j) = function(this(i, j)); a new dense matrix when
        /// <paramref name="result"/> is <c>null</c>.
        /// </summary>
        internal Matrix<T> MapInto(Func<T, T> function, Matrix<T> result)
        {
            if (ReferenceEquals(result, null))
                result = Create(RowCount, ColumnCount);
            else
                CheckSameDimensions("this", result, "result");
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    result.SetValue(function(GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// result(i, j) = function(matrix(i, j)); a new dense matrix when
        /// <paramref name="result"/> is <c>null</c>.
        /// </summary>
        internal static Matrix<T> MapInto(Func<T, T> function, Matrix<T> matrix, Matrix<T> result)
        {
            return matrix.MapInto(function, result);
        }

        /// <summary>
        /// result(i, j) = function(first(i, j), second(i, j)).
        /// </summary>
        internal static Matrix<T> MapInto(Func<T, T, T> function, Matrix<T> first, Matrix<T> second, Matrix<T> result)
        {
            first.CheckSameDimensions("first", second, "second");
            if (ReferenceEquals(result, null))
                result = Create(first.RowCount, first.ColumnCount);
            else
                first.CheckSameDimensions("first", result, "result");
            for (int j = 0; j < first.ColumnCount; j++)
                for (int i = 0; i < first.RowCount; i++)
                    result.SetValue(function(first.GetValue(i, j), second.GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// The matrix that receives a product of <paramref name="rowCount"/> by
        /// <paramref name="columnCount"/> elements: a new dense matrix when
        /// <paramref name="result"/> is <c>null</c>, otherwise <paramref name="result"/> after a
        /// shape check, with all its elements set to zero.
        /// </summary>
        internal static Matrix<T> CreateDenseProductMatrix(Matrix<T> result, int rowCount, int columnCount)
        {
            if (ReferenceEquals(result, null))
                return Create(rowCount, columnCount);
            return ClearResult(result, rowCount, columnCount);
        }

        /// <summary>
        /// As <see cref="CreateDenseProductMatrix"/>, with a new sparse matrix when
        /// <paramref name="result"/> is <c>null</c>.
        /// </summary>
        internal static Matrix<T> CreateProductMatrix(Matrix<T> result, int rowCount, int columnCount)
        {
            if (ReferenceEquals(result, null))
                return CreateSparse(rowCount, columnCount);
            return ClearResult(result, rowCount, columnCount);
        }

        /// <summary>
        /// The same as <see cref="CreateDenseProductMatrix"/>.
        /// </summary>
        internal static Matrix<T> GetEmptyClone(Matrix<T> result, int rowCount, int columnCount)
        {
            return CreateDenseProductMatrix(result, rowCount, columnCount);
        }

        private static Matrix<T> ClearResult(Matrix<T> result, int rowCount, int columnCount)
        {
            if (result.RowCount != rowCount)
                throw ThrowHelper.RowCountMismatch("result");
            if (result.ColumnCount != columnCount)
                throw ThrowHelper.ColumnCountMismatch("result");
            foreach (var element in new List<RowColumnValueTriplet<T>>(result.NonzeroComponents))
                result.SetValue(Operations<T>.Zero, element.Row, element.Column);
            return result;
        }

        /// <summary>
        /// result(i, j) = function(first(i, j), exponents(i, j)), for integer exponents.
        /// </summary>
        internal static Matrix<T> MapInto(Func<T, int, T> function, Matrix<T> first, Matrix<int> exponents, Matrix<T> result)
        {
            first.CheckSameDimensions("first", exponents, "exponents");
            if (ReferenceEquals(result, null))
                result = Create(first.RowCount, first.ColumnCount);
            else
                first.CheckSameDimensions("first", result, "result");
            for (int j = 0; j < first.ColumnCount; j++)
                for (int i = 0; i < first.RowCount; i++)
                    result.SetValue(function(first.GetValue(i, j), exponents.GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// Checks the result of an operation whose shape is that of <paramref name="matrix"/>,
        /// and returns the labels that the result takes over from it.
        /// </summary>
        internal static OperatorLabels<T> PrepareResult<T1, T2>(ref Matrix<T> matrix, ref Vector<T2> vector, ResultKind kind, ref Matrix<T> result)
        {
            if (!ReferenceEquals(result, null))
                matrix.CheckSameDimensions("matrix", result, "result");
            return matrix.metaData;
        }

        /// <summary>
        /// The one-operand form of <see cref="PrepareResult"/>.
        /// </summary>
        internal static OperatorLabels<T> PrepareResult(ref Matrix<T> matrix, ref Matrix<T> result)
        {
            if (!ReferenceEquals(result, null))
                matrix.CheckSameDimensions("matrix", result, "result");
            return matrix.metaData;
        }

        /// <summary>
        /// Gives the result of an operation the labels of its operand.
        /// </summary>
        internal Matrix<T> FinishResult(OperatorLabels<T> metaData)
        {
            this.metaData = metaData;
            return this;
        }

        /// <summary>
        /// Applies the aggregator to each column: one value per column, labelled with the column
        /// labels.
        /// </summary>
        public Vector<U> AggregateColumns<U>(AggregatorGroup<U> aggregator)
        {
            var result = Vector<U>.Create(ColumnCount);
            for (int c = 0; c < ColumnCount; c++)
                result.SetValue(aggregator.Aggregate<T>(GetColumn(c)), c);
            result.Index = ColumnIndex;
            return result;
        }

        /// <summary>
        /// Applies the aggregator to each row: one value per row, labelled with the row labels.
        /// </summary>
        public Vector<U> AggregateRows<U>(AggregatorGroup<U> aggregator)
        {
            var result = Vector<U>.Create(RowCount);
            for (int r = 0; r < RowCount; r++)
                result.SetValue(aggregator.Aggregate<T>(GetRow(r)), r);
            result.Index = RowIndex;
            return result;
        }

        /// <summary>
        /// Gives the matrix the given row and column labels.
        /// </summary>
        internal Matrix<T> FinishResultWithLabels(IIndex rowIndex, IIndex columnIndex)
        {
            return FinishResult(metaData.ReplaceIndices(rowIndex, columnIndex));
        }

        /// <summary>
        /// Copies the matrix to <paramref name="destination"/> or, when it is <c>null</c>, to a
        /// new matrix made with the cloning method.
        /// </summary>
        public Matrix<T> CopyToOrClone(Matrix<T> destination, CloningMethod method)
        {
            if (ReferenceEquals(destination, null))
                return Clone(method);
            return CopyTo(destination, TransposeOperation.None);
        }

        /// <summary>
        /// Checks that a result matrix has the shape of this matrix and can be written.
        /// </summary>
        internal void ValidateResult(Matrix<T> result, string name)
        {
            CheckSameDimensions("this", result, name);
            result.EnsureWritable();
        }

        #endregion

        #region Rank, equality, formatting and disposal

        /// <summary>
        /// The number of singular values greater than <paramref name="tolerance"/>. A negative
        /// tolerance asks for the default: the largest dimension times the machine precision
        /// times the largest singular value.
        /// </summary>
        public override int Rank(T tolerance)
        {
            var singularValues = GetSingularValues();
            if (singularValues.Length == 0)
                return 0;
            T largest = singularValues.AbsoluteMax();
            if (Operations<T>.Sign(tolerance) < 0)
                tolerance = Operations<T>.Multiply(Operations<T>.Multiply(
                    Operations<T>.FromInt32(Math.Max(RowCount, ColumnCount)), Operations<T>.Epsilon), largest);
            int rank = 0;
            for (int i = 0; i < singularValues.Length; i++)
                if (Operations<T>.GreaterThan(Operations<T>.Abs(singularValues.GetValue(i)), tolerance))
                    rank++;
            return rank;
        }

        public bool Equals(Matrix<T> other)
        {
            return Equals((object)other);
        }

        /// <summary>
        /// Matrices are equal when they have the same shape and the same elements.
        /// </summary>
        public override bool Equals(object obj)
        {
            var other = obj as Matrix<T>;
            if (ReferenceEquals(other, null))
                return false;
            if (ReferenceEquals(other, this))
                return true;
            if (other.RowCount != RowCount || other.ColumnCount != ColumnCount)
                return false;
            for (int j = 0; j < ColumnCount; j++)
                for (int i = 0; i < RowCount; i++)
                    if (Operations<T>.NotEqualTo(GetValue(i, j), other.GetValue(i, j)))
                        return false;
            return true;
        }

        public override int GetHashCode()
        {
            return RowCount * 31 + ColumnCount;
        }

        public override string ToString()
        {
            return ToString(null, null);
        }

        /// <summary>
        /// The rows in brackets, each a bracketed list of its formatted elements.
        /// </summary>
        public virtual string ToString(string format, IFormatProvider formatProvider)
        {
            var text = new System.Text.StringBuilder("[");
            for (int i = 0; i < RowCount; i++)
            {
                if (i > 0)
                    text.Append(",");
                text.Append(GetRow(i).ToString(format, formatProvider));
            }
            return text.Append("]").ToString();
        }

        /// <summary>
        /// Releases nothing: a matrix holds managed storage only.
        /// </summary>
        public void Dispose()
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            info.AddValue("rowCount", RowCount);
            info.AddValue("columnCount", ColumnCount);
        }

        #endregion
    }
}
