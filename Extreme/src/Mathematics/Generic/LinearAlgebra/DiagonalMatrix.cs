using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// A matrix with all elements in a diagonal stored in memory.
    /// </summary>
    /// <typeparam name="T">A numeric type representing the type of the items stored in the matrix.</typeparam>
    [Serializable]
    public class DiagonalMatrix<T> : Matrix<T>, ISerializable
    {
        // A vector containing the diagonal elements of the matrix.
        private Vector<T> diagonal;

        // The index of the diagonal. See http://mathworld.wolfram.com/DiagonalMatrix.html .
        private int index;

        #region Constructors

        /// <summary>
        /// Initializes a diagonal matrix with a specified dimension.
        /// </summary>
        /// <param name="rowCount">The number of rows of the matrix.</param>
        /// <remarks>
        /// <para> The number of columns equals the <paramref name="rowCount"/>,
        /// so the resulting matrix is square.</para>
        /// <para> All values in the matrix initially equal to zero.</para>
        /// </remarks>
        /// <preliminary/>
        [Obsolete("Use the corresponding Matrix<T>.CreateDiagonal() method instead.")]
        public DiagonalMatrix(int rowCount)
            : base(rowCount, rowCount, ArrayAttributes.Default | ArrayAttributes.Diagonal)
        {
            // The new vector holds default values of T, so every element starts at zero.
            diagonal = Vector<T>.Create(rowCount);
        }

        /// <summary>
        /// Initializes a diagonal matrix with specified diagonal values.
        /// </summary>
        /// <param name="values">The diagonal values of the diagonal matrix.</param>
        /// <remarks>
        /// <para>The dimension of the resulting diagonal matrix equals the length of 
        /// the parameter array <paramref name="values"/>.</para>
        /// <para>The diagonal values are copied from <paramref name="values"/>, therefore
        /// the array <paramref name="values"/> can be deleted without affecting the 
        /// diagonal matrix.</para>
        /// </remarks>
        /// <exception cref="ArgumentNullException">The parameter <paramref name="values"/>
        /// is null.</exception>
        /// <preliminary/>
        [Obsolete("Use the corresponding Matrix<T>.CreateDiagonal() method instead.")]
        public DiagonalMatrix(T[] values)
            : base(Vector<T>.GetLength(values), Vector<T>.GetLength(values), ArrayAttributes.Default | ArrayAttributes.Diagonal)
        {
            if (values == null) throw new ArgumentNullException("values");
            // The values are copied into a new vector, so later changes to the array have no
            // effect on the matrix.
            diagonal = Vector<T>.Create(values);
        }

        /// <summary>
        /// Initializes a diagonal matrix from a given vector.
        /// </summary>
        /// <param name="values">The diagonal values of the diagonal matrix.</param>
        /// <remarks>
        /// <para>The dimension of the resulting diagonal matrix equals the length of 
        /// the parameter vector <paramref name="values"/>.</para>
        /// <para>The vector <paramref name="values"/> is used as the storage of the diagonal,
        /// so changes to it are reflected in the diagonal matrix.</para>
        /// </remarks>
        /// <exception cref="ArgumentNullException">The parameter <paramref name="values"/>
        /// is null.</exception>
        public DiagonalMatrix(Vector<T> values)
            : base(Vector<T>.GetLength(values), Vector<T>.GetLength(values), ArrayAttributes.Default | ArrayAttributes.Diagonal)
        {
            if (object.ReferenceEquals(values, null)) throw new ArgumentNullException("values");
            // The vector is stored without copying, so the matrix and the caller share it.
            diagonal = values;
        }

        /// <summary>
        /// Initializes a diagonal matrix with specified diagonal values and dimension.
        /// </summary>
        /// <param name="rowCount">The number of rows of the resulting matrix.</param>
        /// <param name="columnCount">The number of columns of the resulting matrix.</param>
        /// <param name="values">The diagonal values of the diagonal matrix.</param>
        /// <remarks>
        /// <para>The vector <paramref name="values"/> is used as the storage of the diagonal,
        /// so changes to it are reflected in the diagonal matrix.</para>
        /// </remarks>
        /// <preliminary/>
        public DiagonalMatrix(int rowCount, int columnCount, Vector<T> values)
            : base(rowCount, columnCount, ArrayAttributes.Default | ArrayAttributes.Diagonal)
        {
            // The vector is shared as is; no check is made that its length fits rowCount and
            // columnCount.
            diagonal = values;
        }

        /// <summary>
        /// Initializes an instance of the DiagonalMatrix class from serialized data.
        /// </summary>
        /// <param name="info">The SerializationInfo that contains the serialized data.</param>
        /// <param name="context">The streaming context for the deserialization.</param>
        /// <exception cref="ArgumentNullException"><paramref name="info"/> is <b>null</b>.</exception>
        private DiagonalMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The key "values" must match the name written in GetObjectData, or deserialization
            // fails.
            diagonal = Vector<T>.Create((T[])info.GetValue("values", typeof(T[])));
        }

        #endregion

        #region Public static methods

        /// <summary>
        /// Creates a new identity matrix.
        /// </summary>
        /// <param name="dimension">The dimension of the identity matrix.</param>
        /// <returns>A square matrix of the given dimension with ones 
        /// in the main diagonal and zeroes elsewhere.</returns>
        public static DiagonalMatrix<T> CreateIdentity(int dimension)
        {
            // One constant vector of ones provides the diagonal.
            return new DiagonalMatrix<T>(Vector<T>.CreateConstant(dimension, Operations<T>.One));
        }
            #endregion

        #region Properties
        /// <summary>
        /// Gets the index of the diagonal stored in the matrix.
        /// </summary>
        /// <value>The index of the diagonal stored in the matrix.</value>
        /// <preliminary/>
        public int DiagonalIndex
        {
            get { return index; }
        }
        #endregion

        #region Indexers

        /// <summary>
        /// Gets the value at the specified row and column index. In
        /// a derived class, can be overridden to provide specific
        /// functionality.
        /// </summary>
        /// <param name="row">The row index.</param>
        /// <param name="column">The column index.</param>
        /// <returns>The scalar value stored in the matrix at the specified row and column.</returns>
        public override T GetValue(int row, int column)
        {
            // An element is on the stored diagonal exactly when column - row equals index; every
            // other element reads as zero without touching storage.
            if (row + index != column)
            {
                return Operations<T>.Zero;
            }
            // For index >= 0 the diagonal starts in row 0, so its position is column - index; for
            // a negative index it starts in column 0 and the position is row + index, which equals
            // column. With index 0 both give the row.
            if (index >= 0)
            {
                return diagonal.GetValue(column - index);
            }
            return diagonal.GetValue(row + index);
        }

        /// <summary>
        /// Sets the value at the specified row and column index.
        /// </summary>
        /// <param name="value">The scalar value.</param>
        /// <param name="row">The row index.</param>
        /// <param name="column">The column index.</param>
        /// <exception cref="ComponentReadOnlyException">The element is not on the stored diagonal.</exception>
        /// <preliminar/>
        public override void SetValue(T value, int row, int column)
        {
            // Only elements on the stored diagonal have storage, so writing anywhere else throws
            // rather than dropping the value. That includes writing zero.
            if (row + index != column)
                throw new ComponentReadOnlyException();
            // Same position mapping as GetValue; the two must stay in step or reads and writes
            // will address different slots.
            if (index >= 0)
                diagonal.SetValue(value, column - index);
            else
                diagonal.SetValue(value, row + index);
        }

        #endregion

        #region Multiplication

        /// <summary>
        /// Multiplies this matrix as the left matrix in the operation by a right vector.
        /// </summary>
        /// <param name="transpose">
        /// Specifies whether or not to multiply with the transposed of this matrix.
        /// </param>
        /// <param name="right">
        /// The vector that this matrix is multiplied by.
        /// </param>
        /// <param name="result">
        /// The vector in which the result of the multiplication is stored.
        /// </param>
        /// <returns>
        /// A vector containing the result of the matrix vector multiplication.
        /// </returns>
        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            // A diagonal matrix is always symmetric, and therefore only the conjugate part
            // of the transpose operation affects the multiplication of a diagonal matrix.
            Vector<T> d = ((transpose & TransposeOperation.Conjugate) == 0) ? diagonal : this.diagonal.Conjugate();
            return Vector<T>.ElementwiseMultiplyInto(d, right, result);
        }

        /// <summary>
        /// Performs a linear operation which is a multiplication between a left diagonal matrix and a general right matrix, optionally followed by the addition of a third matrix or multiplication of the left matrix to the product, with scaling of each operand, and adding the result to a given matrix (in-place).
        /// </summary>
        /// <param name="leftFactor">
        /// The scaling factor for the left matrix.
        /// </param>
        /// <param name="left">
        /// The left matrix of the multiplication.
        /// </param>
        /// <param name="productFactor">
        /// The scaling factor for the product.
        /// </param>
        /// <param name="transpose">
        /// Specifies whether or not to multiply with the transposed of the left matrix.
        /// </param>
        /// <param name="rightFactor">
        /// The right factor of the multiplication.
        /// </param>
        /// <param name="result">
        /// The object to which to add the result of the multiplication,
        /// and which stores the result.
        /// </param>
        /// <returns>
        /// <b>result</b> containing the result of the operation.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// Any of <b>left</b>, <b>rightFactor</b>, or <b>result</b>
        /// is <b>null</b>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <b>rightFactor</b> and <b>result</b> have different <see cref="P:LinearOperator{T}.Length"/>s,
        /// or the <see cref="P:LinearOperator{T}.RowCount"/> of <b>left</b> and <see cref="P:LinearOperator{T}.Length"/> of <b>rightFactor</b>
        /// are different (or their transposed when <paramref name="transpose"/> is <b>true</b>)
        /// </exception>
        /// <remarks>
        /// <para>
        /// The resulting vector is given by
        /// <div class="mathmlformula">
        /// <math xmlns="http://www.w3.org/1998/Math/MathML"><mrow><msup><mi mathvariant="bold">y</mi><mo>&#x2032;</mo></msup><mo>=</mo><mi mathvariant="bold">&#x3C9;</mi><mi mathvariant="bold">A</mi><mi mathvariant="bold">x</mi><mo>+</mo><mi mathvariant="bold">&#x3B1;</mi><mi mathvariant="bold">y</mi></mrow></math>
        /// </div>
        /// where <i>&#x3C9;</i> and <i>&#x3B1;</i> are scalars,
        /// <div class="mathmlformula">
        /// <math xmlns="http://www.w3.org/1998/Math/MathML"><mrow><mi mathvariant="bold">x</mi><mo>&#x2208;</mo><msup><mi>K</mi><mi>n</mi></msup></mrow></math>
        /// </div>
        /// is the <b>rightMatrix</b>, and <i>A</i> is a diagonal matrix with all elements zero except those on the <i>k</i> th diagonal.
        /// Hence,
        /// <div class="mathmlformula">
        /// <math xmlns="http://www.w3.org/1998/Math/MathML"><mrow><msubsup><mi>y</mi><mi>j</mi><mo>&#x2032;</mo></msubsup><mo>=</mo><mi>&#x3C9;</mi><msub><mi>A</mi><mi>jk</mi></msub><msub><mi>x</mi><mi>k</mi></msub><mo>+</mo><mi>&#x3B1;</mi><msub><mi>y</mi><mi>j</mi></msub></mrow></math>
        /// </div>
        /// or, with <see cref="Transpose"/>, 
        /// <div class="mathmlformula">
        /// <math xmlns="http://www.w3.org/1998/Math/MathML"><mrow><msubsup><mi>y</mi><mi>j</mi><mo>&#x2032;</mo></msubsup><mo>=</mo><mi>&#x3C9;</mi><msub><mi>A</mi><mi>kj</mi></msub><msub><mi>x</mi><mi>k</mi></msub><mo>+</mo><mi>&#x3B1;</mi><msub><mi>y</mi><mi>j</mi></msub></mrow></math>
        /// </div>
        /// </para>
        /// </remarks>
        /// <preliminary/>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(T leftFactor, Vector<T> left, T productFactor, TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result)
        {
            // A zero leftFactor makes the left term vanish, leaving only the scaled product.
            if (Operations<T>.IsZero(leftFactor))
            {
                // If the left factor is zero, this call is equivalent to MultiplyAsLeftCore
                // followed by scaling with productFactor
                return MultiplyAsLeftCore(transpose, rightFactor, result).MultiplyInPlace(productFactor);
            }

            if (index == 0)
            {
                // For the main diagonal, result = leftFactor * left + productFactor * d .* rightFactor, computed
                // elementwise. result is overwritten first, so it should not alias rightFactor.
                Vector<T>.MultiplyInto(leftFactor, left, result);
                for (int i = 0; i < RowCount; i++)
                {
                    result.SetValue(Operations<T>.Add(result.GetValue(i), Operations<T>.Multiply(productFactor, Operations<T>.Multiply(diagonal.GetValue(i), rightFactor.GetValue(i)))), i);
                }
                return result;
            }

            // Off-main diagonals go through the general implementation.
            return base.MultiplyAndAddAsLeftFactorCore(leftFactor, left, productFactor, transpose, rightFactor, result);
        }

        /// <summary>
        /// Multiplies a diagonal matrix with a matrix from the right.
        /// </summary>
        /// <param name="diagonalMatrix">A diagonal matrix.</param>
        /// <param name="matrix">What the <b>diagonalMatrix{T}</b> parameter is multiplied by.</param>
        /// <returns>A matrix containing the result of the multiplication.</returns>
        /// <exception cref="ArgumentNullException">
        /// <b>diagonalMatrix{T}</b> or <b>matrix</b> is a null reference
        /// (Nothing in Visual Basic).</exception>
        /// <exception cref="ArgumentException">
        /// <see cref="P:Matrix{T}.ColumnCount"/> and <see
        /// cref="P:Matrix{T}.RowCount"/> of <b>leftMatrix</b> and <paramref
        /// name="matrix"/> are not equal.
        /// </exception>
        public static Matrix<T> operator *(DiagonalMatrix<T> diagonalMatrix, Matrix<T> matrix)
        {
            if (object.ReferenceEquals(diagonalMatrix, null)) throw new ArgumentNullException("diagonalMatrix{T}");
            if (object.ReferenceEquals(matrix, null)) throw new ArgumentNullException("matrix");

            // The result will contain elements from (only) as many rows as the matrix on the
            // right has:
            Matrix<T> result = matrix.Clone();
            // Clone may share storage with matrix, so the data is copied before the rows are
            // scaled in place. Otherwise the scaling would alter the operand.
            result.CloneData();

            // Multiply each row of the right matrix by the corresponding diagonal matrix entry:
            for (int i = 0; i < matrix.RowCount; i++)
                result.GetRow(i).MultiplyInPlace(diagonalMatrix.diagonal[i]);
            return result;
        }

        /// <summary>
        /// Multiplies a matrix with a diagonal matrix from the right.
        /// </summary>
        /// <param name="matrix">A matrix.</param>
        /// <param name="diagonalMatrix">A diagonal matrix.</param>
        /// <returns>A matrix containing the result of the multiplication.</returns>
        /// <exception cref="ArgumentNullException">
        /// <b>matrix</b> or <b>diagonalMatrix{T}</b> is a null reference (Nothing in
        /// Visual Basic).
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <see cref="P:Matrix{T}.ColumnCount"/> of <b>matrix</b> is not equal to 
        /// <see cref="P:Matrix{T}.RowCount"/> of <b>diagonalMatrix</b>.
        /// </exception>
        public static Matrix<T> operator *(DenseMatrix<T> matrix, DiagonalMatrix<T> diagonalMatrix)
        {
            if (object.ReferenceEquals(matrix, null)) throw new ArgumentNullException("matrix");
            int m, n;
            ThrowHelper.CheckProductDimensions(matrix, TransposeOperation.None, diagonalMatrix, TransposeOperation.None, out m, out n);

            // The result will contain elements from (only) as many rows as the
            // matrix on the left has:
            Matrix<T> result = matrix.Clone();
            // Same as above: the data is copied so that scaling the columns leaves the left
            // operand intact.
            result.CloneData();

            // Multiply each column of the left matrix with the corresponding diagonal 
            // matrix entry:
            for (int i = 0; i < matrix.ColumnCount; i++)
            {
                // Column i is scaled by diagonal entry i, which is M * D.
                Vector<T> v = result.GetColumn(i).MultiplyInPlace(diagonalMatrix.diagonal[i]);
            }

            return result;
        }

        #endregion

        #region LU Decomposition

        /// <summary>
        /// Computes the LU Decomposition of the matrix.
        /// </summary>
        /// <param name="overwriteMatrix">
        /// If <c>true</c>, the decomposition overwrites the matrix with all factors returned
        /// in <see cref="F:LUDecomposition{T}.FactorMatrix"/>. Otherwise, <see cref="F:LUDecomposition{T}.LeftFactorMatrix"/>
        /// and <see cref="F:LUDecomposition{T}.RightFactorMatrix"/> are cloned.
        /// </param>
        /// <returns>
        /// A <see cref="T:LUDecomposition{T}"/>.
        /// </returns>
        public override LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
        {
            // L is a RowCount x r unit-diagonal matrix and U is the matrix itself, because a
            // diagonal matrix needs no elimination. Example: for 4x3, r = 3 and L is 4x3.
            int r = Math.Min(RowCount, ColumnCount);
            var l = new DiagonalMatrix<T>(RowCount, r, Vector<T>.CreateConstant(r, Operations<T>.One));
            // When overwriting, the factor is this instance, so later changes to either are seen
            // by both.
            Matrix<T> factor = overwriteMatrix ? this : this.Clone();
            return LUDecomposition<T>.FromFactors(this, overwriteMatrix, null, l, factor, null);
        }

        /// <summary>
        /// Solves a system of linear equations <b>x</b> * op(<b>this</b>) = <b>rightHandSide</b> 
        /// with the current diagonal matrix, and places the result into the result vector.
        /// </summary>
        /// <param name="operation">
        /// <para>
        /// The operation applied to the coefficient matrix before solving.
        /// </para>
        /// <para>
        /// Because diagonal matrices are symmetric, only the conjugate transpose actually affects the result.
        /// </para>
        /// </param>
        /// <param name="rightHandSide">
        /// The right hand side vector <b>rightHandSide</b> in the equation
        /// <i>A</i><b>x</b> = <b>rightHandSide</b>,
        /// where <i>A</i> is the current diagonal matrix.
        /// </param>
        /// <param name="result">
        /// The output vector used to store the solution vector.
        /// </param>
        /// <returns>
        /// <b>result</b> containing the calculated solution.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <b>rightHandSide</b> is a null reference (Nothing in
        /// Visual Basic).
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The <see cref="P:LinearOperator{T}.RowCount"/> of the
        /// diagonal matrix does not match the dimension of
        /// <paramref name="rightHandSide"/>.
        /// </exception>
        /// <exception cref="MatrixSingularException">
        /// The diagonal matrix is singular.
        /// </exception>
        public override Vector<T> SolveInto(TransposeOperation operation, Vector<T> rightHandSide, Vector<T> result)
        {
            this.CheckSquare();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length,
                    "rightHandSide", DimensionType.Row);
            // Singularity is tested before dividing, so a zero diagonal element throws rather than
            // producing infinities.
            if (IsSingular())
                throw new MatrixSingularException();
            // The solution is rightHandSide divided elementwise by the diagonal. The conjugate
            // flag matters only for complex T; for real T, Conjugate leaves the values unchanged.
            Vector<T> d = ((operation & TransposeOperation.Conjugate) == 0) ? diagonal : this.diagonal.Conjugate();
            return Vector<T>.ElementwiseDivideInto(rightHandSide, d, result);
        }

        /// <summary>
        /// Solves a matrix equation <b>X</b> * <b>rightHandSide</b> = <b>this</b>
        /// for X, if <b>this</b> is a column matrix, intended to be a right hand side matrix in
        /// a linear matrix equation, else for X^H. X^H is computed using conjugate-transpose.
        /// </summary>
        /// <param name="operation">
        /// <para>
        /// The operation applied to the coefficient matrix before solving.
        /// </para>
        /// <para>
        /// Because diagonal matrices are symmetric, only the conjugate transpose actually affects the result.
        /// </para>
        /// </param>
        /// <param name="rightHandSide">
        /// The right hand side matrix <b>rightHandSide</b> in the equation
        /// <b>X</b> * <i>A</i> = <b>rightHandSide</b>,
        /// where <i>A</i> is the current diagonal matrix.
        /// </param>
        /// <param name="result">
        /// The output matrix used to store the solution matrix.
        /// </param>
        /// <returns>
        /// <b>result</b> containing the calculated solution.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <b>rightHandSide</b> is a null reference (Nothing in
        /// Visual Basic).
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The <see cref="P:LinearOperator{T}.RowCount"/> of the
        /// diagonal matrix does not match the dimension of
        /// <paramref name="rightHandSide"/>.
        /// </exception>
        /// <exception cref="MatrixSingularException">
        /// The diagonal matrix is singular.
        /// </exception>
        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            this.CheckSquare();
            LinearOperator<T>.CheckNotNull(rightHandSide, "rightHandSide");
            if (RowCount != rightHandSide.RowCount)
                throw ThrowHelper.RowCountMismatch("rightHandSide");
            if (IsSingular())
                throw new MatrixSingularException();
            Vector<T> d = ((operation & TransposeOperation.Conjugate) == 0) ? diagonal : this.diagonal.Conjugate();
            // The right-hand side is copied into result and each row is divided by its diagonal
            // entry, which solves D X = B in place.
            result = rightHandSide.CopyToOrClone(result, CloningMethod.NonzeroElementsWritable);
            return result.UnscaleRowsInPlace(d);
        }

        /// <summary>
        /// Returns the determinant of the matrix.
        /// </summary>
        /// <returns>Product of all diagonal elements.</returns>
        public override T GetDeterminant()
        {
            this.CheckSquare();
            // A matrix whose only stored diagonal is off the main diagonal has a zero main
            // diagonal, so its determinant is zero.
            if (index != 0) return Operations<T>.Zero;
            return diagonal.Product();
        }

        /// <summary>
        /// Determines whether the matrix is singular.
        /// </summary>
        /// <returns>
        /// <b>true</b> if the matrix is singular; otherwise, <b>false</b>.
        /// </returns>
        /// <seealso cref="P:Matrix{T}.IsStructurallySingular"/>
        public override bool IsSingular()
        {
            // Same reasoning: a nonzero index leaves the main diagonal empty.
            if (index != 0) return true;
            // The matrix is singular exactly when the smallest magnitude is zero.
            return Operations<T>.IsZero(diagonal.AbsoluteMin());
        }

        /// <summary>
        /// Determines whether the current object is represented sparsely.
        /// </summary>
        /// <returns>
        /// <c>true</c> if the object is sparse; <c>false</c> if the object is dense.
        /// </returns>
        /// <preliminary/>
        public override bool IsSparse
        {
            // Only one diagonal is stored, so the matrix always reports itself as sparse.
            get { return true; }
        }

        /// <summary>
        /// Estimates the condition number of the matrix.
        /// </summary>
        /// <returns>The condition number.</returns>
        /// <seealso cref="GetConditionNumber"/>
        public override T EstimateConditionNumber()
        {
            return GetConditionNumber();
        }

        /// <summary>
        /// Computes the condition number of the matrix.
        /// </summary>
        /// <returns>The condition number.</returns>
        public override T GetConditionNumber()
        {
            // The first element seeds both max and min, so the loop starts at 1. This reads
            // diagonal[0], which needs at least one element. Example: a diagonal of 2, -8, 4 gives
            // max 8 and min 2, so the result is 4.
            T max = Operations<T>.Abs(diagonal[0]);
            T min = max;

            for (int i = 1; i < diagonal.Length; i++)
            {
                // Magnitudes are compared, so a negative entry counts by its absolute value. An
                // element that raises max is not also tested against min; this is correct because
                // min is never greater than max.
                if (Operations<T>.GreaterThan(Operations<T>.Abs(diagonal[i]), max))
                    max = Operations<T>.Abs(diagonal[i]);
                else if (Operations<T>.LessThan(Operations<T>.Abs(diagonal[i]), min))
                    min = Operations<T>.Abs(diagonal[i]);
            }

            // The ratio of largest to smallest magnitude is the 2-norm condition number of a
            // diagonal matrix. A zero entry makes min zero, and the result then depends on how T
            // divides by zero.
            return Operations<T>.Divide(max, min);
        }

        #endregion

        #region Inverse

        /// <summary>
        /// Gets the inverse of the matrix.
        /// </summary>
        /// <param name="overwrite">
        /// <b>true</b> to overwrite the matrix when calculating the inverse.
        /// Otherwise, <b>false</b> to calculate the inverse and store it in
        /// a new matrix.
        /// </param>
        /// <returns>
        /// The inverse of the matrix.
        /// </returns>
        /// <exception cref="MatrixSingularException">
        /// The matrix is singular.
        /// </exception>
        public override Matrix<T> GetInverse(bool overwrite)
        {
            this.CheckSquare();
            if (IsSingular())
                throw new MatrixSingularException();

            // Overwriting replaces each entry by its reciprocal in the shared storage. Any vector
            // passed to the constructor therefore changes too.
            if (overwrite)
            {
                // Calculate the inverse of the diagonal matrix
                for (int i = 0; i < RowCount; i++)
                    diagonal[i] = Operations<T>.Reciprocal(diagonal[i]);
                return this;
            }
            else
            {
                // The reciprocals go into a separate array, so this matrix and its storage are
                // left unchanged.
                T[] values = new T[diagonal.Length];

                // Calculate the inverse of the diagonal matrix
                for (int i = 0; i < RowCount; i++)
                    values[i] = Operations<T>.Reciprocal(diagonal[i]);
                return Matrix<T>.CreateDiagonal((Vector<T>)values);
            }
        }

        #endregion

        #region Row, Column and Diagonal Access

        /// <summary>
        /// Gets a subvector or slice of a column of the matrix.
        /// </summary>
        /// <param name="column">
        /// The zero-based index of the column.
        /// </param>
        /// <param name="startRow">The zero-based index of the first row.
        /// </param>
        /// <param name="endRow">
        /// The zero-based index of the second (inclusive) row.</param>
        /// <param name="rowStride">The row interval.</param>
        /// <param name="intent">
        /// The intent with which the vector is to be returned.
        /// Specifies whether the vector will be read-only etc.
        /// </param>
        /// <returns>
        /// A new or existing <see cref="Vector{T}"/> of length <paramref name="endRow"/> + 1
        /// containing the specified column of the matrix.
        /// </returns>
        /// <exception cref="ArgumentOutOfRangeException"><paramref name="column"/> is less than zero
        /// or greater or equal to <see cref="P:Matrix{T}.ColumnCount"/>, or
        /// <paramref name="startRow"/> is less than zero or greater or equal to
        /// <see cref="P:Matrix{T}.RowCount"/>, or <paramref name="startRow"/> is less than zero
        /// or greater or equal to <see cref="P:Matrix{T}.RowCount"/>, or <paramref name="endRow"/>
        /// is less than zero or greater or equal to <see cref="P:Matrix{T}.RowCount"/>.</exception>
        public override Vector<T> GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            // Only works for DenseVector backing arrays:
            DenseVector<T> denseDiagonal = diagonal as DenseVector<T>;
            // The band vector views the dense backing array directly, so any other storage falls
            // back to the general implementation.
            if (object.ReferenceEquals(denseDiagonal, null))
                return base.GetColumn(column, startRow, endRow, rowStride, intent);

            int length; // the length of the resulting vector

            if (column < 0 || column >= ColumnCount) throw new ArgumentOutOfRangeException("column");
            if (startRow < 0 || startRow >= RowCount) throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount) throw new ArgumentOutOfRangeException("endRow");

            if (rowStride == 1)
                length = 1 + Math.Abs(endRow - startRow);
            else
            {
                // With a stride, the snapped endRow marks the last row that is actually reached.
                // Example: startRow 0, endRow 7, stride 3 gives 7 / 3 = 2 steps, endRow becomes 6,
                // and length becomes 3 (rows 0, 3, 6).
                length = Math.Abs(endRow - startRow) / rowStride;
                // The post-increment uses the step count to snap endRow before length becomes the
                // element count. The order matters.
                endRow = startRow + (length++) * rowStride;
            }

            // See if we're getting any values from the diagonal:
            if (endRow < column || startRow > column)
                return new ConstantVector<T>(length, Operations<T>.Zero);
            // For unit stride the single nonzero entry sits at position column - index - startRow
            // of the result. It is backed directly by the diagonal's array, so writes through the
            // vector reach the matrix.
            if (rowStride == 1)
                return new BandVector<T>(
                    length, column - index - startRow, column - index - startRow,
                    denseDiagonal.Storage.Values, column - index, 1, true);

            // With a stride, the diagonal row must land exactly on the grid startRow + k * stride.
            // Otherwise the slice skips it and is all zeros. Example: startRow 1, stride 3, column
            // 5 gives k = 1 with remainder 1, so the slice is zero.
            int i = (column - startRow) / rowStride;
            if (column - startRow - rowStride * i != 0)
                return new ConstantVector<T>(length, Operations<T>.Zero);

            return new BandVector<T>(
                    length, i, i,
                    denseDiagonal.Storage.Values, column, 1, true);
        }

        /// <summary>
        /// Gets a subvector of a row or slice of the matrix.
        /// </summary>
        /// <param name="row">
        /// The zero-based index of the row.
        /// </param>
        /// <param name="startColumn">
        /// The zero-based index of the first column.
        /// </param>
        /// <param name="endColumn">
        /// The zero-based index of the second (inclusive) column.
        /// </param>
        /// <param name="columnStride">The column interval.</param>
        /// <param name="intent">
        /// The intent with which the vector is to be returned.
        /// Specifies whether the vector will be read-only etc.
        /// </param>
        /// <returns>
        /// A new or existing <see cref="Vector{T}"/> of length <paramref name="endColumn"/> + 1
        /// containing the specified row of the
        /// matrix.
        /// </returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="row"/> is less than zero or greater or equal to <see cref="P:Matrix{T}.RowCount"/>, or
        /// <paramref name="startColumn"/> is less than zero or greater or equal to
        /// <see cref="P:Matrix{T}.ColumnCount"/>, or <paramref name="endColumn"/>
        /// is less than zero or greater or equal to <see cref="P:Matrix{T}.ColumnCount"/>.
        /// </exception>
        public override Vector<T> GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            // Only works for DenseVector backing arrays:
            DenseVector<T> denseDiagonal = diagonal as DenseVector<T>;
            if (object.ReferenceEquals(denseDiagonal, null))
                return base.GetRow(row, startColumn, endColumn, columnStride, intent);

            int length; // the length of the resulting vector

            if (row < 0 || row >= RowCount) throw new ArgumentOutOfRangeException("row");
            if (startColumn < 0 || startColumn >= ColumnCount) throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount) throw new ArgumentOutOfRangeException("endColumn");

            if (columnStride == 1)
                length = 1 + Math.Abs(endColumn - startColumn);
            else
            {
                // Same snapping as in GetColumn: length holds steps until the post-increment turns
                // it into the element count.
                length = Math.Abs(endColumn - startColumn) / columnStride;
                endColumn = startColumn + (length++) * columnStride;
            }

            // See if we're getting any values from the diagonal:
            if (endColumn < row + index || startColumn > row + index)
                return new ConstantVector<T>(length, Operations<T>.Zero);

            if (columnStride == 1)
                return new BandVector<T>(
                    length, row + index - startColumn, row + index - startColumn,
                    denseDiagonal.Storage.Values, row + index, 1, true);

            // The nonzero column must be reachable as startColumn + k * columnStride, or the whole
            // slice is zero.
            int i = (row + index - startColumn) / columnStride;
            if (row + index - startColumn - (columnStride * i) != 0)
                return new ConstantVector<T>(length, Operations<T>.Zero);

            return new BandVector<T>(
                    length, i, i,
                    denseDiagonal.Storage.Values, row, 1, true);
        }

        #endregion

        #region ICloneable

        /// <summary>
        /// Clones the data of this instance.
        /// </summary>
        /// <remarks>
        /// This method is used to clone the instance fields when the instance is cloned.
        /// In derived classes, this method must be overridden to clone any instance fields
        /// holding array or reference types.
        /// </remarks>
        public override void CloneData()
        {
            // Clone shares the diagonal, so this gives the copy its own storage. The cast assumes
            // the cloned diagonal is a DenseVector.
            diagonal = (DenseVector<T>)diagonal.Clone();
        }

        #endregion

        #region GetDiagonal and TryGetDiagonal Methods

        /// <summary>
        /// Gets a vector containing the elements of the specified diagonal of the matrix.
        /// </summary>
        /// <param name="index">
        /// The index of the diagonal: use 0 for the leading diagonal, positive integers for
        /// diagonals above, and negative integers for diagonals below the leading diagonal.
        /// </param>
        /// <param name="intent">
        /// The intent with which to access the vector backing the specified <b>Diagonal</b>
        /// in the current <b>Matrix</b>.
        /// </param>
        /// <returns>A vector containing the elements of the specified diagonal of the matrix.</returns>
        public override Vector<T> GetDiagonal(int index, Intent intent)
        {
            // The stored diagonal is returned itself rather than a copy, so writes through it
            // change the matrix.
            if (index == this.index)
                return this.diagonal;
            // Any other diagonal is all zeros. Its length depends on which side of the main
            // diagonal it lies. Example: for 3x5, index -1 gives min(2, 5) = 2 and index 2 gives
            // min(3, 3) = 3.
            if (index < 0)
                return new ConstantVector<T>(Math.Min(RowCount + index, ColumnCount), Operations<T>.Zero);
            return new ConstantVector<T>(Math.Min(RowCount, ColumnCount - index), Operations<T>.Zero);
        }

        #endregion

        /// <summary>
        /// Copies the values of the matrix into an array.
        /// </summary>
        /// <param name="elementOrder">
        /// Specifies whether the items in the matrix will be stored in row-major
        /// or column-major order. Default is <b>ColumnMajor</b>.
        /// </param>
        /// <returns>
        /// An array containing the items in the matrix.
        /// </returns>
        /// <preliminary/>
        public override T[] ToArray(MatrixElementOrder elementOrder)
        {
            // Every slot that is not written keeps the default value of T.
            T[] result = new T[RowCount * ColumnCount];

            // In column-major order element (r, c) is at RowCount * c + r, and in row-major order
            // at ColumnCount * r + c. With index >= 0, diagonal entry i is at (i, i + index).
            // Example: 3x4 with index 1 puts entry 0 at column-major position 3.
            if (index >= 0)
            {
                // first index columns are zero:
                for (int i = 0; i < Math.Min(RowCount, ColumnCount - index); i++)
                    result[elementOrder == MatrixElementOrder.RowMajor ? ColumnCount * i + i + index : RowCount * (i + index) + i] = diagonal.GetValue(i);
            }
            else
            {
                // For a negative index, entry i is at (i - index, i), which is offset -index
                // within column i.
                for (int i = 0; i < Math.Min(RowCount, ColumnCount - i); i++)
                    result[elementOrder == MatrixElementOrder.RowMajor ? ColumnCount * (i - index) + i : (-index) + RowCount * i + i] = diagonal.GetValue(i);
            }

            return result;
        }

        /// <summary>
        /// Multiplies the matrix (in-place) by a scalar.
        /// </summary>
        /// <param name="factor">The scale factor.</param>
        /// <returns>This matrix containing the scaled values.</returns>
        public override Matrix<T> MultiplyInPlace(T factor)
        {
            // Scaling the diagonal scales the whole matrix, because every other element is zero.
            Vector<T> v = diagonal.MultiplyInPlace(factor);
            return this;
        }

        /// <summary>
        /// When implemented in a derived class, multiplies a diagonal matrix with another matrix.
        /// </summary>
        /// <param name="side">
        /// A value specifying whether to multiply from the left or right
        /// side (as a left or right factor).
        /// </param>
        /// <param name="operation">
        /// An operation to be applied to this diagonal matrix before the multiplication.
        /// </param>
        /// <param name="matrix">The second matrix in the product.</param>
        /// <param name="otherOperation">An operation to be applied to
        /// <b>matrix</b> before the multiplication.</param>
        /// <param name="result">The matrix in which to store the result, or
        /// null if a new matrix is to be created.</param>
        /// <returns>
        /// A matrix equal to the product of this matrix or its transpose and the <paramref name="matrix" />.
        /// </returns>
        /// <exception cref="ArgumentNullException">The <paramref name="matrix" /> parameter is null.</exception>
        /// <exception cref="ArgumentException">The <see cref="P:RowCount" /> of the <paramref name="matrix" /> parameter does not match the <see cref="P:RowCount" /> of the current matrix, or the <see cref="P:ColumnCount" /> of the <paramref name="matrix" /> parameter does not match the <see cref="P:ColumnCount" /> of the current matrix.</exception>
        /// <exception cref="ArgumentException">The <see cref="P:ColumnCount" /> of the <paramref name="matrix" /> parameter does not match the <see cref="P:ColumnCount" /> of the current matrix, or the <see cref="P:RowCount" /> of the <paramref name="matrix" /> parameter does not match the <see cref="P:RowCount" /> of the current matrix.</exception>
        protected internal override Matrix<T> MultiplyCore(MatrixOperationSide side, TransposeOperation operation, Matrix<T> matrix, TransposeOperation otherOperation, Matrix<T> result)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            int m, n;
            ThrowHelper.CheckProductDimensions(side, this, operation, matrix, otherOperation, out m, out n);

            // This must be recorded before result is replaced, because afterwards it is never
            // null.
            bool resultCreated = object.ReferenceEquals(result, null);
            // A sparse operand gets a sparse product, which preserves sparsity; a dense one gets a
            // dense product.
            if (matrix.IsSparse)
                result = CreateProductMatrix(result, m, n);
            else
                result = CreateDenseProductMatrix(result, m, n);

            if ((otherOperation & TransposeOperation.Transpose) == 0)
            {
                // The operand, or its transpose, is copied into result first and then scaled in
                // place by the diagonal. The submatrix is clipped to the product shape because a
                // rectangular diagonal matrix can make m or n smaller than the operand.
                Matrix<T> clone = matrix.GetSubmatrix(0, Math.Min(m, matrix.RowCount) - 1, 0, Math.Min(n, matrix.ColumnCount) - 1).CopyTo(result, otherOperation);
            }
            else
            {
                Matrix<T> clone = matrix.GetSubmatrix(0, Math.Min(n, matrix.RowCount) - 1, 0, Math.Min(m, matrix.ColumnCount) - 1).CopyTo(result, otherOperation);
            }

            // Only the conjugate part of the operation changes the values of a diagonal; a plain
            // transpose leaves them as they are.
            Vector<T> d = this.diagonal;
            if ((operation & TransposeOperation.Conjugate) != 0)
                d = d.Conjugate();

            if (side == MatrixOperationSide.Left)
            {
                // When the diagonal is shorter than the result, only the leading columns are
                // scaled; the remaining ones multiply against implicit zeros.
                if (d.Length < result.ColumnCount)
                {
                    result.GetSubmatrix(Range.All, new Range(0, d.Length - 1)).ScaleColumnsInPlace(d);
                    // A caller-supplied result may hold old data, so the columns past the diagonal
                    // are cleared explicitly. A newly created result is relied on to start out
                    // zero.
                    if (!resultCreated)
                    {
                        for (int i = d.Length; i < result.ColumnCount; i++)
                        {
                            Vector<T> v = result.GetColumn(i).SetToZero();
                        }
                    }
                    return result;
                }
                else
                    return result.ScaleColumnsInPlace(d);
            }
            else
            {
                // Mirrors the left-side case with rows in place of columns.
                if (d.Length < result.RowCount)
                {
                    Matrix<T> m2 = result.GetSubmatrix(new Range(0, d.Length - 1), Range.All).ScaleRowsInPlace(d);
                    // Rows past the diagonal are cleared only in a caller-supplied result, for the
                    // same reason as the column case.
                    if (!resultCreated)
                    {
                        for (int i = d.Length; i < result.RowCount; i++)
                        {
                            Vector<T> v = result.GetRow(i).SetToZero();
                        }
                    }
                    return result;
                }
                else
                    return result.ScaleRowsInPlace(d);
            }
        }

        #region Rank

        /// <summary>
        /// Computes the rank of the matrix.
        /// </summary>
        /// <param name="tolerance">
        /// The tolerance to use for the calculation.
        /// </param>
        /// <returns>The rank of the matrix.</returns>
        public override int Rank(T tolerance)
        {
            // A negative tolerance selects the default of epsilon * max(RowCount, ColumnCount) *
            // largest magnitude. Example for double: a 3x3 matrix with largest entry 10 gives
            // about 2.2e-16 * 3 * 10 = 6.7e-15.
            if (Operations<T>.Sign(tolerance) < 0)
                tolerance = Operations<T>.Multiply(Operations<T>.Multiply(Operations<T>.Epsilon,
                    Operations<T>.FromInt32(Math.Max(RowCount, ColumnCount))),
                    diagonal.AbsoluteMax());
            int rank = 0;
            // Each diagonal entry whose magnitude reaches the tolerance adds one to the rank;
            // entries below it count as zero. Zero entries never count, even with a tolerance of
            // exactly zero.
            for (int i = 0; i < diagonal.Length; i++)
                if (!Operations<T>.IsZero(diagonal[i]) && Operations<T>.GreaterThanOrEqual(Operations<T>.Abs(diagonal[i]), tolerance))
                    rank++;
            return rank;
        }

        #endregion

        #region Transpose

        /// <summary>
        /// Gets the transpose of the matrix.
        /// </summary>
        /// <returns>A matrix that is the transposed of this matrix.</returns>
        public override Matrix<T> Transpose()
        {
            // A square main-diagonal matrix is its own transpose and is returned as is. Otherwise
            // the dimensions are swapped and the diagonal storage is shared, not copied.
            if (index == 0 && RowCount == ColumnCount) return this;
            return new DiagonalMatrix<T>(ColumnCount, RowCount, diagonal);
        }

        /// <summary>
        /// Determines whether assigning a value at a specified row and column index is possible.
        /// </summary>
        /// <param name="row">The zero-based row index of the matrix entry to test.</param>
        /// <param name="column">The zero-based column index of the matrix entry to test.</param>
        /// <returns>
        /// True if assigning a value at <paramref name="row"/> and <paramref name="column"/> is possible; otherwise, false.
        /// </returns>
        /// <preliminary/>
        public override bool IsElementWritable(int row, int column)
        {
            // Writability follows the same position mapping as GetValue; off-diagonal elements are
            // never writable.
            if (row + index == column)
            {
                if (index >= 0)
                    return diagonal.IsElementWritable(column - index);
                else
                    return diagonal.IsElementWritable(row + index);
            }
            else return false;
        }

        #endregion

        public override Matrix<T> GetSubmatrix(int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
        {
            // Bounds are checked here so that an out-of-range index fails with the name of the
            // parameter at fault.
            if (startRow < 0 || startRow >= RowCount) throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount) throw new ArgumentOutOfRangeException("endRow");
            if (startColumn < 0 || startColumn >= ColumnCount) throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount) throw new ArgumentOutOfRangeException("endColumn");

            return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
        }

        #region ISerializable Members

        /// <summary>
        /// Populates a <see cref="SerializationInfo"/> with the data needed to serialize the object.
        /// </summary>
        /// <param name="info">The <see cref="SerializationInfo"/> to populate with data.</param>
        /// <param name="context">The destination for this serialization.</param>
        /// <exception cref="ArgumentNullException"><paramref name="info"/> is <b>null</b>.</exception>
        [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (object.ReferenceEquals(info, null)) throw new ArgumentNullException("info");

            // Let the base class add its part:
            base.GetObjectData(info, context);

            // The diagonal is written as a plain array so the deserialization constructor can
            // rebuild it with Vector.Create.
            T[] values = diagonal.ToArray();
            // Add binary object data:
            info.AddValue("index", index);
            info.AddValue("values", values, values.GetType());
        }

        #endregion
    }
}
