/*
 * Factors a complex matrix as a lower triangular factor times its transpose, working column by
 * column, and reuses that factor to solve systems and to derive the determinant, inverse,
 * condition estimate and rank. Decompose runs TryDecompose, which returns at once when Done is
 * already set. Every factor property and query calls Decompose first, so the work happens on first
 * use and only once. The overwrite flag given to the constructor decides whether the base matrix
 * itself or a clone receives the column updates. Solve applies the factor forward and then
 * transposed, and the transposed solves reuse Solve.
 */
using System;
using System.Collections.ObjectModel;

#pragma warning disable 1591 // Missing XML comment warnings

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
/// <summary>
/// Serves as a base class for classes implementing the Cholesky decomposition of a
/// complex matrix.
/// </summary>
public abstract class ComplexCholeskyDecomposition : ComplexDecomposition
{
	private Permutation permutation;
	private ComplexMatrix lowerTriangularFactor;
	private ComplexMatrix upperTriangularFactor;
	/// <summary>
	/// Pair of factors built on the first read of Factors and returned on every later read.
	/// </summary>
	private ReadOnlyCollection<ComplexMatrix> factors;

	#region Constructors and destructor
	/// <summary>
	/// The overwrite flag is kept by the base class and read back by TryDecompose as Overwrite.
	/// </summary>
	protected ComplexCholeskyDecomposition(ComplexMatrix matrix, bool overwrite)
		: base(matrix, overwrite)
	{ }
	#endregion

	#region Public methods
	public sealed override void Decompose()
	{
		// TryDecompose in this class returns true on both of its paths, so this throw is reached
		// only through an override that reports failure.
		if (!this.TryDecompose())
			throw new MatrixNotPositiveDefiniteException();
	}

	public virtual bool TryDecompose()
	{
		if (this.Done)
			return true;

		// (L) Work with a copy if the matrix shall not be overwritten
		ComplexMatrix decomposedMatrix = this.BaseMatrix;
		// Without the clone the column updates below work on the caller's matrix.
		if (!this.Overwrite)
			decomposedMatrix = decomposedMatrix.Clone();

		int order = decomposedMatrix.RowCount;

		// Compute each column of the factor and divide it by
		// the square root of its diagonal element
		for (int column = 0; column < order; column++)
		{
			// Takes the current column from the diagonal down, rows column through order - 1, so
			// its first element is the diagonal entry.
			ComplexVector diagonal =
				decomposedMatrix.GetColumn(column, column, order - 1, 1);

			// For every earlier column, subtracts the factored entry at (column, row) times that
			// column's part from the same rows, removing the contributions of the columns to the
			// left.
			for (int row = 0; row < column; row++)
				diagonal.Add(-decomposedMatrix[column, row],
					decomposedMatrix.GetColumn(row, column, order - 1, 1));

			DoubleComplex diagonalValueSquared = diagonal[0];
			DoubleComplex diagonalValue = DoubleComplex.Sqrt(diagonalValueSquared);
			// Scales the column by the reciprocal of the square root of its diagonal entry; for a
			// 1x1 matrix holding 4 the root is 2 and the entry becomes 4 / 2 = 2.
			diagonal.Multiply(1 / diagonalValue);
		}

		// The loop works only on entries on or below the diagonal, so the lower triangle is what
		// is taken as the factor.
		this.LowerTriangularFactor =
			ComplexTriangularMatrix.ExtractLowerTriangle(decomposedMatrix.AsDenseMatrix());
		// The upper factor is the plain transpose of the lower one.
		this.UpperTriangularFactor = this.lowerTriangularFactor.Transpose();
		// No rows are exchanged, so the permutation is built from the row count alone.
		this.Permutation = new Permutation(this.BaseMatrix.RowCount);

		this.Done = true;
		return true;
	}

	public ComplexMatrix UpperTriangularFactor
	{
		get { this.Decompose(); return this.upperTriangularFactor; }
		protected set { this.upperTriangularFactor = value; }
	}
	public ComplexMatrix LowerTriangularFactor
	{
		get { this.Decompose(); return this.lowerTriangularFactor; }
		protected set { this.lowerTriangularFactor = value; }
	}

	public Permutation Permutation
	{
		get { this.Decompose(); return this.permutation; }
		protected set { this.permutation = value; }
	}

	public override ComplexDenseVector Solve(
		ComplexDenseVector rightHandSide, bool overwrite)
	{
		ComplexDenseVector result;

		if (object.ReferenceEquals(rightHandSide, null))
			throw new ArgumentNullException("rightHandSide");
		if (this.BaseMatrix.ColumnCount != rightHandSide.length)
			throw new DimensionMismatchException(
				DimensionType.Length, "rightHandSide", DimensionType.Column);

		this.Decompose();
		if (this.IsSingular())
			throw new MatrixSingularException();

		// With overwrite false the clone keeps the caller's vector unchanged.
		result = rightHandSide;
		if (!overwrite)
			result = (ComplexDenseVector)result.Clone();

		// The matrix equals L times L transposed, so solving L y = b and then L transposed x = y
		// yields x.
		ComplexMatrix factor = this.LowerTriangularFactor;
		// The plain solve with the factor runs first and the transposed solve second, applied in
		// place to result.
		factor.Solve(result, true);
		factor.SolveTranspose(result, true);

		return result;
	}
	public override ComplexDenseMatrix Solve(
		ComplexDenseMatrix rightHandSide, bool overwrite)
	{
		ComplexDenseMatrix result;

		if (object.ReferenceEquals(rightHandSide, null))
			throw new ArgumentNullException("rightHandSide");
		if (this.BaseMatrix.ColumnCount != rightHandSide.rowCount)
			throw new DimensionMismatchException(
				DimensionType.Row, "rightHandSide", DimensionType.Column);

		this.Decompose();
		if (IsSingular())
			throw new MatrixSingularException();

		result = rightHandSide;
		if (!overwrite)
			result = result.ToDenseMatrix();

		ComplexMatrix factor = this.LowerTriangularFactor;
		// Each column of result goes through the same two steps as in the vector overload.
		factor.Solve(result, true);
		factor.SolveTranspose(result, true);

		return result;
	}
	public override ComplexDenseMatrix SolveTranspose(
		ComplexDenseMatrix rightHandSide, bool overwrite)
	{
		// The factorization equals its own transpose, so the transposed system has the same
		// solution.
		return this.Solve(rightHandSide, overwrite);
	}
	public override ComplexDenseVector SolveTranspose(
		ComplexDenseVector rightHandSide, bool overwrite)
	{
		return this.Solve(rightHandSide, overwrite);
	}

	public override DoubleComplex GetDeterminant()
	{
		DoubleComplex factorDeterminant = this.LowerTriangularFactor.GetDeterminant();
		// The determinant of the product is the factor's determinant squared; a factor determinant
		// of 3 gives 9.
		return factorDeterminant * factorDeterminant;
	}
	public override ComplexMatrix GetInverse(bool overwrite)
	{
		this.Decompose();
		if (this.IsSingular())
			throw new MatrixSingularException();

		ComplexMatrix result = this.LowerTriangularFactor.GetInverse(overwrite);
		// The inverted factor is handed to FromOuterProduct to form the inverse of the full
		// product.
		return ComplexHermitianMatrix.FromOuterProduct(result);
	}
	public override double EstimateConditionNumber()
	{
		// Note that for bad matrix, this must not be the true condition number

		this.Decompose();
		// The product's condition estimate is taken as the square of the factor's estimate, so 10
		// becomes 100.
		return Math.Pow(
			this.LowerTriangularFactor.EstimateConditionNumber(), 2);
	}
	public override int Rank(double tolerance)
	{
		this.Decompose();

		// A negative tolerance selects a default of double machine epsilon times the larger
		// dimension times the one-norm; a 3x3 matrix with one-norm 10 gets about 6.66e-15.
		if (tolerance < 0)
			tolerance = 2.220446049250313e-16 * Math.Max(
				this.BaseMatrix.rowCount, this.BaseMatrix.columnCount)
				* this.BaseMatrix.OneNorm();

		var diag = LowerTriangularFactor.GetDiagonal(0);
		int rank = 0;
		// Counts the factor's diagonal entries whose magnitude exceeds the tolerance.
		for (int i = 0; i < diag.Length; ++i)
			if (DoubleComplex.Abs(diag[i]) > tolerance)
				rank++;

		return rank;
	}
	public override ReadOnlyCollection<ComplexMatrix> Factors
	{
		get
		{
			this.Decompose();

			// Built once; later reads return the same collection instance.
			if (object.ReferenceEquals(this.factors, null))
			{
				ComplexMatrix[] array = new ComplexMatrix[2] { this.LowerTriangularFactor,
					this.LowerTriangularFactor.Transpose() };
				this.factors = new ReadOnlyCollection<ComplexMatrix>(array);
			}
			return this.factors;
		}
	}
	#endregion
}
}
