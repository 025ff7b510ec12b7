using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Represents a matrix of real numbers: the base of the dense, symmetric, triangular, band,
    /// diagonal, constant and sparse matrices.
    /// </summary>
    /// <remarks>
    /// The base implementations work element by element through <see cref="GetValue"/> and
    /// <see cref="SetValue"/>; derived classes override them where their storage allows
    /// something faster.
    /// </remarks>
    [Serializable]
    public abstract class Matrix : LinearOperator, IPermutable, IFormattable, ISerializable
    {
        protected internal int rowCount;
        protected internal int columnCount;
        private ArrayAttributes attributes = ArrayAttributes.Default | ArrayAttributes.Full;

        protected Matrix(int rowCount, int columnCount)
        {
            if (rowCount < 0)
                throw new ArgumentOutOfRangeException("rowCount");
            if (columnCount < 0)
                throw new ArgumentOutOfRangeException("columnCount");
            this.rowCount = rowCount;
            this.columnCount = columnCount;
        }

        protected Matrix(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            rowCount = info.GetInt32("rowCount");
            columnCount = info.GetInt32("columnCount");
        }

        #region Creation

        /// <summary>
        /// Creates a dense matrix of zeros.
        /// </summary>
        public static DenseMatrix Create(int rowCount, int columnCount)
        {
            return new DenseMatrix(rowCount, columnCount);
        }

        /// <summary>
        /// Creates a dense matrix from a column-major array, which becomes its storage.
        /// </summary>
        public static DenseMatrix Create(int rowCount, int columnCount, double[] values, MatrixElementOrder elementOrder)
        {
            return new DenseMatrix(rowCount, columnCount, values, elementOrder);
        }

        /// <summary>
        /// Creates a dense matrix with the values in the given order: the array itself as storage
        /// when <paramref name="reuseValues"/> is true, otherwise a copy.
        /// </summary>
        public static DenseMatrix Create(int rowCount, int columnCount, double[] values, MatrixElementOrder elementOrder, bool reuseValues)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            return new DenseMatrix(rowCount, columnCount, reuseValues ? values : (double[])values.Clone(), elementOrder);
        }

        /// <summary>
        /// Creates a dense matrix that uses <paramref name="storage"/> for its elements.
        /// </summary>
        public static DenseMatrix Create(int rowCount, int columnCount, Array2D<double> storage)
        {
            return new DenseMatrix(rowCount, columnCount, storage);
        }

        /// <summary>
        /// Creates a dense matrix from a two-dimensional array.
        /// </summary>
        public static DenseMatrix Create(double[,] values)
        {
            if (values == null)
                throw new ArgumentNullException("values");
            var result = new DenseMatrix(values.GetLength(0), values.GetLength(1));
            for (int i = 0; i < result.RowCount; i++)
                for (int j = 0; j < result.ColumnCount; j++)
                    result.SetValue(values[i, j], i, j);
            return result;
        }

        /// <summary>
        /// Creates a symmetric matrix of zeros.
        /// </summary>
        public static SymmetricMatrix CreateSymmetric(int dimension)
        {
            return new SymmetricMatrix(dimension);
        }

        /// <summary>
        /// Creates a symmetric matrix from the given triangle of a column-major array.
        /// </summary>
        public static SymmetricMatrix CreateSymmetric(int dimension, double[] values, MatrixTriangle storedTriangle)
        {
            return new SymmetricMatrix(dimension, values, storedTriangle);
        }

        /// <summary>
        /// Creates a matrix whose elements all have the given value, which cannot be changed.
        /// </summary>
        public static ConstantMatrix CreateConstant(int rowCount, int columnCount, double value)
        {
            return new ConstantMatrix(rowCount, columnCount, value);
        }

        /// <summary>
        /// Creates a square diagonal matrix with the given diagonal.
        /// </summary>
        public static DiagonalMatrix CreateDiagonal(Vector diagonal)
        {
            return new DiagonalMatrix(diagonal);
        }

        /// <summary>
        /// Creates a band matrix of zeros with the given numbers of diagonals below and above the
        /// main diagonal.
        /// </summary>
        public static BandMatrix CreateBanded(int rowCount, int columnCount, int lowerBandwidth, int upperBandwidth)
        {
            return new BandMatrix(rowCount, columnCount, lowerBandwidth, upperBandwidth);
        }

        /// <summary>
        /// Creates an upper triangular band matrix with <paramref name="bandwidth"/> diagonals
        /// above the main diagonal.
        /// </summary>
        public static BandMatrix CreateUpperBanded(int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
        {
            return new BandMatrix(MatrixTriangle.Upper, rowCount, columnCount, bandwidth, diagonalMode);
        }

        /// <summary>
        /// Creates a sparse matrix in compressed column storage with no nonzero elements.
        /// </summary>
        public static SparseCompressedColumnMatrix CreateSparse(int rowCount, int columnCount)
        {
            return new SparseCompressedColumnMatrix(Generic.Matrix<double>.CreateSparse(rowCount, columnCount));
        }

        /// <summary>
        /// Creates a sparse matrix in compressed column storage with room for
        /// <paramref name="nonzeroCount"/> entries.
        /// </summary>
        public static SparseCompressedColumnMatrix CreateSparse(int rowCount, int columnCount, int nonzeroCount)
        {
            return new SparseCompressedColumnMatrix(rowCount, columnCount, nonzeroCount);
        }

        /// <summary>
        /// Creates a lower triangular band matrix with <paramref name="bandwidth"/> diagonals
        /// below the main diagonal.
        /// </summary>
        public static BandMatrix CreateLowerBanded(int rowCount, int columnCount, int bandwidth, MatrixDiagonal diagonalMode)
        {
            return new BandMatrix(MatrixTriangle.Lower, rowCount, columnCount, bandwidth, diagonalMode);
        }

        /// <summary>
        /// Creates a symmetric band matrix with <paramref name="bandwidth"/> diagonals on each side
        /// of the main diagonal.
        /// </summary>
        public static BandMatrix CreateSymmetricBanded(int dimension, int bandwidth)
        {
            return new BandMatrix(dimension, bandwidth);
        }

        #endregion

        #region Size, attributes and elements

        public override int RowCount
        {
            get { return rowCount; }
        }

        public override int ColumnCount
        {
            get { return columnCount; }
        }

        /// <summary>
        /// The storage and access attributes of the matrix.
        /// </summary>
        public ArrayAttributes Attributes
        {
            get { return attributes; }
            internal set { attributes = value; }
        }

        public abstract double GetValue(int row, int column);

        public abstract void SetValue(double value, int row, int column);

        public double this[int row, int column]
        {
            get
            {
                CheckIndexes(row, column);
                return GetValue(row, column);
            }
            set
            {
                CheckIndexes(row, column);
                SetValue(value, row, column);
            }
        }

        private void CheckIndexes(int row, int column)
        {
            if (row < 0 || row >= rowCount)
                throw new ArgumentOutOfRangeException("row");
            if (column < 0 || column >= columnCount)
                throw new ArgumentOutOfRangeException("column");
        }

        /// <summary>
        /// The rows of the matrix as vectors.
        /// </summary>
        public RowCollection Rows
        {
            get { return new RowCollection(this); }
        }

        /// <summary>
        /// The columns of the matrix as vectors.
        /// </summary>
        public ColumnCollection Columns
        {
            get { return new ColumnCollection(this); }
        }

        /// <summary>
        /// The elements that may be nonzero, with their positions, column by column.
        /// </summary>
        public virtual IEnumerable<RowColumnValueTriplet> NonzeroComponents
        {
            get
            {
                for (int j = 0; j < columnCount; j++)
                    for (int i = 0; i < rowCount; i++)
                    {
                        double value = GetValue(i, j);
                        if (value != 0.0)
                            yield return new RowColumnValueTriplet(i, j, value);
                    }
            }
        }

        public virtual bool IsElementWritable(int row, int column)
        {
            return !attributes.IsReadOnly;
        }

        /// <summary>
        /// Gives the matrix storage of its own. A matrix that keeps no storage (a view) reads
        /// through to its source.
        /// </summary>
        public virtual void CloneData()
        {
        }

        public virtual MatrixElementOrder ElementOrder
        {
            get { return MatrixElementOrder.ColumnMajor; }
        }

        public virtual bool IsSparse
        {
            get { return false; }
        }

        public virtual bool IsUnitDiagonal
        {
            get { return attributes.IsUnitDiagonal; }
        }

        public virtual bool IsSymmetrical
        {
            get
            {
                if (rowCount != columnCount)
                    return false;
                for (int j = 0; j < columnCount; j++)
                    for (int i = j + 1; i < rowCount; i++)
                        if (GetValue(i, j) != GetValue(j, i))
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
                for (int j = 0; j < columnCount; j++)
                    for (int i = j + 1; i < rowCount; i++)
                        if (GetValue(i, j) != 0.0)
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
                for (int j = 1; j < columnCount; j++)
                    for (int i = 0; i < Math.Min(j, rowCount); i++)
                        if (GetValue(i, j) != 0.0)
                            return false;
                return true;
            }
        }

        public virtual void SetToZero()
        {
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(0.0, i, j);
        }

        #endregion

        #region Rows, columns and parts

        public Vector GetRow(int row)
        {
            return GetRow(row, 0, columnCount - 1, 1, Intent.Writable);
        }

        public Vector GetRow(int row, int startColumn, int endColumn)
        {
            return GetRow(row, startColumn, endColumn, 1, Intent.Writable);
        }

        /// <summary>
        /// Every <paramref name="columnStride"/>th element of a row from
        /// <paramref name="startColumn"/> to <paramref name="endColumn"/> (inclusive); the base
        /// implementation copies them.
        /// </summary>
        public Vector GetRow(int row, int startColumn, int endColumn, int columnStride)
        {
            return GetRow(row, startColumn, endColumn, columnStride, Intent.Writable);
        }

        public virtual Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            if (row < 0 || row >= rowCount)
                throw new ArgumentOutOfRangeException("row");
            var result = Vector.Create(1 + (endColumn - startColumn) / columnStride);
            for (int k = 0; k < result.Length; k++)
                result.SetValue(GetValue(row, startColumn + k * columnStride), k);
            return result;
        }

        public Vector GetColumn(int column)
        {
            return GetColumn(column, 0, rowCount - 1, 1, Intent.Writable);
        }

        public Vector GetColumn(int column, int startRow, int endRow)
        {
            return GetColumn(column, startRow, endRow, 1, Intent.Writable);
        }

        public Vector GetColumn(int column, int startRow, int endRow, int rowStride)
        {
            return GetColumn(column, startRow, endRow, rowStride, Intent.Writable);
        }

        public virtual Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= columnCount)
                throw new ArgumentOutOfRangeException("column");
            var result = Vector.Create(1 + (endRow - startRow) / rowStride);
            for (int k = 0; k < result.Length; k++)
                result.SetValue(GetValue(startRow + k * rowStride, column), k);
            return result;
        }

        public Vector GetDiagonal()
        {
            return GetDiagonal(0, Intent.Writable);
        }

        public Vector GetDiagonal(int index)
        {
            return GetDiagonal(index, Intent.Writable);
        }

        /// <summary>
        /// A diagonal: above the main diagonal for a positive <paramref name="index"/>, below it
        /// for a negative one; the base implementation copies it.
        /// </summary>
        public virtual Vector GetDiagonal(int index, Intent intent)
        {
            int length = index >= 0 ? Math.Min(rowCount, columnCount - index) : Math.Min(rowCount + index, columnCount);
            if (length < 0)
                throw new ArgumentOutOfRangeException("index");
            var result = Vector.Create(length);
            for (int k = 0; k < length; k++)
                result.SetValue(index >= 0 ? GetValue(k, k + index) : GetValue(k - index, k), k);
            return result;
        }

        public Matrix GetSubmatrix(int startRow, int endRow, int startColumn, int endColumn)
        {
            return GetSubmatrix(startRow, endRow, 1, startColumn, endColumn, 1, TransposeOperation.None);
        }

        /// <summary>
        /// Every <paramref name="rowStride"/>th row from <paramref name="startRow"/> to
        /// <paramref name="endRow"/> and every <paramref name="columnStride"/>th column from
        /// <paramref name="startColumn"/> to <paramref name="endColumn"/>, transformed by the
        /// operation; the base implementation copies them to a dense matrix.
        /// </summary>
        public virtual Matrix GetSubmatrix(int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            if (startRow < 0 || endRow >= rowCount || rowStride <= 0)
                throw new ArgumentOutOfRangeException("startRow");
            if (startColumn < 0 || endColumn >= columnCount || columnStride <= 0)
                throw new ArgumentOutOfRangeException("startColumn");
            int rows = 1 + (endRow - startRow) / rowStride;
            int columns = 1 + (endColumn - startColumn) / columnStride;
            bool transposed = transposeOperation.IsTransposed();
            var result = Create(transposed ? columns : rows, transposed ? rows : columns);
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                {
                    double value = GetValue(startRow + i * rowStride, startColumn + j * columnStride);
                    if (transposed)
                        result.SetValue(value, j, i);
                    else
                        result.SetValue(value, i, j);
                }
            return result;
        }

        public virtual bool CanReshape
        {
            get { return false; }
        }

        /// <summary>
        /// The elements in one vector, column after column.
        /// </summary>
        public virtual Vector ReshapeAsVector()
        {
            return Vector.Create(ToArray(MatrixElementOrder.ColumnMajor), true);
        }

        /// <summary>
        /// A matrix of the given shape with the elements in column-major order.
        /// </summary>
        public virtual Matrix Reshape(int rowCount, int columnCount)
        {
            if (rowCount * columnCount != this.rowCount * this.columnCount)
                throw new DimensionMismatchException();
            return Create(rowCount, columnCount, ToArray(MatrixElementOrder.ColumnMajor), MatrixElementOrder.ColumnMajor);
        }

        #endregion

        #region Copies

        public virtual Matrix Clone()
        {
            return CopyTo(Create(rowCount, columnCount), TransposeOperation.None);
        }

        public Matrix CopyTo(Matrix matrix)
        {
            return CopyTo(matrix, TransposeOperation.None);
        }

        /// <summary>
        /// Copies the elements, transposed when the operation says so, to
        /// <paramref name="matrix"/>.
        /// </summary>
        public virtual Matrix CopyTo(Matrix matrix, TransposeOperation transpose)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            bool transposed = transpose.IsTransposed();
            if (matrix.RowCount != (transposed ? columnCount : rowCount) || matrix.ColumnCount != (transposed ? rowCount : columnCount))
                throw new DimensionMismatchException();
            var source = ReferenceEquals(matrix, this) && transposed ? Clone() : this;
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                {
                    if (transposed)
                        matrix.SetValue(source.GetValue(i, j), j, i);
                    else
                        matrix.SetValue(source.GetValue(i, j), i, j);
                }
            return matrix;
        }

        /// <summary>
        /// The matrix itself when it is dense, otherwise a dense copy.
        /// </summary>
        public DenseMatrix AsDenseMatrix()
        {
            var dense = this as DenseMatrix;
            return ReferenceEquals(dense, null) ? ToDenseMatrix() : dense;
        }

        /// <summary>
        /// A dense copy of the matrix.
        /// </summary>
        public DenseMatrix ToDenseMatrix()
        {
            return (DenseMatrix)CopyTo(Create(rowCount, columnCount), TransposeOperation.None);
        }

        public double[] ToArray()
        {
            return ToArray(MatrixElementOrder.ColumnMajor);
        }

        /// <summary>
        /// The elements in a new array, in the given order.
        /// </summary>
        public virtual double[] ToArray(MatrixElementOrder elementOrder)
        {
            var result = new double[rowCount * columnCount];
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result[elementOrder == MatrixElementOrder.RowMajor ? i * columnCount + j : i + j * rowCount] = GetValue(i, j);
            return result;
        }

        /// <summary>
        /// The transpose; the base implementation makes a dense copy.
        /// </summary>
        public virtual Matrix Transpose()
        {
            return CopyTo(Create(columnCount, rowCount), TransposeOperation.Transpose);
        }

        #endregion

        #region Arithmetic

        /// <summary>
        /// Multiplies the matrix by <paramref name="factor"/> in place.
        /// </summary>
        public virtual Matrix Multiply(double factor)
        {
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(factor * GetValue(i, j), i, j);
            return this;
        }

        /// <summary>
        /// op(A) + factor * op(matrix) in a new matrix, where A is this matrix, op(A) is set by
        /// <paramref name="transposeA"/> and op(matrix) by <paramref name="transposeB"/>.
        /// </summary>
        public virtual Matrix Add(TransposeOperation transposeA, TransposeOperation transposeB, double factor, Matrix matrix)
        {
            ThrowHelper.CheckDimensionsAdd(this, transposeA, transposeB, matrix);
            bool ta = transposeA.IsTransposed(), tb = transposeB.IsTransposed();
            int rows = ta ? columnCount : rowCount;
            int columns = ta ? rowCount : columnCount;
            var result = Create(rows, columns);
            for (int j = 0; j < columns; j++)
                for (int i = 0; i < rows; i++)
                    result.SetValue((ta ? GetValue(j, i) : GetValue(i, j)) + factor * (tb ? matrix.GetValue(j, i) : matrix.GetValue(i, j)), i, j);
            return result;
        }

        /// <summary>
        /// Multiplies the elements by the corresponding elements of <paramref name="matrix"/>.
        /// </summary>
        public virtual Matrix ElementwiseMultiplyInPlace(Matrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (matrix.RowCount != rowCount || matrix.ColumnCount != columnCount)
                throw new DimensionMismatchException();
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(GetValue(i, j) * matrix.GetValue(i, j), i, j);
            return this;
        }

        /// <summary>
        /// The product of this matrix and <paramref name="matrix"/> in a new matrix:
        /// op(this) * op(matrix) when <paramref name="side"/> is Left, op(matrix) * op(this) when
        /// it is Right. <paramref name="transposeA"/> applies to this matrix,
        /// <paramref name="transposeB"/> to the other.
        /// </summary>
        public virtual Matrix Multiply(MatrixOperationSide side, TransposeOperation transposeA, TransposeOperation transposeB, Matrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            Matrix left = this, right = matrix;
            bool tl = transposeA.IsTransposed(), tr = transposeB.IsTransposed();
            if (side == MatrixOperationSide.Right)
            {
                left = matrix; right = this;
                bool t = tl; tl = tr; tr = t;
            }
            int rows = tl ? left.ColumnCount : left.RowCount;
            int inner = tl ? left.RowCount : left.ColumnCount;
            int columns = tr ? right.RowCount : right.ColumnCount;
            if (inner != (tr ? right.ColumnCount : right.RowCount))
                throw new DimensionMismatchException(DimensionType.Column, "left", DimensionType.Row, "right");
            var result = Create(rows, columns);
            for (int i = 0; i < rows; i++)
                for (int j = 0; j < columns; j++)
                {
                    double sum = 0;
                    for (int k = 0; k < inner; k++)
                        sum += (tl ? left.GetValue(k, i) : left.GetValue(i, k)) * (tr ? right.GetValue(j, k) : right.GetValue(k, j));
                    result.SetValue(sum, i, j);
                }
            return result;
        }

        public override Matrix Multiply(Matrix matrix)
        {
            return Multiply(MatrixOperationSide.Left, TransposeOperation.None, TransposeOperation.None, matrix);
        }

        public override Matrix MultiplyTranspose(Matrix matrix)
        {
            return Multiply(MatrixOperationSide.Left, TransposeOperation.Transpose, TransposeOperation.None, matrix);
        }

        /// <summary>
        /// resultVector = alpha * op(this) * vector + beta * resultVector, where op is set by
        /// <paramref name="trans"/>; a new vector when <paramref name="resultVector"/> is
        /// <c>null</c>.
        /// </summary>
        public virtual DenseVector AddProductToVector(double alpha, Vector vector, TransposeOperation trans, double beta, DenseVector resultVector)
        {
            ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
            bool transposed = trans.IsTransposed();
            int rows = transposed ? columnCount : rowCount;
            int inner = transposed ? rowCount : columnCount;
            if (ReferenceEquals(resultVector, null))
            {
                resultVector = Vector.Create(rows);
                beta = 0;
            }
            var x = ReferenceEquals(vector, resultVector) ? vector.ToDenseVector() : vector;
            for (int i = 0; i < rows; i++)
            {
                double sum = 0;
                for (int k = 0; k < inner; k++)
                    sum += (transposed ? GetValue(k, i) : GetValue(i, k)) * x.GetValue(k);
                resultVector.SetValue(alpha * sum + (beta == 0 ? 0 : beta * resultVector.GetValue(i)), i);
            }
            return resultVector;
        }

        public override Vector Multiply(Vector vector)
        {
            return AddProductToVector(1.0, vector, TransposeOperation.None, 0.0, null);
        }

        public override Vector MultiplyTranspose(Vector vector)
        {
            return AddProductToVector(1.0, vector, TransposeOperation.Transpose, 0.0, null);
        }

        public static Vector operator *(Matrix matrix, Vector vector)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.Multiply(vector);
        }

        public static Vector operator *(Vector vector, Matrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.MultiplyTranspose(vector);
        }

        public static Matrix operator *(Matrix left, Matrix right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.Multiply(right);
        }

        /// <summary>
        /// Multiplies row i by factors[i], in place.
        /// </summary>
        public Matrix ScaleRows(Vector factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            if (factors.Length != rowCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Row);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(factors.GetValue(i) * GetValue(i, j), i, j);
            return this;
        }

        /// <summary>
        /// Multiplies column j by factors[j], in place.
        /// </summary>
        public Matrix ScaleColumns(Vector factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            if (factors.Length != columnCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Column);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(factors.GetValue(j) * GetValue(i, j), i, j);
            return this;
        }

        /// <summary>
        /// Divides row i by factors[i], in place.
        /// </summary>
        public Matrix UnscaleRows(Vector factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            if (factors.Length != rowCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Row);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(GetValue(i, j) / factors.GetValue(i), i, j);
            return this;
        }

        /// <summary>
        /// Divides column j by factors[j], in place.
        /// </summary>
        public Matrix UnscaleColumns(Vector factors)
        {
            if (ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");
            if (factors.Length != columnCount)
                throw new DimensionMismatchException(DimensionType.Length, "factors", DimensionType.Column);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(GetValue(i, j) / factors.GetValue(j), i, j);
            return this;
        }

        /// <summary>
        /// A vector with <paramref name="function"/> applied to each row.
        /// </summary>
        public DenseVector ApplyToRows(Func<Vector, double> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            DenseVector result = Vector.Create(rowCount);
            for (int i = 0; i < rowCount; i++)
                result[i] = function(GetRow(i));
            return result;
        }

        /// <summary>
        /// A vector with <paramref name="function"/> applied to each column.
        /// </summary>
        public DenseVector ApplyToColumns(Func<Vector, double> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            DenseVector result = Vector.Create(columnCount);
            for (int j = 0; j < columnCount; j++)
                result[j] = function(GetColumn(j));
            return result;
        }

        /// <summary>
        /// The difference of two matrices of the same size, element by element.
        /// </summary>
        public static DenseMatrix operator -(Matrix left, Matrix right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            if (ReferenceEquals(right, null))
                throw new ArgumentNullException("right");
            if (left.rowCount != right.rowCount || left.columnCount != right.columnCount)
                throw new DimensionMismatchException(DimensionType.Row, "left", DimensionType.Row, "right");
            DenseMatrix result = Matrix.Create(left.rowCount, left.columnCount);
            for (int j = 0; j < left.columnCount; j++)
                for (int i = 0; i < left.rowCount; i++)
                    result[i, j] = left.GetValue(i, j) - right.GetValue(i, j);
            return result;
        }

        /// <summary>
        /// A copy that shares the storage of this matrix.
        /// </summary>
        internal Matrix ShallowCopy()
        {
            return (Matrix)MemberwiseClone();
        }

        public virtual DenseVector GetRowSums()
        {
            var result = Vector.Create(rowCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result.SetValue(result.GetValue(i) + GetValue(i, j), i);
            return result;
        }

        public virtual DenseVector GetColumnSums()
        {
            var result = Vector.Create(columnCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result.SetValue(result.GetValue(j) + GetValue(i, j), j);
            return result;
        }

        #endregion

        #region Reordering

        public virtual Matrix SwapRows(int row1, int row2)
        {
            for (int j = 0; j < columnCount; j++)
            {
                double value = GetValue(row1, j);
                SetValue(GetValue(row2, j), row1, j);
                SetValue(value, row2, j);
            }
            return this;
        }

        public Matrix SwapColumns(int column1, int column2)
        {
            for (int i = 0; i < rowCount; i++)
            {
                double value = GetValue(i, column1);
                SetValue(GetValue(i, column2), i, column1);
                SetValue(value, i, column2);
            }
            return this;
        }

        /// <summary>
        /// Reorders the rows: row k moves to row permutation[k].
        /// </summary>
        public Matrix PermuteRows(Permutation permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            permutation.Apply((IPermutable)new RowSwapper(this));
            return this;
        }

        /// <summary>
        /// Reorders rows and columns alike: row and column k move to permutation[k].
        /// </summary>
        public virtual Matrix PermuteRowsAndColumns(Permutation permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            permutation.Apply((IPermutable)this);
            return this;
        }

        void IPermutable.Permute(Permutation permutation)
        {
            PermuteRowsAndColumns(permutation);
        }

        void IPermutable.Swap(int index1, int index2)
        {
            SwapRows(index1, index2);
            SwapColumns(index1, index2);
        }

        /// <summary>
        /// Interchanges rows of a matrix for a permutation.
        /// </summary>
        private sealed class RowSwapper : IPermutable
        {
            private readonly Matrix matrix;

            public RowSwapper(Matrix matrix)
            {
                this.matrix = matrix;
            }

            public void Permute(Permutation permutation)
            {
                permutation.Apply(this);
            }

            public void Swap(int index1, int index2)
            {
                matrix.SwapRows(index1, index2);
            }
        }

        #endregion

        #region Norms

        public double OneNorm()
        {
            return NormInternal(MatrixNorm.OneNorm);
        }

        public double InfinityNorm()
        {
            return NormInternal(MatrixNorm.InfinityNorm);
        }

        public double FrobeniusNorm()
        {
            return NormInternal(MatrixNorm.FrobeniusNorm);
        }

        public double Norm(MatrixNorm norm)
        {
            return NormInternal(norm);
        }

        protected virtual double NormInternal(MatrixNorm norm)
        {
            double result = 0;
            switch (norm)
            {
                case MatrixNorm.OneNorm:
                    for (int j = 0; j < columnCount; j++)
                    {
                        double sum = 0;
                        for (int i = 0; i < rowCount; i++)
                            sum += Math.Abs(GetValue(i, j));
                        result = Math.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.InfinityNorm:
                    for (int i = 0; i < rowCount; i++)
                    {
                        double sum = 0;
                        for (int j = 0; j < columnCount; j++)
                            sum += Math.Abs(GetValue(i, j));
                        result = Math.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.FrobeniusNorm:
                    for (int j = 0; j < columnCount; j++)
                        for (int i = 0; i < rowCount; i++)
                        {
                            double a = GetValue(i, j);
                            result += a * a;
                        }
                    return Math.Sqrt(result);
                case MatrixNorm.Maximum:
                    for (int j = 0; j < columnCount; j++)
                        for (int i = 0; i < rowCount; i++)
                            result = Math.Max(result, Math.Abs(GetValue(i, j)));
                    return result;
                default:
                    throw new ArgumentOutOfRangeException("norm");
            }
        }

        #endregion

        #region Decompositions and what they give

        public LUDecomposition GetLUDecomposition()
        {
            return GetLUDecomposition(false);
        }

        /// <summary>
        /// The LU decomposition; the base implementation factors a dense copy.
        /// </summary>
        public virtual LUDecomposition GetLUDecomposition(bool overwriteMatrix)
        {
            return ToDenseMatrix().GetLUDecomposition(true);
        }

        public CholeskyDecomposition GetCholeskyDecomposition()
        {
            return GetCholeskyDecomposition(false);
        }

        /// <summary>
        /// The Cholesky decomposition of a symmetric matrix, through a symmetric copy of its
        /// lower triangle.
        /// </summary>
        public virtual CholeskyDecomposition GetCholeskyDecomposition(bool overwriteMatrix)
        {
            if (!IsSymmetrical)
                throw new InvalidOperationException();
            return CreateSymmetric(rowCount, ToArray(MatrixElementOrder.ColumnMajor), MatrixTriangle.Lower).GetCholeskyDecomposition(true);
        }

        public SymmetricIndefiniteDecomposition GetSymmetricIndefiniteDecomposition()
        {
            return GetSymmetricIndefiniteDecomposition(false);
        }

        public virtual SymmetricIndefiniteDecomposition GetSymmetricIndefiniteDecomposition(bool overwriteMatrix)
        {
            if (!IsSymmetrical)
                throw new InvalidOperationException();
            return CreateSymmetric(rowCount, ToArray(MatrixElementOrder.ColumnMajor), MatrixTriangle.Lower).GetSymmetricIndefiniteDecomposition(true);
        }

        public QRDecomposition GetQRDecomposition()
        {
            return GetQRDecomposition(false);
        }

        /// <summary>
        /// The QR decomposition; the base implementation factors a dense copy.
        /// </summary>
        public virtual QRDecomposition GetQRDecomposition(bool overwriteMatrix)
        {
            return ToDenseMatrix().GetQRDecomposition(true);
        }

        /// <summary>
        /// The singular value decomposition with the requested factors; with
        /// <paramref name="overwriteMatrix"/> a dense matrix is factored in place.
        /// </summary>
        public SingularValueDecomposition GetSingularValueDecomposition(SingularValueDecompositionFactors requestedFactors, bool overwriteMatrix)
        {
            return new SingularValueDecomposition(this, requestedFactors, overwriteMatrix);
        }

        public EigenvalueDecomposition GetEigenvalueDecomposition()
        {
            return GetEigenvalueDecomposition(false);
        }

        /// <summary>
        /// The eigenvalue decomposition; the base implementation decomposes a dense copy.
        /// </summary>
        public virtual EigenvalueDecomposition GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            return ToDenseMatrix().GetEigenvalueDecomposition(true);
        }

        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override double GetDeterminant()
        {
            if (rowCount != columnCount)
                throw new MatrixNotSquareException();
            return GetLUDecomposition().GetDeterminant();
        }

        public override double EstimateConditionNumber()
        {
            return GetLUDecomposition().EstimateConditionNumber();
        }

        /// <summary>
        /// The condition number in the two-norm, from the QR decomposition.
        /// </summary>
        public virtual double GetConditionNumber()
        {
            return GetQRDecomposition().EstimateConditionNumber();
        }

        public override Matrix GetInverse(bool overwrite)
        {
            if (rowCount != columnCount)
                throw new MatrixNotSquareException();
            return GetLUDecomposition(overwrite).GetInverse();
        }

        public override bool IsSingular()
        {
            return GetLUDecomposition().IsSingular();
        }

        public override int Rank(double tolerance)
        {
            return GetQRDecomposition().Rank(tolerance);
        }

        #endregion

        #region Formatting and serialization

        public override string ToString()
        {
            return ToString(null, null);
        }

        /// <summary>
        /// The rows in brackets, each a bracketed list of its formatted elements.
        /// </summary>
        public string ToString(string format, IFormatProvider formatProvider)
        {
            var text = new StringBuilder("[");
            for (int i = 0; i < rowCount; i++)
            {
                if (i > 0)
                    text.Append(",");
                text.Append(GetRow(i).ToString(format, formatProvider));
            }
            return text.Append("]").ToString();
        }

        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");
            info.AddValue("rowCount", rowCount);
            info.AddValue("columnCount", columnCount);
        }

        #endregion
    }
}
