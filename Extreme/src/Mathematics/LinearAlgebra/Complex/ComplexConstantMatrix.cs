/*
 * Represents a matrix in which every element is one stored complex value, so it keeps no element
 * array and answers most queries from that value and the dimensions. Reads return the value, rows,
 * columns and diagonals come back as constant vectors, and element writes throw. The matrix is
 * treated as singular unless the value is nonzero and it has a single row or a single column.
 * Because the solves also require a square matrix, only a 1x1 matrix can be solved or inverted,
 * which comes down to dividing by the value. Determinant, condition number and rank follow from
 * the same cases.
 */
using System;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
	/// <summary>
	/// Represents a complex matrix where all elements have a common, constant value.
	/// </summary>
	[Serializable]
	public class ComplexConstantMatrix : ComplexMatrix
	{
		/// <summary>
		/// The single value shared by every element; GetInverse with overwrite replaces it by its
		/// reciprocal.
		/// </summary>
		private DoubleComplex value;

		/// <summary>
		/// Initializes a new instance of the <see cref="ComplexConstantMatrix"/> class
		/// for a given number of rows, columns, and a given constant value.
		/// </summary>
		/// <param name="rowCount">The row count of the new matrix.</param>
		/// <param name="columnCount">The column count of the new matrix.</param>
		/// <param name="value">The constant value of the new matrix.</param>
		public ComplexConstantMatrix(int rowCount, int columnCount, DoubleComplex value)
			: base(rowCount, columnCount)
		{ 
			this.value = value;
		}

		#region Public Methods
		public override DoubleComplex GetValue(int row, int column)
		{
			// Indices are not checked; every position yields the same value.
			return value;
		}
		public override void SetValue(DoubleComplex value, int row, int column)
		{
			// Element writes always fail, and IsElementWritable reports false to match.
			throw new ComponentReadOnlyException();
		}

		#region Matrix products
		#region AddProductToVector (alpha, vector, trans, beta, resultVector)
		public override ComplexDenseVector AddProductToVector(
			DoubleComplex alpha, ComplexVector vector, TransposeOperation trans,
			DoubleComplex beta, ComplexDenseVector resultVector)
		{
			// Computes beta times resultVector plus alpha times the product of this matrix (or its
			// transpose) with vector, creating a result of the matching length when none is given.
			CheckProductDimensions(vector, trans, resultVector);
			if (ReferenceEquals(resultVector, null))
				resultVector = ComplexVector.Create(trans.IsTransposed() ? ColumnCount : RowCount);

			// A zero beta clears the result instead of multiplying it, so old contents, including
			// non-finite ones, do not carry into the result.
			if (beta == 0)
				resultVector.SetValue(DoubleComplex.Zero);
			else if (beta != 1)
				resultVector.Multiply(beta);

			// A zero alpha or a zero value adds nothing, so the scaled result is returned as it
			// is.
			if (alpha == 0 || this.value == 0)
				return resultVector;

			// Every row of a constant matrix times a vector gives the value times the sum of the
			// vector's entries, so one scalar is added to each entry: value 2, vector (1, 2, 3)
			// and alpha 1 add 12 everywhere.
			resultVector.Add(value * alpha * vector.GetSum());
			return resultVector;
		}
		#endregion
		#endregion
		#region Matrix solution
		public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite)
		{
			ComplexDenseVector result;

			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (this.rowCount != this.columnCount)
				throw new MatrixNotSquareException();

			if (this.rowCount != rightHandSide.length)
				throw new DimensionMismatchException(DimensionType.Length,
					"rightHandSide", DimensionType.Row);

			// IsSingular passes only for a nonzero value with one row or one column, so after the
			// square check only a 1x1 matrix reaches the division below.
			if (this.IsSingular())
				throw new MatrixSingularException();

			result = rightHandSide;

			if (!overwrite)
				result = (ComplexDenseVector)rightHandSide.Clone();

			// For a 1x1 matrix holding 4, a right-hand side of 8 gives 2.
			result.Multiply(1 / value);

			return result;
		}
		public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite)
		{
			ComplexDenseMatrix result;

			if (object.ReferenceEquals(rightHandSide, null))
				throw new ArgumentNullException("rightHandSide");

			if (this.rowCount != this.columnCount)
				throw new MatrixNotSquareException();

			if (this.rowCount != rightHandSide.rowCount)
				throw ThrowHelper.RowCountMismatch("rightHandSide");

			if (this.IsSingular())
				throw new MatrixSingularException();

			result = rightHandSide;

			if (!overwrite)
				result = rightHandSide.ToDenseMatrix();

			result.Multiply(1 / value);

			return result;
		}
		public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite)
		{
			// A 1x1 matrix equals its transpose, so the transposed solve reuses Solve.
			return this.Solve(rightHandSide, overwrite);
		}
		public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite)
		{
			return this.Solve(rightHandSide, overwrite);
		}
		#endregion
		public override DoubleComplex GetDeterminant()
		{
			if (this.rowCount != this.columnCount)
				throw new MatrixNotSquareException();

			// A square constant matrix of order 2 or more has equal rows, so its determinant is
			// zero; order 1 gives the value itself, and any other order, including 0, gives zero.
			if (this.rowCount == 1)
				return this.value;
			else
				return DoubleComplex.Zero;
		}
		public override bool IsSingular()
		{
			// A zero value makes every size singular; otherwise only a single row or a single
			// column counts as nonsingular.
			if (this.value == 0)
				return true;

			if (this.rowCount == 1 || this.columnCount == 1)
				return false;
			else
				return true;
		}
		public override double EstimateConditionNumber()
		{
			return GetConditionNumber();
		}
		public override double GetConditionNumber()
		{
			// Reports 1 whenever IsSingular is false and infinity otherwise;
			// EstimateConditionNumber returns the same result.
			if (this.IsSingular())
				return double.PositiveInfinity;
			else
				return 1;
		}
		public override ComplexMatrix GetInverse(bool overwrite)
		{
			if (this.rowCount != this.columnCount)
				throw new MatrixNotSquareException();

			// Only a 1x1 matrix with a nonzero value has an inverse, its reciprocal: value 4 gives
			// 0.25.
			if (this.rowCount > 1 || this.value == 0)
				throw new MatrixSingularException();

			// With overwrite the stored value is replaced and this same instance is returned.
			if (overwrite)
			{
				this.value = 1 / this.value;
				return this;
			}
			else
				return ComplexMatrix.CreateConstant(
					this.rowCount, this.columnCount, 1 / this.value);
		}
		public override ComplexVector GetColumn(int column, int startRow, int endRow, int rowStride)
		{
			int count;

			if (column < 0 || column >= this.columnCount)
				throw new ArgumentOutOfRangeException("column");
			if (startRow < 0 || startRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("endRow");

			// The count includes both ends and Math.Abs lets the end lie before the start: start
			// 1, end 5 and stride 2 give 1 + 4 / 2 = 3 elements, with integer division dropping a
			// partial step.
			if (rowStride == 1)
				count = 1 + Math.Abs(endRow - startRow);
			else
				count = 1 + Math.Abs(endRow - startRow) / rowStride;

			return new ComplexConstantVector(count, this.value);
		}

		public override ComplexVector GetRow(int row,
			int startColumn, int endColumn, int columnStride)
		{
			int count;

			if (row < 0 || row >= this.rowCount)
				throw new ArgumentOutOfRangeException("row");
			if (startColumn < 0 || startColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			// The element count is worked out the same way as in GetColumn.
			if (columnStride == 1)
				count = 1 + Math.Abs(endColumn - startColumn);
			else
				count = 1 + Math.Abs(endColumn - startColumn) / columnStride;

			return new ComplexConstantVector(count, this.value);
		}
		public override void CloneData()
		{ }

		public override ComplexVector GetDiagonal(int index)
		{
			// A negative index shortens the row span and a positive one the column span: a 4x3
			// matrix with index -2 gives min(2, 3) = 2 elements, and with index 1 gives min(4, 2)
			// = 2.
			if (index < 0)
				return new ComplexConstantVector(Math.Min(
					this.rowCount + index, this.columnCount), this.value);
			else
				return new ComplexConstantVector(Math.Min(
					this.rowCount, this.columnCount - index), this.value);
		}
		public override DoubleComplex[] ToArray(MatrixElementOrder elementOrder)
		{
			DoubleComplex[] values = new DoubleComplex[this.rowCount * this.columnCount];

			// A new array already holds zeros, so filling is skipped for a zero value; the element
			// order makes no difference since all entries are equal.
			if (this.value != DoubleComplex.Zero)
				for (int i = 0; i < values.Length; i++)
					values[i] = this.value;

			return values;
		}
		public override ComplexMatrix Multiply(DoubleComplex factor)
		{
			throw new NotSupportedException();
		}
		public override int Rank(double tolerance)
		{
			// A nonzero constant matrix with at least one row and one column has rank 1, as all
			// its rows are equal.
			if (this.value == 0 || (this.rowCount == 0 || this.columnCount == 0))
				return 0;
			else
				return 1;
		}
		public override ComplexMatrix Transpose()
		{
			// Swapping the dimensions is the whole transpose, since the value is the same
			// everywhere.
			return new ComplexConstantMatrix(this.columnCount, this.rowCount, this.value);
		}
		public override bool IsElementWritable(int row, int column)
		{
			return false;
		}
		public override ComplexMatrix GetSubmatrix(int startRow, int endRow, int rowStride,
			int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation)
		{
			if (startRow < 0 || startRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("startRow");
			if (endRow < 0 || endRow >= this.rowCount)
				throw new ArgumentOutOfRangeException("endRow");
			if (startColumn < 0 || startColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("startColumn");
			if (endColumn < 0 || endColumn >= this.columnCount)
				throw new ArgumentOutOfRangeException("endColumn");

			// After the bounds checks, building the submatrix is left to the base class.
			return base.GetSubmatrix(startRow, endRow, rowStride,
				startColumn, endColumn, columnStride, transposeOperation);
		}
		#endregion
	}
}
