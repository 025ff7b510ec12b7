#region Using directives

using System;
using Extreme.Mathematics.LinearAlgebra;
using Enumerable = System.Linq.Enumerable;

#endregion

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a matrix whose elements all have the same value.
    /// </summary>
    [Serializable]
    public class ConstantMatrix<T> : Matrix<T>
    {
        #region Instance fields

        /// <summary>
        /// The single value returned for every element. Only GetInverse with overwrite and
        /// MultiplyInPlace change it.
        /// </summary>
        private T value;

        #endregion

        #region Constructors

        /// <summary>
        /// Constructs a new <see cref="ConstantMatrix&lt;T&gt;"/> instance with
        /// all elements having the specified value.
        /// </summary>
        /// <param name="rowCount">
        /// The number of rows of the created instance.
        /// </param>
        /// <param name="columnCount">
        /// The number of columns of the created instance.
        /// </param>
        /// <param name="value">
        /// The value that all elements of the matrix will have.
        /// </param>
        public ConstantMatrix(Int32 rowCount, Int32 columnCount, T value)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Full)
        {
            // No elements are allocated; storage does not grow with rowCount × columnCount.
            this.value = value;
        }

        #endregion

        #region GetValue

        /// <summary>
        /// Returns the element of this instance at the specified row and column.
        /// </summary>
        /// <param name="row">
        /// The row of the element to return.
        /// </param>
        /// <param name="column">
        /// The column of the element to return.
        /// </param>
        /// <returns>
        /// The value of the element at the specified <paramref name="row"/>
        /// and <paramref name="column"/>.
        /// </returns>
        public override T GetValue(Int32 row, Int32 column)
        {
            // Row and column are not checked here; every position returns the same value.
            return value;
        }

        #endregion

        #region SetValue

        /// <summary>
        /// Sets the element of this instance at the specified row and column to the
        /// specified value.
        /// </summary>
        /// <param name="value">
        /// The value of the element at the specified <paramref name="row"/> and
        /// <paramref name="column"/>.
        /// </param>
        /// <param name="row">
        /// The row of the element for which to set the value.
        /// </param>
        /// <param name="column">
        /// The column of the element for which to set the value.
        /// </param>
        public override void SetValue(T value, Int32 row, Int32 column)
        {
            // Every element is read-only, because changing one would break the constant-value
            // rule.
            throw new ComponentReadOnlyException();
        }

        #endregion

        #region MultiplyAsLeft

        /// <summary>
        /// Returns the element value, conjugated when the operation includes a conjugate.
        /// Transposing a constant matrix does not change its elements.
        /// </summary>
        T OperateConditionally(TransposeOperation operation)
        {
            // The value is conjugated only when the Conjugate flag is set. A plain transpose
            // leaves it unchanged.
            return (operation & TransposeOperation.Conjugate) == 0 ? value :
                Operations<T>.Conjugate(value);
        }

        /// <summary>
        /// Every element of the vector product is the value times the sum of right.
        /// </summary>
        protected override Vector<T> MultiplyAsLeftCore(
            TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            // The transpose flags only matter through conjugation, since every element has the
            // same value.
            T conjugatedValue = OperateConditionally(transpose);

            // Each output element is value × (sum of right).
            T product = Operations<T>.Multiply(conjugatedValue, right.Sum());
            if (result == null)
                return Vector<T>.Create((transpose & TransposeOperation.Transpose) == 0 ? RowCount : ColumnCount, i => product);
            for (int i = 0; i < result.Length; i++)
                result[i] = product;
            return result;
        }

        #endregion

        #region MultiplyAndAddAsLeftFactor

        /// <summary>
        /// Computes leftFactor × left + productFactor × op(this) × rightFactor into result.
        /// </summary>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(
            T leftFactor, Vector<T> left, T productFactor,
            TransposeOperation transpose, Vector<T> rightFactor,
            Vector<T> result)
        {
            // Validate parameters
            ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);

            // The mask is applied to the operation before OperateConditionally reads it.
            transpose &= Operations<T>.TransposeMask;

            // Check if the left part is zero-weighted
            if (Operations<T>.IsZero(leftFactor))
                return MultiplyAsLeftCore(transpose, rightFactor, result).MultiplyInPlace(productFactor);

            // We only include the left term if the leftFactor is non-zero
            result = Vector<T>.MultiplyInto(leftFactor, left, result);

            // Use the formula result = productFactor * M * rightFactor + result

            // We calculate the weight of the new matrix-right product
            T weight = Operations<T>.Multiply(productFactor, OperateConditionally(transpose));

            // Every element of the product of a constant matrix and a vector
            // is the constant times the sum of the vector's elements
            T product = Operations<T>.Multiply(weight, rightFactor.Sum());

            // Finally, we add this product to all elements of the result
            return result.AddInPlace(product);
        }

        #endregion

        #region SolveInto

        public override Vector<T> SolveInto(
            TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            // Validate is called before the size checks that follow.
            CheckSquare();

            // The right-hand side is checked before the matrix size.
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            // A constant matrix larger than 1×1 has identical rows, so it is always singular.
            if (RowCount > 1)
                throw new MatrixSingularException();

            // For a 1×1 matrix, x equals b / value. A zero value is not checked here and goes to
            // Reciprocal.
            return Vector<T>.MultiplyInto(
                Operations<T>.Reciprocal(value), rightHandSide, result);
        }

        public override Matrix<T> SolveInto(
            TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            // Validate is called before the size checks that follow.
            CheckSquare();

            // The right-hand side is checked before the matrix size.
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");

            // A constant matrix larger than 1×1 has identical rows, so it is always singular.
            if (RowCount > 1)
                throw new MatrixSingularException();

            // For a 1×1 matrix, each column of the solution equals b / value.
            return Matrix<T>.MultiplyInto(
                Operations<T>.Reciprocal(value), rightHandSide, result);
        }

        #endregion

        #region GetDeterminant

        /// <summary>
        /// Identical rows make the determinant zero once there is more than one row. A 1×1 matrix
        /// has the value itself as its determinant.
        /// </summary>
        public override T GetDeterminant()
        {
            // Validate is called before the row count is read.
            CheckSquare();

            // The result depends only on the row count; with one row it is the value itself.
            if (RowCount == 1)
                return value; 
            else
                return Operations<T>.Zero; 
        }
        #endregion

        #region IsSingular

        /// <summary>
        /// A zero value makes the matrix singular for any shape. A nonzero value is nonsingular
        /// only when the matrix has a single row or column.
        /// </summary>
        public override bool IsSingular()
        {
            // A zero matrix has rank 0, so it is singular whatever its shape.
            if (Operations<T>.IsZero(value)) return true;
            // A single row or column with a nonzero value has full rank 1.
            if (RowCount == 1 || ColumnCount == 1) return false;

            // With at least two rows and two columns the rows are identical, so the rank is 1,
            // below full rank.
            return true;
        }
        #endregion

        #region IsSparse

        /// <summary>
        /// No element is stored as an implicit zero, so the matrix is not reported as sparse.
        /// </summary>
        public override bool IsSparse
        {
            // Always false, whatever the value.
            get { return false; }
        }
        #endregion

        #region CanReshape

        /// <summary>
        /// Gets a value indicating if the
        /// <see cref="Matrix&lt;T&gt;.Reshape(Int32,Int32)"/> method
        /// is possible for this instance.
        /// </summary>
        public override Boolean CanReshape
        {
            // Reshaping only changes dimensions, since every element keeps the same value.
            get { return true; }
        }
        #endregion

        #region Reshape

        /// <summary>
        /// The vector has RowCount × ColumnCount elements, all equal to the value. For example, 2×3
        /// gives a length 6 vector.
        /// </summary>
        public override Vector<T> ReshapeAsVector()
        {
            // The product RowCount × ColumnCount is computed in Int32.
            return Vector<T>.CreateConstant(RowCount * ColumnCount, value);
        }
        /// <summary>
        /// Only the element count has to match. For example, 2×6 can be reshaped to 3×4 because
        /// both hold 12 elements.
        /// </summary>
        public override Matrix<T> Reshape(Int32 rowCount, Int32 columnCount)
        {
            // The two element counts are compared as Int32 products.
            if (RowCount * ColumnCount != rowCount * columnCount)
                throw new DimensionMismatchException();

            // A new constant matrix is returned; it does not share the value field with this
            // matrix.
            return Matrix<T>.CreateConstant(rowCount, columnCount, value);
        }
        #endregion

        #region EstimateConditionNumber

        /// <summary>
        /// Estimates the condition number of this matrix.
        /// </summary>
        /// <returns>
        /// An estimate of the condition number of this matrix.
        /// </returns>
        /// <remarks>
        /// The condition number &#954;(<b>A</b>) of a matrix <b>A</b> is defined
        /// as &#954;(<b>A</b>) = ||A|| ||A<sup>-1</sup>||.  By definition,
        /// a singular matrix has condition number of infinity. This method
        /// returns the value calculated by the
        /// <see cref="GetConditionNumber"/> method.
        /// </remarks>
        public override T EstimateConditionNumber()
        {
            // The exact condition number costs no more than an estimate here, so it is returned
            // directly.
            return GetConditionNumber();
        }
        #endregion

        #region GetConditionNumber

        /// <summary>
        /// Gets the condition number of this matrix.
        /// </summary>
        /// <returns>
        /// The condition number of this matrix.
        /// </returns>
        /// <remarks>
        /// The condition number &#954;(<b>A</b>) of a matrix <b>A</b> is defined
        /// as &#954;(<b>A</b>) = ||A|| ||A<sup>-1</sup>||.  By definition,
        /// a singular matrix has condition number of infinity. This method
        /// returns 1 for non-singular matrices, because constant matrices
        /// are perfectly conditioned.
        /// </remarks>
        public override T GetConditionNumber()
        {
            // A singular matrix yields 1/0 under Operations<T>. The result for that division
            // depends on T.
            if (IsSingular())
                return Operations<T>.Divide(
                    Operations<T>.One, Operations<T>.Zero);

            // Only nonsingular shapes reach this point: a single row or column with a nonzero
            // value.
            return Operations<T>.One;
        }
        #endregion


        #region GetInverse

        /// <summary>
        /// Only a 1×1 matrix with a nonzero value can be inverted; its inverse is 1/value.
        /// </summary>
        public override Matrix<T> GetInverse(Boolean overwrite)
        {
            // Validate is called before the checks that follow.
            CheckSquare();

            // A nonzero value is checked here, so Reciprocal never receives zero.
            if (RowCount > 1 || Operations<T>.IsZero(value))
                throw new MatrixSingularException();

            // With overwrite true, this matrix itself becomes its inverse.
            if (overwrite)
            {
                // The stored value is replaced in place.
                value = Operations<T>.Reciprocal(value);
                // The same instance is returned after being changed.
                return this;
            }
            else
            {
                // This matrix is left unchanged and a new one holds the inverse.
                return Matrix<T>.CreateConstant(RowCount, ColumnCount,
                    Operations<T>.Reciprocal(value));
            }
        }
        #endregion


        #region GetColumn/GetRow

        /// <summary>
        /// endRow is inclusive here, since it must be below RowCount. The length counts both
        /// endpoints.
        /// </summary>
        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            // column must lie in [0, ColumnCount).
            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");

            // startRow must lie in [0, RowCount).
            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");

            // endRow must lie in [0, RowCount).
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");

            // Calculate the length of the vector
            int length;
            // Rows from 2 to 5 with stride 1 give 4 elements. The same rows with stride 2 give 1 +
            // 3/2 = 2 elements.
            if (rowStride == 1)
                length = 1 + Math.Abs(endRow - startRow);
            else
                length = 1 + Math.Abs(endRow - startRow) / Math.Abs(rowStride);

            // Construct and return the new vector
            return new ConstantVector<T>(length, value);
        }

        /// <summary>
        /// endColumn is inclusive here, since it must be below ColumnCount. The length counts both
        /// endpoints.
        /// </summary>
        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            // row must lie in [0, RowCount).
            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");

            // startColumn must lie in [0, ColumnCount).
            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");

            // endColumn must lie in [0, ColumnCount).
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            // Calculate the length of the vector
            int length;
            // Columns from 0 to 6 with stride 3 give 1 + 6/3 = 3 elements.
            if (columnStride == 1)
                length = 1 + Math.Abs(endColumn - startColumn);
            else
                length = 1 + Math.Abs(endColumn - startColumn) / Math.Abs(columnStride);

            // Construct and return the new vector
            return new ConstantVector<T>(length, value);
        }
        #endregion

        #region CloneData method override

        /// <summary>
        /// There is no element storage to copy; only the single value field exists.
        /// </summary>
        public override void CloneData()
        {
            // All elements are read-only; no need to clone
        }

        #endregion

        #region GetDiagonal method

        /// <summary>
        /// A negative index selects a subdiagonal and a positive one a superdiagonal. For a 4×6
        /// matrix, index -1 gives length min(3,6) = 3 and index 2 gives min(4,4) = 4.
        /// </summary>
        public override Vector<T> GetDiagonal(int index, Intent intent)
        {
            // The length of the chosen diagonal, set in the branches below.
            int length;
            // The index must lie in the open range (-RowCount, ColumnCount); otherwise the
            // diagonal would be empty.
            if (index <= -RowCount)
                throw new ArgumentOutOfRangeException("index");
            else if (index >= ColumnCount)
                throw new ArgumentOutOfRangeException("index");
            else if (index < 0)
                length = Math.Min(RowCount + index, ColumnCount);
            else
                length = Math.Min(RowCount, ColumnCount - index);

            // A writable request gets a separate filled vector. Otherwise a read-only constant
            // view is returned.
            if (intent == Intent.Writable)
                return Vector<T>.Create(length, i => value);
            else
                return new ConstantVector<T>(length, value);
        }
        #endregion

        #region ToArray

        /// <summary>
        /// Every element is equal, so elementOrder makes no difference to the result.
        /// </summary>
        public override T[] ToArray(MatrixElementOrder elementOrder)
        {
            // The array size is the Int32 product RowCount × ColumnCount.
            T[] array = new T[RowCount * ColumnCount];
            // A new array already holds default(T), so the fill loop is skipped when the value is
            // zero.
            if (!Operations<T>.IsZero(value))
            {
                // Every element is filled with the same value.
                for (int i = 0; i < array.Length; i++)
                {
                    // Writes the constant value.
                    array[i] = value;
                }
            }

            // Returns the filled array.
            return array;
        }
        #endregion


        #region MultiplyInPlace

        /// <summary>
        /// Scaling a constant matrix only scales its single value. This changes the matrix even
        /// though its elements are read-only for SetValue.
        /// </summary>
        public override Matrix<T> MultiplyInPlace(T factor)
        {
            // The stored value is multiplied by factor.
            value = Operations<T>.Multiply(value, factor);
            // Returns this matrix so that calls can be chained.
            return this;
        }
        #endregion

        #region Rank

        /// <summary>
        /// tolerance is not used; only an exact zero value gives rank 0.
        /// </summary>
        public override Int32 Rank(T tolerance)
        {
            // The rank of this matrix is zero only if all elements
            // are zero; otherwise, the rank is 1
            if (Operations<T>.IsZero(value) || RowCount == 0 || ColumnCount == 0)
                return 0;

            // The rank cannot exceed one if this matrix is not the
            // empty matrix
            return 1;
        }
        #endregion

        #region Transpose

        /// <summary>
        /// Returns the transpose of this matrix.
        /// </summary>
        /// <returns>
        /// A new constant matrix with the row and column counts swapped
        /// and the same value.
        /// </returns>
        public override Matrix<T> Transpose()
        {
            // A new matrix with the dimensions swapped. The value is not conjugated.
            return new ConstantMatrix<T>(ColumnCount, RowCount, value);
        }
        #endregion

        #region IsElementWritable

        /// <summary>
        /// No element is ever writable, to match SetValue, which always throws.
        /// </summary>
        public override bool IsElementWritable(int row, int column)
        {
            // Always false.
            return false;
        }
        #endregion

        #region GetSubmatrix

        /// <summary>
        /// endRow and endColumn are inclusive and must be valid indices before the base
        /// implementation is called.
        /// </summary>
        public override Matrix<T> GetSubmatrix(
            int startRow, int endRow, int rowStride, int startColumn,
            int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            // Validate parameters 
            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");

            // endRow must lie in [0, RowCount).
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");

            // startColumn must lie in [0, ColumnCount).
            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");

            // endColumn must lie in [0, ColumnCount).
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            // After validation, the base implementation builds the submatrix.
            return base.GetSubmatrix(startRow, endRow, rowStride, startColumn,
                endColumn, columnStride, transposeOperation);
        }
        #endregion
    }
}
