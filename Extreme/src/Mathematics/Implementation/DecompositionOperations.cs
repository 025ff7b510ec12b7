/*
 * Abstract contract for dense and band matrix factorizations (LU, QR, Cholesky, symmetric and
 * Hermitian indefinite, SVD, eigenvalue) and for the solves, inverses and condition estimates
 * built on them. It declares two parallel sets: one over TComplex arrays and one over TReal
 * arrays, with real reciprocal conditions and real singular values in both. Parameters follow
 * LAPACK conventions (m, n, nrhs, ipiv, jobz, kl, ku, kd), and every routine reports status
 * through an out int info. A concrete subclass supplies every routine plus Name and Platform; the
 * base supplies ImplementedType and a default parallelism of 1.
 */
using System;
using System.Reflection;
using Extreme.Collections;

namespace Extreme.Mathematics.Implementation
{
	/// <summary>
	/// The debugger shows the implementation's Name, which each subclass defines.
	/// </summary>
	[System.Diagnostics.DebuggerDisplay("{Name}")]
	public abstract class DecompositionOperations<TReal, TComplex>:
      IImplementation, IParallelized
	{
		protected DecompositionOperations()
		{

		}

		#region General methods

		/// <summary>
		/// Factors the m×n matrix in place in a; ipiv receives the row interchanges that the later
		/// LU calls need.
		/// </summary>
		public abstract void LUDecompose(int m, int n, Array2D<TComplex> a,
			Array1D<int> ipiv, out int info);

		/// <summary>
		/// Expects a and ipiv as LUDecompose leaves them. trans selects solving with A, its
		/// transpose, or its conjugate transpose; b is overwritten with the solution.
		/// </summary>
		public abstract void LUSolve(TransposeOperation trans, int n, int nrhs,
			Array2D<TComplex> a, Array1D<int> ipiv, Array2D<TComplex> b, out int info);

		public abstract void LUInvert(int n, Array2D<TComplex> a,
			Array1D<int> ipiv, out int info);

		/// <summary>
		/// anorm is the norm of the original matrix, so it must be computed before decomposing
		/// overwrites a. rcond receives the reciprocal condition estimate.
		/// </summary>
		public abstract void LUEstimateCondition(MatrixNorm norm, int n,
			Array2D<TComplex> a, TReal anorm, out TReal rcond, out int info);

		/// <summary>
		/// tau receives the scalar factors of the elementary reflectors; together with a, they
		/// encode Q.
		/// </summary>
		public abstract void QRDecompose(int m, int n, Array2D<TComplex> a,
			Array1D<TComplex> tau, out int info);

		/// <summary>
		/// Applies the Q stored in a and tau to c from the side given by side. k is the number of
		/// reflectors.
		/// </summary>
		public abstract void QRUnitaryMultiply(MatrixOperationSide side, TransposeOperation trans,
			int m, int n, int k, Array2D<TComplex> a, Array1D<TComplex> tau,
			Array2D<TComplex> c, out int info);

		/// <summary>
		/// diag states whether the diagonal is unit, in which case its stored values are not used.
		/// </summary>
		public abstract void TriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans,
			MatrixDiagonal diag, int n, int nrhs, Array2D<TComplex> a, Array2D<TComplex> b, 
			out int info);

		public abstract void TriangularInvert(MatrixTriangle storageTriangle, MatrixDiagonal diag,
			int n, Array2D<TComplex> a, out int info);

		public abstract void TriangularEstimateCondition(MatrixNorm norm,
			MatrixTriangle storageTriangle, MatrixDiagonal diag, int n,
			Array2D<TComplex> a, out TReal rcond, out int info);

		public abstract void CholeskyDecompose(MatrixTriangle storageTriangle, int n,
			Array2D<TComplex> a, out int info);

		public abstract void CholeskyInvert(MatrixTriangle storageTriangle, int n,
			Array2D<TComplex> a, out int info);

		public abstract void CholeskySolve(MatrixTriangle storageTriangle, int n, int nrhs,
			Array2D<TComplex> a, Array2D<TComplex> b, out int info);

		public abstract void CholeskyEstimateCondition(MatrixTriangle storageTriangle, int n,
			Array2D<TComplex> a, TReal aNorm, out TReal rcond, out int info);

		/// <summary>
		/// Complex counterpart of SymmetricDecompose. ipiv records the pivoting that
		/// HermitianSolve, HermitianInvert and HermitianEstimateCondition expect.
		/// </summary>
		public abstract void HermitianDecompose(MatrixTriangle uplo, int n,
			Array2D<TComplex> a, Array1D<int> ipiv, out int info);

		public abstract void HermitianSolve(MatrixTriangle uplo, int n, int nrhs,
			Array2D<TComplex> a, Array1D<int> ipiv, Array2D<TComplex> b, out int info);

		public abstract void HermitianInvert(MatrixTriangle uplo, int n,
			Array2D<TComplex> a, Array1D<int> ipiv, out int info);

		public abstract void HermitianEstimateCondition(MatrixTriangle uplo, int n,
			Array2D<TComplex> a, Array1D<int> ipiv, TReal anorm, out TReal rcond, out int info);


		/// <summary>
		/// jobz selects how much of u and vt is computed. Singular values are real, so s is TReal
		/// even in the complex set.
		/// </summary>
		public abstract void SingularValueDecompose(char jobz, int m, int n,
			Array2D<TComplex> a, Array1D<TReal> s,
			Array2D<TComplex> u, Array2D<TComplex> vt, out int info);

		/// <summary>
		/// Hermitian eigenvalues are real, so w is TReal.
		/// </summary>
		public abstract void HermitianEigenvalueDecompose(char jobz, MatrixTriangle uplo, int n,
			Array2D<TComplex> a, Array1D<TReal> w, out int info);

		/// <summary>
		/// Complex eigenvalues go into a single TComplex array. The real overload splits them into
		/// wr and wi instead.
		/// </summary>
		public abstract void EigenvalueDecompose(char jobvl, char jobvr, int n, Array2D<TComplex> a,
			Array1D<TComplex> w, Array2D<TComplex> vl, Array2D<TComplex> vr, out int info);

		/// <summary>
		/// ab holds the matrix in band storage with kl subdiagonals and ku superdiagonals.
		/// </summary>
		public abstract void BandLUDecompose(int m, int n, int kl, int ku, Array2D<TComplex> ab,
			Array1D<int> ipiv, out int info);

		public abstract void BandLUSolve(TransposeOperation trans, int n, int kl, int ku,
			int nrhs, Array2D<TComplex> ab, Array1D<int> ipiv, Array2D<TComplex> b, out int info);

		public abstract void BandLUEstimateCondition(MatrixNorm norm, int n, int kl, int ku,
			Array2D<TComplex> ab, Array1D<int> ipiv, TReal anorm, out TReal rcond, out int info);

		/// <summary>
		/// kd is the number of sub- or superdiagonals kept in ab for the triangle uplo names.
		/// </summary>
		public abstract void BandCholeskyDecompose(MatrixTriangle uplo, int n, int kd,
			Array2D<TComplex> ab, out int info);

		public abstract void BandCholeskySolve(MatrixTriangle uplo, int n, int kd, int nrhs,
			Array2D<TComplex> ab, Array2D<TComplex> b, out int info);

		public abstract void BandCholeskyEstimateCondition(MatrixTriangle uplo, int n, int kd,
			Array2D<TComplex> ab, TReal anorm, out TReal rcond, out int info);

		#endregion

		#region Real functions

		/// <summary>
		/// Real-valued counterparts of the routines above, overloaded on the array element type.
		/// </summary>
		public abstract void LUDecompose(int m, int n, Array2D<TReal> a,
			Array1D<int> ipiv, out int info);

		public abstract void LUSolve(TransposeOperation trans, int n, int nrhs,
			Array2D<TReal> a, Array1D<int> ipiv, Array2D<TReal> b, out int info);

		public abstract void LUInvert(int n, Array2D<TReal> a,
			Array1D<int> ipiv, out int info);

		public abstract void LUEstimateCondition(MatrixNorm norm, int n,
			Array2D<TReal> a, TReal anorm, out TReal rcond, out int info);

		public abstract void QRDecompose(int m, int n, Array2D<TReal> a,
			Array1D<TReal> tau, out int info);

		/// <summary>
		/// Column-pivoted QR: jpvt records the column permutation. Only the real set declares it.
		/// </summary>
		public abstract void QRDecompose(int m, int n, Array2D<TReal> a,
			Array1D<int> jpvt, Array1D<TReal> tau, out int info);

		/// <summary>
		/// Real counterpart of QRUnitaryMultiply; Q is orthogonal here.
		/// </summary>
		public abstract void QROrthogonalMultiply(MatrixOperationSide side, TransposeOperation trans,
			int m, int n, int k, Array2D<TReal> a, Array1D<TReal> tau,
			Array2D<TReal> c, out int info);

		public abstract void TriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans,
			MatrixDiagonal diag, int n, int nrhs, Array2D<TReal> a, Array2D<TReal> b, 
			out int info);

		public abstract void TriangularInvert(MatrixTriangle storageTriangle, MatrixDiagonal diag,
			int n, Array2D<TReal> a, out int info);

		public abstract void TriangularEstimateCondition(MatrixNorm norm,
			MatrixTriangle storageTriangle, MatrixDiagonal diag, int n,
			Array2D<TReal> a, out TReal rcond, out int info);

		public abstract void CholeskyDecompose(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, out int info);

		public abstract void CholeskyInvert(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, out int info);

		public abstract void CholeskySolve(MatrixTriangle storageTriangle, int n, int nrhs,
			Array2D<TReal> a, Array2D<TReal> b, out int info);

		public abstract void CholeskyEstimateCondition(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, TReal anorm, out TReal rcond, out int info);


		public abstract void SymmetricDecompose(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, Array1D<int> ipiv, out int info);

		public abstract void SymmetricSolve(MatrixTriangle storageTriangle, int n, int nrhs,
			Array2D<TReal> a, Array1D<int> ipiv, Array2D<TReal> b, out int info);

		public abstract void SymmetricInvert(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, Array1D<int> ipiv, out int info);

		public abstract void SymmetricEstimateCondition(MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, Array1D<int> ipiv, TReal anorm, out TReal rcond, out int info);


		public abstract void SingularValueDecompose(char jobz, int m, int n,
			Array2D<TReal> a, Array1D<TReal> s,
			Array2D<TReal> u, Array2D<TReal> vt, out int info);

		public abstract void SymmetricEigenvalueDecompose(char jobz, MatrixTriangle storageTriangle, int n,
			Array2D<TReal> a, Array1D<TReal> w, out int info);

		/// <summary>
		/// Real input can have complex-conjugate eigenvalue pairs, so real and imaginary parts are
		/// returned separately in wr and wi.
		/// </summary>
		public abstract void EigenvalueDecompose(char jobvl, char jobvr, int n, Array2D<TReal> a,
			Array1D<TReal> wr, Array1D<TReal> wi, Array2D<TReal> vl, Array2D<TReal> vr,
			out int info);

		public abstract void BandLUDecompose(int m, int n, int kl, int ku, Array2D<TReal> ab,
			Array1D<int> ipiv, out int info);

		public abstract void BandLUSolve(TransposeOperation trans, int n, int kl, int ku,
			int nrhs, Array2D<TReal> ab, Array1D<int> ipiv, Array2D<TReal> b, out int info);

		public abstract void BandLUEstimateCondition(MatrixNorm norm, int n, int kl, int ku,
			Array2D<TReal> ab, Array1D<int> ipiv, TReal anorm, out TReal rcond, out int info);

		/// <summary>
		/// Band triangular solve is declared only for real matrices.
		/// </summary>
		public abstract void BandTriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans,
			MatrixDiagonal diag, int n, int kd, int nrhs, Array2D<TReal> ab, Array2D<TReal> b,
			out int info);

		public abstract void BandCholeskyDecompose(MatrixTriangle storageTriangle, int n, int kd,
			Array2D<TReal> ab, out int info);

		public abstract void BandCholeskySolve(MatrixTriangle storageTriangle, int n, int kd, int nrhs,
			Array2D<TReal> ab, Array2D<TReal> b, out int info);

		public abstract void BandCholeskyEstimateCondition(MatrixTriangle storageTriangle, int n, int kd,
			Array2D<TReal> ab, TReal aNorm, out TReal rcond, out int info);

		#endregion

		#region IImplementation Members

		public abstract string Name
		{
			get;
		}

		/// <summary>
		/// Every subclass reports this abstract base type, not its own type.
		/// </summary>
		public Type ImplementedType
		{
			get { return typeof(DecompositionOperations<TReal, TComplex>); }
		}

		public abstract System.Reflection.ProcessorArchitecture Platform
		{
			get;
		}

		#endregion

		#region IParallelized Members

		/// <summary>
		/// Defaults to 1 with an ignored setter. Subclasses may override both accessors.
		/// </summary>
		public virtual int MaxDegreeOfParallelism
		{
			get { return 1; }
			set {}
		}

		public virtual bool HasSharedDegreeOfParallelism
		{
			get { return false; }
		}

		#endregion
	}
}
