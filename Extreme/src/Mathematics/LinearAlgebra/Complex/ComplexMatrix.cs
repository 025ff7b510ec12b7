using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    /// <summary>
    /// Represents a matrix of complex numbers: the base of the dense, Hermitian, diagonal,
    /// constant and composed complex matrices.
    /// </summary>
    /// <remarks>
    /// The base implementations work element by element through <see cref="GetValue"/> and
    /// <see cref="SetValue"/>; derived classes override them where their storage allows
    /// something faster.
    /// </remarks>
    [Serializable]
    public abstract class ComplexMatrix : ComplexLinearOperator, IPermutable, IFormattable, ISerializable
    {
        protected internal int rowCount;
        protected internal int columnCount;
        private ArrayAttributes attributes = ArrayAttributes.Default | ArrayAttributes.Full;

        protected ComplexMatrix(int rowCount, int columnCount)
        {
            if (rowCount < 0)
                throw new ArgumentOutOfRangeException("rowCount");
            if (columnCount < 0)
                throw new ArgumentOutOfRangeException("columnCount");
            this.rowCount = rowCount;
            this.columnCount = columnCount;
        }

        protected ComplexMatrix(SerializationInfo info, StreamingContext context)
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
        public static ComplexDenseMatrix Create(int rowCount, int columnCount)
        {
            return new ComplexDenseMatrix(rowCount, columnCount);
        }

        /// <summary>
        /// Creates a dense matrix from a column-major array, which becomes its storage.
        /// </summary>
        public static ComplexDenseMatrix Create(int rowCount, int columnCount, DoubleComplex[] values, MatrixElementOrder elementOrder)
        {
            return new ComplexDenseMatrix(rowCount, columnCount, values, elementOrder);
        }

        /// <summary>
        /// A dense matrix over <paramref name="values"/> from <paramref name="offset"/> on, with
        /// <paramref name="leadingDimension"/> between the starts of two columns (rows when row-major).
        /// A column-major matrix shares the array; a row-major one is copied.
        /// </summary>
        public static ComplexDenseMatrix Create(int rowCount, int columnCount, DoubleComplex[] values, int offset, int leadingDimension, MatrixElementOrder elementOrder)
        {
            var storage = new Array2D<DoubleComplex>(values, offset, leadingDimension);
            if (elementOrder == MatrixElementOrder.ColumnMajor)
                return new ComplexDenseMatrix(rowCount, columnCount, storage);
            var result = Create(rowCount, columnCount);
            for (int i = 0; i < rowCount; i++)
                for (int j = 0; j < columnCount; j++)
                    result[i, j] = storage[j, i];
            return result;
        }

        /// <summary>
        /// Creates a matrix whose elements all have the given value, which cannot be changed.
        /// </summary>
        public static ComplexConstantMatrix CreateConstant(int rowCount, int columnCount, DoubleComplex value)
        {
            return new ComplexConstantMatrix(rowCount, columnCount, value);
        }

        /// <summary>
        /// Creates a square diagonal matrix with the given diagonal.
        /// </summary>
        public static ComplexDiagonalMatrix CreateDiagonal(ComplexVector diagonal)
        {
            return new ComplexDiagonalMatrix(diagonal);
        }

        /// <summary>
        /// Creates a Hermitian matrix of zeros.
        /// </summary>
        public static ComplexHermitianMatrix CreateHermitian(int dimension)
        {
            return new ComplexHermitianMatrix(dimension);
        }

        /// <summary>
        /// The product of two matrices in a new matrix.
        /// </summary>
        public static ComplexMatrix Multiply(ComplexMatrix left, ComplexMatrix right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.Multiply(right);
        }

        /// <summary>
        /// The product of a vector with a matrix, as the <c>*</c> operator forms it: the conjugate
        /// transpose of the matrix times the vector, in a new vector.
        /// </summary>
        public static ComplexDenseVector Multiply(ComplexVector vector, ComplexMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.AddProductToVector(DoubleComplex.One, vector, TransposeOperation.ConjugateTranspose, DoubleComplex.Zero, null);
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

        public abstract DoubleComplex GetValue(int row, int column);

        public abstract void SetValue(DoubleComplex value, int row, int column);

        public DoubleComplex this[int row, int column]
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

        public virtual void SetToZero()
        {
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(DoubleComplex.Zero, i, j);
        }

        #endregion

        #region Rows, columns and parts

        public ComplexVector GetRow(int row)
        {
            return GetRow(row, 0, columnCount - 1, 1);
        }

        public ComplexVector GetRow(int row, int startColumn, int endColumn)
        {
            return GetRow(row, startColumn, endColumn, 1);
        }

        /// <summary>
        /// Every <paramref name="columnStride"/>th element of a row from
        /// <paramref name="startColumn"/> to <paramref name="endColumn"/> (inclusive); the base
        /// implementation copies them.
        /// </summary>
        public virtual ComplexVector GetRow(int row, int startColumn, int endColumn, int columnStride)
        {
            if (row < 0 || row >= rowCount)
                throw new ArgumentOutOfRangeException("row");
            var result = ComplexVector.Create(1 + (endColumn - startColumn) / columnStride);
            for (int k = 0; k < result.Length; k++)
                result.SetValue(GetValue(row, startColumn + k * columnStride), k);
            return result;
        }

        public ComplexVector GetColumn(int column)
        {
            return GetColumn(column, 0, rowCount - 1, 1);
        }

        public ComplexVector GetColumn(int column, int startRow, int endRow)
        {
            return GetColumn(column, startRow, endRow, 1);
        }

        public virtual ComplexVector GetColumn(int column, int startRow, int endRow, int rowStride)
        {
            if (column < 0 || column >= columnCount)
                throw new ArgumentOutOfRangeException("column");
            var result = ComplexVector.Create(1 + (endRow - startRow) / rowStride);
            for (int k = 0; k < result.Length; k++)
                result.SetValue(GetValue(startRow + k * rowStride, column), k);
            return result;
        }

        public ComplexVector GetDiagonal()
        {
            return GetDiagonal(0);
        }

        /// <summary>
        /// A diagonal: above the main diagonal for a positive <paramref name="index"/>, below it
        /// for a negative one; the base implementation copies it.
        /// </summary>
        public virtual ComplexVector GetDiagonal(int index)
        {
            int length = index >= 0 ? Math.Min(rowCount, columnCount - index) : Math.Min(rowCount + index, columnCount);
            if (length < 0)
                throw new ArgumentOutOfRangeException("index");
            var result = ComplexVector.Create(length);
            for (int k = 0; k < length; k++)
                result.SetValue(index >= 0 ? GetValue(k, k + index) : GetValue(k - index, k), k);
            return result;
        }

        public ComplexMatrix GetSubmatrix(int startRow, int endRow, int startColumn, int endColumn)
        {
            return GetSubmatrix(startRow, endRow, 1, startColumn, endColumn, 1, TransposeOperation.None);
        }

        /// <summary>
        /// Every <paramref name="rowStride"/>th row from <paramref name="startRow"/> to
        /// <paramref name="endRow"/> and every <paramref name="columnStride"/>th column from
        /// <paramref name="startColumn"/> to <paramref name="endColumn"/>, transformed by the
        /// operation; the base implementation copies them to a dense matrix.
        /// </summary>
        public virtual ComplexMatrix GetSubmatrix(int startRow, int endRow, int rowStride,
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
                    DoubleComplex value = GetValue(startRow + i * rowStride, startColumn + j * columnStride);
                    if ((transposeOperation & TransposeOperation.Conjugate) != 0)
                        value = value.Conjugate();
                    if (transposed)
                        result.SetValue(value, j, i);
                    else
                        result.SetValue(value, i, j);
                }
            return result;
        }

        #endregion

        #region Copies

        public ComplexMatrix Clone()
        {
            return CopyTo(Create(rowCount, columnCount), TransposeOperation.None);
        }

        public ComplexMatrix CopyTo(ComplexMatrix matrix)
        {
            return CopyTo(matrix, TransposeOperation.None);
        }

        /// <summary>
        /// Copies the elements, transposed when the operation says so, to
        /// <paramref name="matrix"/>.
        /// </summary>
        public virtual ComplexMatrix CopyTo(ComplexMatrix matrix, TransposeOperation transpose)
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
                    DoubleComplex value = source.GetValue(i, j);
                    if ((transpose & TransposeOperation.Conjugate) != 0)
                        value = value.Conjugate();
                    if (transposed)
                        matrix.SetValue(value, j, i);
                    else
                        matrix.SetValue(value, i, j);
                }
            return matrix;
        }

        /// <summary>
        /// The matrix itself when it is dense, otherwise a dense copy.
        /// </summary>
        public ComplexDenseMatrix AsDenseMatrix()
        {
            var dense = this as ComplexDenseMatrix;
            return ReferenceEquals(dense, null) ? ToDenseMatrix() : dense;
        }

        /// <summary>
        /// A dense copy of the matrix.
        /// </summary>
        public ComplexDenseMatrix ToDenseMatrix()
        {
            return (ComplexDenseMatrix)CopyTo(Create(rowCount, columnCount), TransposeOperation.None);
        }

        public DoubleComplex[] ToArray()
        {
            return ToArray(MatrixElementOrder.ColumnMajor);
        }

        /// <summary>
        /// The elements in a new array, in the given order.
        /// </summary>
        public virtual DoubleComplex[] ToArray(MatrixElementOrder elementOrder)
        {
            var result = new DoubleComplex[rowCount * columnCount];
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result[elementOrder == MatrixElementOrder.RowMajor ? i * columnCount + j : i + j * rowCount] = GetValue(i, j);
            return result;
        }

        /// <summary>
        /// The transpose; the base implementation makes a dense copy.
        /// </summary>
        public virtual ComplexMatrix Transpose()
        {
            return CopyTo(Create(columnCount, rowCount), TransposeOperation.Transpose);
        }

        #endregion

        #region Arithmetic

        /// <summary>
        /// Multiplies the matrix by <paramref name="factor"/> in place.
        /// </summary>
        public virtual ComplexMatrix Multiply(DoubleComplex factor)
        {
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    SetValue(factor * GetValue(i, j), i, j);
            return this;
        }

        /// <summary>
        /// Multiplies the elements by the corresponding elements of <paramref name="matrix"/>.
        /// </summary>
        public virtual ComplexMatrix ElementwiseMultiplyInPlace(ComplexMatrix matrix)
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
        public virtual ComplexMatrix Multiply(MatrixOperationSide side, TransposeOperation transposeA, TransposeOperation transposeB, ComplexMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            ComplexMatrix left = this, right = matrix;
            bool tl = transposeA.IsTransposed(), tr = transposeB.IsTransposed();
            bool cl = (transposeA & TransposeOperation.Conjugate) != 0, cr = (transposeB & TransposeOperation.Conjugate) != 0;
            if (side == MatrixOperationSide.Right)
            {
                left = matrix; right = this;
                bool t = tl; tl = tr; tr = t;
                bool c = cl; cl = cr; cr = c;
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
                    DoubleComplex sum = DoubleComplex.Zero;
                    for (int k = 0; k < inner; k++)
                        sum += GetOperand(left, cl, tl, i, k) * GetOperand(right, cr, tr, k, j);
                    result.SetValue(sum, i, j);
                }
            return result;
        }

        /// <summary>
        /// Element (row, column) of op(matrix).
        /// </summary>
        private static DoubleComplex GetOperand(ComplexMatrix matrix, bool conjugated, bool transposed, int row, int column)
        {
            DoubleComplex value = transposed ? matrix.GetValue(column, row) : matrix.GetValue(row, column);
            return conjugated ? value.Conjugate() : value;
        }

        public override ComplexMatrix Multiply(ComplexMatrix matrix)
        {
            return Multiply(MatrixOperationSide.Left, TransposeOperation.None, TransposeOperation.None, matrix);
        }

        public override ComplexMatrix MultiplyTranspose(ComplexMatrix matrix)
        {
            return Multiply(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose, TransposeOperation.None, matrix);
        }

        /// <summary>
        /// resultVector = alpha * op(this) * vector + beta * resultVector, where op is set by
        /// <paramref name="trans"/>; a new vector when <paramref name="resultVector"/> is
        /// <c>null</c>.
        /// </summary>
        public virtual ComplexDenseVector AddProductToVector(DoubleComplex alpha, ComplexVector vector, TransposeOperation trans, DoubleComplex beta, ComplexDenseVector resultVector)
        {
            CheckProductDimensions(vector, trans, resultVector);
            bool transposed = trans.IsTransposed();
            bool conjugated = (trans & TransposeOperation.Conjugate) != 0;
            int rows = transposed ? columnCount : rowCount;
            int inner = transposed ? rowCount : columnCount;
            if (ReferenceEquals(resultVector, null))
            {
                resultVector = ComplexVector.Create(rows);
                beta = DoubleComplex.Zero;
            }
            var x = ReferenceEquals(vector, resultVector) ? vector.ToDenseVector() : vector;
            for (int i = 0; i < rows; i++)
            {
                DoubleComplex sum = DoubleComplex.Zero;
                for (int k = 0; k < inner; k++)
                    sum += GetOperand(this, conjugated, transposed, i, k) * x.GetValue(k);
                resultVector.SetValue(alpha * sum + (beta == DoubleComplex.Zero ? DoubleComplex.Zero : beta * resultVector.GetValue(i)), i);
            }
            return resultVector;
        }

        public override ComplexVector Multiply(ComplexVector vector)
        {
            return AddProductToVector(DoubleComplex.One, vector, TransposeOperation.None, DoubleComplex.Zero, null);
        }

        public override ComplexVector MultiplyTranspose(ComplexVector vector)
        {
            return AddProductToVector(DoubleComplex.One, vector, TransposeOperation.ConjugateTranspose, DoubleComplex.Zero, null);
        }

        public static ComplexVector operator *(ComplexMatrix matrix, ComplexVector vector)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.Multiply(vector);
        }

        public static ComplexVector operator *(ComplexVector vector, ComplexMatrix matrix)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            return matrix.MultiplyTranspose(vector);
        }

        public static ComplexMatrix operator *(ComplexMatrix left, ComplexMatrix right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.Multiply(right);
        }

        #endregion

        #region Reordering

        public virtual ComplexMatrix SwapRows(int row1, int row2)
        {
            for (int j = 0; j < columnCount; j++)
            {
                DoubleComplex value = GetValue(row1, j);
                SetValue(GetValue(row2, j), row1, j);
                SetValue(value, row2, j);
            }
            return this;
        }

        public ComplexMatrix SwapColumns(int column1, int column2)
        {
            for (int i = 0; i < rowCount; i++)
            {
                DoubleComplex value = GetValue(i, column1);
                SetValue(GetValue(i, column2), i, column1);
                SetValue(value, i, column2);
            }
            return this;
        }

        /// <summary>
        /// Reorders the rows: row k moves to row permutation[k].
        /// </summary>
        public ComplexMatrix PermuteRows(Permutation permutation)
        {
            if (permutation == null)
                throw new ArgumentNullException("permutation");
            permutation.Apply((IPermutable)new RowSwapper(this));
            return this;
        }

        /// <summary>
        /// Reorders rows and columns alike: row and column k move to permutation[k].
        /// </summary>
        public virtual ComplexMatrix PermuteRowsAndColumns(Permutation permutation)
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
            private readonly ComplexMatrix matrix;

            public RowSwapper(ComplexMatrix matrix)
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

        #region Complex parts

        /// <summary>
        /// Gets whether the matrix equals its conjugate transpose.
        /// </summary>
        public virtual bool IsHermitian
        {
            get
            {
                if (rowCount != columnCount)
                    return false;
                for (int j = 0; j < columnCount; j++)
                    for (int i = j; i < rowCount; i++)
                        if (GetValue(i, j) != GetValue(j, i).Conjugate())
                            return false;
                return true;
            }
        }

        /// <summary>
        /// The conjugate transpose; the base implementation makes a dense copy.
        /// </summary>
        public virtual ComplexMatrix ConjugateTranspose()
        {
            return CopyTo(Create(columnCount, rowCount), TransposeOperation.ConjugateTranspose);
        }

        /// <summary>
        /// The real parts of the elements in a new matrix.
        /// </summary>
        public virtual Matrix GetRealPart()
        {
            var result = Matrix.Create(rowCount, columnCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result.SetValue(GetValue(i, j).Re, i, j);
            return result;
        }

        /// <summary>
        /// The imaginary parts of the elements in a new matrix.
        /// </summary>
        public virtual Matrix GetImaginaryPart()
        {
            var result = Matrix.Create(rowCount, columnCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                    result.SetValue(GetValue(i, j).Im, i, j);
            return result;
        }

        /// <summary>
        /// Checks the operands of result = op(this) * vector.
        /// </summary>
        protected internal void CheckProductDimensions(ComplexVector vector, TransposeOperation transpose, ComplexDenseVector result)
        {
            ArgumentCheck.NotNull(vector, "vector");
            bool transposed = transpose.IsTransposed();
            if (vector.Length != (transposed ? rowCount : columnCount))
                throw new DimensionMismatchException(DimensionType.Length, "vector",
                    transposed ? DimensionType.Row : DimensionType.Column);
            if (!ReferenceEquals(result, null) && result.Length != (transposed ? columnCount : rowCount))
                throw new DimensionMismatchException(DimensionType.Length, "result",
                    transposed ? DimensionType.Column : DimensionType.Row);
        }

        /// <summary>
        /// Checks that op(left) * op(right) is defined: op(left) has as many columns as op(right)
        /// has rows.
        /// </summary>
        protected internal static void CheckProductDimensions(ComplexMatrix left, TransposeOperation leftOperation, ComplexMatrix right, TransposeOperation rightOperation)
        {
            ArgumentCheck.NotNull(left, "left");
            ArgumentCheck.NotNull(right, "right");
            int inner = leftOperation.IsTransposed() ? left.RowCount : left.ColumnCount;
            if (inner != (rightOperation.IsTransposed() ? right.ColumnCount : right.RowCount))
                throw new DimensionMismatchException(
                    leftOperation.IsTransposed() ? DimensionType.Row : DimensionType.Column, "left",
                    rightOperation.IsTransposed() ? DimensionType.Column : DimensionType.Row, "right");
        }

        /// <summary>
        /// Multiplies row i by factors[i], in place.
        /// </summary>
        public ComplexMatrix ScaleRows(ComplexVector factors)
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
        public ComplexMatrix ScaleColumns(ComplexVector factors)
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
        public ComplexMatrix UnscaleRows(ComplexVector factors)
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
        /// A copy that shares the storage of this matrix.
        /// </summary>
        internal ComplexMatrix ShallowCopy()
        {
            return (ComplexMatrix)MemberwiseClone();
        }

        #endregion

        #region Norms

        public double OneNorm()
        {
            double result = 0;
            for (int j = 0; j < columnCount; j++)
            {
                double sum = 0;
                for (int i = 0; i < rowCount; i++)
                    sum += DoubleComplex.Abs(GetValue(i, j));
                result = Math.Max(result, sum);
            }
            return result;
        }

        public double InfinityNorm()
        {
            double result = 0;
            for (int i = 0; i < rowCount; i++)
            {
                double sum = 0;
                for (int j = 0; j < columnCount; j++)
                    sum += DoubleComplex.Abs(GetValue(i, j));
                result = Math.Max(result, sum);
            }
            return result;
        }

        public double FrobeniusNorm()
        {
            double sum = 0;
            for (int j = 0; j < columnCount; j++)
                for (int i = 0; i < rowCount; i++)
                {
                    double a = DoubleComplex.Abs(GetValue(i, j));
                    sum += a * a;
                }
            return Math.Sqrt(sum);
        }

        #endregion

        #region Decompositions and what they give

        public ComplexLUDecomposition GetLUDecomposition()
        {
            return GetLUDecomposition(false);
        }

        public virtual ComplexLUDecomposition GetLUDecomposition(bool overwriteMatrix)
        {
            return new ComplexLUDecomposition(this, overwriteMatrix);
        }

        public ComplexQRDecomposition GetQRDecomposition()
        {
            return new ComplexQRDecomposition(this, false);
        }

        public ComplexSingularValueDecomposition GetSingularValueDecomposition(SingularValueDecompositionFactors factors, bool overwriteMatrix)
        {
            return new ComplexSingularValueDecomposition(this, factors, overwriteMatrix);
        }

        public ComplexCholeskyDecomposition GetCholeskyDecomposition()
        {
            return GetCholeskyDecomposition(false);
        }

        /// <summary>
        /// The Cholesky decomposition of a Hermitian matrix, through a Hermitian copy of its lower
        /// triangle.
        /// </summary>
        public virtual ComplexCholeskyDecomposition GetCholeskyDecomposition(bool overwriteMatrix)
        {
            if (!IsHermitian)
                throw new InvalidOperationException();
            var hermitian = CreateHermitian(rowCount);
            for (int j = 0; j < columnCount; j++)
                for (int i = j; i < rowCount; i++)
                    hermitian.SetValue(GetValue(i, j), i, j);
            return hermitian.GetCholeskyDecomposition(true);
        }

        public ComplexEigenvalueDecomposition GetEigenvalueDecomposition()
        {
            return GetEigenvalueDecomposition(false);
        }

        /// <summary>
        /// The eigenvalue decomposition: that of a Hermitian copy when the matrix is Hermitian,
        /// otherwise the general one.
        /// </summary>
        public virtual ComplexEigenvalueDecomposition GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            if (IsHermitian)
            {
                var hermitian = CreateHermitian(rowCount);
                for (int j = 0; j < columnCount; j++)
                    for (int i = j; i < rowCount; i++)
                        hermitian.SetValue(GetValue(i, j), i, j);
                return hermitian.GetEigenvalueDecomposition(true);
            }
            return new NonHermitianEigenvalueDecomposition(AsDenseMatrix(), overwriteMatrix);
        }

        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().Solve(rightHandSide, overwrite);
        }

        public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            return GetLUDecomposition().SolveTranspose(rightHandSide, overwrite);
        }

        public override DoubleComplex GetDeterminant()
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
        /// The condition number estimated from the LU decomposition.
        /// </summary>
        public virtual double GetConditionNumber()
        {
            return EstimateConditionNumber();
        }

        public override ComplexMatrix GetInverse(bool overwrite)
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
            return GetLUDecomposition().Rank(tolerance);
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
