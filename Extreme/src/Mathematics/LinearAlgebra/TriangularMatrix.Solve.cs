using System;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra;

#region Linear system solution

partial class TriangularMatrix {

	/// <summary>
	/// Solves a system of linear equations with this matrix as the left-hand side.
	/// </summary>
	/// <param name="rightHandSide">Right-hand side vector.</param>
	/// <param name="overwrite">Indicates whether to overwrite the right-hand
	/// side with the solution or allocate a new vector.</param>
	public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
	{
		// Sanity check

		if (rightHandSide is null)
			throw new ArgumentNullException(nameof(rightHandSide));

		// The right-hand side must match the column count.
		if (ColumnCount != rightHandSide.Length)
			throw new DimensionMismatchException(DimensionType.Length, nameof(rightHandSide), DimensionType.Column);

		// An upper triangle needs at least as many rows as columns, so the leading square is
		// triangular.
		if (RowCount < ColumnCount && this.triangleMode == MatrixTriangle.Upper)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

		if (ColumnCount < RowCount && this.triangleMode == MatrixTriangle.Lower)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

		// A zero diagonal entry is rejected before work starts, leaving the right-hand side
		// untouched.
		if (GetDiagonal().AbsoluteMin() == 0)
			throw new MatrixSingularException();

		DenseVector vector = rightHandSide;

		// Without overwrite the solve runs on a clone, leaving the caller's vector unchanged.
		if (!overwrite)
			vector = (DenseVector)rightHandSide.Clone();

		MatrixTriangle triangleMode = this.triangleMode;
		TransposeOperation trans = TransposeOperation.None;

		// Row-major storage is solved as the transposed system on the opposite triangle.
		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;
			trans = TransposeOperation.Transpose;
		}

		int info;
		// The vector is solved in place, viewed as one column.
		CoreImplementations.Decompositions.TriangularSolve(triangleMode, trans, unitDiagonal,
			vector.Length, 1, storage, vector.Storage.AsArray2D(vector.Length), out info);

		if (info > 0)
			throw new MatrixSingularException();

		return vector;
	}
	/// <summary>
	/// Solves a system of linear equations with this matrix as the left-hand side.
	/// </summary>
	/// <param name="rightHandSide">Matrix whose columns are the different
	/// right-hand sides of the system of equations.</param>
	/// <param name="overwrite">Indicates whether to overwrite the right-hand
	/// side with the solution or allocate a new matrix.</param>
	public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
	{
		// Sanity check

		if (rightHandSide is null)
			throw new ArgumentNullException(nameof(rightHandSide));

		// The rows of the right-hand side must match the column count.
		if (ColumnCount != rightHandSide.RowCount)
			throw new DimensionMismatchException(DimensionType.Row, nameof(rightHandSide), DimensionType.Column);

		if (RowCount < ColumnCount && this.triangleMode == MatrixTriangle.Upper)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

		if (ColumnCount < RowCount && this.triangleMode == MatrixTriangle.Lower)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

		if (GetDiagonal().AbsoluteMin() == 0)
			throw new MatrixSingularException();

		DenseMatrix matrix = rightHandSide;

		if (!overwrite)
			matrix = rightHandSide.ToDenseMatrix();

		MatrixTriangle triangleMode = this.triangleMode;
		TransposeOperation trans = TransposeOperation.None;

		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;
			trans = TransposeOperation.Transpose;
		}

		// The solve works on the array and copies it back afterwards.
		Array2D<double> array = matrix.GetColumnMajorStorage();
		int info;

		CoreImplementations.Decompositions.TriangularSolve(triangleMode, trans,
			unitDiagonal,
			matrix.RowCount, matrix.ColumnCount,
			storage, array, out info);

		// The result is copied back before the singularity check, so on failure the right-hand
		// side may already be partly overwritten.
		matrix.SetColumnMajorStorage(array);

		if (info > 0)
			throw new MatrixSingularException();

		return matrix;
	}
	/// <summary>
	/// Solves a system of linear equations with the transpose of this matrix
	/// as the left-hand side.
	/// </summary>
	/// <param name="rightHandSide">Matrix representing the right-hand side of the system of equations.</param>
	/// <param name="overwrite">Indicates whether to overwrite the right-hand
	/// side with the solution or allocate a new matrix.</param>
	public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
	{
		// Sanity check

		if (rightHandSide is null)
			throw new ArgumentNullException(nameof(rightHandSide));

		// The rows of the right-hand side must match the column count.
		if (ColumnCount != rightHandSide.RowCount)
			throw new DimensionMismatchException(DimensionType.Row, nameof(rightHandSide), DimensionType.Column);

		// Only square matrices are accepted for transposed solves with several right-hand sides.
		if (RowCount != ColumnCount)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));

		if (GetDiagonal().AbsoluteMin() == 0)
			throw new MatrixSingularException();

		DenseMatrix matrix = rightHandSide;

		if (!overwrite)
			matrix = rightHandSide.ToDenseMatrix();

		MatrixTriangle triangleMode = this.triangleMode;
		// Starts from Transpose; row-major storage cancels it out.
		TransposeOperation trans = TransposeOperation.Transpose;

		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;
			trans = TransposeOperation.None;
		}

		Array2D<double> array = matrix.GetColumnMajorStorage();
		int info;

		CoreImplementations.Decompositions.TriangularSolve(triangleMode, trans,
			unitDiagonal,
			matrix.RowCount, matrix.ColumnCount,
			storage, array, out info);

		matrix.SetColumnMajorStorage(array);

		if (info > 0)
			throw new MatrixSingularException();

		return matrix;
	}
	/// <summary>
	/// Solves a system of linear equations with the transpose of this matrix
	/// as the left-hand side.
	/// </summary>
	/// <param name="rightHandSide">Right-hand side vector.</param>
	/// <param name="overwrite">Indicates whether to overwrite the right-hand
	/// side with the solution or allocate a new vector.</param>
	public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
	{
		// Sanity check

		if (rightHandSide is null)
			throw new ArgumentNullException(nameof(rightHandSide));

		if (ColumnCount != rightHandSide.Length)
			throw new DimensionMismatchException(DimensionType.Length, nameof(rightHandSide), DimensionType.Column);

		// Only the rows-versus-columns case is rejected here, unlike the non-transposed vector
		// solve.
		if (RowCount < ColumnCount)
			throw new DimensionMismatchException(StringResources.GetString("matrixNotSquareInstance"));

		if (GetDiagonal().AbsoluteMin() == 0)
			throw new MatrixSingularException();

		DenseVector vector = rightHandSide;

		if (!overwrite)
			vector = (DenseVector)rightHandSide.Clone();

		MatrixTriangle triangleMode = this.triangleMode;
		// As with the matrix overload, the flag toggles back to None for row-major storage.
		TransposeOperation trans = TransposeOperation.Transpose;

		if (elementOrder == MatrixElementOrder.RowMajor)
		{
			triangleMode = this.triangleMode == MatrixTriangle.Lower ?
				MatrixTriangle.Upper : MatrixTriangle.Lower;
			trans = TransposeOperation.None;
		}

		int info;
		CoreImplementations.Decompositions.TriangularSolve(triangleMode, trans,
			unitDiagonal,
			vector.Length, 1, storage,
			vector.Storage.AsArray2D(vector.Length), out info);

		if (info > 0)
			throw new MatrixSingularException();

		return vector;
	}

#endregion

}
