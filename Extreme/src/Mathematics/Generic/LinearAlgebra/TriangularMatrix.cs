using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Text;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a triangular matrix with elements of type <typeparamref name="T"/>.
    /// </summary>
    /// <typeparam name="T">The element type of the matrix.</typeparam>
	[Serializable]
    [DebuggerDisplay("{RowCount}x{ColumnCount} {GetType().Name}")]
    [DebuggerTypeProxy(typeof(TriangularMatrix<>.DebuggerView))]
    public sealed partial class TriangularMatrix<T> : Matrix<T>, ISerializable
    {
        Array2D<T> storage;
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <remarks>The matrix will be square.</remarks>
        [Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerTriangular() method instead.")]
        public TriangularMatrix(MatrixTriangle triangleMode, int rowCount)
            : this(triangleMode, rowCount, rowCount, MatrixDiagonal.NonUnitDiagonal)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="columnCount">Number of columns.</param>
        [Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerTriangular() method instead.")]
        public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount)
            : this(triangleMode, rowCount, columnCount, MatrixDiagonal.NonUnitDiagonal)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="columnCount">Number of columns.</param>
        /// <param name="diagonal">Specifies if the matrix has 1s on the diagonal.</param>
        [Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerTriangular() method instead.")]
        public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount, MatrixDiagonal diagonal)
            : base(rowCount, columnCount, 
            ArrayAttributes.Default | ArrayAttributes.FromTriangle(triangleMode, diagonal) | ArrayAttributes.StorageFromTriangle(triangleMode))
        {
            storage = new Array2D<T>(rowCount, columnCount);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="columnCount">Number of columns.</param>
        /// <param name="values">The values that will be contained in the matrix.</param>
        /// <param name="order">The ordering of the elements in the values array.</param>
        /// <exception cref="ArgumentOutOfRangeException">
	    /// <para>The length of <paramref name="values"/> is less than <paramref name="rowCount"/> times <paramref name="columnCount"/>.</para>
	    /// <para>or</para>
	    /// <para><paramref name="rowCount"/> is greater than <paramref name="columnCount"/>.</para>
	    /// </exception>
        [Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerTriangular() method instead.")]
        public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
           T[] values, MatrixElementOrder order)
            : this(triangleMode, rowCount, columnCount, values, 
                MatrixDiagonal.NonUnitDiagonal, order, false)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="values">The values that will be contained in the matrix.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <para>The length of <paramref name="values"/> is
        /// different from <paramref name="rowCount"/> squared.</para>
        /// </exception>
        [Obsolete("Use the corresponding Matrix<T>.CreateUpper/LowerTriangular() method instead.")]
        public TriangularMatrix(MatrixTriangle triangleMode, int rowCount, T[] values)
            : this(triangleMode, rowCount, rowCount, values,
                MatrixDiagonal.NonUnitDiagonal, MatrixElementOrder.ColumnMajor, false)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="TriangularMatrix{T}"/> class.
        /// </summary>
        /// <param name="triangleMode">The triangle mode.</param>
        /// <param name="rowCount">Number of rows.</param>
        /// <param name="columnCount">Number of columns.</param>
        /// <param name="values">The values that will be contained in the matrix.</param>
        /// <param name="offset">Zero-based starting index of data within the array <paramref name="values" />.</param>
        /// <param name="leadingDimension">Specifies the memory offset between two adjacent rows (if
        /// <paramref name="order" /> is <see cref="F:MatrixElementOrder.ColumnMajor" />) or columns
        /// (if <paramref name="order" /> is <see cref="F:MatrixElementOrder.RowMajor" />).</param>
        /// <param name="diagonalMode">The diagonal mode.</param>
        /// <param name="order">The ordering of the elements in the values array.</param>
        /// <param name="dontCopy">If <c>true</c>, the matrix will share its data
        /// with the <paramref name="values" /> array.</param>
        /// <exception cref="ArgumentNullException"><paramref name="values"/> is <see langword="null" />.</exception>
        internal TriangularMatrix(MatrixTriangle triangleMode, int rowCount, int columnCount,
            T[] values, int offset, int leadingDimension,
            MatrixDiagonal diagonalMode, MatrixElementOrder order, bool dontCopy)
            : base(rowCount, columnCount, 
                 ArrayAttributes.Default | ArrayAttributes.FromTriangle(triangleMode, diagonalMode, order))
        {
            if (values == null) throw new ArgumentNullException("values");

            // The storage wraps the caller's array at the given offset and leading dimension.
            storage = new Array2D<T>(values, offset, leadingDimension);

            // Unless dontCopy is set, the data is copied right away, so later changes to values do
            // not affect the matrix.
            if (!dontCopy) CloneData();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Matrix{T}" /> class
        /// with data from a <see cref="SerializationInfo" /> and a
        /// <see cref="StreamingContext" />.
        /// </summary>
        /// <param name="info">The <see cref="SerializationInfo" /> object.</param>
        /// <param name="context">The streaming context.</param>
        private TriangularMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The storage is rebuilt around the serialized array with offset 0 and leading
            // dimension RowCount, so the array is read column by column with RowCount rows each.
            var array = (T[])info.GetValue("values", typeof(T[]));
            storage = new Array2D<T>(array, 0, this.RowCount);
        }

        #endregion

        #region Static methods

        #region Extract of submatrices

        /// <summary>
        /// Extracts the upper triangular part of a dense matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the upper triangle.</param>
        /// <returns>A <see cref="TriangularMatrix{T}" /> representing the
        /// upper triangle of <paramref name="matrix" />.</returns>
        public static TriangularMatrix<T> ExtractUpperTriangle(DenseMatrix<T> matrix)
        {
            return ExtractUpperTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
        }
        #endregion

        /// <summary>
        /// Extracts the upper triangular part of a dense matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the upper triangle.</param>
        /// <param name="unitDiagonal">If <see cref="F:MatrixDiagonal.UnitDiagonal" />, the
        /// diagonal elements of the resulting matrix are all unity and are thus stored
        /// implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}" /> representing the
        /// upper triangle of <paramref name="matrix" />.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="matrix" /> is <see langword="null" />.</exception>
        public static TriangularMatrix<T> ExtractUpperTriangle(DenseMatrix<T> matrix, MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            // dontCopy is true, so the result shares storage with the dense matrix. Writes to
            // either show in the other.
            var result = new TriangularMatrix<T>(MatrixTriangle.Upper,
                matrix.RowCount, matrix.ColumnCount, 
                matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
                unitDiagonal, matrix.ElementOrder, true);
            return result;
        }

        /// <summary>
        /// Extracts the upper triangular part of a piece of a dense matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract a piece of the upper triangle.</param>
        /// <param name="rowCount">Number of rows of the extracted matrix.</param>
        /// <param name="columnCount">Number of columns of the extracted matrix.</param>
        /// <param name="unitDiagonal">If <see cref="F:MatrixDiagonal.UnitDiagonal" />, the
        /// diagonal elements of the resulting matrix are all unity and are thus stored
        /// implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}" /> representing the
        /// upper part of <paramref name="matrix" />.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="matrix" /> is <see langword="null" />.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The <paramref name="rowCount" /> is too large.</exception>
        /// <exception cref="ArgumentOutOfRangeException">The <paramref name="columnCount" /> is too large.</exception>
        public static TriangularMatrix<T> ExtractUpperTriangle(DenseMatrix<T> matrix, int rowCount, int columnCount,
            MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            // Counts equal to the source dimensions are allowed. A count of zero gives an empty
            // matrix over the same storage.
            if (rowCount < 0 || rowCount > matrix.RowCount)
                throw new ArgumentOutOfRangeException("rowCount");
            if (columnCount < 0 || columnCount > matrix.ColumnCount)
                throw new ArgumentOutOfRangeException("columnCount");

            var result = new TriangularMatrix<T>(MatrixTriangle.Upper,
                rowCount, columnCount,
                matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
                unitDiagonal, matrix.ElementOrder, true);
            return result;
        }

        /// <summary>
        /// Extracts the upper triangular part of a symmetric matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the upper triangle.</param>
        /// <returns>A <see cref="TriangularMatrix{T}" /> representing the
        /// upper triangle of <paramref name="matrix" />.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="matrix" /> is <see langword="null" />.</exception>
        public static TriangularMatrix<T> ExtractUpperTriangle(SymmetricMatrix<T> matrix)
        {
            return ExtractUpperTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// Extracts the upper triangular part of a symmetric matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the upper triangle.</param>
        /// <param name="unitDiagonal">If <see cref="F:MatrixDiagonal.UnitDiagonal" />, the
        /// diagonal elements of the resulting matrix are all unity and are thus stored
        /// implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}" /> representing the
        /// upper triangle of <paramref name="matrix" />.</returns>
        /// <exception cref="ArgumentNullException">The <paramref name="matrix" /> is <see langword="null" />.</exception>
        public static TriangularMatrix<T> ExtractUpperTriangle(SymmetricMatrix<T> matrix, MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            var result = new TriangularMatrix<T>(MatrixTriangle.Upper,
                matrix.RowCount, matrix.ColumnCount,
                matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
                unitDiagonal, matrix.Attributes.IsStoredInUpperTriangle ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor, true);
            return result;
        }

        

        /// <summary>
        /// Extracts the lower triangular part of a piece of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract a piece of the lower triangle.</param>
        /// <param name="rowCount">Number of rows of the extracted matrix.</param>
        /// <param name="columnCount">Number of columns of the extracted matrix.</param>
        /// <param name="unitDiagonal">If <c>true</c>, the diagonal elements of the resulting matrix are all
        /// unity and are thus stored implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}"/> representing the upper or lower triangle of 
        /// <paramref name="matrix"/>.</returns>
        public static TriangularMatrix<T> ExtractLowerTriangle(DenseMatrix<T> matrix, int rowCount, int columnCount,
            MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");
            if (rowCount < 0 || rowCount > matrix.RowCount)
                throw new ArgumentOutOfRangeException("rowCount");
            if (columnCount < 0 || columnCount > matrix.ColumnCount)
                throw new ArgumentOutOfRangeException("columnCount");

            var result = new TriangularMatrix<T>(MatrixTriangle.Lower,
                rowCount, columnCount,
                matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension,
                unitDiagonal, matrix.ElementOrder, true);
            return result;
        }

        /// <summary>
        /// Extracts the lower triangular part of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the lower triangle.</param>
        /// <param name="unitDiagonal">If <c>true</c>, the diagonal elements of the resulting matrix are all
        /// unity and are thus stored implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}"/> representing the upper or lower triangle of 
        /// <paramref name="matrix"/>.</returns>
        public static TriangularMatrix<T> ExtractLowerTriangle(DenseMatrix<T> matrix, MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            return ExtractLowerTriangle(matrix, matrix.RowCount, matrix.ColumnCount, unitDiagonal);
        }

        /// <summary>
        /// Extracts the lower triangular part of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the lower triangle.</param>
        /// <returns>A <see cref="TriangularMatrix{T}"/> representing the upper or lower triangle of 
        /// <paramref name="matrix" />.</returns>
        public static TriangularMatrix<T> ExtractLowerTriangle(DenseMatrix<T> matrix)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            return ExtractLowerTriangle(matrix, matrix.RowCount, matrix.ColumnCount, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// Extracts the lower triangular part of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the lower triangle.</param>
        /// <returns>A <see cref="TriangularMatrix{T}"/> representing the upper or lower triangle of 
        /// <paramref name="matrix"/>.</returns>
        public static TriangularMatrix<T> ExtractLowerTriangle(SymmetricMatrix<T> matrix)
        {
            return ExtractLowerTriangle(matrix, MatrixDiagonal.NonUnitDiagonal);
        }

        /// <summary>
        /// Extracts the lower triangular part of a matrix.
        /// </summary>
        /// <param name="matrix">The matrix of which to extract the lower triangle.</param>
        /// <param name="unitDiagonal">If <c>true</c>, the diagonal elements of the resulting matrix are all
        /// unity and are thus stored implicitly.</param>
        /// <returns>A <see cref="TriangularMatrix{T}"/> representing the upper or lower triangle of 
        /// <paramref name="matrix"/>.</returns>
        public static TriangularMatrix<T> ExtractLowerTriangle(SymmetricMatrix<T> matrix, MatrixDiagonal unitDiagonal)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            var result = new TriangularMatrix<T>(MatrixTriangle.Lower,
                matrix.RowCount, matrix.ColumnCount,
                matrix.Storage.Values, matrix.Storage.Offset, matrix.Storage.LeadingDimension, unitDiagonal,
                matrix.Attributes.IsStoredInLowerTriangle ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor, true);
            return result;
        }

       

        #endregion

        /// <summary>
        /// Gets the element order used internally in the <see cref="TriangularMatrix{T}"/>.
        /// </summary>
        /// <value>This property returns <see cref="F:MatrixElementOrder.ColumnMajor"/>, which is suitable for interacting with most native 
        /// implementations of the BLAS and LAPACK libraries, unless the storage is transposed, in which case
        /// it returns <see cref="F:MatrixElementOrder.RowMajor"/>.</value>
        public override MatrixElementOrder ElementOrder
        {
            // Transposed storage holds element (i, j) at storage (j, i), which reads as row-major
            // order.
            get { return Attributes.IsTransposed ? MatrixElementOrder.RowMajor : MatrixElementOrder.ColumnMajor; }
        }

        public override bool IsElementWritable(int row, int column)
        {
            if (row < 0 || row >= RowCount) throw new ArgumentOutOfRangeException("row");
            if (column < 0 || column >= ColumnCount) throw new ArgumentOutOfRangeException("column");

            // Only the stored triangle is writable. The implicit unit diagonal is never writable.
            if (IsUpperTriangular)
            {
                if (row > column) return false;
            }
            else
            {
                if (column > row) return false;
            }
            if (row == column && Attributes.IsUnitDiagonal) return false;
            return true;
        }

        public override T GetValue(int row, int column)
        {
            if (IsUpperTriangular)
            {
                // Elements outside the triangle read as zero and are never taken from storage.
                if (row > column) return Operations<T>.Zero;
            }
            else
            {
                if (column > row) return Operations<T>.Zero;
            }
            if (row == column && Attributes.IsUnitDiagonal) return Operations<T>.One;
            else if (!Attributes.IsTransposed) return storage[row, column];
            return storage[column, row];            
        }

        public override void SetValue(T value, int row, int column)
        {
            if (IsUpperTriangular)
            {
                // Writing outside the triangle, or onto an implicit unit diagonal, throws instead
                // of being ignored.
                if (row > column) throw new ComponentReadOnlyException();
            }
            else
            {
                if (column > row) throw new ComponentReadOnlyException();
            }
            if (row == column && Attributes.IsUnitDiagonal) throw new ComponentReadOnlyException();
            if (!Attributes.IsTransposed) storage[row, column] = value;
            else storage[column, row] = value;
        }

        #region Public properties

        public MatrixTriangle TriangleMode { get { return Attributes.StorageTriangle; } }
        public MatrixDiagonal DiagonalMode { get { return Attributes.IsUnitDiagonal ? MatrixDiagonal.UnitDiagonal : MatrixDiagonal.NonUnitDiagonal; } }

        public override bool IsUnitDiagonal
        {
            get { return Attributes.IsUnitDiagonal; }
        }
        public override bool IsUpperTriangular { get { return (Attributes.Triangle == MatrixTriangle.Upper); } }
        /// <summary>
        /// Every triangular matrix is exactly one of upper or lower.
        /// </summary>
        public override bool IsLowerTriangular { get { return !(Attributes.Triangle == MatrixTriangle.Upper); } }

        public override bool IsSparse
        {
            get { return false; }
        }

        #endregion

        #region Vector getters

        #region GetDiagonal

        public override Vector<T> GetDiagonal(int index, Intent intent)
        {
            if (index <= -RowCount) throw new ArgumentOutOfRangeException("index");
            if (index >= ColumnCount) throw new ArgumentOutOfRangeException("index");
            // The unit diagonal is not read from storage, so a constant vector of ones is
            // returned.
            if (index == 0 && Attributes.IsUnitDiagonal) return new ConstantVector<T>(Math.Min(RowCount, ColumnCount), 
                Operations<T>.One);
            // Diagonals outside the stored triangle are all zero and are returned as a constant
            // vector of the right length. No storage is referenced.
            if (IsUpperTriangular && index < 0)
                return new ConstantVector<T>(Math.Min(RowCount + index, ColumnCount), Operations<T>.Zero);
            if (IsLowerTriangular && index > 0)
                return new ConstantVector<T>(Math.Min(ColumnCount - index, RowCount), Operations<T>.Zero);

            // If matrix has transposed storage, transpose its diagonal
            if (Attributes.IsTransposed) index = -index; 

            // A superdiagonal d starts at storage column d, at offset + d * LeadingDimension, and
            // moves one row and one column per step. Example: LeadingDimension 4 and d = 1 give
            // start offset + 4 and stride 5.
            if (index > 0) return Vector<T>.Create(Math.Min(RowCount, ColumnCount - index),
                 storage.Values, storage.Offset + index * storage.LeadingDimension, 
                 1 + storage.LeadingDimension);
             // A subdiagonal starts at storage row -index in column 0, so the offset grows by
             // -index. The stride is the same LeadingDimension + 1.
             return Vector<T>.Create(Math.Min(RowCount + index, ColumnCount), storage.Values,
                 storage.Offset - index, 1 + storage.LeadingDimension);
        }
        #endregion

        #endregion

        #region Matrix product functions

        #region Internal implementation

        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose,
            Vector<T> right, Vector<T> result)
        {
            ThrowHelper.CheckProductDimensions(this, right, transpose, result);
            var rdv = right as DenseVector<T>;

            if (!ReferenceEquals(rdv, null))
            {
                // The length is compared with the column count of the matrix after the requested
                // operation is applied.
                if ((transpose.IsTransposed() ? RowCount : ColumnCount) != right.Length) throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Column);
                DenseVector<T> rMatrixVector = result as DenseVector<T>;
                // When the caller gives no dense result, a new dense vector sized to the product's
                // rows is used as the work area.
                if (ReferenceEquals(rMatrixVector, null)) rMatrixVector = Vector<T>.Create(GetRowCount(transpose));

                int thisRowCount, thisColumnCount;
                if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                {
                    thisRowCount = RowCount; thisColumnCount = ColumnCount;
                }
                else
                {
                    thisRowCount = ColumnCount; thisColumnCount = RowCount;
                }
                MatrixTriangle tri = TriangleMode;
                if (Attributes.IsTransposed)
                {
                    // For transposed storage, the triangle is described to the core routines as
                    // the storage sees it, which is the opposite triangle. The operation is
                    // reversed so the result still matches the logical matrix.
                    tri = IsLowerTriangular ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                    switch (transpose)
                    {
                        case TransposeOperation.None:
                        case TransposeOperation.Conjugate:
                            transpose = TransposeOperation.Transpose;
                            break;
                        default:
                            transpose = TransposeOperation.None;
                            break;
                    }
                }

                int n = Math.Min(thisRowCount, thisColumnCount);

                // The triangular kernel works in place on the first n entries, so those are copied
                // from the right operand first.
                rdv.GetSubvector(0, n - 1).CopyTo(rMatrixVector);

                // For a tall lower matrix, the rows below the square part form a full rectangle.
                // Their product is written into entries n and up before the in-place triangular
                // multiply changes entries 0 to n-1, which the rectangle still needs as input.
                if (TriangleMode == MatrixTriangle.Lower && thisRowCount > thisColumnCount)
                {
                    var array = Attributes.IsTransposed
                        ? storage.From(0, thisColumnCount)
                        : storage.From(thisColumnCount, 0);
                    if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                    {
                        CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose, 
                            thisRowCount - thisColumnCount, 
                            thisColumnCount, Operations<T>.One, 
                            array, rMatrixVector.Storage, Operations<T>.Zero, 
                            rMatrixVector.Storage.From(thisColumnCount));  // dgemv
                    } 
                    else
                    {
                        CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose, 
                            thisColumnCount,
                            thisRowCount - thisColumnCount, Operations<T>.One, 
                            array, rMatrixVector.Storage, Operations<T>.Zero, 
                            rMatrixVector.Storage.From(thisColumnCount));  // dgemv
                    }
                }

                CoreImplementations<T>.LinearAlgebra.TriangularMultiplyInPlace(tri, transpose,
                    DiagonalMode, n, storage, rMatrixVector.Storage); // dtrmv

                // For a wide upper matrix, the columns right of the square part form a full
                // rectangle. Its product with the tail of the right operand is added after the
                // triangular part.
                if (IsUpperTriangular)
                {
                    if (thisColumnCount > thisRowCount)
                    {
                        var array = Attributes.IsTransposed ? storage.From(thisRowCount, 0)
                                        : storage.From(0, thisRowCount);
                        if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                        {
                            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose, 
                                thisRowCount, thisColumnCount - thisRowCount, Operations<T>.One,
                                array, rdv.Storage.From(thisRowCount),
                                Operations<T>.One, rMatrixVector.Storage); // dgemv
                        }
                        else
                        {
                            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose,
                                thisColumnCount - thisRowCount, thisRowCount, Operations<T>.One,
                                array, rdv.Storage.From(thisRowCount),
                                Operations<T>.One, rMatrixVector.Storage); // dgemv
                        }
                    }
                    else if (thisColumnCount < thisRowCount)
                    {
                        rMatrixVector.GetSubvector(thisColumnCount, thisRowCount - 1).SetToZero();
                    }
                }
                // The work vector is copied into the caller's result. When they are the same
                // object, this copy is expected to be a no-op.
                return rMatrixVector.CopyTo(result); 
            }
            return base.MultiplyAsLeftCore(transpose, right, result);
        }

        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left,
            T productFactor, TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result)
        {
            ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);
            var rdv = rightFactor as DenseVector<T>;
            if (!ReferenceEquals(rdv, null))
            {
                if (ColumnCount != rightFactor.Length)
                    throw new DimensionMismatchException(DimensionType.Length, "vector",
                        DimensionType.Column);
               
                // Setting the result to zero rather than multiplying by zero clears any NaN or
                // infinity already in it.
                if (Operations<T>.IsZero(leftFactor)) result.SetToZero();
                else result.MultiplyInPlace(leftFactor);

                // With a zero product factor, only the scaling of the result is done.
                if (!Operations<T>.IsZero(productFactor))
                {
                    int thisRowCount, thisColumnCount;
                    if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                    {
                        thisRowCount = RowCount; thisColumnCount = ColumnCount;
                    }
                    else
                    {
                        thisRowCount = ColumnCount; thisColumnCount = RowCount;
                    }
                    MatrixTriangle tri = TriangleMode;
                    if (Attributes.IsTransposed)
                    {
                        tri = IsLowerTriangular ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                        switch (transpose)
                        {
                            case TransposeOperation.None:
                            case TransposeOperation.Conjugate:
                                transpose = TransposeOperation.Transpose;
                                break;
                            default:
                                transpose = TransposeOperation.None;
                                break;
                        }
                    }

                    int n = Math.Min(thisRowCount, thisColumnCount);

                    // The product is built in a separate vector so that the existing result,
                    // already scaled, is only added to at the end.
                    var temp = Vector<T>.Create(thisRowCount);
                    rdv.GetSubvector(0, n - 1).CopyTo(temp);

                    if (IsLowerTriangular && thisRowCount > thisColumnCount)
                    {
                        var array = Attributes.IsTransposed
                            ? storage.From(0, thisColumnCount)
                            : storage.From(thisColumnCount, 0);

                        if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                        {
                            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose,
                                thisRowCount - thisColumnCount,
                                thisColumnCount, Operations<T>.One,
                                array, temp.Storage, Operations<T>.Zero,
                                temp.Storage.From(thisColumnCount));  // dgemv
                        }
                        else
                        {
                            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose,
                                thisColumnCount,
                                thisRowCount - thisColumnCount, Operations<T>.One,
                                array, temp.Storage, Operations<T>.Zero,
                                temp.Storage.From(thisColumnCount));  // dgemv
                        }
                    }

                    CoreImplementations<T>.LinearAlgebra.TriangularMultiplyInPlace(tri, transpose,
                        DiagonalMode, n, storage, temp.Storage); //  (dtrmv)

                    if (IsUpperTriangular)
                    {
                        if (thisColumnCount > thisRowCount)
                        {
                            var array = Attributes.IsTransposed ? storage.From(thisRowCount, 0)
                                            : storage.From(0, thisRowCount);

                            if (transpose == TransposeOperation.None || transpose == TransposeOperation.Conjugate)
                            {
                                CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose, 
                                    thisRowCount, thisColumnCount - thisRowCount,
                                    Operations<T>.One,
                                    array, rdv.Storage.From(thisRowCount),
                                    Operations<T>.One, temp.Storage); // dgemv
                            }
                            else
                            {
                                CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(transpose,
                                    thisColumnCount - thisRowCount, thisRowCount,
                                    Operations<T>.One,
                                    array, rdv.Storage.From(thisRowCount),
                                    Operations<T>.One, temp.Storage); // dgemv
                            }
                        }
                        else if (thisColumnCount < thisRowCount)
                        {
                            temp.GetSubvector(thisColumnCount, thisRowCount - 1).SetToZero();
                        }
                    }
                    // result = leftFactor * result + productFactor * (op(this) * rightFactor).
                    result.AddScaledInPlace(productFactor, temp);
                }
                return result;
            }
            return base.MultiplyAndAddAsLeftFactorCore(leftFactor, left, productFactor,
                transpose, rightFactor, result);
        }

        #endregion

        #endregion

        public override Matrix<T> Transpose()
        {
            // The transpose shares storage with this matrix. Only the triangle and element order
            // are flipped, so no data is copied.
            return new TriangularMatrix<T>(IsUpperTriangular ? MatrixTriangle.Lower : MatrixTriangle.Upper,
                ColumnCount, RowCount,
                storage.Values, storage.Offset, storage.LeadingDimension,
                DiagonalMode, Attributes.IsTransposed ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor, true);
        }

        protected override T NormInternal(MatrixNorm norm)
        {
            int rowCount = RowCount;
            int columnCount = ColumnCount;
            if (Attributes.IsTransposed)
            {
                rowCount = ColumnCount;
                columnCount = RowCount;
                // Transposed storage swaps the roles of rows and columns, and with them the
                // one-norm and infinity-norm.
                if (norm == MatrixNorm.OneNorm) norm = MatrixNorm.InfinityNorm;
                else if (norm == MatrixNorm.InfinityNorm) norm = MatrixNorm.OneNorm;
            }
            return CoreImplementations<T>.LinearAlgebra.TriangularMatrixNorm(norm, TriangleMode, DiagonalMode,
                rowCount, columnCount, storage);
        }

        #region Solving

        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            // A solve needs the triangle to be square on the stored side. An upper matrix with
            // more columns than rows, or a lower matrix with more rows than columns, is rejected.
            if (RowCount < ColumnCount && IsUpperTriangular)
                throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
            if (ColumnCount < RowCount && IsLowerTriangular)
                throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
            // The singularity check runs before any copying, so a singular matrix throws without
            // touching result.
            if (IsSingular()) throw new MatrixSingularException();

            // The right-hand side is copied into the result, so the caller's vector is never
            // modified by the in-place solve.
            result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            result.Index = operation.IsTransposed() ? ColumnIndex : RowIndex;
            var denseResult = result.AsDenseVector();
            MatrixTriangle tri = TriangleMode;
            if (Attributes.IsTransposed)
            {
                tri = tri == MatrixTriangle.Lower ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                // XOR toggles the Transpose bit, so None and Transpose swap, and Conjugate and
                // ConjugateTranspose swap. This matches the storage view set by the line above.
                operation ^= TransposeOperation.Transpose;
            }
            CoreImplementations<T>.LinearAlgebra.TriangularSolveInPlace(tri, operation, DiagonalMode,
                denseResult.Length, storage, denseResult.Storage); // dtrsv
            return denseResult.CopyTo(result);
        }

        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            if (RowCount < ColumnCount && IsUpperTriangular)
                throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
            if (ColumnCount < RowCount && IsLowerTriangular)
                throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));
            if (IsSingular()) throw new MatrixSingularException();

            result = rightHandSide.CopyToOrClone(result, CloningMethod.AllElementsWritable);
            result.RowIndex = operation.IsTransposed() ? ColumnIndex : RowIndex;
            result.ColumnIndex = rightHandSide.ColumnIndex;
            var denseResult = result.AsDenseMatrix();
            MatrixTriangle tri = TriangleMode;
            if (Attributes.IsTransposed)
            {
                tri = IsLowerTriangular ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                operation ^= TransposeOperation.Transpose;
            }
            // The dense result's storage is taken out for the in-place solve and put back
            // afterward.
            var resultStorage = denseResult.GetRawStorage();
            CoreImplementations<T>.LinearAlgebra.TriangularSolveInPlace(MatrixOperationSide.Left, tri, operation,
                DiagonalMode, result.RowCount, result.ColumnCount, Operations<T>.One,
                storage, resultStorage); // dtrsm
            denseResult.SetRawStorage(resultStorage);
            return denseResult.CopyTo(result);
        }

        #endregion

        #region Row and column getters

        private Vector<T> GetUpperStorageRow(int index, int start, int end, int stride, int length)
        {
            // A row whose index is past the last requested column lies entirely below the diagonal
            // of upper storage and is all zero.
            if (index > end) return new ConstantVector<T>(length, Operations<T>.Zero);
            // When the row index is at or before the start column, every requested element is
            // stored. The exception is the unit diagonal element at index == start, which is
            // exposed as an implicit one in the first position.
            if (index <= start)
            {
                if (Attributes.IsUnitDiagonal && index == start)
                {
                    // A single-element request on the unit diagonal is just the constant one.
                    if (length == 1) return new ConstantVector<T>(1, Operations<T>.One);
                    return new UnitBandVector<T>(length, 0, length - 1, UnitPosition.Start, storage.Values,
                        storage.Offset + index + storage.LeadingDimension * (1 + start),
                        storage.LeadingDimension * stride, true);
                }
                return Vector<T>.Create(length, storage.Values,
                    storage.Offset + index + storage.LeadingDimension * start, storage.LeadingDimension * stride);
            }
            // Otherwise the row crosses the diagonal. Elements before position index - start are
            // zero, and the band begins at the diagonal element.
            int lowerIndex = index - start;
            int upperIndex = length - 1;
            int offset = storage.Offset + index * (1 + storage.LeadingDimension);
            int valueStride = storage.LeadingDimension * stride;
            if (Attributes.IsUnitDiagonal)
            {
                // With a unit diagonal, the first stored value used is one column past the
                // diagonal. The diagonal itself is supplied by UnitBandVector as its first
                // element.
                offset += storage.LeadingDimension;
                return new UnitBandVector<T>(length, lowerIndex, upperIndex, UnitPosition.Start,
                    storage.Values, offset, valueStride, true);
            }
            return new BandVector<T>(length, lowerIndex, upperIndex, storage.Values, offset, valueStride, true);
        }

        private Vector<T> GetLowerStorageRow(int index, int start, int end, int stride, int length)
        {
            // In lower storage, a row whose index is before the start column is all zero, because
            // every requested element lies above the diagonal.
            if (index < start) return new ConstantVector<T>(length, Operations<T>.Zero);
            if (index >= end)
            {
                // When the row reaches the end column exactly, the last element is the implicit
                // unit diagonal.
                if (Attributes.IsUnitDiagonal && index == end)
                {
                    if (length == 1) return new ConstantVector<T>(1, Operations<T>.One);
                    return new UnitBandVector<T>(length, 0, length - 1, UnitPosition.End, storage.Values,
                        storage.Offset + index + start * storage.LeadingDimension,
                        storage.LeadingDimension * stride, true);
                }
                return Vector<T>.Create(length, storage.Values,
                    storage.Offset + index + storage.LeadingDimension * start, storage.LeadingDimension * stride);
            }
            // The band covers positions 0 through index - start. The diagonal is the last nonzero
            // element, which is why the unit position is Last.
            int upperIndex = index - start;
            int offset = storage.Offset + index + storage.LeadingDimension * start;
            int valueStride = storage.LeadingDimension * stride;
            if (Attributes.IsUnitDiagonal)
                return new UnitBandVector<T>(length, 0, upperIndex, UnitPosition.End,
                    storage.Values, offset, valueStride, true);
            return new BandVector<T>(length, 0, upperIndex, storage.Values, offset, valueStride, true);
        }

        private Vector<T> GetLowerStorageColumn(int index, int start, int end, int stride, int length)
        {
            if (index > end) return new ConstantVector<T>(length, Operations<T>.Zero);
            // Column counterpart of GetUpperStorageRow for lower storage. Consecutive rows are
            // adjacent in memory, so the plain stride is used without LeadingDimension.
            if (index <= start)
            {
                if (Attributes.IsUnitDiagonal && index == start)
                {
                    if (length == 1) return new ConstantVector<T>(1, Operations<T>.One);
                    return new UnitBandVector<T>(length, 0, length - 1, UnitPosition.Start, storage.Values,
                        storage.Offset + (1 + start) + index * storage.LeadingDimension, stride, true);
                }
                return Vector<T>.Create(length, storage.Values,
                    storage.Offset + start + index * storage.LeadingDimension, stride);
            }
            int lowerIndex = index - start;
            int upperIndex = length - 1;
            int offset = storage.Offset + index * (1 + storage.LeadingDimension);
            int valueStride = stride;
            if (Attributes.IsUnitDiagonal)
            {
                // With a unit diagonal, the read skips one element past the diagonal.
                offset += valueStride;
                return new UnitBandVector<T>(length, lowerIndex, upperIndex, UnitPosition.Start,
                    storage.Values, offset, valueStride, true);
            }
            return new BandVector<T>(length, lowerIndex, upperIndex, storage.Values, offset, valueStride, true);
        }

        private Vector<T> GetUpperStorageColumn(int index, int start, int end, int stride, int length)
        {
            if (index < start) return new ConstantVector<T>(length, Operations<T>.Zero);
            // In upper storage, a column is stored from row 0 to the diagonal, so the diagonal is
            // the last element reached.
            if (index >= end)
            {
                if (Attributes.IsUnitDiagonal && index == end)
                {
                    if (length == 1) return new ConstantVector<T>(1, Operations<T>.One);
                    return new UnitBandVector<T>(length, 0, length - 1, UnitPosition.End, storage.Values,
                        storage.Offset + start + index * storage.LeadingDimension, stride, true);
                }
                return Vector<T>.Create(length, storage.Values,
                    storage.Offset + start + index * storage.LeadingDimension, stride);
            }
            int upperIndex = index - start;
            int offset = storage.Offset + start + index * storage.LeadingDimension;
            int valueStride = stride;
            if (Attributes.IsUnitDiagonal)
                return new UnitBandVector<T>(length, 0, upperIndex, UnitPosition.End,
                    storage.Values, offset, valueStride, true);
            return new BandVector<T>(length, 0, upperIndex, storage.Values, offset, valueStride, true);
        }

        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            if (row < 0 || row >= RowCount) throw new ArgumentOutOfRangeException("row");
            if (startColumn < 0 || startColumn >= ColumnCount) throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount) throw new ArgumentOutOfRangeException("endColumn");

            int length;
            if (columnStride == 1)
                length = 1 + (endColumn - startColumn);
            else
            {
                // For a stride other than one, the end is moved down onto the last index actually
                // reached. Example: start 0, end 7, stride 3 gives 7 / 3 = 2, end 6 and length 3,
                // that is columns 0, 3 and 6.
                length = Math.Abs(endColumn - startColumn) / columnStride;
                endColumn = startColumn + columnStride * length;
                length++;
            }

            // A row of an upper matrix in transposed storage is a column of lower storage, so the
            // helper for that storage shape is chosen. GetColumn below uses the same mapping.
            if (IsUpperTriangular)
            {
                if (!Attributes.IsTransposed)
                    return GetUpperStorageRow(row, startColumn, endColumn, columnStride, length);
                return GetLowerStorageColumn(row, startColumn, endColumn, columnStride, length);
            }
            if (!Attributes.IsTransposed)
                return GetLowerStorageRow(row, startColumn, endColumn, columnStride, length);
            return GetUpperStorageColumn(row, startColumn, endColumn, columnStride, length);
        }

        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            if (column < 0 || column >= ColumnCount) throw new ArgumentOutOfRangeException("column");
            if (startRow < 0 || startRow >= RowCount) throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount) throw new ArgumentOutOfRangeException("endRow");

            int length;
            if (rowStride == 1)
                length = 1 + (endRow - startRow);
            else
            {
                length = Math.Abs(endRow - startRow) / rowStride;
                endRow = startRow + rowStride * length;
                length++;
            }

            if (IsUpperTriangular)
            {
                if (!Attributes.IsTransposed)
                    return GetUpperStorageColumn(column, startRow, endRow, rowStride, length);
                return GetLowerStorageRow(column, startRow, endRow, rowStride, length);
            }
            if (!Attributes.IsTransposed)
                return GetLowerStorageColumn(column, startRow, endRow, rowStride, length);
            return GetUpperStorageRow(column, startRow, endRow, rowStride, length);
        }

        #endregion

        #region Matrix product functions

        #region Multiply by a scalar

        #region MultiplyInPlace

        public override Matrix<T> MultiplyInPlace(T factor)
        {
            // A factor of one returns before the unit-diagonal check, so it is allowed even on a
            // unit diagonal matrix.
            if (Operations<T>.IsOne(factor)) return this;
            // The implicit ones on a unit diagonal cannot be scaled, so any other factor is
            // rejected.
            if (Attributes.IsUnitDiagonal) throw new ComponentReadOnlyException();

            // The fastest algorithm depends on whether the storage is row or column oriented
            if (!Attributes.IsTransposed ^ IsUpperTriangular)
            {
                for (int i = 0; i < ColumnCount; i++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(ColumnCount - i, factor,
                        storage.ColumnFrom(i, i)); // dscal
            }
            else
            {
                // In this branch each stored column j holds the triangle from row 0 to row j, so 1
                // + j elements are scaled. Columns beyond the square part hold n elements.
                int n = Math.Min(RowCount, ColumnCount);
                for (int j = 0; j < n; j++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(1 + j, factor, storage.Column(j));  // dscal

                for (int j = n; j < ColumnCount; j++)
                    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(n, factor, storage.Column(j));  // dscal
            }
            return this;
        }
        #endregion

        #endregion

        #region Matrix-matrix multiplication

        protected internal override Matrix<T> MultiplyCore(MatrixOperationSide side,
            TransposeOperation leftOperation, Matrix<T> matrix,
            TransposeOperation rightOperation, Matrix<T> result)
        {
            if (matrix == null) throw new System.ArgumentNullException("matrix");

            // If the other matrix is also triangular, use the algorithm in the base class.
			if (matrix is TriangularMatrix<T>) return base.MultiplyCore(side, leftOperation, matrix, rightOperation, result);

			// Unless the other matrix is symmetric, let it perform the multiplication
			// with the operands and their operations swapped.
            if (side == MatrixOperationSide.Left && !(matrix is SymmetricMatrix<T>))
            {
                return matrix.MultiplyCore(MatrixOperationSide.Right, rightOperation, this,
                    leftOperation, result);
            }

            // n is the inner dimension and m the number of result rows of op(this). Both are taken
            // before the storage view may change leftOperation below.
            int n;
            switch (leftOperation)
            {
                case TransposeOperation.None:
                case TransposeOperation.Conjugate:
                    n = ColumnCount;
                    break;
                default:
                    n = RowCount;
                    break;
            }
            int m;
            switch (leftOperation)
            {
                case TransposeOperation.None:
                case TransposeOperation.Conjugate:
                    m = RowCount;
                    break;
                default:
                    m = ColumnCount;
                    break;
            }

            int outCols;
            if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate)
            {
                if (n != matrix.RowCount) throw new DimensionMismatchException();
                outCols = matrix.ColumnCount;
            }
            else
            {
                if (n != matrix.ColumnCount) throw new DimensionMismatchException();
                outCols = matrix.RowCount;
            }
            MatrixTriangle tri = TriangleMode;
            if (Attributes.IsTransposed)
            {
                tri = IsLowerTriangular ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                switch (leftOperation)
                {
                    case TransposeOperation.None:
                    case TransposeOperation.Conjugate:
                        leftOperation = TransposeOperation.Transpose;
                        break;
                    default:
                        leftOperation = TransposeOperation.None;
                        break;
                }
            }

            // allocate output (not unnecessarily a copy of the source matrix)
            result = GetEmptyClone(result, m, outCols);

            // Copy all rows of the right matrix to the result, except those that are "ignored" (i.e. multiplied with zero) in the triangular matrix
            var rmat = result.AsDenseMatrix();
            // triAdd holds the rows of the other operand that meet the rectangular columns of a
            // wide upper matrix. Those rows are not covered by the triangular multiply.
            DenseMatrix<T> triAdd = null; // additional piece of the other matrix, in case not square
            if (rightOperation == TransposeOperation.None || rightOperation == TransposeOperation.Conjugate)
            {
                // Only the first min(m, n) rows feed the in-place triangular multiply. The rest
                // are handled by the dense updates.
                matrix.GetSubmatrix(0, Math.Min(m, n) - 1, 0, outCols - 1).CopyTo(rmat);

                if (IsUpperTriangular)
                {
                    if (n > m)
                        triAdd = matrix.GetSubmatrix(m, n - 1, 0, outCols - 1).AsDenseMatrix();
                }
            }
            else
            {
                matrix.GetSubmatrix(0, outCols - 1, 1, 0, Math.Min(m, n) - 1, 1, TransposeOperation.Transpose)
                    .CopyTo(rmat);
                if (IsUpperTriangular && n > m)
                {
                    triAdd = matrix.GetSubmatrix(m, n - 1, 1, 0, outCols - 1, 1, TransposeOperation.Transpose)
                        .AsDenseMatrix();
                }
            }
            int k = Math.Min(m, n);
            // For a tall lower matrix, the extra result rows are computed from the rectangular
            // rows before the triangular multiply changes rows 0 to n-1.
            if (IsLowerTriangular && m > n)
            {
                var array = Attributes.IsTransposed ? storage.From(0, n) : storage.From(n, 0);
                CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(leftOperation, rightOperation, m - n, outCols, n,
                    Operations<T>.One, array, rmat.Storage, Operations<T>.Zero,
                    rmat.Storage.From(n, 0)); // dgemm
            }

            var other = matrix as DenseMatrix<T>;
            if (!ReferenceEquals(other, null))
            {
                // If other matrix is row major, the transpose operations can be replaced
                // with its reverse.
                if (other.ElementOrder == MatrixElementOrder.RowMajor) rightOperation = rightOperation ^ TransposeOperation.Transpose;
            }

            CoreImplementations<T>.LinearAlgebra.TriangularMultiplyInPlace(side, tri,
                leftOperation, DiagonalMode, k, rmat.ColumnCount, Operations<T>.One,
                storage, rmat.Storage); // dtrmm, dtrmv

            if (IsUpperTriangular)
            {
                if (n > m)
                {
                    // Add additional stuff in the un-triangulized part of this matrix to result
                    var array = Attributes.IsTransposed ? storage.From(k, 0) : storage.From(0, k);
                    CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(leftOperation, rightOperation, 
                        m, outCols, n - m, 
                        Operations<T>.One,
                        array, triAdd.Storage, Operations<T>.One, rmat.Storage); // dgemm
                }
                else if (n < m)
                {
                    // A tall upper matrix has zero rows below the square part, so those result
                    // rows are cleared.
                    for (int i = n; i < m; i++)
                        rmat.GetRow(i).SetToZero();
                }
            }

            return rmat.CopyTo(result);
        }

        /// <summary>
        /// Multiplies a dense matrix by a triangular matrix.
        /// </summary>
        /// <param name="denseMatrix">The dense matrix.</param>
        /// <param name="triangularMatrix">The triangular matrix.</param>
        /// <returns>The matrix product.</returns>
        public static DenseMatrix<T> Multiply(DenseMatrix<T> denseMatrix, TriangularMatrix<T> triangularMatrix)
        {
            if (denseMatrix == null) throw new System.ArgumentNullException("DenseMatrix{T}");
            if (triangularMatrix == null) throw new System.ArgumentNullException("triangularMatrix{T}");

            // The product is built in a copy, so denseMatrix is left unchanged. Only the first
            // ColumnCount columns of the triangular matrix's size are taken.
            var result = denseMatrix.GetSubmatrix(0, denseMatrix.RowCount - 1, 0, triangularMatrix.ColumnCount - 1)
                .ToDenseMatrix();
            var side = triangularMatrix.TriangleMode;
            TransposeOperation transA = TransposeOperation.None;
            // Transposed storage is passed as the opposite triangle with a transpose operation, as
            // in the instance methods.
            if (triangularMatrix.Attributes.IsTransposed)
            {
                side = triangularMatrix.IsLowerTriangular ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                transA = TransposeOperation.Transpose;
            }
            CoreImplementations<T>.LinearAlgebra.TriangularMultiplyInPlace(MatrixOperationSide.Right, side,
                transA, triangularMatrix.DiagonalMode, result.RowCount,
                result.ColumnCount, Operations<T>.One,
                triangularMatrix.storage, result.Storage); // dtrmm
            return result;
        }

        #endregion

        #endregion

        #region Additional methods

        #region Decompositions

        public override LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
        {
            var m = RowCount;
            var n = ColumnCount;
            var rowPermutation = new Permutation(m);
            var columnPermutation = new Permutation(n);

            Matrix<T> L, U;
            if (IsUpperTriangular)
            {
                // An upper triangular matrix already is U, so L is the identity of size min(m, n)
                // and no pivoting is needed. The permutations created above therefore stay as
                // identities.
                var diag = Vector<T>.CreateConstant(Math.Min(m, n), Operations<T>.One);
                if (m <= n)
                {
                    L = Matrix<T>.CreateDiagonal(diag);
                    // When overwriteMatrix is true, the decomposition holds this instance itself,
                    // so later writes to either are shared.
                    U = overwriteMatrix ? this : Clone();
                }
                else
                {
                    // With more rows than columns, L is m by n with ones on its diagonal, and U is
                    // only the leading n by n block.
                    L = new DiagonalMatrix<T>(m, n, diag);
                    U = GetSubmatrix(0, n - 1, 0, n - 1);
                    if (!overwriteMatrix) U = U.Clone();
                }
            }
            else if (IsUnitDiagonal)
            {
                // A unit lower triangular matrix already is L, so U is the identity. This branch
                // never divides by a diagonal entry.
                var diag = Vector<T>.CreateConstant(Math.Min(m, n), Operations<T>.One);
                if (m >= n)
                {
                    L = overwriteMatrix ? this : Clone();
                    U = Matrix<T>.CreateDiagonal(diag);
                }
                else
                {
                    U = new DiagonalMatrix<T>(m, n, diag);
                    L = GetSubmatrix(0, m - 1, 0, m - 1);
                    if (!overwriteMatrix) L = L.Clone();
                }
            }
            else
            {
                var matrix = this;
                if (!overwriteMatrix) matrix = (TriangularMatrix<T>)Clone();
                // When overwriteMatrix is false, matrix is a clone, so the scaling below never
                // touches this instance.
                Vector<T> diag = matrix.GetDiagonal();
                if (m >= n)
                {
                    // Keep this after the diagonal is read into diag. Once the flag is set,
                    // GetDiagonal returns constant ones, so the real pivots would be lost. From
                    // here on the stored diagonal is ignored and reads as one, so the matrix acts
                    // as unit lower L.
                    matrix.Attributes = (matrix.Attributes & ~ArrayAttributes.UnitDiagonal)
                        | ArrayAttributes.UnitDiagonal;
                    U = Matrix<T>.CreateDiagonal(diag);
                }
                else
                {
                    U = new DiagonalMatrix<T>(m, n, diag);
                    // With fewer rows than columns, L is the leading m by m block of this matrix.
                    // The diagonal matrix U keeps the full m by n shape.
                    matrix = (TriangularMatrix<T>)matrix.GetSubmatrix(0, m - 1, 0, m - 1);
                }
                int k;
                // Each column below the diagonal is divided by its pivot so that L gets a unit
                // diagonal and U carries the pivots. Example: lower [[2,0],[4,3]] gives diag
                // (2,3); column 0 below the diagonal becomes 4/2 = 2, so L = [[1,0],[2,1]] and U =
                // diag(2,3). The loop stops at the first zero pivot, leaving k at that index.
                for (k = 0; k < diag.Length; k++)
                {
                    var value = diag[k];
                    if (Operations<T>.IsZero(value)) break;
                    matrix.GetColumn(k, k + 1, m - 1).MultiplyInPlace(Operations<T>.Reciprocal(value));
                }
                L = matrix;

                // A zero pivot before the last diagonal position means the scaling could not be
                // completed. The decomposition is then redone on a dense copy, which can pivot.
                if (k < diag.Length - 1)
                {
                    // Matrix is singular.
                    return ToDenseMatrix().GetLUDecomposition(true);
                }
            }

            return LUDecomposition<T>.FromFactors(this, overwriteMatrix,
                rowPermutation, L, U, columnPermutation);
        }

        public override QRDecomposition<T> GetQRDecomposition(bool overwriteMatrix)
        {
            var m = RowCount;
            var n = ColumnCount;
            Matrix<T> result = this;
            Permutation permutation = new Permutation(n);

            if (IsUpperTriangular)
            {
                if (!overwriteMatrix) result = result.Clone();
                // An upper triangular matrix is its own R, and Q is the m by m identity.
                return QRDecomposition<T>.Create(this, overwriteMatrix,
                    DiagonalMatrix<T>.CreateIdentity(m), result, permutation);
            }

            // Any other shape is factored through a dense copy.
            return ToDenseMatrix().GetQRDecomposition();
        }

        #endregion

        public override bool IsSingular()
        {
            // This walks the stored diagonal from offset with step LeadingDimension + 1, for
            // RowCount entries. Example: LeadingDimension 3 reads offsets 0, 4 and 8.
            if (Attributes.IsUnitDiagonal) return false;
            var s = storage.Offset;
            var k = 0;
            while (k < this.RowCount)
            {
                if (Operations<T>.IsZero(storage.Values[s])) return true;
                s += this.storage.LeadingDimension + 1;
                k++;
            }
            return false;
        }

        public override T GetDeterminant()
        {
			this.CheckSquare();
			// A unit diagonal triangular matrix always has determinant one.
			if (Attributes.IsUnitDiagonal) return Operations<T>.One;
            int c0 = storage.Offset;
            // The determinant of a triangular matrix is the product of its diagonal. Example:
            // diagonal (2, 3, 4) gives 24. The walk uses the same step of LeadingDimension + 1 as
            // IsSingular.
            T s = storage.Values[storage.Offset];
            int j = 1;
            while (j < this.RowCount)
            {
                c0 += storage.LeadingDimension + 1;
                s = Operations<T>.Multiply(s, storage.Values[c0]);
                j++;
            }
            return s;
        }

        public override Matrix<T> GetInverse(bool overwrite)
        {
            // The inverse is obtained through a triangular decomposition. When overwrite is true,
            // this matrix may be reused for it.
            TriangularDecomposition<T> tri = DecompositionFactory<T>.Instance.CreateTriangular(this, overwrite);
            return tri.GetInverse();
        }

        public override T EstimateConditionNumber()
        {
            TriangularDecomposition<T> tri = DecompositionFactory<T>.Instance.CreateTriangular(this, false);
            return tri.EstimateConditionNumber();
        }

        /// <summary>
        /// Copies values from one or more fields to the storage, in such a way that the matrix
        /// no longer depends on external data.
        /// </summary>
        public override void CloneData()
        {
            CloneData(MatrixElementOrder.ColumnMajor);
        }

        /// <summary>
        /// Copies values from one or more fields to the storage, in such a way that the matrix
        /// no longer depends on external data.
        /// </summary>
        public void CloneData(MatrixElementOrder elementOrder)
        {
            // Row-major output is built as column-major storage of the transpose, with the
            // dimensions swapped.
            var newStorage = elementOrder == MatrixElementOrder.ColumnMajor
                ? new Array2D<T>(RowCount, ColumnCount)
                : new Array2D<T>(ColumnCount, RowCount);
            // With matching orders, only the triangle is copied and the other part of the new
            // storage keeps its default values.
            if (ElementOrder == elementOrder)
            {
                CoreImplementations<T>.LinearAlgebra.Copy(TriangleMode, Attributes.IsTransposed ? ColumnCount : RowCount,
                    Attributes.IsTransposed ? RowCount : ColumnCount, storage, newStorage);
            }
            else if (!Attributes.IsTransposed)
            {
                if (IsUpperTriangular)
                {
                    // Column i of upper storage has i + 1 stored values, which become row i of the
                    // new storage.
                    for (int i = 0; i < ColumnCount; i++)
                        CoreImplementations<T>.LinearAlgebra.Copy(i + 1,
                            storage.Column(i), newStorage.Row(i)); // dcopy
                }
                else
                {
                    // Column i of lower storage has RowCount - i values from the diagonal down.
                    for (int i = 0; i < ColumnCount; i++)
                        CoreImplementations<T>.LinearAlgebra.Copy(RowCount - i,
                            storage.ColumnFrom(i, i), newStorage.RowFrom(i, i)); // dcopy
                }
            }
            else
            {
                if (IsUpperTriangular)
                {
                    for (int i = 0; i < RowCount; i++)
                        CoreImplementations<T>.LinearAlgebra.Copy(i + 1,
                            storage.Row(i), newStorage.Column(i)); // dcopy
                }
                else
                {
                    for (int i = 0; i < RowCount; i++)
                        CoreImplementations<T>.LinearAlgebra.Copy(RowCount - i,
                            storage.RowFrom(i, i), newStorage.ColumnFrom(i, i)); // dcopy
                }
            }
            storage = newStorage;
            // The transposed flag is set when row-major storage is chosen and cleared for
            // column-major.
            if (elementOrder == MatrixElementOrder.RowMajor) Attributes |= ArrayAttributes.Transposed;
            else Attributes &= ~ArrayAttributes.Transposed;
        }

        [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null) throw new ArgumentNullException("info");

            base.GetObjectData(info, context);

            // Elements are written as one flat array under "values". The deserializing constructor
            // reads them back with offset 0 and leading dimension RowCount.
            T[] array = this.ToArray();
            info.AddValue("values", array, array.GetType());
        }

        #endregion

        #region Implementation of debugger visualizer

        class DebuggerView
        {
            private readonly TriangularMatrix<T> matrix;

            public DebuggerView(TriangularMatrix<T> matrix)
            {
                this.matrix = matrix;
            }

            public RowCollection<T> Rows
            {
                get { return matrix.Rows; }
            }

            public ColumnCollection<T> Columns
            {
                get { return matrix.Columns; }
            }

            public bool IsUnitDiagonal
            {
                get { return matrix.IsUnitDiagonal; }
            }

            public bool IsUpperTriangular
            {
                get { return matrix.IsUpperTriangular; }
            }

            public bool IsLowerTriangular
            {
                get { return matrix.IsLowerTriangular; }
            }

            public MatrixTriangle TriangleMode
            {
                get { return matrix.TriangleMode; }
            }
        }

        #endregion

        #region Storage

        internal Array2D<T> Storage { get { return storage; } }

        #endregion
    }
}
