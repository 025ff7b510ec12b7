/*
 * Computes the singular values of a dense complex matrix, and optionally its full left and right
 * singular vector matrices, by passing its storage to a core routine. Decompose uses the caller's
 * matrix only when overwriting is allowed and the base matrix is dense; otherwise it works on a
 * dense copy. It fills the base class's singular value and vector properties and sets Done, so any
 * later call returns at once.
 */
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Generic.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra;
using System;

namespace Extreme
{
internal class ComplexSingularValueDecomposition<T> : Extreme.Mathematics.Generic.LinearAlgebra.SingularValueDecomposition<Complex<T>>
{
	public ComplexSingularValueDecomposition(DenseMatrix<Complex<T>> matrix, SingularValueDecompositionFactors requestedFactors, bool overwrite): base(matrix, requestedFactors, overwrite)
	{
	}

	public override void Decompose()
	{
		if (Done)
			return;

		// A null here, from overwriting being off or the base matrix not being dense, leads to the
		// dense copy below.
		DenseMatrix<Complex<T>> matrix = null;
		if (Overwrite)
			matrix = BaseMatrix as DenseMatrix<Complex<T>>;

		if (matrix == null)
			matrix = BaseMatrix.ToDenseMatrix();

		int m = matrix.RowCount;
		int n = matrix.ColumnCount;
		int k = Math.Min(m, n);
		var left = Array2D<Complex<T>>.Empty;
		var right = Array2D<Complex<T>>.Empty;

		var sv = new T[k];

		bool leftVectors = (RequestedFactors & SingularValueDecompositionFactors.LeftSingularVectors) == SingularValueDecompositionFactors.LeftSingularVectors;
		bool rightVectors = (RequestedFactors & SingularValueDecompositionFactors.RightSingularVectors) == SingularValueDecompositionFactors.RightSingularVectors;
		// Both the m×m and the n×n vector matrices are allocated whenever either set is requested,
		// because mode 'A' passed below computes both. The right set is exposed
		// conjugate-transposed.
		if (leftVectors || rightVectors)
		{
			var D = Matrix<Complex<T>>.Create(m, m);
			left = D.Storage;
			LeftSingularVectors = D;
		}
		if (leftVectors || rightVectors)
		{
			var S = Matrix<Complex<T>>.Create(n, n);
			right = S.Storage;
			RightSingularVectors = S.ConjugateTranspose();
		}

		char vec = (leftVectors || rightVectors) ? 'A' : 'N';
		int i;
		CoreImplementations<T>.Decompositions.SingularValueDecompose(
			vec,
			m,
			n,
			matrix.Storage,
			sv,
			left,
			right,
			out i);

		SingularValues =
			new ComposedComplexVector<T>(
				Vector<T>.Create(k, sv, true), null);
		// Only the last singular value is tested for zero when deciding whether to mark the matrix
		// singular.
		if (Operations<T>.IsZero(sv[sv.Length - 1]))
			SetSingular();

		Done = true;
	}
}
}
