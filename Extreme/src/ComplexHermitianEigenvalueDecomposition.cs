using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;
using System;
using System.Collections.ObjectModel;

namespace Extreme
{
/// <summary>
/// Eigendecomposition of a Hermitian matrix: the eigenvalues are real and stored as the real parts
/// of a complex vector.
/// </summary>
internal class ComplexHermitianEigenvalueDecomposition<T> : Extreme.Mathematics.Generic.LinearAlgebra.EigenvalueDecomposition<Complex<T>>
{
	public ComplexHermitianEigenvalueDecomposition(HermitianMatrix<Complex<T>> matrix, bool overwrite): base(matrix, overwrite)
	{
		if (object.ReferenceEquals(matrix, null))
			throw new ArgumentNullException("matrix");
	}

	public override void Decompose()
	{
		if (Done)
			return;

		var matrix = BaseMatrix as HermitianMatrix<Complex<T>>;
		// Without Overwrite the routine works on a copy of the stored triangle, so the caller's
		// matrix stays intact.
		if (!Overwrite)
			matrix = new HermitianMatrix<Complex<T>>(matrix.RowCount, matrix.Storage.Values, matrix.triangleMode,
				matrix.Storage.Offset, matrix.Storage.LeadingDimension, false);

		int n = matrix.RowCount;
		// The routine called with 'V' returns the eigenvectors in place of the input, so the
		// eigenvector matrix is built over that same storage.
		var eigenvectors = Matrix<Complex<T>>.Create(n, n, matrix.Storage, MatrixElementOrder.ColumnMajor);
		var eigenvalues = Vector<T>.Create(n);

		int i;
		CoreImplementations<T>.Decompositions.HermitianEigenvalueDecompose(
			'V', matrix.triangleMode, n,
			matrix.Storage, eigenvalues.Storage.AsArray1D(),
			out i);

		// Singular only when some eigenvalue is exactly zero.
		if (Operations<T>.IsZero(eigenvalues.AbsoluteMin()))
			SetSingular();

		Eigenvectors = eigenvectors;
		Eigenvalues = new ComposedComplexVector<T>(eigenvalues, null);
		// Hermitian eigenvalues are always real.
		HasComplexEigenvalues = false;
		Done = true;
	}

	public override Complex<T> GetDeterminant()
	{
		Decompose();
		return Eigenvalues.Product();
	}

	public override Matrix<Complex<T>> GetInverse(bool overwrite)
	{
		Decompose();
		if (IsSingular())
			throw new MatrixSingularException();

		var eigenvalues = Eigenvalues;
		var vectors = Eigenvectors;
		var inv = Matrix<Complex<T>>.CreateHermitian(eigenvalues.Length);
		// Sums (1/λi) times the outer product of column i of the eigenvectors; the real part is
		// used because the eigenvalues are real.
		for (int i = 0; i < eigenvalues.Length; ++i)
		{
			inv.AddOuterProduct((Complex<T>)Operations<T>.Reciprocal(eigenvalues[i].Re), vectors.GetColumn(i));
		}

		return inv;
	}

	public override Complex<T> EstimateConditionNumber()
	{
		Decompose();
		var eigenvalues = Eigenvalues;
		// Magnitude of the ratio of the largest to the smallest eigenvalue.
		return (Complex<T>)(eigenvalues.AbsoluteMax() / eigenvalues.AbsoluteMin()).Magnitude;
	}

	public override int Rank(Complex<T> tolerance)
	{
		// This is the number of eigenvalues that are not zero.
		int r = 0;
		var eigenvalues = Eigenvalues;
		for (int i = 0; i < eigenvalues.Length; ++i)
		{
			// Counts the eigenvalues whose absolute value is at least the real part of the
			// tolerance; the imaginary part of the tolerance is ignored.
			if (Operations<T>.GreaterThanOrEqual(Operations<T>.Abs(eigenvalues[i].Re), tolerance.Re))
				r++;
		}
		return r;
	}

	public override Vector<Complex<T>> SolveInto(TransposeOperation operation, Vector<Complex<T>> rightHandSide, Vector<Complex<T>> result)
	{
		Decompose();
		LinearOperator<Complex<T>>.CheckNotNull(rightHandSide, "rightHandSide");
		if (BaseMatrix.RowCount != rightHandSide.Length)
			throw new DimensionMismatchException(
				DimensionType.Length, "rightHandSide", DimensionType.Row);
		Decompose();
		if (IsSingular())
			throw new MatrixSingularException();

		var eigenvalues = Eigenvalues;
		var vectors = Eigenvectors;

		// Computes x = Q Λ⁻¹ Q^H b as three steps on the same result buffer. The matrix equals its
		// conjugate transpose, so an operation that does not transpose is swapped for the one that
		// does; the first product then applies Q^H (Q^T for the transposed system).
		if (!operation.IsTransposed())
			operation ^= TransposeOperation.ConjugateTranspose;
		result = LinearOperator<Complex<T>>.MultiplyInto(vectors, operation, rightHandSide, result);
		result.ElementwiseDivideInPlace(eigenvalues);
		// The second product uses the adjoint of the operation used in the first.
		return LinearOperator<Complex<T>>.MultiplyInto(vectors, operation ^ TransposeOperation.ConjugateTranspose, result, result);
	}

	public override Matrix<Complex<T>> SolveInto(TransposeOperation operation, Matrix<Complex<T>> rightHandSide, Matrix<Complex<T>> result)
	{
		Decompose();
		LinearOperator<Complex<T>>.CheckNotNull(rightHandSide, "rightHandSide");
		if (BaseMatrix.RowCount != rightHandSide.RowCount)
			throw new ArgumentException(StringResources.GetString("operationDimensionMismatch"),
				"rightHandSide");
		Decompose();
		if (IsSingular())
			throw new MatrixSingularException();

		var eigenvalues = Eigenvalues;
		var vectors = Eigenvectors;

		// As in the vector overload, the first product applies Q^H (Q^T for the transposed system).
		if (!operation.IsTransposed())
			operation ^= TransposeOperation.ConjugateTranspose;
		result = LinearOperator<Complex<T>>.MultiplyInto(vectors, operation, rightHandSide, result);
		// Divides row i by λi, one division per eigenvalue across all columns.
		result.UnscaleRowsInPlace(eigenvalues);
		return LinearOperator<Complex<T>>.MultiplyInto(vectors, operation ^ TransposeOperation.ConjugateTranspose, result, result);
	}

	ReadOnlyCollection<Matrix<Complex<T>>> factors;

	public override ReadOnlyCollection<Matrix<Complex<T>>> Factors
	{
		get
		{
			Decompose();
			// The factors are built once and cached.
			if (object.ReferenceEquals(factors, null))
				factors = new ReadOnlyCollection<Matrix<Complex<T>>>(
					new Matrix<Complex<T>>[]
				{
					Eigenvectors,
					Matrix<Complex<T>>.CreateDiagonal(Eigenvalues),
					Eigenvectors.ConjugateTranspose()
				});
			return factors;
		}
	}
}
}
