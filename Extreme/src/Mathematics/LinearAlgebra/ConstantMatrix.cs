#region Using directives

using System;

using Extreme.Mathematics;

#endregion

namespace Extreme.Mathematics.LinearAlgebra
{
	/// <summary>
	/// Represents a matrix for which all elements are equal to a constant value.
	/// </summary>
	[Serializable]
	public class ConstantMatrix : Matrix
	{
		/// <summary>
		/// This is the only element storage. It is set by the constructor and changed afterward
		/// only by GetInverse when overwrite is true.
		/// </summary>
		double value;

		/// <summary>
		/// Initializes a new instance of the <see cref="ConstantMatrix"/> class.
		/// </summary>
		/// <param name="rowCount">Number of rows.</param>
		/// <param name="columnCount">Number of columns.</param>
		/// <param name="value">The value.</param>
		public ConstantMatrix(int rowCount, int columnCount, double value) 
			: base(rowCount, columnCount)
		{
			this.value = value;
		}

		/// <summary>
		/// Gets the value of the matrix element at the specified position.
		/// </summary>
		/// <param name="row">Zero-based row index.</param>
		/// <param name="column">Zero-based column index.</param>
		/// <returns>Value of the matrix element.</returns>
		public override double GetValue(int row, int column)
		{
			// The indexes are not checked here. Every position returns the same stored value.
			return value;
		}

		/// <summary>
		/// Sets the value of an element with the specified position in the matrix.
		/// </summary>
		/// <param name="value">New element value.</param>
		/// <param name="row">Zero-based index of the element's row.</param>
		/// <param name="column">Zero-based index of the element's column.</param>
		/// <remarks>Performing this method on an instance of this class will result
		/// in a <see cref="ComponentReadOnlyException"/> being thrown.</remarks>
		public override void SetValue(double value, int row, int column)
		{
			// Every element comes from a single shared value, so single elements cannot be set.
			throw new ComponentReadOnlyException();
		}

		/// <summary>
		/// Multiplies the specified vector with a constant factor, adds the current 
		/// vector and the product from the matrix-vector product and stores the result
		/// back in the current vector.
		/// </summary>
		/// <param name="alpha">The constant to multiply the vector and matrix-vector product
		/// with before adding in to the current vector.</param>
		/// <param name="vector">The vector to postmultiply the matrix with and multiply
		/// with the constant <paramref name="alpha"/>.</param>
		/// <param name="trans">The way the matrix is to be transposed.</param>
		/// <param name="beta">Factor to multiply the result vector values</param>
		/// <param name="resultVector">The vector to store the result in.</param>
		/// <remarks>
		/// <para>This operation can be performed with zero heap allocations. It 
		/// is appropriate for high-performance demanding applications.</para> 
		/// </remarks>
		/// <para>This method avoids unnecessary copying of the result vector by modifying
		/// the original vector. If copying is required, use the method
		/// <see cref="AddProductWithVector"/> instead.</para> 
		/// <para>This is multiplication of the form Ax + y</para>
		public override DenseVector AddProductToVector(double alpha,
			Vector vector, TransposeOperation trans, double beta, DenseVector resultVector)
		{
			ThrowHelper.CheckProductDimensions(this, vector, trans, resultVector);
			if (object.ReferenceEquals(resultVector, null))
				resultVector = Vector.Create(trans.IsTransposed() ? ColumnCount : RowCount);

			// Scale the y vector if beta is not 1
			if (beta == 0)
			{
				// With beta equal to zero the old contents are cleared rather than multiplied, so
				// values such as NaN or infinity already in the result vector do not carry into
				// the result.
				resultVector.SetToZero();
			}
			else if (beta != 1)
			{
				resultVector.MultiplyInPlace(beta);
			}

			// Use the fact that the Sum of a vector is the Dot product with a ConstantVector
			if (alpha == 0 || value == 0)
				return resultVector;
			
			// Each element of A times x is value times the sum of x, so every entry of y gains the
			// same amount. For example, value 2, alpha 3 and x = (1, 4) add 2 * 3 * 5 = 30 to
			// every entry. This holds for either transpose operation, which is why trans is used
			// only for the argument check.
			resultVector.AddInPlace(value * alpha * vector.Sum());

			return resultVector;
		}

		#region SolveWith

		/// <include file='XmlDoc/SolveWith.xml' path='Overloads[@name="DenseVector"]/*'/>
		public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
		{
			if (rightHandSide == null)
				throw new ArgumentNullException("rightHandSide");

			if (RowCount != ColumnCount)
				throw new MatrixNotSquareException();

			if (RowCount != rightHandSide.Length)
				throw new DimensionMismatchException(
					DimensionType.Length, "rightHandSide", DimensionType.Row);

			// The singularity check comes before the copy or the scaling, so a singular matrix
			// throws without the right-hand side being touched or cloned.
			if (IsSingular())
				throw new MatrixSingularException();

			DenseVector result;

			if (overwrite)
				result = rightHandSide;
			else
				result = (DenseVector)rightHandSide.Clone();

			// A nonsingular constant matrix here is 1x1, so solving reduces to dividing by the
			// single element.
			result.MultiplyInPlace(1 / value);

			return result;
		}

		/// <include file='XmlDoc/SolveWith.xml' path='Overloads[@name="DenseMatrix"]/*'/>
		public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
		{
			if (rightHandSide == null)
				throw new ArgumentNullException("rightHandSide");

			if (RowCount != ColumnCount)
				throw new MatrixNotSquareException();

			if (RowCount != rightHandSide.RowCount)
				throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);

			if (IsSingular())
				throw new MatrixSingularException();

			DenseMatrix result;

			if (overwrite)
				result = rightHandSide;
			else
				result = rightHandSide.ToDenseMatrix();

			Matrix tmp = result.Multiply(1 / value);

			return result;
		}

		/// <include file='XmlDoc/SolveWith.xml' path='Overloads[@name="DenseMatrix"]/*'/>
		public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
		{
			// Because this matrix is square and constant, it is equal to its transpose
			return Solve(rightHandSide, overwrite);
		}

		/// <include file='XmlDoc/SolveWith.xml' path='Overloads[@name="DenseVector"]/*'/>
		public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
		{
			return Solve(rightHandSide, overwrite);
		}

		#endregion		

		/// <summary>
		/// Gets the determinant of the decomposed matrix.
		/// </summary>
		/// <value>The determinant of the decomposed matrix.</value>
		public override double GetDeterminant()
		{
			if (RowCount != ColumnCount)
				throw new MatrixNotSquareException();

			// A square matrix larger than 1x1 has identical rows, so its determinant is zero. A
			// 1x1 matrix has its single element as the determinant.
			if (RowCount != 1)
				return 0;
			
			return value;
		}

		/// <summary>
		/// Determines whether this instance is singular.
		/// </summary>
		/// <returns>
		/// <c>true</c> if singular; otherwise, <c>false</c>.
		/// </returns>
		public override bool IsSingular()
		{
			if (value == 0)
				return true;

			// A constant matrix with more than one row and more than one column has identical rows
			// and is singular. A single row or column with a nonzero value is reported as
			// nonsingular.
			return (RowCount != 1) && (ColumnCount != 1);
		}

		/// <summary>
		/// Gets a value indicating whether the matrix is sparse.
		/// </summary>
		/// <value><c>true</c> if the matrix is sparse; otherwise, <c>false</c>.</value>
		public override bool IsSparse
		{
			get { return false; }
		}

		/// <summary>
		/// Gets a value indicating whether this instance can be reshaped.
		/// </summary>
		/// <value><c>true</c> if this instance can be reshaped; otherwise, <c>false</c>.</value>
		public override bool CanReshape
		{
			get { return true; }
		}


		/// <summary>
		/// Returns a vector that is defined by concatenating the columns of this matrix.
		/// </summary>
		/// <returns>A vector that is defined by concatenating the columns of this matrix.</returns>
		public override Vector ReshapeAsVector()
		{
			return Vector.CreateConstant(RowCount * ColumnCount, value);
		}

		/// <summary>
		/// Returns a matrix that has the indicated number of rows and columns, while
		/// having the same elements as this matrix when traversed by columns.
		/// </summary>
		/// <param name="rowCount">The number of rows the resulting matrix has.</param>
		/// <param name="columnCount">The number of columns the resulting matrix has.</param>
		/// <returns>A matrix with the same elements as
		/// this matrix traversed by columns, but with <paramref name="rowCount"/>
		/// rows and <paramref name="columnCount"/> columns.</returns>
		public override Matrix Reshape(int rowCount, int columnCount)
		{
			// Only the total element count has to match. Because all elements are equal, order by
			// columns need not be tracked.
			if (RowCount * ColumnCount != rowCount * columnCount)
				throw new DimensionMismatchException();

			// This returns a new matrix and does not reshape this instance.
			return Matrix.CreateConstant(rowCount, columnCount, value);
		}

		/// <summary>
		/// Estimates the condition number for this matrix.
		/// </summary>
		/// <returns>The estimated condition number.</returns>
		public override double EstimateConditionNumber()
		{
			// The exact condition number is available at no cost, so it also serves as the
			// estimate.
			return GetConditionNumber();
		}
		        
		/// <summary>
		/// Gets an estimate of the condition number for this matrix.
		/// </summary>
		/// <returns>The condition number.</returns>
		public override double GetConditionNumber()
		{
			// Only 1x1 matrices with a nonzero value are nonsingular, and their condition number
			// is 1.
			if (IsSingular())
				return Double.PositiveInfinity;
			else
				return 1;
		}

		/// <summary>
		/// Gets the inverse of this matrix.
		/// </summary>
		/// <value>A matrix that represents the inverse of this matrix.</value>
		public override Matrix GetInverse(bool overwrite)
		{
			if (ColumnCount != RowCount)
				throw new MatrixNotSquareException();

			// Singular unless this is a 1x1 matrix
			if (RowCount <= 1 && value != 0)
			{
				if (overwrite)
				{
					// This is the only place the value changes after construction. Any vector or
					// matrix already taken from this instance keeps the old value.
					value = 1 / value;
					return this;
				}
				else
					return Matrix.CreateConstant(RowCount, ColumnCount, 1 / value);
			}
			else
				throw new MatrixSingularException();
		}

		/// <summary>
		/// Gets a column of this matrix.
		/// </summary>
		/// <param name="column">Zero-based column index.</param>
		/// <param name="startRow">Earliest index of the column in the matrix.</param>
		/// <param name="endRow">Latest index of the column in the matrix.</param>
		/// <param name="rowStride">Step size between rows.</param>
		/// <returns>Column of the matrix.</returns>
		/// <remarks><para>The column vector does not alias the storage of the matrix.
		/// In most cases, changes made to the vector will not be reflected in the
		/// original matrix. If you want to verify whether changes to the
		/// returned vector force changes in the original, check the property
		/// <see cref="Vector.OverlapsMemory"/> on the returned vector.</para>
		/// </remarks>
		public override Vector GetColumn(int column, int startRow, int endRow, int rowStride, Intent intent)
		{
			int elementCount;

			if (column < 0 || column >= ColumnCount)
				throw new ArgumentOutOfRangeException("column");

			if (startRow < 0 || startRow >= RowCount)
				throw new ArgumentOutOfRangeException("startRow");

			if (endRow < 0 || endRow >= RowCount)
				throw new ArgumentOutOfRangeException("endRow");

			// The count includes both ends, and the range may run in either direction. For
			// example, rows 2 through 8 with stride 3 give 1 + 6 / 3 = 3 elements.
			if (rowStride == 1)
				elementCount = 1 + Math.Abs(endRow - startRow);
			else
				elementCount = 1 + (Math.Abs(endRow - startRow) / Math.Abs(rowStride));

			return new ConstantVector(elementCount, this.value);
		}

		/// <summary>
		/// Gets a row of this matrix.
		/// </summary>
		/// <param name="row">Zero-based row index.</param>
		/// <param name="startColumn">Earliest index of the row in the matrix.</param>
		/// <param name="endColumn">Latest index of the row in the matrix.</param>
		/// <param name="columnStride">Step size between columns.</param>
		/// <returns>Row of the matrix.</returns>
		/// <remarks><para>The row vector does not alias the storage of the matrix.
		/// In most cases, changes made to the vector will not be reflected in the
		/// original matrix. If you want to verify whether changes to the
		/// returned vector force changes in the original, check the property
		/// <see cref="Vector.OverlapsMemory"/> on the returned vector.</para>
		/// </remarks>
		public override Vector GetRow(int row, int startColumn, int endColumn, int columnStride, Intent intent)
		{
			int elementCount;

			if (row < 0 || row >= RowCount)
				throw new ArgumentOutOfRangeException("row");

			if (startColumn < 0 || startColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("startColumn");

			if (endColumn < 0 || endColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			// The same count as for columns applies here. For example, columns 7 back to 1 with
			// stride 2 give 1 + 6 / 2 = 4 elements.
			if (columnStride == 1)
				elementCount = 1 + Math.Abs(endColumn - startColumn);
			else
				elementCount = 1 + (Math.Abs(endColumn - startColumn) / Math.Abs(columnStride));

			return new ConstantVector(elementCount, this.value);
		}

		/// <summary>
		/// Ensures that the matrix does not share elements with another matrix.
		/// </summary>
		/// <remarks>
		/// This matrix is constant, so there are no underlying elements that might be overwritten.
		/// </remarks>
		public override void CloneData()
		{
		}

		/// <summary>
		/// Gets a diagonal of this matrix.
		/// </summary>
		/// <param name="index">Indicates the diagonal to return.
		/// 0 returns the main diagonal, 1 a diagonal above the main diagonal and
		/// -1 a diagonal below the main diagonal. The indexing varies similarly
		/// as you count further from the main diagonal.</param>
		/// <returns>Diagonal of this matrix.</returns>
		/// <remarks>
		/// <para>The returned vector does not alias the storage of this matrix.
		/// In most cases, changes made to the vector will not be reflected in the
		/// matrix. If you want to verify whether changes to the
		/// returned vector affect this matrix, check the
		/// <see cref="Vector.OverlapsMemory"/> property
		/// on the returned vector.</para>
		/// </remarks>
		public override Vector GetDiagonal(int index, Intent intent)
		{
			int diagonalLength;

			// Check for invalid indexes.
			if (index <= -RowCount)
				throw new ArgumentOutOfRangeException("index");
			if (index >= ColumnCount)
				throw new ArgumentOutOfRangeException("index");

			// Compute the length of the diagonal.
			if (index < 0)
				diagonalLength = Math.Min(RowCount + index, ColumnCount);
			else
				diagonalLength = Math.Min(RowCount, ColumnCount - index);
			
			// A ConstantVector cannot be written to, so a caller that asks for a writable vector
			// gets its own dense copy filled with the value.
			if (intent == Intent.Writable)
			{
				double[] diagonalValues = new double[diagonalLength];
				for (int i = 0; i < diagonalValues.Length; i++)
					diagonalValues[i] = value;
				return Vector.Create(diagonalValues);
			}

			return new ConstantVector(diagonalLength, value);
		}

		/// <summary>
		/// Copies the elements of the matrix to an array, arranging them in the specified order.
		/// </summary>
		/// <param name="elementOrder">The element order to use when arranging the
		/// elements in the array.</param>
		/// <returns>An array with the matrix elements in the specified order.</returns>
		public override double[] ToArray(MatrixElementOrder elementOrder)
		{
			// The element count is RowCount * ColumnCount computed in int, and it has to fit the
			// array size.
			double[] values = new double[RowCount * ColumnCount];
			
			// A new array is already filled with zeros, so the elements
			// only need to be written when the value is nonzero.
			if (value != 0)
			{
				for (int i = 0; i < values.Length; i++)
					values[i] = value;
			}

			return values;
		}

		/// <summary>
		/// Multiplies this matrix with a constant value.
		/// </summary>
		/// <param name="factor">A constant factor to multiply the matrix with.</param>
		/// <returns>
		/// A matrix that represents the product of this matrix and a constant.
		/// </returns>
		public override Matrix Multiply(double factor)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Gets the rank of the matrix, that is, the number
		/// of linearly independent rows or columns.
		/// </summary>
		/// <param name="tolerance">The largest value by which a matrix element
		/// can be less than zero, and still be considered to be zero.</param>
		/// <value>The number of linearly independent rows or columns (whichever
		/// is less).</value>
		public override int Rank(double tolerance)
		{
			// A nonzero constant matrix has rows that are all multiples of one another, so its
			// rank is at most 1. The tolerance is not used: only an exact zero value, or an empty
			// dimension, gives rank 0.
			if (value != 0 && RowCount != 0 && ColumnCount != 0)
				return 1;
			else
				return 0;
		}

		/// <summary>
		/// Returns the transpose of the current matrix.
		/// </summary>
		/// <returns><see cref="Matrix"/> which is the current matrix transposed.</returns>
		public override Matrix Transpose()
		{
			// The dimensions are swapped and the same value is kept. The result is a new instance,
			// so a later overwrite inverse on either matrix does not affect the other.
			return new ConstantMatrix(ColumnCount, RowCount, value);
			
		}

		/// <summary>
		/// Determines whether the element with the specified row and column index is writable.
		/// </summary>
		/// <param name="row">Zero-based row index.</param>
		/// <param name="column">Zero-based column index.</param>
		/// <returns>
		/// 	<c>true</c> if the specified index is writable; otherwise, <c>false</c>.
		/// </returns>
		public override bool IsElementWritable(int row, int column)
		{
			// No element can be written, which matches SetValue always throwing.
			return false;
		}

		/// <summary>
		/// Returns a submatrix of this matrix.
		/// </summary>		
		/// <param name="startRow">The zero-based index of the start row.</param>
		/// <param name="endRow">The zero-based index of the end row.</param>
		/// <param name="rowStride">The number of rows to step for each row copied.</param>
		/// <param name="startColumn">The zero-based index of the start column.</param>
		/// <param name="endColumn">The zero-based index of the end column.</param>
		/// <param name="columnStride">The number of columns to step for each column copied.</param>
		/// <param name="transposeOperation">Indicates how the submatrix should be accessed with respect to transposition.</param>
		/// <returns>A submatrix of this matrix, taken from the defined rows and columns.</returns>
		/// <remarks>
		/// <para>The returned submatrix does not alias this matrix. In most cases, changes made to the submatrix
		/// will not be reflected in the matrix. If you want to verify whether changes to the
		/// returned vector affect this matrix, check the
		/// <see cref="Extreme.Mathematics.LinearAlgebra.Vector.OverlapsMemory"/> property
		/// on the returned matrix.</para>
		/// </remarks>
		public override Matrix GetSubmatrix(
			int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride,
			TransposeOperation transposeOperation)
		{
			// These index checks run here before the base class builds the submatrix.
			if (startRow < 0 || startRow >= RowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= RowCount)
				throw new ArgumentOutOfRangeException("endRow");
			if (startColumn < 0 || startColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= ColumnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
		}
	}	
}
