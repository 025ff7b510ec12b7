namespace Extreme.Mathematics.LinearAlgebra.Complex
{
    using System;

    using Extreme.Collections;
    using Extreme.Mathematics.Algorithms;

    /// <summary>
    /// Represents a Hermitian matrix.
    /// </summary>
    /// <remarks>
    /// A Hermitian matrix satisfies the condition A = A<super>*</super>, where A<super>*</super> is
    /// the conjugate tranpose of A. Hermitian matrices are the unitary analog of real
    /// symmetric matrices. The eigenvalues of a Hermitian matrix are all real. Hermitian
    /// matrices have a complex Cholesky decomposition.
    /// </remarks>
    public sealed class ComplexHermitianMatrix : ComplexMatrix
    {

        #region Fields

        /// <summary>
        /// Storage is a full square array, but only the triangle named by _triangleMode holds
        /// meaningful values. The other triangle is never read by GetValue, so its contents are
        /// unspecified.
        /// </summary>
        private Array2D<DoubleComplex> _data;
        /// <summary>
        /// Decides which triangle of _data is authoritative. Every read, write and core routine
        /// call in this class passes it along, so it must always match how _data was filled.
        /// </summary>
        private MatrixTriangle _triangleMode = MatrixTriangle.Upper;

        #endregion
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexHermitianMatrix"/> class.
        /// </summary>
        /// <param name="dimension">
        /// The dimension of the matrix (number of rows or columns).
        /// </param>
        public ComplexHermitianMatrix(int dimension)
            : base(dimension, dimension)
        {
            // A fresh, zeroed, compact square array whose leading dimension equals dimension.
            _data = new Array2D<DoubleComplex>(dimension, dimension);
        }
        
        /// <overloads>
        /// Initializes a new instance of the <see cref="ComplexHermitianMatrix"/> class.
        /// </overloads>
        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexHermitianMatrix"/> class
        /// from existing data.
        /// </summary>
        /// <param name="dimension">
        /// The dimension of the matrix (number of rows or columns).
        /// </param>
        /// <param name="values">
        /// A one-dimensional array of the matrix coefficients stored in column-major order.
        /// Only the upper of lower triangle is used, determined by the <paramref name="triangleMode"/>
        /// parameter.
        /// </param>
        /// <param name="triangleMode">
        /// A value from the <see cref="MatrixTriangle"/> enumeration indicating whether
        /// the <paramref name="values"/> array contains the lower or upper triangle of
        /// the matrix.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <para>
        /// <paramref name="values"/> is <see langword="null"/>.
        /// </para>
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <para>
        /// The length of the <paramref name="values"/> array is not <paramref name="dimension"/>
        /// squared.
        /// </para>
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <para>
        /// <paramref name="dimension"/> has a value of less than 0.
        /// </para>
        /// </exception>
        public ComplexHermitianMatrix(int dimension, DoubleComplex[] values, MatrixTriangle triangleMode)
            : this(dimension, values, triangleMode, true)
        {
        }
        
        /// <overloads>
        /// Initializes a new instance of the <see cref="ComplexHermitianMatrix"/> class.
        /// </overloads>
        /// <summary>
        /// Initializes a new instance of the <see cref="ComplexHermitianMatrix"/> class
        /// from existing data, possibly without making a copy of the passed array.
        /// </summary>
        /// <param name="dimension">
        /// The dimension of the matrix (number of rows or columns).
        /// </param>
        /// <param name="values">
        /// A one-dimensional array of the matrix coefficients stored in column-mjaor order.
        /// Only the upper or lower triangle is used, determined by the <paramref name="triangleMode"/>
        /// parameter.
        /// </param>
        /// <param name="triangleMode">
        /// A value from the <see cref="MatrixTriangle"/> enumeration indicating whether
        /// the <paramref name="values"/> array contains the lower or upper triangle of
        /// the matrix.
        /// </param>
        /// <param name="reuseComponentArray">
        /// <see langword="true"/> to specify that the <paramref name="values"/> array can be
        /// used as the underlying store for matrix elements; otherwise, <see langword="false"/>.
        /// </param>
        /// <exception cref="ArgumentNullException">
        /// <para>
        /// <paramref name="values"/> is <see langword="null"/>.
        /// </para>
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <para>
        /// The length of the <paramref name="values"/> array is not <paramref name="dimension"/>
        /// squared.
        /// </para>
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <para>
        /// <paramref name="dimension"/> has a value of less than 0.
        /// </para>
        /// </exception>
        public ComplexHermitianMatrix(int dimension, DoubleComplex[] values, MatrixTriangle triangleMode, bool reuseComponentArray)
            : base(dimension, dimension)
        {
            // Wraps the caller's array at offset 0 with leading dimension equal to dimension, so
            // values must be column-major. Without a copy, later writes to either the matrix or
            // the array show up in the other.
            _data = new Array2D<DoubleComplex>(values, 0, dimension);
            _triangleMode = triangleMode;
            
            // CloneData copies only the active triangle, so the new store no longer shares the
            // caller's array.
            if (!reuseComponentArray) CloneData();
        }
        
        /// <summary>
        /// Lets the matrix be a view into a larger column-major array, starting at index with
        /// stride leadingDimension between columns. Extract uses this to avoid copying.
        /// </summary>
        internal ComplexHermitianMatrix(int dimension, DoubleComplex[] values, MatrixTriangle triangleMode, int index, int leadingDimension, bool reuseComponentArray)
            : base(dimension, dimension)
        {
            _data = new Array2D<DoubleComplex>(values, index, leadingDimension);
            _triangleMode = triangleMode;
            
            // The copy is made after _data and _triangleMode are set, because CloneData reads both
            // of them to know what to copy.
            if (!reuseComponentArray) CloneData();
        }

        #endregion
        #region Static methods
        
        /// <overloads>
        /// Extracts a Hermitian matrix from a region of another matrix.
        /// </overloads>
        /// <summary>
        /// Extracts a Hermitian matrix from a region of a given dense matrix.
        /// </summary>
        /// <param name="matrix">
        /// The matrix from which to extract a square matrix.
        /// </param>
        /// <param name="dimension">
        /// The dimension of the resulting matrix.
        /// </param>
        /// <param name="startRow">
        /// The starting row in <paramref name="matrix"/>.
        /// </param>
        /// <param name="startColumn">
        /// The starting column in <paramref name="matrix"/>.
        /// </param>
        /// <param name="triangleMode">
        /// A value indicating whether to extract the elements from the lower
        /// or higher triangle of the matrix.
        /// </param>
        /// <param name="reuseComponentArray">
        /// <see langword="true"/> to specify that the component arrays
        /// are reused as component arrays of the resulting matrix;
        /// otherwise, <see langword="false"/>. If <see langword="false"/> a copy
        /// is made.
        /// </param>
        /// <returns>
        /// A Hermitian matrix with the specified dimension.
        /// </returns>
        public static ComplexHermitianMatrix Extract(ComplexDenseMatrix matrix, int dimension, int startRow, int startColumn, MatrixTriangle triangleMode, bool reuseComponentArray)
        {
            // All range checks run before any storage is touched. A region that does not fit
            // raises an exception instead of producing a view that runs past the source.
            if (matrix == null) throw new ArgumentNullException("matrix");
            if (dimension < 0) throw new ArgumentOutOfRangeException("dimension");
            if (startRow < 0 || startRow >= matrix.RowCount) throw new ArgumentOutOfRangeException("startRow");
            if (startColumn < 0 || startColumn >= matrix.ColumnCount) throw new ArgumentOutOfRangeException("startColumn");
            if (startRow + dimension > matrix.RowCount) throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
            if (startColumn + dimension > matrix.ColumnCount) throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

            ComplexHermitianMatrix result;
            
            // Column-major storage can be viewed directly. The new matrix starts at (startRow,
            // startColumn) and keeps the source's leading dimension.
            if (matrix.ElementOrder == MatrixElementOrder.ColumnMajor)
                result = new ComplexHermitianMatrix(dimension,
                    matrix.Storage.Values,
                    triangleMode,
                    matrix.Storage.GetIndex(startRow, startColumn),
                    matrix.Storage.LeadingDimension,
                    true);
            else
            {
                // Row-major storage of a region is the column-major storage of its transpose.
                // Transposing swaps the triangles, so upper becomes lower and the row and column
                // start are exchanged in GetIndex. For example, the upper triangle of a row-major
                // region is read as the lower triangle of the column-major view.
                triangleMode = triangleMode == MatrixTriangle.Lower ? MatrixTriangle.Upper : MatrixTriangle.Lower;
                result = new ComplexHermitianMatrix(dimension,
                    matrix.Storage.Values,
                    triangleMode,
                    matrix.Storage.GetIndex(startColumn, startRow),
                    matrix.Storage.LeadingDimension,
                    true);
            }
            
            // The view is built first with reuse, then cloned if needed. That way the copy follows
            // the view's offset and leading dimension rather than the whole source array.
            if (!reuseComponentArray) result.CloneData();

            return result;
        }

        /// <summary>
        /// Extracts a Hermitian matrix from a region of another matrix.
        /// </summary>
        /// <param name="matrix">
        /// The matrix from which to extract a square matrix.
        /// </param>
        /// <param name="dimension">
        /// The dimension of the resulting matrix.
        /// </param>
        /// <param name="startRow">
        /// The starting row in <paramref name="matrix"/>.
        /// </param>
        /// <param name="startColumn">
        /// The starting column in <paramref name="matrix"/>.
        /// </param>
        /// <param name="triangleMode">
        /// A value indicating whether to extract the elements from the lower
        /// or higher triangle of the matrix.
        /// </param>
        /// <returns>
        /// A Hermitian matrix with the specified dimension.
        /// </returns>
        public static ComplexHermitianMatrix Extract(ComplexMatrix matrix, int dimension, int startRow, int startColumn, MatrixTriangle triangleMode)
        {
            // These checks match the dense overload, so both overloads accept the same regions.
            if (matrix == null) throw new ArgumentNullException("matrix");
            if (dimension < 0) throw new ArgumentOutOfRangeException("dimension");
            if (startRow < 0 || startRow >= matrix.RowCount) throw new ArgumentOutOfRangeException("startRow");
            if (startColumn < 0 || startColumn >= matrix.ColumnCount) throw new ArgumentOutOfRangeException("startColumn");
            if (startRow + dimension > matrix.RowCount) throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughRows"));
            if (startColumn + dimension > matrix.ColumnCount) throw new ArgumentException(StringResources.GetString("dimensionMismatchNotEnoughColumns"));

            // This overload always copies, so any matrix type works. Only the chosen triangle is
            // transferred, and the rest of the new store stays zero.
            var result = new ComplexHermitianMatrix(dimension);
            
            if (triangleMode == MatrixTriangle.Upper)
            {
                // Row i of the upper triangle runs from column i to dimension - 1. With dimension
                // 3, the rows copied have lengths 3, 2 and 1.
                for (var i = 0; i < dimension; i++)
                    matrix.GetRow(startRow + i, startColumn + i, startColumn + dimension - 1)
                        .CopyTo(result.GetRow(i, i, dimension - 1));
            }
            else
            {
                // Column j of the lower triangle runs from row j to dimension - 1, the mirror
                // image of the upper case.
                for (var j = 0; j < dimension; j++)
                    matrix.GetColumn(startColumn + j, startRow + j, startRow + dimension - 1)
                        .CopyTo(result.GetColumn(j, j, dimension - 1));
            }

            return result;
        }


        /// <overloads>
        /// Creates the matrix from an outer product.
        /// </overloads>
        /// <summary>
        /// Creates a Hermitian matrix from an outer product of a vector with itself.
        /// </summary>
        /// <param name="matrix">
        /// The matrix in the outer product.
        /// </param>
        /// <returns>
        /// The matrix from the outer product.
        /// </returns>
        public static ComplexHermitianMatrix FromOuterProduct(ComplexMatrix matrix)
        {
            return FromOuterProduct(matrix, MatrixOperationSide.Left);
        }

        /// <summary>
        /// Creates a Hermitian matrix from an outer product of a vector with itself.
        /// </summary>
        /// <param name="matrix">
        /// The matrix in the outer product.
        /// </param>
        /// <param name="side">
        /// The side of the operation the matrix is on. <see langword="Left"/> indicates
        /// that the matrix is multiplied on the left.
        /// </param>
        /// <returns>
        /// The matrix from the outer product.
        /// </returns>
        public static ComplexHermitianMatrix FromOuterProduct(ComplexMatrix matrix, MatrixOperationSide side)
        {
            // Left gives A^H·A, whose size is the column count of A; Right gives A·A^H, whose size
            // is the row count. For a 5×3 matrix, Left yields 3×3 with k = 5, and Right yields 5×5
            // with k = 3.
            var n = side == MatrixOperationSide.Left ? matrix.ColumnCount : matrix.RowCount;
            var k = side == MatrixOperationSide.Left ? matrix.RowCount : matrix.ColumnCount;
            
            var result = new ComplexHermitianMatrix(n);
            
            var d = matrix as ComplexDenseMatrix;
            // The rank update reads raw column-major storage. Any other layout or matrix type is
            // first converted to a dense matrix.
            if (d == null || d.ElementOrder == MatrixElementOrder.RowMajor)
                d = matrix.ToDenseMatrix();

            if (side == MatrixOperationSide.Left)
            {
                // Beta is 0, so the zeroed result is overwritten and not accumulated into. Only
                // the triangle given by result._triangleMode is written.
                CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                    result._triangleMode,
                    TransposeOperation.ConjugateTranspose,
                    n, k,
                    1, d.Storage,
                    0, result._data);
            }
            else
            {
                CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                    result._triangleMode,
                    TransposeOperation.None,
                    n, k,
                    1, d.Storage,
                    0, result._data);

            }
            return result;
        }

        /// <summary>
        /// The square array whose TriangleMode triangle holds the elements.
        /// </summary>
        internal Array2D<DoubleComplex> Storage
        {
            get { return _data; }
        }

        #endregion
        #region Properties
        
        /// <exclude/>
        public override bool IsHermitian
        {
            get
            {
                return true;
            }
        }
        
        /// <summary>
        /// Gets a value indicating which triangular matrix contains values.
        /// </summary>
        /// <value>
        /// A <see cref="MatrixTriangle"/> value indicating whether the upper
        /// or lower triangle of the matrix contains values.
        /// </value>
        public MatrixTriangle TriangleMode
        {
            get
            {
                return _triangleMode;
            }
        }

        /// <inheritdoc/>
        public override MatrixElementOrder ElementOrder
        {
            get
            {
                return MatrixElementOrder.ColumnMajor;
            }
        }

        internal Array2D<DoubleComplex> Data
        {
            get
            {
                return _data;
            }
            set
            {
                _data = value;
            }
        }

        #endregion
        #region Indexers, methods, etc.

        /// <exclude/>
        public override bool IsElementWritable(int row, int column)
        {
            return true;
        }

        /// <exclude/>
        public override DoubleComplex GetValue(int row, int column)
        {
            // Below the diagonal. In upper mode the element is the conjugate of its mirror, since
            // A[i,j] = conj(A[j,i]).
            if (row > column)
            {
                if (_triangleMode == MatrixTriangle.Upper)
                    return _data[column, row].Conjugate();
                else
                    return _data[row, column];
                
            }
            if (row < column)
            {
                if (_triangleMode == MatrixTriangle.Upper)
                    return _data[row, column];
                else
                    return _data[column, row].Conjugate();
            }

            // Diagonal entries of a Hermitian matrix are real. Only the real part is returned, so
            // any imaginary part left in storage is ignored.
            return _data[row, column].Re;
                
        }

        /// <exclude/>
        public override void SetValue(DoubleComplex value, int row, int column)
        {
            // Both (i,j) and (j,i) map to the same stored element, so setting one also changes the
            // other. For example, in upper mode setting (2,1) to 1+2i stores 1-2i at (1,2).
            // Diagonal writes land in the else branch.
            if (_triangleMode == MatrixTriangle.Upper)
            {
                if (row < column) _data[row, column] = value;
                else _data[column, row] = value.Conjugate();
            }
            else
            {
                if (row < column) _data[column, row] = value.Conjugate();
                else _data[row, column] = value;
            }
        }

        /// <exclude/>
        public override ComplexVector GetDiagonal(int index)
        {
            // Valid indexes run from -(n-1) to n-1. Diagonals ±k hold conjugate pairs, so only the
            // one inside the stored triangle is read.
            if (index <= -RowCount) throw new ArgumentOutOfRangeException("index");
            if (index >= ColumnCount) throw new ArgumentOutOfRangeException("index");

            // The sign is normalised toward the stored triangle: positive for upper, negative for
            // lower.
            var requestedIndex = index;
            index = Math.Abs(index);
            if (_triangleMode == MatrixTriangle.Lower) index = -index;
            
            // The stored diagonal shares _data, with stride leadingDimension + 1. For n = 4 and
            // index 1, it has 3 elements, starting at (0,1).
            ComplexVector diagonal;
            if (index > 0)
                diagonal = new ComplexDenseVector(Math.Min(RowCount, ColumnCount - index), _data.Values, _data.GetIndex(0, index), _data.LeadingDimension + 1);
            else
                diagonal = new ComplexDenseVector(Math.Min(RowCount + index, ColumnCount), _data.Values, _data.GetIndex(-index, 0), _data.LeadingDimension + 1);
            // The diagonal on the other side of the stored triangle holds the conjugates.
            return requestedIndex == index ? diagonal : diagonal.Conjugate();
        }

        /// <inheritdoc/>
        public override void CloneData()
        {
            // The new array is compact (leading dimension = RowCount) and no longer aliases any
            // caller or source array. Only the active triangle is copied; the other stays zero.
            var newData = new Array2D<DoubleComplex>(RowCount, ColumnCount);
            
            CoreImplementations.LinearAlgebra.Copy(_triangleMode, RowCount, RowCount, _data, newData);
            _data = newData;
        }

        /// <summary>
        /// Subtracts the outer product of a vector with itself from the matrix.
        /// </summary>
        /// <param name="vector">
        /// The vector in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix SubtractOuterProduct(ComplexVector vector)
        {
            // The factor -1 is real, so the result stays Hermitian.
            return AddOuterProduct(-1, vector);
        }

        /// <summary>
        /// Adds the outer product of a vector with itself from the matrix.
        /// </summary>
        /// <param name="vector">
        /// The vector in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddOuterProduct(ComplexVector vector)
        {
            return AddOuterProduct(1, vector);
        }

        /// <summary>
        /// Adds the outer product of a vector with itself from the matrix.
        /// </summary>
        /// <param name="factor">
        /// The multiplicative factor for the vector outer product.
        /// </param>
        /// <param name="vector">
        /// The vector in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddOuterProduct(double factor, ComplexVector vector)
        {
            // A zero factor returns before the length check, so a mismatched vector is not
            // reported in that case.
            if (factor == 0) return this;

            // The update is n×n, so the vector must have exactly RowCount elements.
            if (vector.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Row);
            
            // A real factor keeps x·x^H·factor Hermitian. The dense path updates the stored
            // triangle in place.
            var dvector = vector as ComplexDenseVector;
            if (dvector != null)
            {
                CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                    _triangleMode,
                    RowCount, factor,
                    dvector.Storage,
                    _data);

                return this;
            }
            
            var bv = vector as ComplexBandVector;
            if (bv != null)
            {
                // A band vector is nonzero only between its start and end indexes. The update is
                // therefore restricted to that diagonal block of _data, which starts at
                // (StartIndex, StartIndex).
                CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                    _triangleMode,
                    bv.endIndex - bv.startIndex, factor,
                    bv.Storage,
                    _data.From(bv.StartIndex, bv.StartIndex));

                return this;
            }
            
            // Any other vector type is made dense first so the core routine can read contiguous
            // storage.
            dvector = vector.ToDenseVector();

            CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                _triangleMode,
                RowCount, factor,
                dvector.Storage,
                _data);

            return this;
        }

        /// <summary>
        /// Adds a symmetric outer product of a vector to the matrix.
        /// </summary>
        /// <remarks>
        /// The outer product of the two vectors is a symmetric matrix.
        /// </remarks>
        /// <param name="factor">
        /// The multiplicative factor for the symmetric outer product.
        /// </param>
        /// <param name="vector1">
        /// The first vector in the outer product.
        /// </param>
        /// <param name="vector2">
        /// The second vector in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddSymmetricOuterProduct(DoubleComplex factor, ComplexVector vector1, ComplexVector vector2)
        {
            // Like the other updates, a zero factor skips the dimension checks.
            if (factor == 0) return this;

            if (vector1.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "vector1", DimensionType.Row);

            if (vector2.Length != RowCount)
                throw new DimensionMismatchException(DimensionType.Length, "vector2", DimensionType.Row);
            
            // The rank-2 update needs dense storage for both vectors. Vectors that are already
            // dense are used as they are.
            var dvector1 = vector1 as ComplexDenseVector;
            if (dvector1 == null) dvector1 = vector1.ToDenseVector();

            var dvector2 = vector2 as ComplexDenseVector;
            if (dvector2 == null) dvector2 = vector2.ToDenseVector();
            
            // The factor may be complex. The Hermitian rank-2 form pairs it with its conjugate, so
            // the result stays Hermitian.
            CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                _triangleMode,
                RowCount, factor,
                dvector1.Storage, dvector2.Storage,
                _data);

            return this;
        }

        /// <summary>
        /// Adds a symmetric outer product of a matrix to this matrix.
        /// </summary>
        /// <remarks>
        /// The outer product of the two matrices is a symmetric matrix.
        /// </remarks>
        /// <param name="factor">
        /// The multiplicative factor for the symmetric outer product.
        /// </param>
        /// <param name="matrix1">
        /// The first matrix in the outer product.
        /// </param>
        /// <param name="matrix2">
        /// The second matrix in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddSymmetricOuterProduct(DoubleComplex factor, ComplexMatrix matrix1, ComplexMatrix matrix2)
        {
            if (factor == 0) return this;

            // Both matrices contribute the same number k of columns to the rank-2k update.
            if (matrix1.ColumnCount != matrix2.ColumnCount)
                throw new DimensionMismatchException(DimensionType.Column, "matrix1", DimensionType.Column, "matrix2");

            if (matrix1.RowCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix1", DimensionType.Row);

            if (matrix2.RowCount != RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "matrix2", DimensionType.Row);
            
            // A row-major or non-dense operand is converted, because the routine expects
            // column-major storage.
            var dmatrix1 = matrix1 as ComplexDenseMatrix;
            if (dmatrix1 == null || dmatrix1.ElementOrder == MatrixElementOrder.RowMajor) dmatrix1 = matrix1.ToDenseMatrix();

            var dmatrix2 = matrix2 as ComplexDenseMatrix;
            if (dmatrix2 == null || dmatrix2.ElementOrder == MatrixElementOrder.RowMajor) dmatrix2 = matrix2.ToDenseMatrix();

            var ot = TransposeOperation.None;
            
            // Beta is 1, so the product is added to the existing contents instead of replacing
            // them.
            CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                _triangleMode, ot,
                RowCount, matrix1.ColumnCount,
                factor, dmatrix1.Storage, dmatrix2.Storage,
                1, _data);

            return this;
        }

        /// <summary>
        /// Subtracts the outer product of a matrix with itself from this matrix.
        /// </summary>
        /// <param name="matrix">
        /// The matrix in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix SubtractOuterProduct(ComplexMatrix matrix)
        {
            return AddOuterProduct(-1, matrix);
        }

        /// <summary>
        /// Adds the outer product of a matrix with itself to this matrix.
        /// </summary>
        /// <param name="matrix">
        /// The matrix in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddOuterProduct(ComplexMatrix matrix)
        {
            return AddOuterProduct(1, matrix);
        }

        /// <summary>
        /// Adds a factor times an outer product of a matrix with itself to this matrix.
        /// </summary>
        /// <param name="factor">
        /// The factor to multiply the outer product with.
        /// </param>
        /// <param name="matrix">
        /// The matrix in the outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddOuterProduct(double factor, ComplexMatrix matrix)
        {
            // With a real factor, A·A^H·factor stays Hermitian. Zero returns before the shape
            // check.
            if (factor == 0) return this;

            if (matrix.RowCount != RowCount)
                throw ThrowHelper.RowCountMismatch("matrix");

            var dmatrix = matrix as ComplexDenseMatrix;
            if (null == dmatrix || dmatrix.ElementOrder == MatrixElementOrder.RowMajor) dmatrix = matrix.ToDenseMatrix();

            // Transpose None with k = ColumnCount computes A·A^H (n×n from an n×k matrix). Beta 1
            // accumulates into the stored triangle.
            CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                _triangleMode, TransposeOperation.None,
                RowCount, dmatrix.ColumnCount,
                factor, dmatrix.Storage,
                1, _data);

            return this;
        }

        /// <summary>
        /// Adds a conjugate outer product of a matrix to the matrix.
        /// </summary>
        /// <remarks>
        /// A conjugate outer product is like an outer product but with the second matrix
        /// conjugated, so for matrices <i>A</i> and <i>B</i>, the conjugate outer product is
        /// <i>AB</i><super>*</super>.
        /// </remarks>
        /// <overloads>
        /// Adds a conjugate outer product of a matrix to the Hermitian matrix.
        /// </overloads>
        /// <param name="factor">
        /// The multiplicative factor for the conjugate outer product.
        /// </param>
        /// <param name="matrix">
        /// The matrix in the conjugate outer product.
        /// </param>
        /// <returns>
        /// The Hermitian matrix object.
        /// </returns>
        public ComplexHermitianMatrix AddConjugateOuterProduct(double factor, ComplexMatrix matrix)
        {
            if (factor == 0) return this;

            if (matrix.RowCount != RowCount)
                throw ThrowHelper.RowCountMismatch("matrix");

            var dmatrix = matrix as ComplexDenseMatrix;
            if (null == dmatrix || dmatrix.ElementOrder == MatrixElementOrder.RowMajor) dmatrix = matrix.ToDenseMatrix();

            CoreImplementations.LinearAlgebra.HermitianRankUpdate(
                _triangleMode, TransposeOperation.None,
                RowCount, dmatrix.ColumnCount,
                factor, dmatrix.Storage,
                1, _data);

            return this;
        }

        /// <summary>
        /// Multiplies the Hermitian matrix with another matrix.
        /// </summary>
        /// <param name="side">
        /// A value indicating the side of the multiplication the matrix is
        /// multiplied with.
        /// </param>
        /// <param name="transposeA">
        /// A value indicating whether to use the transpose of A.
        /// </param>
        /// <param name="transposeB">
        /// A value indicating whether to use the transpose of B.
        /// </param>
        /// <param name="matrix">
        /// The matrix to multiply this matrix with.
        /// </param>
        /// <returns>
        /// The product of the matrices.
        /// </returns>
        public override ComplexMatrix Multiply(MatrixOperationSide side, TransposeOperation transposeA, TransposeOperation transposeB, ComplexMatrix matrix)
        {
            if (matrix == null) throw new ArgumentNullException("matrix");

            // Triangular matrices handle this product themselves. The sides are swapped because
            // this matrix now becomes their operand, and the transpose flags are swapped with
            // them.
            if (matrix is ComplexTriangularMatrix)
            {
                
                return matrix.Multiply(side == MatrixOperationSide.Left ? MatrixOperationSide.Right : MatrixOperationSide.Left,
                    transposeB, transposeA, this);
            }

            // For a Hermitian A, A^H = A, so None and ConjugateTranspose need no special handling.
            // Plain Transpose or Conjugate equals conj(A), which the Hermitian routine cannot
            // express, so the dense path is used.
            if (transposeA != TransposeOperation.None && transposeA != TransposeOperation.ConjugateTranspose)
            {
                return ToDenseMatrix().Multiply(side, transposeA, transposeB, matrix);
            }
            
            // When B is taken transposed, the result is laid out row-major.
            var elementOrder = transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate ? MatrixElementOrder.ColumnMajor : MatrixElementOrder.RowMajor;

            int numRowsRes, numColumnsRes;
            
            // Right means this·op(B): the result has RowCount rows, and its column count comes
            // from op(B). Left means op(B)·this.
            if (side == MatrixOperationSide.Right)
            {
                numRowsRes = RowCount;

                if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
                {
                    if (ColumnCount != matrix.RowCount)
                        throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Column);
                    numColumnsRes = matrix.ColumnCount;
                }
                else
                {
                    if (ColumnCount != matrix.ColumnCount)
                        throw ThrowHelper.ColumnCountMismatch("matrix");
                    numColumnsRes = matrix.RowCount;
                }
            }
            else
            {
                numColumnsRes = ColumnCount;

                if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
                {
                    if (matrix.ColumnCount != RowCount)
                        throw new DimensionMismatchException(DimensionType.Column, "matrix", DimensionType.Row);
                    numRowsRes = matrix.RowCount;
                }
                else
                {
                    if (matrix.RowCount != RowCount)
                        throw ThrowHelper.RowCountMismatch("matrix");

                    numRowsRes = matrix.ColumnCount;
                }
            }

            var dmatrix = matrix as ComplexDenseMatrix;
            if (dmatrix == null)
            {
                if (transposeB == TransposeOperation.None || transposeB == TransposeOperation.Conjugate)
                {
                    dmatrix = matrix.ToDenseMatrix();
                }
                else
                {
                    // A non-dense B that is to be transposed is turned into its conjugate
                    // transpose up front, so the flag is reset to None.
                    dmatrix = matrix.ConjugateTranspose().ToDenseMatrix();
                    transposeB = TransposeOperation.None;
                    elementOrder = MatrixElementOrder.ColumnMajor;
                }
            }
            else if (dmatrix.ElementOrder == MatrixElementOrder.RowMajor) dmatrix = dmatrix.ToDenseMatrix();

            var result = new ComplexDenseMatrix(numRowsRes, numColumnsRes, elementOrder);
            
            if (dmatrix.ElementOrder == MatrixElementOrder.ColumnMajor)
            {
                // Before the call to the core routine, the side is flipped relative to this
                // method's meaning of side.
                side = side == MatrixOperationSide.Left ? MatrixOperationSide.Right : MatrixOperationSide.Left;
                // Beta 0 writes the fresh result without reading it.
                CoreImplementations.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                    side, _triangleMode,
                    numRowsRes, numColumnsRes,
                    1, _data, dmatrix.Storage,
                    0, result.Storage);
            }
            else
                CoreImplementations.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                    side, _triangleMode,
                    numColumnsRes, numRowsRes,
                    1, _data, dmatrix.Storage,
                    0, result.Storage);
            
            return result;
        }

        /// <exclude/>
        public override ComplexDenseVector AddProductToVector(
            DoubleComplex alpha, ComplexVector vector, TransposeOperation trans, DoubleComplex beta, ComplexDenseVector resultVector)
        {
            if (resultVector == null) throw new ArgumentNullException("resultVector");
            if (vector == null) throw new ArgumentNullException("vector");
            // The matrix is square, so the vector and result lengths both equal n.
            if (ColumnCount != vector.Length) throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Column);
            if (RowCount != resultVector.Length) throw new DimensionMismatchException(DimensionType.Length, "resultVector", DimensionType.Row);

            var dvector = vector as ComplexDenseVector;
            if (dvector == null)
            {
                // For Hermitian A, A^T·x = conj(A·conj(x)). The input is conjugated here and the
                // result is conjugated back after the product.
                if (trans == TransposeOperation.Transpose)
                    dvector = vector.Conjugate().ToDenseVector();
                else
                    dvector = vector.ToDenseVector();
            }
            else if (trans == TransposeOperation.Transpose)
                dvector = dvector.Conjugate().ToDenseVector();
            if (trans == TransposeOperation.Transpose)
            {
                resultVector.ToConjugate();
                alpha = alpha.Conjugate();
                beta = beta.Conjugate();
            }

            CoreImplementations.LinearAlgebra.HermitianMultiplyAndAddInPlace(
                _triangleMode,
                RowCount, alpha,
                _data,
                dvector.Storage,
                beta, resultVector.Storage);

            // Second half of the identity: the product computed with conj(x) is conjugated to give
            // A^T·x.
            if (trans == TransposeOperation.Transpose)
                resultVector.ToConjugate();
            
            return resultVector;
        }

        /// <inheritdoc/>
        public override ComplexMatrix ConjugateTranspose()
        {
            // A Hermitian matrix equals its own conjugate transpose, so a shallow copy is enough
            // and no data is moved.
            return ShallowCopy();
        }

        /// <inheritdoc/>
        public override ComplexCholeskyDecomposition GetCholeskyDecomposition(bool overwriteMatrix)
        {
            return new DenseComplexCholeskyDecomposition(this, overwriteMatrix);
        }

        /// <inheritdoc/>
        public override ComplexEigenvalueDecomposition GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            return new HermitianEigenvalueDecomposition(this, overwriteMatrix);
        }
        
        /// <inheritdoc/>
        public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
        {
            if (rightHandSide == null) throw new ArgumentNullException("rightHandSide");

            // Cholesky succeeds only for positive definite matrices. Passing false leaves this
            // matrix intact, so the LU fallback still sees the original values.
            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.Solve(rightHandSide, overwrite);
            }
            // Reached when Cholesky fails, for example on an indefinite matrix.
            var lu = GetLUDecomposition();
            return lu.Solve(rightHandSide, overwrite);
        }

        /// <inheritdoc/>
        public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
        {
            if (rightHandSide == null) throw new ArgumentNullException("rightHandSide");

            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.Solve(rightHandSide, overwrite);
            }
            var lu = GetLUDecomposition();
            return lu.Solve(rightHandSide, overwrite);
        }
        
        /// <inheritdoc/>
        public override DoubleComplex GetDeterminant()
        {
            // Same Cholesky-then-LU order as Solve. Neither attempt overwrites this matrix.
            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.GetDeterminant();
            }
            var lu = GetLUDecomposition();
            return lu.GetDeterminant();
        }

        /// <inheritdoc/>
        public override ComplexMatrix GetInverse(bool overwrite)
        {
            // The Cholesky attempt leaves this matrix intact, so if it fails LU still sees the
            // original values.
            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.GetInverse(true);
            }
            var lu = GetLUDecomposition(overwrite);
            var res = (ComplexDenseMatrix)lu.GetInverse(true);
            // The inverse of a Hermitian matrix is Hermitian. The dense result's array is reused
            // directly and read as its lower triangle.
            return new ComplexHermitianMatrix(res.RowCount, res.Storage.Values, MatrixTriangle.Lower);
        }

        /// <inheritdoc/>
        public override bool IsSingular()
        {
            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.IsSingular();
            }
            var lu = GetLUDecomposition();
            return lu.IsSingular();
        }

        /// <inheritdoc/>
        public override double EstimateConditionNumber()
        {
            // The estimate comes from whichever factorisation succeeds first, Cholesky before LU.
            var chol = GetCholeskyDecomposition(false);
            if (chol.TryDecompose())
            {
                return chol.EstimateConditionNumber();
            }
            var lu = GetLUDecomposition(false);
            return lu.EstimateConditionNumber();
        }

        /// <inheritdoc/>
        public override Matrix GetRealPart()
        {
            // The real part of a Hermitian matrix is symmetric, so filling one triangle of a
            // symmetric result is enough.
            var result = Matrix.CreateSymmetric(RowCount);
            if (_triangleMode == MatrixTriangle.Lower)
            {
                for (var i = 0; i < RowCount; i++)
                for (var j = 0; j <= i; j++)
                    result.SetValue(GetValue(i, j).Re, i, j);
            }
            else
            {
                for (var j = 0; j < ColumnCount; j++)
                for (var i = 0; i <= j; i++)
                    result.SetValue(GetValue(i, j).Re, i, j);
            }
            return result;
        }

        /// <inheritdoc/>
        public override Matrix GetImaginaryPart()
        {
            // The imaginary part is antisymmetric: each off-diagonal value v at (i,j) is paired
            // with -v at (j,i). The diagonal is real, so it stays zero.
            var result = Matrix.Create(RowCount, ColumnCount);
            if (_triangleMode == MatrixTriangle.Lower)
            {
                for (var i = 0; i < RowCount; i++)
                for (var j = 0; j < i; j++)
                {
                    var v = GetValue(i, j).Im;
                    result.SetValue(v, i, j);
                    result.SetValue(-v, j, i);
                }
            }
            else
            {
                for (var j = 0; j < ColumnCount; j++)
                for (var i = 0; i < j; i++)
                {
                    var v = GetValue(i, j).Im;
                    result.SetValue(v, i, j);
                    result.SetValue(-v, j, i);
                }
            }
            return result;
        }

        #endregion
    }
}
