using System;
using System.Runtime.Serialization;
using Extreme.Mathematics;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// Represents a diagonal matrix.
    /// </summary>
    /// <threadsafety instance="false"/>
    /// <remarks>
    /// <para>
    /// <see cref="DiagonalMatrix"/> is a matrix in which all entries outside the main diagonal are zero.
    /// </para>
    /// <para>
    /// The main diagonal of a diagonal matrix with a <see cref="DiagonalIndex"/> of zero consists of entries <m>a_{ii}</m>
    /// for all <m>0 \leq i &lt; n</m>, where <m>n</m> is the dimension of the main diagonal.
    /// </para>
    /// </remarks>
    [Serializable]
    public class DiagonalMatrix : Matrix, ISerializable
    {
        #region Private fields
        /// <summary>
        /// The Vector constructors keep the passed vector itself, so writes through this matrix and
        /// through that vector are visible to each other.
        /// </summary>
        Vector diagonal;
        int index;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <strong>DiagonalMatrix</strong> class.
        /// </summary>
        /// <param name="rowCount">The number of main diagonal elements.</param>
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Constructor[@name="RowCount"]/*' />
        [Obsolete("Use the corresponding Matrix.CreateDiagonal() method instead.")]
        public DiagonalMatrix(int rowCount)
            : base(rowCount, rowCount)
        {
            // One diagonal entry per row, for a square matrix.
            diagonal = Vector.Create(rowCount);
        }

        /// <summary>
        /// Initializes a new instance of the <strong>DiagonalMatrix</strong> class.
        /// </summary>
        /// <param name="values">An array containing the values on the diagonal.</param>
        /// <remarks>
        /// <para>
        /// The length of the array <paramref name="values"/> determines both the number of rows and columns.
        /// </para>
        /// </remarks>
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Constructor[@name="Values"]/*' />
        [Obsolete("Use the corresponding Matrix.CreateDiagonal() method instead.")]
        public DiagonalMatrix(double[] values)
            : base(Vector.GetLength((Array)values), Vector.GetLength((Array)values))
        {
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");

            diagonal = Vector.Create(values);
        }

        /// <summary>
        /// Initializes a new instance of the <strong>DiagonalMatrix</strong> class.
        /// </summary>
        /// <param name="values">An array containing the values on the diagonal.</param>
        /// <remarks>
        /// <para>
        /// The length of the array <paramref name="values"/> determines both the number of rows and columns.
        /// </para>
        /// </remarks>
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Constructor[@name="Values"]/*' />
        public DiagonalMatrix(Vector values)
            : base(Vector.GetLength(values), Vector.GetLength(values))
        {
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("values");

            diagonal = values;
        }

        /// <summary>
        /// Initializes a new instance of the <strong>DiagonalMatrix</strong> class.
        /// </summary>
        /// <param name="rowCount">The number of rows.</param>
        /// <param name="columnCount">The number of columns.</param>
        /// <param name="values">An array containing the values on the diagonal.</param>
        /// <remarks>
        /// <para>
        /// The length of the array <paramref name="values"/> determines both the number of rows and columns.
        /// </para>
        /// </remarks>
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Constructor[@name="RowCountColumnCountValues"]/*' />
        public DiagonalMatrix(int rowCount, int columnCount, Vector values)
            : base(rowCount, columnCount)
        {
            this.diagonal = values;
        }

        /// <summary>
        /// Initializes a new instance of the <strong>DiagonalMatrix</strong> class with the specified serialized data.
        /// </summary>
        /// <param name="info"> The <see cref="SerializationInfo"/> populated with the data.</param>
        /// <param name="context"> The source for this deserialization.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="info"/> is <see langword="null"/>.
        /// </exception>
        DiagonalMatrix(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.diagonal = Vector.Create((double[])info.GetValue("values", typeof(double[])));
        }
        #endregion

        #region Static methods

        /// <summary>
        /// Constructs a square identity matrix.
        /// </summary>
        /// <param name="dimension">The number of rows and columns.</param>
        /// <returns>An iddentity matrix.</returns>
        public static DiagonalMatrix CreateIdentity(int dimension)
        {
            return new DiagonalMatrix(Vector.CreateConstant(dimension, 1));
        }
        #endregion

        #region Public Properties
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Property[@name="DiagonalIndex"]/*' />
        public int DiagonalIndex
        {
            get { return this.index; }
        }
        #endregion

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetValue"]/*' />
        /// <inheritdoc/>
        public override double GetValue(int row, int column)
        {
            // An element lies on the stored diagonal only when column - row equals index. With
            // index 2, element (1,3) maps to diagonal[1].
            if (row + index != column)
                return 0.0;

            if (index >= 0)
                return diagonal.GetValue(column - index);
            else return diagonal.GetValue(row + index);
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="SetValue"]/*' />
        /// <inheritdoc/>
        public override void SetValue(double value, int row, int column)
        {
            // Entries off the stored diagonal are structural zeros and cannot be assigned.
            if (row + index != column)
                throw new ComponentReadOnlyException();

            if (index >= 0)
                diagonal.SetValue(value, column - index);
            else diagonal.SetValue(value, row + index);
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="AddProductToVector(Double,Vector<Double>,TransposeOperation,Double,DenseVector<Double>)"]/*' />
        /// <overloads>
        /// <summary>
        /// Adds the product of the matrix and a vector to a vector.
        /// </summary>
        /// </overloads>
        /// <param name="alpha">A scalar to multiply the product with.</param>
        /// <param name="vector">A vector.</param>
        /// <param name="trans">Specification whether the matrix is transposed.</param>
        /// <param name="beta">A scalar to multiply the result vector with.</param>
        /// <param name="resultVector">
        /// A dense vector of length <see cref="M:RowCount"/> that contains the initial values for the result
        /// of the product.
        /// </param>
        /// <returns>
        /// A dense vector of length <see cref="M:RowCount"/> containing the element sum of <paramref name="resultVector"/>
        /// and the product of the matrix and <paramref name="vector"/>.
        /// </returns>
        public override DenseVector AddProductToVector(double alpha, Vector vector, TransposeOperation trans,
            double beta, DenseVector resultVector)
        {
            ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
            if (object.ReferenceEquals(resultVector, null))
                resultVector = Vector.Create(trans.IsTransposed() ? ColumnCount : RowCount);

            // When beta is zero the result is cleared instead of multiplied, so NaN or infinity
            // already in resultVector does not carry over.
            if (beta == 0)
                resultVector.SetToZero();
            else if (beta != 1)
                resultVector.MultiplyInPlace(beta);

            // With alpha zero only the scaling by beta applies.
            if (alpha == 0)
                return resultVector;

            // On the main diagonal the product is elementwise, y_i += alpha * d_i * x_i; other
            // offsets use the general routine.
            if (index == 0)
            {
                for (int i = 0; i < Math.Min(RowCount, ColumnCount); i++)
                {
                    resultVector.SetValue(resultVector.GetValue(i) + alpha * diagonal.GetValue(i) * vector.GetValue(i), i);
                }

                return resultVector;
            }
            else return base.AddProductToVector(alpha, vector, trans, beta, resultVector);
        }

        /// <summary>
        /// Returns the product of a diagonal matrix an another matrix.
        /// </summary>
        /// <param name="diagonalMatrix">A diagonal matrix.</param>
        /// <param name="matrix">Any matrix.</param>
        /// <returns>The matrix product of <paramref name="diagonalMatrix"/> and <paramref name="matrix"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="diagonalMatrix"/> or <paramref name="matrix"/> is <see langword="null"/>.
        /// </exception>
        public static Matrix operator *(DiagonalMatrix diagonalMatrix, Matrix matrix)
        {
            if (object.ReferenceEquals(diagonalMatrix, null))
                throw new ArgumentNullException("diagonalMatrix");
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            // Clone followed by CloneData gives a result with its own storage, so scaling rows
            // does not write into the argument.
            var result = matrix.Clone();
            result.CloneData();

            for (int i = 0; i < matrix.RowCount; i++)
            {
                // Row i of the product is row i of the matrix times d_i.
                result.GetRow(i).MultiplyInPlace(diagonalMatrix.diagonal[i]);
            }

            return result;
        }

        /// <summary>
        /// Returns the product of a diagonal matrix an another matrix.
        /// </summary>
        /// <param name="matrix">Any matrix.</param>
        /// <param name="diagonalMatrix">A diagonal matrix.</param>
        /// <returns>The matrix product of <paramref name="matrix"/> and <paramref name="diagonalMatrix"/>.</returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="diagonalMatrix"/> or <paramref name="matrix"/> is <see langword="null"/>.
        /// </exception>
        public static Matrix operator *(DenseMatrix matrix, DiagonalMatrix diagonalMatrix)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            ThrowHelper.CheckProductDimensions(matrix, TransposeOperation.None, diagonalMatrix, TransposeOperation.None);

            // A private copy is made so the column scaling does not touch the argument.
            var result = matrix.Clone();
            result.CloneData();

            for (int i = 0; i < matrix.ColumnCount; i++)
            {
                // Column i of the product is column i of the matrix times d_i.
                Vector column = result.GetColumn(i).MultiplyInPlace(diagonalMatrix.diagonal[i]);
            }

            return result;
        }

        public override LUDecomposition GetLUDecomposition(bool overwriteMatrix)
        {
            int k = Math.Min(RowCount, ColumnCount);
            // A = L * U with L a unit diagonal of size RowCount by min(m,n) and U the matrix
            // itself, so no elimination is needed.
            Matrix l = new DiagonalMatrix(RowCount, k, Vector.CreateConstant(k, 1));
            // When overwriting, U is this same instance and shares its storage.
            Matrix u = overwriteMatrix ? this : Clone();
            return LUDecomposition.Create(this, overwriteMatrix, null, l, u, null);
        }

        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            if (RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);

            // Singularity is checked before dividing, so a zero entry raises
            // MatrixSingularException instead of producing infinities.
            if (IsSingular())
                throw new MatrixSingularException();

            DenseVector result = rightHandSide;
            if (!overwrite)
                result = (DenseVector)rightHandSide.Clone();

            // x_i = b_i / d_i. With d = (2, 4) and b = (6, 8), x = (3, 2).
            var division = result.ElementwiseDivideInPlace(diagonal);

            return result;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            if (object.ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();
            if (RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

            if (IsSingular())
                throw new MatrixSingularException();

            DenseMatrix result = rightHandSide;
            if (!overwrite)
                result = rightHandSide.ToDenseMatrix();

            // Row i of the right-hand side is divided by d_i.
            var division = result.UnscaleRows(diagonal);

            return result;
        }

        /// <summary>
        /// A square diagonal matrix equals its transpose, so the ordinary solve applies.
        /// </summary>
        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            return Solve(rightHandSide, overwrite);
        }

        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            return Solve(rightHandSide, overwrite);
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetDeterminant"]/*' />
        /// <inheritdoc/>
        /// <completionlist cref="P:Extreme.Mathematics.LinearAlgebra.DiagonalMatrix.Diagonal">
        /// <para>
        /// <inherit cref="M:Extreme.Mathematics.LinearAlgebra.Matrix.GetDeterminant"/>
        /// </para>
        /// </completionlist>
        public override double GetDeterminant()
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();

            // A nonzero offset on a square matrix leaves a zero row, so the determinant is zero.
            if (index != 0)
                return 0;

            // The determinant of a diagonal matrix is the product of its diagonal entries.
            return diagonal.Product();
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="IsSingular"]/*' />
        /// <inheritdoc />
        /// <remarks>
        /// <para>
        /// <inherit cref="M:Extreme.Mathematics.LinearAlgebra.Matrix.IsSingular"/>
        /// </para>
        /// </remarks>
        public override bool IsSingular()
        {
            // A square matrix with an offset diagonal has a zero row.
            if (this.index != 0)
                return true;

            // Exact test with no tolerance: only an entry that is exactly zero makes the matrix
            // singular.
            return diagonal.AbsoluteMin() == 0;
        }

        public override bool IsSparse
        {
            get { return true; }
        }

        public override double EstimateConditionNumber()
        {
            return GetConditionNumber();
        }

        public override double GetConditionNumber()
        {
            // The ratio is max|d_i| / min|d_i|; d = (2, -8, 0.5) gives 8 / 0.5 = 16. A zero entry
            // yields infinity, and at least one element is required.
            double max = Math.Abs(diagonal[0]);
            double min = max;
            for (int i = 1; i < diagonal.Length; i++)
            {
                if (Math.Abs(diagonal[i]) > max)
                    max = Math.Abs(diagonal[i]);
                else if (Math.Abs(diagonal[i]) < min)
                    min = Math.Abs(diagonal[i]);
            }
            return max / min;
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetInverse"]/*' />
        /// <inheritdoc/>
        /// <completionlist cref="P:Extreme.Mathematics.LinearAlgebra.DiagonalMatrix.Diagonal">
        /// <para>
        /// <inherit cref="M:Extreme.Mathematics.LinearAlgebra.Matrix.GetInverse(Boolean)"/>
        /// </para>
        /// </completionlist>
        public override Matrix GetInverse(bool overwrite)
        {
            if (RowCount != ColumnCount)
                throw new MatrixNotSquareException();

            if (IsSingular())
                throw new MatrixSingularException();

            if (overwrite)
            {
                for (int i = 0; i < RowCount; i++)
                {
                    // Entries are replaced in place, which also affects any vector shared with
                    // this matrix.
                    diagonal[i] = 1 / diagonal[i];
                }
                return this;
            }
            else
            {
                double[] target = new double[diagonal.Length];
                for (int i = 0; i < RowCount; i++)
                {
                    target[i] = 1 / diagonal[i];
                }
                return CreateDiagonal((Vector)target);
            }
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetColumn"]/*' />
        /// <inheritdoc />
        public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
        {
            var dense = diagonal as DenseVector;
            if (object.ReferenceEquals(dense, null))
                return base.GetColumn(column, startRow, endRow, rowStride, intent);

            if (column < 0 || column >= ColumnCount)
                throw new ArgumentOutOfRangeException("column");

            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");

            int n;
            // For a unit stride the count includes both ends, e.g. rows 2 through 5 give 4
            // elements.
            if (rowStride == 1)
                n = 1 + Math.Abs(endRow - startRow);
            else
            {
                // For other strides endRow is moved onto the last row reached. Start 1, end 8,
                // stride 3: n = 7 / 3 = 2, endRow = 1 + 2 * 3 = 7, and then n = 3, covering rows
                // 1, 4 and 7.
                n = Math.Abs(endRow - startRow) / rowStride;
                endRow = startRow + n++ * rowStride;
            }

            // If the diagonal element of this column lies outside the selected rows, the result is
            // all zeros.
            if (endRow < column || startRow > column)
                return new ConstantVector(n, 0);
            else if (rowStride == 1)
                return new BandVector(n, column - index - startRow, column - index - startRow,
                     dense.StorageArray, column - index, 1, true);
            else
            {
                // k is the step count at which the stride would reach the diagonal row, and it
                // counts only if it lands there exactly.
                int k = (column - startRow) / rowStride;
                bool onStride = column - startRow - rowStride * k == 0;
                if (!onStride)
                    return new ConstantVector(n, 0);
                else return new BandVector(n, k, k, dense.StorageArray, column, 1, true);
            }
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetRow"]/*' />
        /// <inheritdoc />
        public override Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
        {
            var dense = diagonal as DenseVector;
            if (object.ReferenceEquals(dense, null))
                return base.GetRow(row, startColumn, endColumn, columnStride, intent);

            if (row < 0 || row >= RowCount)
                throw new ArgumentOutOfRangeException("row");

            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            int n;
            if (columnStride == 1)
                n = 1 + Math.Abs(endColumn - startColumn);
            else
            {
                n = Math.Abs(endColumn - startColumn) / columnStride;
                endColumn = startColumn + n++ * columnStride;
            }

            // If the diagonal element of this row lies outside the selected columns, the result is
            // all zeros.
            if (endColumn < row + index || startColumn > row + index)
                return new ConstantVector(n, 0);
            else if (columnStride == 1)
                return new BandVector(n, row + index - startColumn, row + index - startColumn,
                     dense.StorageArray, row + index, 1, true);
            else
            {
                // k is the step count at which the stride would reach the diagonal column, and it
                // counts only if it lands there exactly.
                int k = (row + index - startColumn) / columnStride;
                bool onStride = row + index - startColumn - columnStride * k == 0;
                if (!onStride)
                    return new ConstantVector(n, 0);
                else return new BandVector(n, k, k, dense.StorageArray, row, 1, true);
            }
        }


        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="Clone"]/*' />
        /// <inheritdoc/>
        /// <completionlist cref="T:Extreme.Mathematics.LinearAlgebra.DiagonalMatrix"/>
        public override void CloneData()
        {
            // After this call the diagonal no longer shares storage with any other matrix or
            // vector.
            this.diagonal = (DenseVector)diagonal.Clone();
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="GetDiagonal"]/*' />
        public override Vector GetDiagonal(int index, Intent intent)
        {
            // Every other diagonal is a zero constant whose length follows the shape; on a 4 by 4
            // matrix, index -1 has 3 elements.
            if (index == this.index)
                return diagonal;
            else if (index < 0)
                return new ConstantVector(Math.Min(this.RowCount + index, this.ColumnCount), 0);
            else return new ConstantVector(Math.Min(this.RowCount, this.ColumnCount - index), 0);
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="ToArray"]/*' />
        /// <inheritdoc/>
        public override double[] ToArray(MatrixElementOrder elementOrder)
        {
            // Element (r, c) is at r + RowCount * c column by column, and at c + ColumnCount * r row by row.
            var array = new double[RowCount * ColumnCount];
            if (index >= 0)
            {
                for (int i = 0; i < Math.Min(RowCount, ColumnCount - index); i++)
                {
                    array[elementOrder == MatrixElementOrder.RowMajor ? ColumnCount * i + i + index : RowCount * (i + index) + i] = diagonal.GetValue(i);
                }
            }
            else
            {
                for (int i = 0; i < Math.Min(RowCount, ColumnCount - i); i++)
                {
                    array[elementOrder == MatrixElementOrder.RowMajor ? ColumnCount * (i - index) + i : -index + RowCount * i + i] = diagonal.GetValue(i);
                }
            }
            return array;
        }

        public override Matrix Multiply(double factor)
        {
            // Scales in place and returns this instance rather than a new matrix.
            diagonal.MultiplyInPlace(factor);
            return this;
        }

        public override Matrix Multiply(MatrixOperationSide side, TransposeOperation transposeA,
            TransposeOperation transposeB, Matrix matrix)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");

            ThrowHelper.CheckProductDimensions(this, transposeA, matrix, transposeB);

            var m = matrix;
            if (transposeB == TransposeOperation.Transpose ||
                transposeB == TransposeOperation.ConjugateTranspose)
                m = matrix.Transpose();

            // The product is built on a copy, so the argument matrix is not modified.
            Matrix result = m.Clone();

            if (side == MatrixOperationSide.Left)
                return result.ScaleRows(diagonal);
            else return result.ScaleColumns(diagonal);
        }

        public override int Rank(double tolerance)
        {
            // A negative tolerance selects the default: roundoff * max(m,n) * max|d_i|. A 3 by 3
            // matrix with largest entry 10 gives about 6.66e-15.
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * Math.Max(RowCount, ColumnCount) * diagonal.AbsoluteMax();

            int rank = 0;
            for (int i = 0; i < diagonal.Length; i++)
            {
                // Rank is the number of entries whose magnitude exceeds the tolerance.
                if (Math.Abs(diagonal[i]) > tolerance)
                    rank++;
            }
            return rank;
        }

        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="Transpose"]/*' />
        public override Matrix Transpose()
        {
            // A square matrix with a main diagonal is its own transpose, so the same instance is
            // returned; otherwise the new matrix shares this diagonal vector.
            if (index == 0 && RowCount == ColumnCount)
                return this;
            else return new DiagonalMatrix(ColumnCount, RowCount, diagonal);
        }

        #region Matrix properties
        /// <include file='Inc/DiagonalMatrix.xml' path='DiagonalMatrix/Method[@name="IsWritableElement"]/*' />
        /// <inheritdoc/>
        public override bool IsElementWritable(int row, int column)
        {
            // Only positions on the stored diagonal can be writable, and then only if the vector
            // allows it.
            if (row + index != column)
                return false;

            if (index >= 0)
                return diagonal.IsElementWritable(column - index);
            else return diagonal.IsElementWritable(row + index);
        }
        #endregion

        #region Matrix partitioning
        public override Matrix GetSubmatrix(int startRow, int endRow, int rowStride,
            int startColumn, int endColumn, int columnStride,
            TransposeOperation transposeOperation)
        {
            // All bounds are validated here before the general implementation runs.
            if (startRow < 0 || startRow >= RowCount)
                throw new ArgumentOutOfRangeException("startRow");
            if (endRow < 0 || endRow >= RowCount)
                throw new ArgumentOutOfRangeException("endRow");
            if (startColumn < 0 || startColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("startColumn");
            if (endColumn < 0 || endColumn >= ColumnCount)
                throw new ArgumentOutOfRangeException("endColumn");

            return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride,
                transposeOperation);
        }
        #endregion

        #region Serialization
        /// <summary>
        /// Populates a <see cref="SerializationInfo"/> with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info"> The <see cref="SerializationInfo"/> to populate with data.</param>
        /// <param name="context"> The destination for this serialization.</param>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="info"/> is <see langword="null"/>.
        /// </exception>
        [System.Security.Permissions.SecurityPermissionAttribute(
            System.Security.Permissions.SecurityAction.LinkDemand,
            SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info,
            StreamingContext context)
        {
            if (object.ReferenceEquals(info, null))
                throw new ArgumentNullException("info");

            // Base data goes in first; the values are then stored as a plain array, which is the
            // form the deserialization constructor reads.
            base.GetObjectData(info, context);

            double[] values = diagonal.ToArray();
            info.AddValue("index", this.index);
            info.AddValue("values", values, values.GetType());
        }
        #endregion
    }
}
