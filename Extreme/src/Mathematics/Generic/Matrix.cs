namespace Extreme.Mathematics.Generic
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;
    using Extreme.Mathematics.Generic.LinearAlgebra;

    public abstract partial class Matrix<T> : LinearOperator<T>, IFormattable, IDisposable,
        ISummarizable, IEquatable<Matrix<T>>, IMatrix
    {
        #region Row and column operations

        #region Row rescaling

        /// <summary>
        /// Divides each row of a matrix with the corresponding entry of the specified vector
        /// and assigns the results to an existing matrix.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="factors">The divisors.</param>
        /// <param name="result">The matrix that receives the result.</param>
        /// <returns>The matrix <paramref name="result"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> and/or <paramref name="factors"/>
        /// are <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> is <c>null</c> or identical to <paramref name="matrix"/>,
        /// or the number of elements in <paramref name="factors"/>
        /// does not match the number of rows in <paramref name="matrix"/> and <paramref name="result"/>.
        /// </exception>
        public static Matrix<T> UnscaleRowsInto(Matrix<T> matrix, Vector<T> factors, Matrix<T> result)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            // PrepareResult may replace matrix, factors and result through the ref parameters, so
            // the call below must use the updated locals. The state it returns must then be handed
            // to FinishResult on whatever the core method returns.
            var state = PrepareResult<T, T>(ref matrix, ref factors, LinearOperator<T>.ResultKind.SameAsFirst, ref result);

            return matrix.UnscaleRowsCore(factors, result).FinishResult(state);
        }

        /// <summary>
        /// Divides each row of a matrix with the corresponding entry of the specified vector
        /// and stores the result in the original matrix.
        /// </summary>
        /// <returns>The altered matrix.</returns>
        /// <param name="factors">The divisors.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        [Obsolete("Use the UnscaleRowsInPlace method instead.")]
        public Matrix<T> UnscaleRows(Vector<T> factors)
        {
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            return UnscaleRowsCore(factors, this);
        }

        /// <summary>
        /// Divides each row of a matrix with the corresponding entry of the specified vector
        /// and stores the result in the original matrix.
        /// </summary>
        /// <returns>The original matrix.</returns>
        /// <param name="factors">The divisors.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        public Matrix<T> UnscaleRowsInPlace(Vector<T> factors)
        {
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            return UnscaleRowsCore(factors, this);
        }

        /// <summary>
        /// Divides each row of a matrix with the corresponding entry of the specified vector
        /// and assigns the result to a new or existing matrix.
        /// </summary>
        /// <returns>A matrix containing the results.</returns>
        /// <param name="factors">The divisors.</param>
        /// <param name="result">The <see cref="Matrix{T}"/> that receives the solution, or <c>null</c>
        /// to receive the result in a newly created matrix.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> does not have the required number of rows and columns, or it has
        /// a different structure or is dense whereas the constructed vector would become sparse with
        /// the given nonzero elements. <paramref name="result"/> is identical to this matrix.
        /// </exception>
        protected virtual Matrix<T> UnscaleRowsCore(Vector<T> factors, Matrix<T> result)
        {
            // There is one divisor per row, so factors must have exactly RowCount elements. The
            // check runs before anything is written, so a mismatch leaves result untouched.
            if (!(factors.Length == RowCount))
                throw new DimensionMismatchException(DimensionType.Length,
                    "factors", DimensionType.Row);

            // A null result also counts as in place, because it is replaced below by a writable
            // copy of this matrix, and that copy is then divided directly.
            var resultIsSource = Object.ReferenceEquals(this, result) || Object.ReferenceEquals(result, null);
            if (Object.ReferenceEquals(result, null))
                result = CopyToOrClone(result, CloningMethod.NonzeroElementsWritable);
            else
                ValidateResult(result, "result");

            // Scale each row.
            int i = 0;
            // On the in-place path each row is divided by its factor. For example, the row (2, 4)
            // with factor 2 becomes (1, 2).
            if (resultIsSource)
            {
                foreach (var row in result.Rows)
                {
                    row.DivideInPlace(factors.GetValue(i));
                    i++;
                }
            }
            else
            {
                foreach (var row in Rows)
                {
                    // On the out-of-place path the source row is multiplied by the reciprocal of
                    // its factor and written into the matching row of result, so the source is
                    // never modified. What happens with a zero factor depends on
                    // Operations<T>.Reciprocal.
                    Vector<T>.MultiplyInto(Operations<T>.Reciprocal(factors.GetValue(i)), row, result.GetRow(i));
                    i++;
                }
            }
            return result;
        }

        #endregion

        #region Column rescaling

        /// <summary>
        /// Divides each column of a matrix by the corresponding entry of the specified vector
        /// and returns a new matrix.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="factors">The divisors.</param>
        /// <returns>A matrix containing the result.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> and/or <paramref name="factors"/>
        /// are <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The number of elements in <paramref name="factors"/>
        /// does not match the number of columns in <paramref name="matrix"/>.
        /// </exception>
        public static Matrix<T> UnscaleColumns(Matrix<T> matrix, Vector<T> factors)
        {
            return UnscaleColumnsInto(matrix, factors, null);
        }

        /// <summary>
        /// Divides each column of a matrix with the corresponding entry of the specified vector
        /// and assigns the result to an existing matrix.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="factors">The divisors.</param>
        /// <param name="result">The matrix that receives the result.</param>
        /// <returns>The matrix <paramref name="result"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/> and/or <paramref name="factors"/>
        /// are <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> is <c>null</c> or identical to <paramref name="matrix"/>.
        /// The number of elements in <paramref name="factors"/>
        /// does not match the number of columns in <paramref name="matrix"/>
        /// or <paramref name="result"/>.
        /// </exception>
        public static Matrix<T> UnscaleColumnsInto(Matrix<T> matrix, Vector<T> factors, Matrix<T> result)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            // As with rows, PrepareResult may substitute the arguments, and FinishResult must
            // receive its state.
            var state = PrepareResult<T, T>(ref matrix, ref factors, LinearOperator<T>.ResultKind.SameAsFirst, ref result);

            return matrix.UnscaleColumnsCore(factors, result).FinishResult(state);
        }

        /// <summary>
        /// Divides each column of a matrix by the corresponding entry of the specified vector
        /// and stores the result in the original matrix.
        /// </summary>
        /// <param name="factors">The divisors.</param>
        /// <returns>The altered matrix.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The number of elements in <paramref name="factors"/>
        /// does not match the number of columns in the matrix.
        /// </exception>
        [Obsolete("Use the UnscaleColumnsInPlace method instead.")]
        public Matrix<T> UnscaleColumns(Vector<T> factors)
        {
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            return UnscaleColumnsCore(factors, this);
        }

        /// <summary>
        /// Divides each column of a matrix by the corresponding entry of the specified vector,
        /// and returns the result in the original matrix.
        /// </summary>
        /// <param name="factors">The divisors.</param>
        /// <returns>The original matrix.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The number of elements in <paramref name="factors"/>
        /// does not match the number of columns in the matrix.
        /// </exception>
        public Matrix<T> UnscaleColumnsInPlace(Vector<T> factors)
        {
            if (Object.ReferenceEquals(factors, null))
                throw new ArgumentNullException("factors");

            return UnscaleColumnsCore(factors, this);
        }

        /// <summary>
        /// Divides each column of a matrix by the corresponding entry of the specified vector
        /// and assigns the result to a new or existing matrix.
        /// </summary>
        /// <param name="factors">The divisors.</param>
        /// <param name="result">The <see cref="Matrix{T}"/> that receives the solution, or <c>null</c>
        /// to receive the result in a newly created matrix.</param>
        /// <returns>A matrix containing the result.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="factors"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The number of elements in <paramref name="factors"/>
        /// does not match the number of columns in the matrix
        /// or <paramref name="result"/>.
        /// <paramref name="result"/> does not have the required number of rows and columns, or it has
        /// a different structure or is dense whereas the constructed vector would become sparse with
        /// the given nonzero elements. <paramref name="result"/> is identical to this matrix.
        /// </exception>
        protected virtual Matrix<T> UnscaleColumnsCore(Vector<T> factors, Matrix<T> result)
        {
            // There is one divisor per column, so factors must have ColumnCount elements.
            if (!(factors.Length == ColumnCount))
                throw new DimensionMismatchException(DimensionType.Length,
                    "factors", DimensionType.Row);

            // A null result counts as in place, since it becomes a writable copy of this matrix
            // that is then divided directly.
            var resultIsSource = Object.ReferenceEquals(this, result) || Object.ReferenceEquals(result, null);
            if (Object.ReferenceEquals(result, null))
                result = CopyToOrClone(result, CloningMethod.NonzeroElementsWritable);
            else
                ValidateResult(result, "result");

            // Scale each column.
            int i = 0;
            if (resultIsSource)
            {
                foreach (var column in result.Columns)
                {
                    column.DivideInPlace(factors.GetValue(i));
                    i++;
                }
            }
            else
            {
                foreach (var column in Columns)
                {
                    // This is the out-of-place path. The source column times the reciprocal of its
                    // factor goes into the matching column of result.
                    Vector<T>.MultiplyInto(Operations<T>.Reciprocal(factors[i]), column, result.GetColumn(i));
                    i++;
                }
            }
            return result;
        }
        #endregion

        #endregion

        #region Matrix-vector multiplication

        /// <summary>
        /// Multiplies a vector with a matrix, and assigns the results to a new vector.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="vector">The vector.</param>
        /// <returns>A new vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/>/<paramref name="vector"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The number of elements in <paramref name="vector"/>
        /// does not match the number of columns in <paramref name="matrix"/>.
        /// </exception>
        public static DenseVector<T> Multiply(Matrix<T> matrix, Vector<T> vector)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            // For matrix times vector, the vector length must equal the column count. A 3×4 matrix
            // needs a vector of length 4 and yields a vector of length 3.
            if (!(matrix.ColumnCount == vector.Length))
                throw new DimensionMismatchException(DimensionType.Column, "matrix",
                    DimensionType.Length, "vector");

            return LinearOperator<T>.MultiplyInto(matrix, vector, (Vector<T>)null).AsDenseVector();
        }

        /// <summary>
        /// Multiplies a vector with a matrix, and assigns the results to a new vector.
        /// </summary>
        /// <param name="matrix">The matrix.</param>
        /// <param name="vector">The vector.</param>
        /// <returns>A new vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="matrix"/>/<paramref name="vector"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="DimensionMismatchException">
        /// The number of elements in <paramref name="vector"/>
        /// does not match the number of rows in <paramref name="matrix"/>.
        /// </exception>
        [Obsolete]
        public static DenseVector<T> Multiply(Vector<T> vector, Matrix<T> matrix)
        {
            if (Object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            // Here the vector multiplies the matrix from the left, which is computed as the
            // transpose times the vector. The vector length must therefore equal the row count.
            if (!(matrix.RowCount == vector.Length))
                throw new DimensionMismatchException(DimensionType.Row, "matrix",
                    DimensionType.Length, "vector");

            return LinearOperator<T>.MultiplyInto(matrix, TransposeOperation.Transpose, vector, (Vector<T>)null).AsDenseVector();
        }

        internal int GetRowCount(TransposeOperation operation)
        {
            // Any operation with the Transpose bit set swaps the dimensions. For example, a 3×4
            // matrix reports 4 rows under Transpose or ConjugateTranspose, but 3 under None or
            // Conjugate.
            return (operation & TransposeOperation.Transpose) == TransposeOperation.None ?
                RowCount : ColumnCount;
        }

        internal int GetColumnCount(TransposeOperation operation)
        {
            return (operation & TransposeOperation.Transpose) == TransposeOperation.None ?
                ColumnCount : RowCount;
        }

        /// <summary>
        /// Multiplies the matrix with a vector, and assigns the result to an existing vector.
        /// </summary>
        /// <param name="transpose">Specifies whether to use the transpose of the
        /// current instance, the conjugate, or the conjugate transpose.</param>
        /// <param name="right">The vector.</param>
        /// <param name="result">The vector that receives the result.</param>
        /// <returns>The vector <paramref name="result"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="right"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> is <c>null</c> or identical to <paramref name="right"/>
        /// and <paramref name="right"/> is not writable.
        /// The number of elements in <paramref name="right"/>
        /// does not match the number of columns in the current instance
        /// and the number of elements in <paramref name="result"/>
        /// does not match the number of rows in the current instance.
        /// </exception>
        protected override Vector<T> MultiplyAsLeftCore(TransposeOperation transpose, Vector<T> right, Vector<T> result)
        {
            ThrowHelper.CheckProductDimensions(this, right, transpose, result);
            // Only the transpose bits that Operations<T> keeps for this element type remain, so
            // the switch below sees one of its listed cases.
            transpose &= Operations<T>.TransposeMask;
            int index = 0;
            // With no result given, a new vector is sized to the row count of the transformed
            // matrix.
            if (object.ReferenceEquals(result, null)) result = Vector<T>.Create(this.GetRowCount(transpose));
            else if (object.ReferenceEquals(result, right)) right = right.Clone();
            switch (transpose)
            {
                case TransposeOperation.None:
                    // The None case accumulates into result, so any previous contents must be
                    // cleared first.
                    result.SetToZero();
                    // y is built as the sum of right[j] times column j. For example, [[1,2],[3,4]]
                    // times (5,6) gives 5·(1,3) + 6·(2,4) = (17,39).
                    foreach (var column in Columns)
                        result.AddScaledInPlace(right.GetValue(index++), column);
                    break;
                case TransposeOperation.Transpose:
                    // Under Transpose, element i of the result is column i dotted with right. For
                    // example, [[1,2],[3,4]]ᵀ times (5,6) gives (1·5+3·6, 2·5+4·6) = (23,34).
                    foreach (var column in Columns)
                        result.SetValue(column.DotProduct(right), index++);
                    break;
                case TransposeOperation.ConjugateTranspose:
                    // ConjugateTranspose is the same as Transpose, except that the column entries
                    // are conjugated in the dot product.
                    foreach (var column in Columns)
                        result.SetValue(column.ConjugateDotProduct(right), index++);
                    break;
                case TransposeOperation.Conjugate:
                    // Conjugate keeps the shape, so it walks the rows and conjugates their
                    // entries.
                    foreach (var row in Rows)
                        result.SetValue(row.ConjugateDotProduct(right), index++);
                    break;
            }
            return result;
        }

        /// <summary>
        /// Multiplies this instance with a vector and adds the scaled product to a scaled vector.
        /// </summary>
        /// <param name="leftFactor">The factor by which to multiply <paramref name="left"/>.</param>
        /// <param name="left">The <see cref="Vector{T}"/> to which the product is added.</param>
        /// <param name="productFactor">The factor by which to multiply the product.</param>
        /// <param name="transpose">Specifies whether to use the transpose of the
        /// current instance, the conjugate, or the conjugate transpose.</param>
        /// <param name="rightFactor">The <see cref="Vector{T}"/> to multiply with the current instance.</param>
        /// <param name="result">The <see cref="Vector{T}"/> that receives the result,
        /// or <c>null</c>.
        /// If <paramref name="result"/> is <c>null</c>, the product is assigned to a
        /// newly created <see cref="Vector{T}"/>; otherwise, the product is written to
        /// an existing vector
        /// and that instance is returned.</param>
        /// <returns>The vector that receives the result.</returns>
        /// <exception cref="ArgumentException">
        /// <paramref name="rightFactor"/> and/or <paramref name="result"/>
        /// does not have the expected number of elements.
        /// </exception>
        protected internal override Vector<T> MultiplyAndAddAsLeftFactorCore(
            T leftFactor, Vector<T> left, T productFactor, TransposeOperation transpose, Vector<T> rightFactor, Vector<T> result)
        {
            // Need efficient calculation if left factor is zero because of beta zero BLAS-like functions.
            ThrowHelper.CheckProductDimensions(this, rightFactor, transpose, result);
            // The flags are masked as in MultiplyAsLeftCore, so only the supported transpose cases
            // reach the switch.
            transpose &= Operations<T>.TransposeMask;
            // When leftFactor is zero, left is never read. This matters for floating-point types,
            // where 0 times NaN or infinity in left would otherwise leak NaN into the result.
            if (Operations<T>.IsZero(leftFactor)) return MultiplyAsLeftCore(transpose, rightFactor, result).MultiplyInPlace(productFactor);
            // Result first receives leftFactor times left, and the scaled product is then added to
            // it column by column or element by element.
            result = Vector<T>.MultiplyInto(leftFactor, left, result);
            int index = 0;

            switch (transpose)
            {
                case TransposeOperation.None:
                    // Each column is scaled by productFactor times the matching entry of
                    // rightFactor and accumulated. This is the same column combination as the None
                    // case above, added onto the existing result.
                    foreach (var column in Columns)
                        result.AddScaledInPlace(Operations<T>.Multiply(productFactor, rightFactor.GetValue(index++)), column);
                    break;
                case TransposeOperation.Transpose:
                    // Element i gains productFactor times (column i · rightFactor). It is read and
                    // written at the same index before the index advances.
                    foreach (var column in Columns)
                        result.SetValue(Operations<T>.Add(result.GetValue(index),
                            Operations<T>.Multiply(productFactor, column.DotProduct(rightFactor))), index++);
                    break;
                case TransposeOperation.ConjugateTranspose:
                    foreach (var column in Columns)
                        result.SetValue(Operations<T>.Add(result.GetValue(index),
                            Operations<T>.Multiply(productFactor, column.ConjugateDotProduct(rightFactor))), index++);
                    break;
            }
            return result;
        }

        #endregion

        #region Summarization

        /// <summary>
        /// Calculates the sums of the rows.
        /// </summary>
        /// <returns>The vector of row sums.</returns>
        public virtual DenseVector<T> GetRowSums()
        {
            // This is one sum per row, collected in a dense vector of length RowCount.
            return ReduceRows<T>((Vector<T> vector) => vector.Sum());
        }

        /// <summary>
        /// Calculates the sums of the columns.
        /// </summary>
        /// <returns>The vector of column sums.</returns>
        public virtual DenseVector<T> GetColumnSums()
        {
            // This is one sum per column, collected in a dense vector of length ColumnCount.
            return ReduceColumns<T>((Vector<T> vector) => vector.Sum());
        }

        /// <summary>
        /// Gets the maximum value.
        /// </summary>
        /// <returns>The maximum value.</returns>
        public virtual T Max()
        {
            T returnValue = default(T);
            // The first flag makes the first column's maximum the starting value. Without it,
            // default(T) (zero) would wrongly win for a matrix whose entries are all negative. A
            // matrix with no columns returns default(T).
            bool first = true;
            foreach (var column in Columns)
            {
                T columnMaximum = column.Max();
                // Compare must be strictly greater, so among equal maxima the one from the
                // earliest column is kept.
                if (first || Operations<T>.Compare(columnMaximum, returnValue) > 0)
                {
                    returnValue = columnMaximum;
                    first = false;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets the maximum absolute value of the elements.
        /// </summary>
        /// <returns>The maximum absolute value.</returns>
        public virtual T AbsoluteMax()
        {
            // Absolute values are never below zero, so starting from default(T) cannot produce a
            // wrong maximum. A matrix with no columns returns default(T).
            T returnValue = default(T);
            foreach (var column in Columns)
            {
                T columnMaximum = column.AbsoluteMax();
                if (Operations<T>.Compare(columnMaximum, returnValue) > 0)
                {
                    returnValue = columnMaximum;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets the minimum value.
        /// </summary>
        /// <returns>The minimum value.</returns>
        public virtual T Min()
        {
            T returnValue = default(T);
            // As in Max, the first column seeds the result, so that default(T) cannot undercut
            // all-positive entries. A matrix with no columns returns default(T).
            bool first = true;
            foreach (var column in Columns)
            {
                T columnMinimum = column.Min();
                if (first || Operations<T>.Compare(columnMinimum, returnValue) < 0)
                {
                    returnValue = columnMinimum;
                    first = false;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Gets the minimum absolute value of the elements.
        /// </summary>
        /// <returns>The minimum absolute value.</returns>
        public virtual T AbsoluteMin()
        {
            T returnValue = default(T);
            // The first column seeds the result here as well. An absolute minimum can be larger
            // than zero, so default(T) must not be the starting value.
            bool first = true;
            foreach (var column in Columns)
            {
                T columnMinimum = column.AbsoluteMin();
                if (first || Operations<T>.Compare(columnMinimum, returnValue) < 0)
                {
                    returnValue = columnMinimum;
                    first = false;
                }
            }
            return returnValue;
        }

        #region Applying and reducing row and column functions

        /// <summary>
        /// Reduces the rows or columns of the matrix with the specified function.
        /// </summary>
        /// <param name="function">The function the apply to the vectors.</param>
        /// <param name="dimension">Indicates whether to apply the function
        /// to <see cref="DimensionType.Row">rows</see>
        /// or <see cref="DimensionType.Column">columns</see>.</param>
        /// <returns>A vector containing the results of applying
        /// the function to each of the vectors along the specified dimension.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="function"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="dimension"/> contains an invalid value.
        /// </exception>
        public DenseVector<U> Reduce<U>(Func<Vector<T>, U> function, DimensionType dimension)
        {
            // Only Row and Column are accepted, and any other DimensionType value is rejected.
            switch (dimension)
            {
                case DimensionType.Row:
                    return ReduceRows<U>(function);
                case DimensionType.Column:
                    return ReduceColumns<U>(function);
                default:
                    throw new ArgumentOutOfRangeException("dimension");
            }
        }

        /// <summary>
        /// Reduces the columns of the matrix with the specified function.
        /// </summary>
        /// <param name="function">The function the apply to the columns.</param>
        /// <returns>A vector containing the results of applying
        /// the function to each column.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="function"/> is <c>null</c>.
        /// </exception>
        public DenseVector<U> ReduceColumns<U>(Func<Vector<T>, U> function)
        {
            if (Object.ReferenceEquals(function, null))
                throw new ArgumentNullException("function");

            // Initialize the result to proper size.
            var returnValue = Vector<U>.Create(ColumnCount);

            // Apply the function to each column.
            int i = 0;
            foreach (var column in Columns)
            {
                returnValue.SetValue(function(column), i++);
            }

            // Set the properties of the result.
            returnValue.Index = ColumnIndex;

            return returnValue;
        }

        /// <summary>
        /// Applies the specified function to each column of the matrix, passing the column
        /// both as the argument and as the vector that receives the result.
        /// </summary>
        /// <param name="function">The function to apply to the columns.</param>
        /// <returns>The current instance with the altered data.</returns>
        public Matrix<T> MapColumns(Func<Vector<T>, Vector<T>, Vector<T>> function)
        {
            if (Object.ReferenceEquals(function, null))
                throw new ArgumentNullException("function");

            foreach (var column in Columns)
            {
                // The function receives the column as both input and output, so it is expected to
                // write into the matrix itself. Its return value is ignored.
                function(column, column);
            }

            return this;
        }

        /// <summary>
        /// Reduces the rows of the matrix with the specified function.
        /// </summary>
        /// <param name="function">The function the apply to the rows.</param>
        /// <returns>A vector containing the results of applying
        /// the function to each row.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="function"/> is <c>null</c>.
        /// </exception>
        public DenseVector<U> ReduceRows<U>(Func<Vector<T>, U> function)
        {
            if (Object.ReferenceEquals(function, null))
                throw new ArgumentNullException("function");

            // Initialize the result to proper size.
            var returnValue = Vector<U>.Create(RowCount);

            // Apply the function to each row.
            int i = 0;
            foreach (var row in Rows)
            {
                returnValue.SetValue(function(row), i++);
            }

            // Set the properties of the result.
            returnValue.Index = RowIndex;

            return returnValue;

        }

        /// <summary>
        /// Maps the rows of the matrix with the specified function.
        /// </summary>
        /// <param name="function">The function the apply to the rows.</param>
        /// <returns>The altered matrix.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="function"/> is <c>null</c>.
        /// </exception>
        public Matrix<T> MapRows(Func<Vector<T>, Vector<T>, Vector<T>> function)
        {
            if (Object.ReferenceEquals(function, null))
                throw new ArgumentNullException("function");

            // Apply the function to each row.
            foreach (var row in Rows)
            {
                // Each row is passed as both source and destination, so the function alters the
                // matrix directly, and whatever it returns is discarded.
                function(row, row);
            }
            return this;
        }
        #endregion

        #endregion

        #region Matrix products

        /// <summary>
        /// Multiplies matrices and multiplies and adds the results to an existing
        /// matrix.
        /// </summary>
        /// <param name="left">A <see cref="Matrix{T}"/> to which to add the product of
        /// <paramref name="leftFactor"/> and <paramref name="rightFactor"/>.</param>
        /// <param name="factor">A factor to multiply into the result.</param>
        /// <param name="leftFactor">The first factor in the product.</param>
        /// <param name="leftOperation">Indicates whether to use the transpose of
        /// <paramref name="leftFactor"/>.</param>
        /// <param name="rightFactor">The second factor in the product.</param>
        /// <param name="rightOperation">Indicates whether to use the transpose of
        /// <paramref name="rightFactor"/>.</param>
        /// <returns>The matrix <paramref name="left"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="left"/>, <paramref name="rightFactor"/>,
        /// and/or <paramref name="leftFactor"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="left"/> has an inappropriate size for the product.
        /// </exception>
        public static Matrix<T> AddScaledProduct(Matrix<T> left, T factor,
            Matrix<T> leftFactor, TransposeOperation leftOperation,
            Matrix<T> rightFactor, TransposeOperation rightOperation)
        {
            return AddScaledProductInto(left, factor, leftFactor, leftOperation, rightFactor, rightOperation, null);
        }

        /// <summary>
        /// Multiplies matrices and multiplies and adds the results to an existing
        /// matrix.
        /// </summary>
        /// <param name="factor">A factor to multiply into the result.</param>
        /// <param name="leftFactor">The first factor in the product.</param>
        /// <param name="leftOperation">Indicates whether to use the transpose of
        /// <paramref name="leftFactor"/>.</param>
        /// <param name="rightFactor">The second factor in the product.</param>
        /// <param name="rightOperation">Indicates whether to use the transpose of
        /// <paramref name="rightFactor"/>.</param>
        /// <returns>The current instance.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="rightFactor"/>/<paramref name="leftFactor"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The current instance has an inappropriate size for the product.
        /// </exception>
        public Matrix<T> AddScaledProductInPlace(T factor, Matrix<T> leftFactor, TransposeOperation leftOperation,
            Matrix<T> rightFactor, TransposeOperation rightOperation)
        {
            // Passing this matrix as both left and result accumulates the scaled product into this
            // matrix.
            return AddScaledProductInto(this, factor, leftFactor, leftOperation, rightFactor, rightOperation, this);
        }

        /// <summary>
        /// Multiplies matrices and multiplies and adds the results to an existing
        /// matrix.
        /// </summary>
        /// <param name="left">A <see cref="Matrix{T}"/> to which to add the product of
        /// <paramref name="leftFactor"/> and <paramref name="rightFactor"/>.</param>
        /// <param name="factor">A factor to multiply into the result.</param>
        /// <param name="leftFactor">The first factor in the product.</param>
        /// <param name="leftOperation">Indicates whether to use the transpose of
        /// <paramref name="leftFactor"/>.</param>
        /// <param name="rightFactor">The second factor in the product.</param>
        /// <param name="rightOperation">Indicates whether to use the transpose of
        /// <paramref name="rightFactor"/>.</param>
        /// <param name="result">The <see cref="T:Matrix{T}"/> that receives the result,
        /// or <c>null</c> to use a new matrix.</param>
        /// <returns>The matrix <paramref name="result"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="left"/>, <paramref name="rightFactor"/>,
        /// and/or <paramref name="leftFactor"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="left"/> has an inappropriate size for the product.
        /// </exception>
        public static Matrix<T> AddScaledProductInto(Matrix<T> left, T factor,
            Matrix<T> leftFactor, TransposeOperation leftOperation,
            Matrix<T> rightFactor, TransposeOperation rightOperation, Matrix<T> result)
        {
            if (Object.ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            if (Object.ReferenceEquals(leftFactor, null))
                throw new ArgumentNullException("leftFactor");
            if (Object.ReferenceEquals(rightFactor, null))
                throw new ArgumentNullException("rightFactor");

            // The inner dimensions of op(leftFactor) and op(rightFactor) must agree before any
            // sizes are derived from them.
            ThrowHelper.CheckProductDimensions(leftFactor, leftOperation, rightFactor, rightOperation);

            // Determine the sizes of the components of the product.
            int rowCount = leftFactor.GetRowCount(leftOperation);
            // The product's shape is the rows of op(leftFactor) by the columns of op(rightFactor).
            // For example, a 4×3 left factor under Transpose times a 4×5 right factor gives 3×5.
            int columnCount = rightFactor.GetColumnCount(rightOperation);

            // Check that the product's size matches the size of the recipient.
            if (!(left.RowCount == rowCount))
                throw new DimensionMismatchException(DimensionType.Row, "left", DimensionType.Row);
            if (!(left.ColumnCount == columnCount))
                throw new DimensionMismatchException(DimensionType.Column, "left", DimensionType.Column);

            // If the left factor has at least the precedence of the right factor, let it compute the product.
            if (leftFactor.Precedence >= rightFactor.Precedence)
                return leftFactor.MultiplyAndAddAsLeftFactorCore(left, factor, leftOperation, rightFactor, rightOperation, result);
            else
                return rightFactor.MultiplyAndAddAsRightFactorCore(left, factor, leftFactor, leftOperation, rightOperation, result);
        }

        /// <summary>
        /// Multiplies a matrix with another matrix, preceded by and added to preexisting results,
        /// and assigns the results to a new or existing matrix.
        /// </summary>
        /// <param name="left">A <see cref="Matrix{T}"/> to which to add the product of
        /// the current instance and <paramref name="rightFactor"/>.</param>
        /// <param name="factor">A factor to multiply into the result.</param>
        /// <param name="leftOperation">Indicates whether to use the transpose of
        /// the current instance.</param>
        /// <param name="rightFactor">The second factor in the product.</param>
        /// <param name="rightOperation">Indicates whether to use the transpose of
        /// <paramref name="rightFactor"/>.</param>
        /// <param name="result">The <see cref="T:Matrix{T}"/> that receives the result,
        /// or <c>null</c> to use a new matrix.</param>
        /// <returns>The altered matrix.</returns>
        /// <exception cref="ArgumentException"><paramref name="result"/> has an inappropriate
        /// size for the product.</exception>
        protected internal virtual Matrix<T> MultiplyAndAddAsLeftFactorCore(
            Matrix<T> left, T factor, TransposeOperation leftOperation, Matrix<T> rightFactor, TransposeOperation rightOperation, Matrix<T> result)
        {
            // The output shape is taken from left, which the caller has already matched against
            // the product's shape.
            int rowCount = left.RowCount;
            int rightColumnCount = left.ColumnCount;

            // If no result matrix is specified, create a new matrix from the sizes.
            if (object.ReferenceEquals(result, null))
                result = Matrix<T>.Create(rowCount, rightColumnCount);
            else
                left.CheckSameDimensions("left", result, "result");

            // Determine the indices for the result.
            var rowIndex = result.RowIndex ?? left.RowIndex ??
                (rightOperation.IsTransposed() ? rightFactor.RowIndex : rightFactor.ColumnIndex);
            var columnIndex = result.ColumnIndex ?? left.ColumnIndex ??
                (leftOperation.IsTransposed() ? ColumnIndex : RowIndex);
            result.metaData = result.metaData.ReplaceIndices(rowIndex, columnIndex);

            // Use element-wise linear combinations for the method.
            if (rightOperation.IsTransposed())
            {
                for (int i = 0; i < rightColumnCount; i++)
                    MultiplyAndAddAsLeftFactorCore(Operations<T>.One, left.GetColumn(i), factor, leftOperation, rightFactor.GetRow(i), result.GetColumn(i));
            }
            else
            {
                for (int i = 0; i < rightColumnCount; i++)
                    MultiplyAndAddAsLeftFactorCore(Operations<T>.One, left.GetColumn(i), factor, leftOperation, rightFactor.GetColumn(i), result.GetColumn(i));
            }
            return result;
        }

        /// <summary>
        /// Multiplies a matrix with another matrix, preceded by and added to preexisting results,
        /// and assigns the results to a new or existing matrix.
        /// </summary>
        /// <param name="left">A <see cref="Matrix{T}"/> to which to add the product of
        /// <paramref name="leftFactor"/> and the current instance.</param>
        /// <param name="factor">A factor to multiply into the result.</param>
        /// <param name="leftFactor">The first factor in the product.</param>
        /// <param name="leftOperation">Indicates whether to use the transpose of
        /// <paramref name="leftFactor"/>.</param>
        /// <param name="rightOperation">Indicates whether to use the transpose of
        /// the current instance.</param>
        /// <param name="result">The <see cref="T:Matrix{T}"/> that receives the result,
        /// or <c>null</c> to use a new matrix.</param>
        /// <returns>The altered matrix.</returns>
        /// <exception cref="ArgumentException"><paramref name="result"/> has an inappropriate
        /// size for the product.</exception>
        public virtual Matrix<T> MultiplyAndAddAsRightFactorCore(
            Matrix<T> left, T factor, Matrix<T> leftFactor, TransposeOperation leftOperation,
            TransposeOperation rightOperation, Matrix<T> result)
        {
            int rowCount = left.RowCount;
            int rightColumnCount = left.ColumnCount;

            // If no result matrix is specified, create a new matrix from the sizes.
            if (object.ReferenceEquals(result, null))
                result = Matrix<T>.Create(rowCount, rightColumnCount);
            else
                left.CheckSameDimensions("left", result, "result");

            // Determine the indices for the result.
            var rowIndex = result.RowIndex ?? left.RowIndex ??
                (rightOperation.IsTransposed() ? RowIndex : ColumnIndex);
            var columnIndex = result.ColumnIndex ?? left.ColumnIndex ??
                (leftOperation.IsTransposed() ? leftFactor.ColumnIndex : leftFactor.RowIndex);
            result.metaData = result.metaData.ReplaceIndices(rowIndex, columnIndex);

            // Use element-wise linear combinations for the method.
            rightOperation = rightOperation.Opposite();
            leftOperation = leftOperation.Opposite();
            if (rightOperation.IsTransposed())
            {
                for (int i = 0; i < rightColumnCount; i++)
                    MultiplyAndAddAsLeftFactorCore(Operations<T>.One, left.GetRow(i), factor, rightOperation, leftFactor.GetRow(i), result.GetColumn(i));
            }
            else
            {
                for (int i = 0; i < rightColumnCount; i++)
                    MultiplyAndAddAsLeftFactorCore(Operations<T>.One, left.GetRow(i), factor, rightOperation, leftFactor.GetColumn(i), result.GetColumn(i));
            }
            return result;
        }

        #endregion

        /// <summary>
        /// Calculates the determinant of this matrix.
        /// </summary>
        /// <returns>The determinant of this matrix.</returns>
        public override T GetDeterminant()
        {
            // A determinant exists only for square matrices, so this check runs before any
            // factorization work.
            CheckSquare();
            LUDecomposition<T> solver = GetLUDecomposition();
            return solver.GetDeterminant();
        }

        /// <summary>
        /// Estimates the condition number of the matrix.
        /// </summary>
        /// <returns>The estimated condition number.</returns>
        public override T EstimateConditionNumber()
        {
            // The condition number is estimated from the LU factors rather than computed exactly.
            // GetConditionNumber gives the singular-value version.
            LUDecomposition<T> solver = GetLUDecomposition();
            return solver.EstimateConditionNumber();
        }

        /// <summary>
        /// Calculates the condition number of the matrix using
        /// the singular value decomposition.
        /// </summary>
        /// <returns>The condition number.</returns>
        public virtual T GetConditionNumber()
        {
            // Only the singular values are requested, with no singular vectors, which is all that
            // a condition number needs.
            return GetSingularValueDecomposition(SingularValueDecompositionFactors.SingularValues, false).EstimateConditionNumber();
        }

        /// <summary>
        /// Gets the vector of singular values.
        /// </summary>
        /// <returns>A <see cref="DenseVector{T}"/> containing the singular values.</returns>
        /// <remarks>When many singular values or singular vectors are needed,
        /// it is more efficient to call the <see cref="GetSingularValueDecomposition()"/> method.</remarks>
        public virtual DenseVector<T> GetSingularValues()
        {
            // As above, only the singular values are computed. They are then copied into a dense
            // vector.
            return GetSingularValueDecomposition(SingularValueDecompositionFactors.SingularValues, false).SingularValues.ToDenseVector();
        }

        /// <summary>
        /// Indicates whether the matrix is singular.
        /// </summary>
        /// <returns>A <see cref="Boolean"/> value indicating whether the matrix is singular.</returns>
        public override bool IsSingular()
        {
            LUDecomposition<T> solver = GetLUDecomposition();
            return solver.IsSingular();
        }

        /// <summary>
        /// Calculates the inverse of the matrix.
        /// </summary>
        /// <param name="overwrite">A <see cref="Boolean"/> value that specifies whether to reuse
        /// the data storage of the current instance.</param>
        /// <returns>A <see cref="Matrix{T}"/> containing the inverse of the current instance.</returns>
        public override Matrix<T> GetInverse(bool overwrite)
        {
            // Only square matrices have an inverse, so this check comes first.
            CheckSquare();
            LUDecomposition<T> solver = GetLUDecomposition(overwrite);
            // Passing true lets the decomposition reuse its own factor storage for the inverse.
            return solver.GetInverse(true);
        }

        /// <summary>
        /// Gets a LU decomposition for the current matrix.
        /// </summary>
        /// <returns>A <see cref="LUDecomposition{T}"/> for the matrix.</returns>
        public LUDecomposition<T> GetLUDecomposition()
        {
            return GetLUDecomposition(false);
        }

        /// <summary>
        /// Generates the LU factors, and also returns information such as the
        /// row permutations.
        /// </summary>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>A <see cref="LUDecomposition{T}"/> for the matrix.</returns>
        public virtual LUDecomposition<T> GetLUDecomposition(bool overwriteMatrix)
        {
            // The factorization runs on a dense copy. Passing true lets that copy be overwritten,
            // and since the copy belongs to this call, the current matrix stays unchanged.
            return ToDenseMatrix().GetLUDecomposition(true);
        }

        /// <summary>
        /// Gets a Cholesky decomposition for the current matrix.
        /// </summary>
        /// <returns>A <see cref="CholeskyDecomposition{T}"/> for the matrix.</returns>
        public CholeskyDecomposition<T> GetCholeskyDecomposition()
        {
            return GetCholeskyDecomposition(false);
        }

        /// <summary>
        /// Gets the decomposition of a positive-definite symmetric or Hermitian matrix.
        /// </summary>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>The Cholesky decomposition of the matrix.</returns>
        public virtual CholeskyDecomposition<T> GetCholeskyDecomposition(bool overwriteMatrix)
        {
            // A Cholesky factorization applies only to symmetric matrices, so any other matrix is
            // rejected with InvalidOperationException before a dense copy is made.
            if (!IsSymmetrical)
                throw new InvalidOperationException();

            // The dense copy is private to this call, so it may be overwritten.
            return ToDenseMatrix().GetCholeskyDecomposition(true);
        }

        /// <summary>
        /// Gets an LDL factorization decomposition for the symmetric indefinite 
        /// or Hermitian matrix.
        /// </summary>
        /// <returns>A <see cref="IndefiniteDecomposition{T}"/> for the matrix.</returns>
        public IndefiniteDecomposition<T> GetSymmetricIndefiniteDecomposition()
        {
            return GetSymmetricIndefiniteDecomposition(false);
        }

        /// <summary>
        /// Gets an LDL factorization decomposition for the symmetric indefinite 
        /// or Hermitian matrix.
        /// </summary>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>The LDL factorization decomposition of the matrix.</returns>
        public virtual IndefiniteDecomposition<T> GetSymmetricIndefiniteDecomposition(bool overwriteMatrix)
        {
            // The symmetric indefinite factorization likewise requires a symmetric matrix.
            if (!IsSymmetrical)
                throw new InvalidOperationException();

            return ToDenseMatrix().GetSymmetricIndefiniteDecomposition(true);
        }

        /// <summary>
        /// Gets an LDL factorization decomposition for the symmetric indefinite 
        /// or Hermitian matrix.
        /// </summary>
        /// <returns>A <see cref="IndefiniteDecomposition{T}"/> for the matrix.</returns>
        public IndefiniteDecomposition<T> GetHermitianIndefiniteDecomposition()
        {
            return GetHermitianIndefiniteDecomposition(false);
        }

        /// <summary>
        /// Gets an LDL factorization decomposition for the symmetric indefinite 
        /// or Hermitian matrix.
        /// </summary>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>The LDL factorization decomposition of the matrix.</returns>
        public virtual IndefiniteDecomposition<T> GetHermitianIndefiniteDecomposition(bool overwriteMatrix)
        {
            // The Hermitian variant requires IsHermitian rather than IsSymmetrical.
            if (!IsHermitian)
                throw new InvalidOperationException();

            return ToDenseMatrix().GetHermitianIndefiniteDecomposition(true);
        }

        /// <summary>
        /// Computes a QR decomposition.
        /// </summary>
        /// <returns>A <see cref="QRDecomposition{T}"/> for the matrix.</returns>
        /// <remarks>The orthogonal matrix <i>Q</i> is of size <i>m</i> × <i>m</i> —
        /// a square matrix with the same number of rows as the original matrix —
        /// and the matrix <i>R</i> is of size <i>m</i> × <i>n</i>.
        /// Note that the matrix <i>R</i> might have rank-deficiency, and
        /// hence the product of the factors may not always reproduce the decomposed matrix.</remarks>
        public QRDecomposition<T> GetQRDecomposition()
        {
            return GetQRDecomposition(false);
        }

        /// <summary>
        /// Computes a QR decomposition.
        /// </summary>
        /// <returns>A <see cref="QRDecomposition{T}"/> for the matrix.</returns>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <remarks>The orthogonal matrix <i>Q</i> is of size <i>m</i> × <i>m</i>,
        /// a square matrix with the same number of rows as the original matrix;
        /// and the matrix <i>R</i> is of size <i>m</i> × <i>n</i>.
        /// Note that the matrix <i>R</i> might have rank-deficiency, and
        /// hence the product of the factors may not always reproduce the decomposed matrix.</remarks>
        public virtual QRDecomposition<T> GetQRDecomposition(bool overwriteMatrix)
        {
            // The QR factors are computed on a dense copy that the call may overwrite.
            return ToDenseMatrix().GetQRDecomposition(true);
        }

        /// <summary>
        /// Computes a singular value decomposition.
        /// </summary>
        /// <returns>A <see cref="SingularValueDecomposition{T}"/> for the matrix.</returns>
        public SingularValueDecomposition<T> GetSingularValueDecomposition()
        {
            return GetSingularValueDecomposition(SingularValueDecompositionFactors.All, false);
        }

        /// <summary>
        /// Computes the specified factors of a singular value decomposition.
        /// </summary>
        /// <param name="requestedFactors">One or more bit-flagged values that indicate which factors of the
        /// decomposition to compute.</param>
        /// <returns>A <see cref="SingularValueDecomposition{T}"/> for the matrix, containing the
        /// specified factors.</returns>
        public virtual SingularValueDecomposition<T> GetSingularValueDecomposition(SingularValueDecompositionFactors requestedFactors)
        {
            return GetSingularValueDecomposition(requestedFactors, false);
        }

        /// <summary>
        /// Computes the specified factors of a singular value decomposition.
        /// </summary>
        /// <param name="requestedFactors">One or more bit-flagged values that indicate which factors of the
        /// decomposition to compute.</param>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>A <see cref="SingularValueDecomposition{T}"/> for the matrix, containing the
        /// specified factors.</returns>
        public virtual SingularValueDecomposition<T> GetSingularValueDecomposition(SingularValueDecompositionFactors requestedFactors, bool overwriteMatrix)
        {
            // The singular value decomposition runs on a dense copy, and only the requested
            // factors are computed.
            return ToDenseMatrix().GetSingularValueDecomposition(requestedFactors, true);
        }

        /// <summary>
        /// Computes an eigenvalue decomposition.
        /// </summary>
        /// <returns>A <see cref="EigenvalueDecomposition{T}"/> of the current matrix.</returns>
        public EigenvalueDecomposition<T> GetEigenvalueDecomposition()
        {
            return GetEigenvalueDecomposition(false);
        }

        /// <summary>
        /// Computes an eigenvalue decomposition.
        /// </summary>
        /// <param name="overwriteMatrix">A <see cref="Boolean"/> value that indicates whether
        /// to reuse the data storage of this instance to store the data of
        /// the factor matrices.</param>
        /// <returns>A <see cref="EigenvalueDecomposition{T}"/> of the current matrix.</returns>
        public virtual EigenvalueDecomposition<T> GetEigenvalueDecomposition(bool overwriteMatrix)
        {
            // Unlike the other decompositions, the caller's overwriteMatrix flag is passed through
            // to the dense matrix here.
            return ToDenseMatrix().GetEigenvalueDecomposition(overwriteMatrix);
        }

        /// <summary>
        /// Computes the Moore-Penrose pseudo-inverse.
        /// </summary>
        /// <returns>The pseudo-inverse of the matrix.</returns>
        public virtual Matrix<T> GetPseudoInverse()
        {
            // The full decomposition is computed, because the pseudo-inverse needs both the
            // singular vectors and the singular values.
            SingularValueDecomposition<T> decomposition = GetSingularValueDecomposition();
            return decomposition.GetPseudoInverse();
        }

        /// <summary>
        /// Solves a system of linear equations and assigns the result to a new or existing vector.
        /// </summary>
        /// <param name="operation">The operation to apply to the matrix.</param>
        /// <param name="rightHandSide">The right-hand side vector.</param>
        /// <param name="result">The <see cref="Vector{T}"/> that receives the solution, or <c>null</c>
        /// to receive the result in a newly created vector.</param>
        /// <returns>The <see cref="Vector{T}"/> <paramref name="result"/>, containing the solution vector.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="rightHandSide"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> does not have the required number of elements, or it has
        /// a different structure or is dense whereas the constructed vector would become sparse with
        /// the given nonzero elements.
        /// </exception>
        public override Vector<T> SolveInto(TransposeOperation operation,
            Vector<T> rightHandSide, Vector<T> result)
        {
            // Solver choice: a nonsymmetric matrix uses LU. A symmetric matrix tries Cholesky
            // first and falls back to the indefinite LDL factorization when Cholesky fails, for
            // example when the matrix is not positive definite.
            if (!IsSymmetrical)
                return GetLUDecomposition().SolveInto(operation, rightHandSide, result);

            var choleskyDecomposition = GetCholeskyDecomposition();
            // TryDecompose reports failure instead of throwing, which is what makes the fallback
            // below possible.
            if (choleskyDecomposition.TryDecompose())
                return choleskyDecomposition.SolveInto(operation, rightHandSide, result);
            else
                return GetSymmetricIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
        }

        /// <summary>
        /// Solves a system of linear equations and assigns the result to a new or existing matrix.
        /// </summary>
        /// <param name="operation">The operation to apply to the matrix.</param>
        /// <param name="rightHandSide">The right-hand side matrix.</param>
        /// <param name="result">The <see cref="Matrix{T}"/> that receives the solution, or <c>null</c>
        /// to receive the result in a newly created matrix.</param>
        /// <returns>The <see cref="Matrix{T}"/> <paramref name="result"/>, containing the solution matrix.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="rightHandSide"/> is <c>null</c>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="result"/> does not have the required number of rows, or it has
        /// a different structure or is dense whereas the constructed matrix would become sparse with
        /// the given nonzero elements.
        /// </exception>
        public override Matrix<T> SolveInto(TransposeOperation operation, Matrix<T> rightHandSide, Matrix<T> result)
        {
            // This uses the same solver choice as the vector overload: LU when not symmetric,
            // otherwise Cholesky with an indefinite fallback.
            if (!IsSymmetrical)
                return GetLUDecomposition().SolveInto(operation, rightHandSide, result);

            var choleskyDecomposition = GetCholeskyDecomposition();
            if (choleskyDecomposition.TryDecompose())
                return choleskyDecomposition.SolveInto(operation, rightHandSide, result);
            else
                return GetSymmetricIndefiniteDecomposition().SolveInto(operation, rightHandSide, result);
        }
    }
}
