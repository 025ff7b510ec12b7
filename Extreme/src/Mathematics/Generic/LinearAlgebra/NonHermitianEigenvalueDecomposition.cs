using System;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
	/// <summary>
	/// Provides eigenvalue decomposition for non-Hermitian square matrices.
	/// </summary>
	public class NonHermitianEigenvalueDecomposition<T>
		: EigenvalueDecomposition<Complex<T>>
	{
		public NonHermitianEigenvalueDecomposition(DenseMatrix<Complex<T>> matrix, bool overwrite)
			: base(matrix, overwrite)
		{
			if (object.ReferenceEquals(matrix, null))
				throw new ArgumentNullException("matrix");
			matrix.GetRawStorage();
			denseMatrix = matrix;
		}

		DenseMatrix<Complex<T>> denseMatrix;

		/// <summary>
		/// Computes the eigenvalues and the right eigenvectors only ('N' for left, 'V' for right)
		/// of a general complex matrix.
		/// </summary>
		public override void Decompose()
		{
			if (Done)
				return;

			// the decomposition is not done
			DenseMatrix<Complex<T>> matrix;

			// if we may overwrite the matrix we are kind of done
			if (Overwrite)
				matrix = (DenseMatrix<Complex<T>>)BaseMatrix;
			else	// otherwise we need to create a working copy
				matrix = (DenseMatrix<Complex<T>>)BaseMatrix.Clone();

			// get the matrix size (square matrix)
			int n = matrix.RowCount;

			// create containers for the raw data
			var eigenvectors = Matrix<Complex<T>>.Create(n, n);
			// The eigenvalues are complex in general, unlike in the Hermitian case.
			var eigenvalues = Vector<Complex<T>>.Create(n);

			// compute the decomposition
			int i;
			// The same eigenvector storage is passed for both the left and the right outputs; with
			// 'N' only the right ones are written.
			CoreImplementations<T>.Decompositions.EigenvalueDecompose(
				'N', 'V', n,
				matrix.Storage,
				eigenvalues.Storage.AsArray1D(),
				eigenvectors.Storage,
				eigenvectors.Storage,
				out i);

			// determine whether our matrix is singular
			if (Operations<T>.IsZero(eigenvalues.AbsoluteMin().Re))
				SetSingular();

			// set results
			Eigenvectors = eigenvectors;
			// HasComplexEigenvalues is never set here and keeps its false default.
			Eigenvalues = eigenvalues;

			// the job is done
			Done = true;
		}

		/// <summary>
		/// Compares each eigenvalue's magnitude with the real part of the tolerance; a tolerance of
		/// zero counts every eigenvalue.
		/// </summary>
		public override int Rank(Complex<T> tolerance)
		{
			// This is the number of eigenvalues that are not zero.
			Decompose();
			int r = 0;
			for (int i = 0; i < Eigenvalues.Length; ++i)
			{
				if (Operations<T>.GreaterThanOrEqual(Eigenvalues.GetValue(i).Magnitude, tolerance.Re))
					r++;
			}
			return r;
		}
	}
}
