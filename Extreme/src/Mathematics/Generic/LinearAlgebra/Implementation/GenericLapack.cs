/*
 * Carries out matrix decompositions, solves, inverses and condition estimates for a real element
 * type T and for Complex<T>, by handing each call to GenericLapackRoutines<T> after sizing any
 * workspace arrays the routine needs. Real-valued calls can instead go to a second
 * DecompositionOperations object taken from a core provider through SetProvider. UseNative picks
 * that object only when one has been attached and the method's own size estimate is greater than
 * the shared threshold of 100. Complex calls, and some real ones such as the symmetric family, run
 * the generic routines in every case. Several methods first call a routine with a length of -1,
 * read the needed length from work[0], then allocate that much and call again.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
	/// <summary>
	/// Provides LAPACK-compatible decomposition methods for arbitrary element types.
	/// </summary>
	public class GenericLapack<T> : DecompositionOperations<T, Complex<T>>
	{
		/// <summary>
		/// There is one of these per closed GenericLapack&lt;T&gt; type. It is built with false, so
		/// its Value is 100, the size that UseNative compares against.
		/// </summary>
		private static SizeThreshold threshold = new SizeThreshold(false);

		/// <summary>
		/// Stays null until SetProvider receives a non-null provider. While it is null, every real
		/// operation runs the generic routine.
		/// </summary>
		private DecompositionOperations<T, Complex<T>> nativeOperations;

		/// <summary>
		/// Leaves nativeOperations null. SetProvider has to be called afterwards for any call to be
		/// routed to a provider.
		/// </summary>
		internal GenericLapack()
		{
		}

		/// <summary>
		/// True only when a provider set is attached and size is strictly greater than the
		/// threshold. Callers cast to long before multiplying, so products such as n*n*n do not
		/// overflow int. For example, n = 5 gives 125 for the cubic checks and qualifies. n = 10
		/// gives 100 for the n*n checks, which is not greater, so the generic routine runs.
		/// </summary>
		private bool UseNative(long size)
		{
			return nativeOperations != null && size > threshold.Value;
		}

		#region Complex operations

		/// <summary>
		/// The complex overloads in this region never consult UseNative. They call the generic
		/// routines directly, passing the caller's arrays through unchanged.
		/// </summary>
		public override void LUDecompose(int m, int n, Array2D<Complex<T>> a, Array1D<int> ipiv, out int info)
		{
			GenericLapackRoutines<T>.Getrf(m, n, a, ipiv, out info);
		}

		public override void LUSolve(TransposeOperation trans, int n, int nrhs, Array2D<Complex<T>> a, Array1D<int> ipiv, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Getrs(trans, n, nrhs, a, ipiv, b, out info);
		}

		public override void LUInvert(int n, Array2D<Complex<T>> a, Array1D<int> ipiv, out int info)
		{
			// Workspace length is n times the block size Ilaenv reports for ZGETRI. With n = 0 the
			// array has length 0.
			int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "ZGETRI", " ", n, -1, -1, -1);
			int lwork = n * blockSize;
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Getri(n, a, ipiv, work, lwork, out info);
		}

		public override void LUEstimateCondition(MatrixNorm norm, int n, Array2D<Complex<T>> a, T anorm, out T rcond, out int info)
		{
			// Gecon receives a complex work array and a real rwork array, each 2n long. No size
			// query is made.
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			Array1D<T> rwork = new Array1D<T>(2 * n);
			GenericLapackRoutines<T>.Gecon(norm, n, a, anorm, out rcond, work, rwork, out info);
		}

		public override void QRDecompose(int m, int n, Array2D<Complex<T>> a, Array1D<Complex<T>> tau, out int info)
		{
			// Work length is n times the ZGEQRF block size, whatever the value of m.
			int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "ZGEQRF", " ", m, n, -1, -1);
			int lwork = n * blockSize;
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Geqrf(m, n, a, tau, work, lwork, out info);
		}

		public override void QRUnitaryMultiply(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<Complex<T>> a, Array1D<Complex<T>> tau, Array2D<Complex<T>> c, out int info)
		{
			// order is n when Q is applied from the left and m when applied from the right. Max(1,
			// order) keeps the work length positive when that dimension is 0.
			int order = side == MatrixOperationSide.Left ? n : m;
			// The option string is the side letter followed by the transpose letter. It goes to
			// Ilaenv so that the block size matches this combination.
			string options = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
			// The block size is capped at 64. For example, Left with m = 200, n = 30 and a
			// reported block size of 32 gives lwork = 30 * 32 = 960.
			int blockSize = System.Math.Min(64, GenericLapackRoutines<T>.Ilaenv(1, "ZUNMQR", options, m, n, k, -1));
			int lwork = System.Math.Max(1, order) * blockSize;
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Unmqr(side, trans, m, n, k, a, tau, c, work, lwork, out info);
		}

		public override void TriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans, MatrixDiagonal diag, int n, int nrhs, Array2D<Complex<T>> a, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Trtrs(storageTriangle, trans, diag, n, nrhs, a, b, out info);
		}

		public override void TriangularInvert(MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, Array2D<Complex<T>> a, out int info)
		{
			GenericLapackRoutines<T>.Trtri(storageTriangle, diag, n, a, out info);
		}

		public override void TriangularEstimateCondition(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, Array2D<Complex<T>> a, out T rcond, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			Array1D<T> rwork = new Array1D<T>(n);
			GenericLapackRoutines<T>.Trcon(norm, storageTriangle, diag, n, a, out rcond, work, rwork, out info);
		}

		public override void CholeskyDecompose(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, out int info)
		{
			GenericLapackRoutines<T>.Potrf(storageTriangle, n, a, out info);
		}

		public override void CholeskyInvert(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, out int info)
		{
			GenericLapackRoutines<T>.Potri(storageTriangle, n, a, out info);
		}

		public override void CholeskySolve(MatrixTriangle storageTriangle, int n, int nrhs, Array2D<Complex<T>> a, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Potrs(storageTriangle, n, nrhs, a, b, out info);
		}

		public override void CholeskyEstimateCondition(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, T aNorm, out T rcond, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			Array1D<T> rwork = new Array1D<T>(n);
			GenericLapackRoutines<T>.Pocon(storageTriangle, n, a, aNorm, out rcond, work, rwork, out info);
		}

		public override void HermitianDecompose(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, Array1D<int> ipiv, out int info)
		{
			// The storage-triangle letter is the Ilaenv option, so the block size depends on which
			// triangle holds the data. lwork is n times that block size.
			int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "ZHETRF", ManagedLapack.ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1);
			int lwork = n * blockSize;
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Hetrf(storageTriangle, n, a, ipiv, work, lwork, out info);
		}

		public override void HermitianSolve(MatrixTriangle storageTriangle, int n, int nrhs, Array2D<Complex<T>> a, Array1D<int> ipiv, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Hetrs(storageTriangle, n, nrhs, a, ipiv, b, out info);
		}

		public override void HermitianInvert(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, Array1D<int> ipiv, out int info)
		{
			// Hetri gets a fixed n-long workspace, with no block-size lookup or query.
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(n);
			GenericLapackRoutines<T>.Hetri(storageTriangle, n, a, ipiv, work, out info);
		}

		public override void HermitianEstimateCondition(MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a, Array1D<int> ipiv, T anorm, out T rcond, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			GenericLapackRoutines<T>.Hecon(storageTriangle, n, a, ipiv, anorm, out rcond, work, out info);
		}

		public override void SingularValueDecompose(char jobz, int m, int n, Array2D<Complex<T>> a, Array1D<T> s, Array2D<Complex<T>> u, Array2D<Complex<T>> vt, out int info)
		{
			// rwork follows a closed formula: 5*min(m,n) when jobz is 'N', otherwise min times the
			// larger of 5min+7 and 2max+2min+1. For m = 6, n = 4 the terms are 27 and 21, so
			// lrwork = 4 * 27 = 108, and iwork is 8*4 = 32.
			int minSize = System.Math.Min(m, n);
			int lrwork = jobz == 'N'
				? 5 * minSize
				: minSize * System.Math.Max(5 * minSize + 7, 2 * System.Math.Max(m, n) + 2 * minSize + 1);
			Array1D<T> rwork = new Array1D<T>(lrwork);
			Array1D<int> iwork = new Array1D<int>(8 * minSize);
			// A one-element work array and lwork = -1 make the first Gesdd call a size query. The
			// length returned in work[0] is converted to int, and a new array of that length is
			// used for the second call. info is overwritten by that second call, so its value is
			// the one the caller sees.
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(1);
			GenericLapackRoutines<T>.Gesdd(jobz, m, n, a, s, u, vt, work, -1, rwork, iwork, out info);
			int lwork = Operations<Complex<T>>.ToInt32.Invoke(work[0]);
			work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Gesdd(jobz, m, n, a, s, u, vt, work, lwork, rwork, iwork, out info);
		}

		public override void HermitianEigenvalueDecompose(char jobz, MatrixTriangle uplo, int n, Array2D<Complex<T>> a, Array1D<T> w, out int info)
		{
			// All three workspaces start at length 1 and are queried together with -1 lengths. The
			// sizes are read from work[0].Re, rwork[0] and iwork[0], and each array is reallocated
			// before the second Heevd call.
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(1);
			Array1D<T> rwork = new Array1D<T>(1);
			Array1D<int> iwork = new Array1D<int>(1);
			GenericLapackRoutines<T>.Heevd(jobz, uplo, n, a, w, work, -1, rwork, -1, iwork, -1, out info);
			int lwork = Operations<T>.ToInt32.Invoke(work[0].Re);
			work = new Array1D<Complex<T>>(lwork);
			int lrwork = Operations<T>.ToInt32.Invoke(rwork[0]);
			rwork = new Array1D<T>(lrwork);
			int liwork = iwork[0];
			iwork = new Array1D<int>(liwork);
			GenericLapackRoutines<T>.Heevd(jobz, uplo, n, a, w, work, lwork, rwork, lrwork, iwork, liwork, out info);
		}

		public override void EigenvalueDecompose(char jobvl, char jobvr, int n, Array2D<Complex<T>> a, Array1D<Complex<T>> w, Array2D<Complex<T>> vl, Array2D<Complex<T>> vr, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(1);
			// rwork has a fixed length of 2n and is reused for both Geev calls. Only work is sized
			// by the query.
			Array1D<T> rwork = new Array1D<T>(2 * n);
			GenericLapackRoutines<T>.Geev(jobvl, jobvr, n, a, w, vl, vr, work, -1, rwork, out info);
			int lwork = Operations<T>.ToInt32.Invoke(work[0].Re);
			work = new Array1D<Complex<T>>(lwork);
			GenericLapackRoutines<T>.Geev(jobvl, jobvr, n, a, w, vl, vr, work, lwork, rwork, out info);
		}

		public override void BandLUDecompose(int m, int n, int kl, int ku, Array2D<Complex<T>> ab, Array1D<int> ipiv, out int info)
		{
			GenericLapackRoutines<T>.Gbtrf(m, n, kl, ku, ab, ipiv, out info);
		}

		public override void BandLUSolve(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<Complex<T>> ab, Array1D<int> ipiv, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Gbtrs(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
		}

		public override void BandLUEstimateCondition(MatrixNorm norm, int n, int kl, int ku, Array2D<Complex<T>> ab, Array1D<int> ipiv, T anorm, out T rcond, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			Array1D<T> rwork = new Array1D<T>(n);
			GenericLapackRoutines<T>.Gbcon(norm, n, kl, ku, ab, ipiv, anorm, out rcond, work, rwork, out info);
		}

		public override void BandCholeskyDecompose(MatrixTriangle uplo, int n, int kd, Array2D<Complex<T>> ab, out int info)
		{
			GenericLapackRoutines<T>.Pbtrf(uplo, n, kd, ab, out info);
		}

		public override void BandCholeskySolve(MatrixTriangle uplo, int n, int kd, int nrhs, Array2D<Complex<T>> ab, Array2D<Complex<T>> b, out int info)
		{
			GenericLapackRoutines<T>.Pbtrs(uplo, n, kd, nrhs, ab, b, out info);
		}

		public override void BandCholeskyEstimateCondition(MatrixTriangle uplo, int n, int kd, Array2D<Complex<T>> ab, T anorm, out T rcond, out int info)
		{
			Array1D<Complex<T>> work = new Array1D<Complex<T>>(2 * n);
			Array1D<T> rwork = new Array1D<T>(n);
			GenericLapackRoutines<T>.Pbcon(uplo, n, kd, ab, anorm, out rcond, work, rwork, out info);
		}

		#endregion

		/// <summary>
		/// For T = double this reads "Generic implementation for System.Double".
		/// </summary>
		public override string Name
		{
			get { return "Generic implementation for " + typeof(T).ToString(); }
		}

		/// <summary>
		/// Reports MSIL whether or not a provider set is attached.
		/// </summary>
		public override System.Reflection.ProcessorArchitecture Platform
		{
			get { return System.Reflection.ProcessorArchitecture.MSIL; }
		}

		/// <summary>
		/// A null provider is ignored rather than clearing the current set. Once attached,
		/// nativeOperations can be replaced here but not removed. UseNative reads it on every call,
		/// so a change takes effect on the next operation.
		/// </summary>
		internal void SetProvider(CoreProvider<T> provider)
		{
			if (!object.ReferenceEquals(provider, null))
				nativeOperations = provider.DecompositionOperations;
		}

		#region Real operations

		/// <summary>
		/// The estimate is the element count m*n. An 8 x 13 matrix (104) goes to the provider when
		/// one is attached; a 10 x 10 matrix (100) does not.
		/// </summary>
		public override void LUDecompose(int m, int n, Array2D<T> a, Array1D<int> ipiv, out int info)
		{
			if (UseNative((long)m * n))
				nativeOperations.LUDecompose(m, n, a, ipiv, out info);
			else
				GenericLapackRoutines<T>.Getrf(m, n, a, ipiv, out info);
		}

		/// <summary>
		/// Scored by n*n, the size of the factored matrix; nrhs is left out.
		/// </summary>
		public override void LUSolve(TransposeOperation trans, int n, int nrhs, Array2D<T> a, Array1D<int> ipiv, Array2D<T> b, out int info)
		{
			if (UseNative((long)n * n))
				nativeOperations.LUSolve(trans, n, nrhs, a, ipiv, b, out info);
			else
				GenericLapackRoutines<T>.Getrs(trans, n, nrhs, a, ipiv, b, out info);
		}

		public override void LUInvert(int n, Array2D<T> a, Array1D<int> ipiv, out int info)
		{
			// This check uses n alone, so the provider's inverse is used only when n is above 100.
			if (UseNative(n))
			{
				nativeOperations.LUInvert(n, a, ipiv, out info);
			}
			else
			{
				// Same workspace rule as the complex overload, but using the DGETRI block size.
				int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "DGETRI", " ", n, -1, -1, -1);
				int lwork = n * blockSize;
				Array1D<T> work = new Array1D<T>(lwork);
				GenericLapackRoutines<T>.Getri(n, a, ipiv, work, lwork, out info);
			}
		}

		/// <summary>
		/// Always generic. The real estimator takes a 4n work array and an n-long int array in
		/// place of the complex work and rwork pair.
		/// </summary>
		public override void LUEstimateCondition(MatrixNorm norm, int n, Array2D<T> a, T anorm, out T rcond, out int info)
		{
			Array1D<T> work = new Array1D<T>(4 * n);
			Array1D<int> iwork = new Array1D<int>(n);
			GenericLapackRoutines<T>.Gecon(norm, n, a, anorm, out rcond, work, iwork, out info);
		}

		public override void QRDecompose(int m, int n, Array2D<T> a, Array1D<T> tau, out int info)
		{
			if (UseNative((long)m * n))
			{
				nativeOperations.QRDecompose(m, n, a, tau, out info);
			}
			else
			{
				int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
				int lwork = n * blockSize;
				Array1D<T> work = new Array1D<T>(lwork);
				GenericLapackRoutines<T>.Geqrf(m, n, a, tau, work, lwork, out info);
			}
		}

		/// <summary>
		/// Column-pivoted overload: jpvt is passed to Geqp3 or to the provider together with tau.
		/// </summary>
		public override void QRDecompose(int m, int n, Array2D<T> a, Array1D<int> jpvt, Array1D<T> tau, out int info)
		{
			if (UseNative((long)m * n))
			{
				nativeOperations.QRDecompose(m, n, a, jpvt, tau, out info);
			}
			else
			{
				int lwork;
				// An empty matrix still gets a one-element workspace. Otherwise lwork = 2n +
				// (n+1)*nb, with nb the DGEQRF block size; for example, n = 10 and nb = 32 give 20
				// + 352 = 372.
				if (System.Math.Min(m, n) == 0)
				{
					lwork = 1;
				}
				else
				{
					int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
					lwork = 2 * n + (n + 1) * blockSize;
				}
				Array1D<T> work = new Array1D<T>(lwork);
				GenericLapackRoutines<T>.Geqp3(m, n, a, jpvt, tau, work, lwork, out info);
			}
		}

		public override void QROrthogonalMultiply(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<T> a, Array1D<T> tau, Array2D<T> c, out int info)
		{
			// Always generic. trans is masked with the element type's TransposeMask before
			// anything reads it, so the option letters, the block-size lookup and DORMQR all see
			// the same masked value.
			trans &= Operations<T>.TransposeMask;
			string options = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
			int blockSize = System.Math.Min(64, GenericLapackRoutines<T>.Ilaenv(1, "DORMQR", options, m, n, k, -1));
			int order = side == MatrixOperationSide.Left ? n : m;
			int lwork = System.Math.Max(1, order) * blockSize;
			Array1D<T> work = new Array1D<T>(lwork);
			GenericLapackRoutines<T>.DORMQR(side, trans, m, n, k, a, tau, c, work, lwork, out info);
		}

		/// <summary>
		/// The symmetric operations in this region have no provider route. The workspace is n times
		/// the DSYTRF block size for the given triangle.
		/// </summary>
		public override void SymmetricDecompose(MatrixTriangle storageTriangle, int n, Array2D<T> a, Array1D<int> ipiv, out int info)
		{
			int blockSize = GenericLapackRoutines<T>.Ilaenv(1, "DSYTRF", ManagedLapack.ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1);
			int lwork = n * blockSize;
			Array1D<T> work = new Array1D<T>(lwork);
			GenericLapackRoutines<T>.Sytrf(storageTriangle, n, a, ipiv, work, lwork, out info);
		}

		public override void SymmetricSolve(MatrixTriangle storageTriangle, int n, int nrhs, Array2D<T> a, Array1D<int> ipiv, Array2D<T> b, out int info)
		{
			GenericLapackRoutines<T>.Sytrs(storageTriangle, n, nrhs, a, ipiv, b, out info);
		}

		public override void SymmetricInvert(MatrixTriangle storageTriangle, int n, Array2D<T> a, Array1D<int> ipiv, out int info)
		{
			// Sytri gets a fixed n-long workspace, as in the Hermitian version.
			Array1D<T> work = new Array1D<T>(n);
			GenericLapackRoutines<T>.Sytri(storageTriangle, n, a, ipiv, work, out info);
		}

		public override void SymmetricEstimateCondition(MatrixTriangle storageTriangle, int n, Array2D<T> a, Array1D<int> ipiv, T anorm, out T rcond, out int info)
		{
			Array1D<T> work = new Array1D<T>(2 * n);
			Array1D<int> iwork = new Array1D<int>(n);
			GenericLapackRoutines<T>.Sycon(storageTriangle, n, a, ipiv, anorm, out rcond, work, iwork, out info);
		}

		/// <summary>
		/// Inversion is scored as n*n*n, so n = 5 (125) already qualifies for the provider.
		/// </summary>
		public override void TriangularInvert(MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, Array2D<T> a, out int info)
		{
			if (UseNative((long)n * n * n))
				nativeOperations.TriangularInvert(storageTriangle, diag, n, a, out info);
			else
				GenericLapackRoutines<T>.Trtri(storageTriangle, diag, n, a, out info);
		}

		public override void TriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans, MatrixDiagonal diag, int n, int nrhs, Array2D<T> a, Array2D<T> b, out int info)
		{
			// Scored by n*n*nrhs. With one right-hand side n must be at least 11 (121); with 10
			// right-hand sides n = 4 (160) is enough.
			if (UseNative((long)n * n * nrhs))
				nativeOperations.TriangularSolve(storageTriangle, trans, diag, n, nrhs, a, b, out info);
			else
				GenericLapackRoutines<T>.Trtrs(storageTriangle, trans, diag, n, nrhs, a, b, out info);
		}

		public override void TriangularEstimateCondition(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int n, Array2D<T> a, out T rcond, out int info)
		{
			if (UseNative((long)n * n))
			{
				nativeOperations.TriangularEstimateCondition(norm, storageTriangle, diag, n, a, out rcond, out info);
			}
			else
			{
				// The generic path gives Trcon 3n real work values and n ints.
				Array1D<T> work = new Array1D<T>(3 * n);
				Array1D<int> iwork = new Array1D<int>(n);
				GenericLapackRoutines<T>.Trcon(norm, storageTriangle, diag, n, a, out rcond, work, iwork, out info);
			}
		}

		public override void CholeskyEstimateCondition(MatrixTriangle storageTriangle, int n, Array2D<T> a, T anorm, out T rcond, out int info)
		{
			if (UseNative((long)n * n))
			{
				nativeOperations.CholeskyEstimateCondition(storageTriangle, n, a, anorm, out rcond, out info);
			}
			else
			{
				Array1D<T> work = new Array1D<T>(3 * n);
				Array1D<int> iwork = new Array1D<int>(n);
				GenericLapackRoutines<T>.Pocon(storageTriangle, n, a, anorm, out rcond, work, iwork, out info);
			}
		}

		public override void CholeskyDecompose(MatrixTriangle storageTriangle, int n, Array2D<T> a, out int info)
		{
			// Factorization is scored cubically, like inversion.
			if (UseNative((long)n * n * n))
				nativeOperations.CholeskyDecompose(storageTriangle, n, a, out info);
			else
				GenericLapackRoutines<T>.Potrf(storageTriangle, n, a, out info);
		}

		public override void CholeskyInvert(MatrixTriangle storageTriangle, int n, Array2D<T> a, out int info)
		{
			if (UseNative((long)n * n * n))
				nativeOperations.CholeskyInvert(storageTriangle, n, a, out info);
			else
				GenericLapackRoutines<T>.Potri(storageTriangle, n, a, out info);
		}

		public override void CholeskySolve(MatrixTriangle storageTriangle, int n, int nrhs, Array2D<T> a, Array2D<T> b, out int info)
		{
			if (UseNative((long)n * n * nrhs))
				nativeOperations.CholeskySolve(storageTriangle, n, nrhs, a, b, out info);
			else
				GenericLapackRoutines<T>.Potrs(storageTriangle, n, nrhs, a, b, out info);
		}

		public override void SingularValueDecompose(char jobz, int m, int n, Array2D<T> a, Array1D<T> s, Array2D<T> u, Array2D<T> vt, out int info)
		{
			// The estimate is 10*m*n, so a matrix this size qualifies sooner than one scored by
			// m*n alone. A 3 x 4 matrix gives 120 and goes to the provider when one is attached.
			if (UseNative(10L * m * n))
			{
				nativeOperations.SingularValueDecompose(jobz, m, n, a, s, u, vt, out info);
			}
			else
			{
				// Real Gesdd takes no rwork. iwork is 8*min(m,n), and work is sized by the same -1
				// query and reallocation as in the complex version.
				Array1D<int> iwork = new Array1D<int>(8 * System.Math.Min(m, n));
				Array1D<T> work = new Array1D<T>(1);
				GenericLapackRoutines<T>.Gesdd(jobz, m, n, a, s, u, vt, work, -1, iwork, out info);
				int lwork = Operations<T>.ToInt32.Invoke(work[0]);
				work = new Array1D<T>(lwork);
				GenericLapackRoutines<T>.Gesdd(jobz, m, n, a, s, u, vt, work, lwork, iwork, out info);
			}
		}

		public override void BandLUDecompose(int m, int n, int kl, int ku, Array2D<T> ab, Array1D<int> ipiv, out int info)
		{
			// Scored by m*n*(kl+ku). With kl = ku = 0 the score is 0 and the generic Gbtrf always
			// runs.
			if (UseNative((long)m * n * (kl + ku)))
				nativeOperations.BandLUDecompose(m, n, kl, ku, ab, ipiv, out info);
			else
				GenericLapackRoutines<T>.Gbtrf(m, n, kl, ku, ab, ipiv, out info);
		}

		public override void BandLUSolve(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<T> ab, Array1D<int> ipiv, Array2D<T> b, out int info)
		{
			if (UseNative((long)n * nrhs * (kl + ku)))
				nativeOperations.BandLUSolve(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
			else
				GenericLapackRoutines<T>.Gbtrs(trans, n, kl, ku, nrhs, ab, ipiv, b, out info);
		}

		public override void BandLUEstimateCondition(MatrixNorm norm, int n, int kl, int ku, Array2D<T> ab, Array1D<int> ipiv, T anorm, out T rcond, out int info)
		{
			// Scored by n*(kl+ku). For example, n = 30 with kl = ku = 2 gives 120.
			if (UseNative((long)n * (kl + ku)))
			{
				nativeOperations.BandLUEstimateCondition(norm, n, kl, ku, ab, ipiv, anorm, out rcond, out info);
			}
			else
			{
				Array1D<T> work = new Array1D<T>(4 * n);
				Array1D<int> iwork = new Array1D<int>(n);
				GenericLapackRoutines<T>.Gbcon(norm, n, kl, ku, ab, ipiv, anorm, out rcond, work, iwork, out info);
			}
		}

		public override void BandTriangularSolve(MatrixTriangle storageTriangle, TransposeOperation trans, MatrixDiagonal diag, int n, int kd, int nrhs, Array2D<T> ab, Array2D<T> b, out int info)
		{
			// With kd = 0 the score is 0, so the generic Tbtrs always runs.
			if (UseNative((long)n * nrhs * kd))
				nativeOperations.BandTriangularSolve(storageTriangle, trans, diag, n, kd, nrhs, ab, b, out info);
			else
				GenericLapackRoutines<T>.Tbtrs(storageTriangle, trans, diag, n, kd, nrhs, ab, b, out info);
		}

		public override void BandCholeskyDecompose(MatrixTriangle storageTriangle, int n, int kd, Array2D<T> ab, out int info)
		{
			// Scored by n*n*kd. For example, n = 10 with kd = 2 gives 200.
			if (UseNative((long)n * n * kd))
				nativeOperations.BandCholeskyDecompose(storageTriangle, n, kd, ab, out info);
			else
				GenericLapackRoutines<T>.Pbtrf(storageTriangle, n, kd, ab, out info);
		}

		public override void BandCholeskySolve(MatrixTriangle storageTriangle, int n, int kd, int nrhs, Array2D<T> ab, Array2D<T> b, out int info)
		{
			if (UseNative((long)n * nrhs * kd))
				nativeOperations.BandCholeskySolve(storageTriangle, n, kd, nrhs, ab, b, out info);
			else
				GenericLapackRoutines<T>.Pbtrs(storageTriangle, n, kd, nrhs, ab, b, out info);
		}

		public override void BandCholeskyEstimateCondition(MatrixTriangle storageTriangle, int n, int kd, Array2D<T> ab, T aNorm, out T rcond, out int info)
		{
			if (UseNative((long)n * n * kd))
			{
				nativeOperations.BandCholeskyEstimateCondition(storageTriangle, n, kd, ab, aNorm, out rcond, out info);
			}
			else
			{
				// The generic path gives Pbcon 3n real work values and n ints.
				Array1D<T> work = new Array1D<T>(3 * n);
				Array1D<int> iwork = new Array1D<int>(n);
				GenericLapackRoutines<T>.Pbcon(storageTriangle, n, kd, ab, aNorm, out rcond, work, iwork, out info);
			}
		}

		public override void SymmetricEigenvalueDecompose(char jobz, MatrixTriangle storageTriangle, int n, Array2D<T> a, Array1D<T> w, out int info)
		{
			// Both lengths start at 1, and that is what they stay when n is 0 or 1.
			int liwork = 1;
			int lwork = 1;
			if (n > 1)
			{
				// With eigenvectors ('V') the lengths are liwork = 5n+3 and lwork = 6n+2n²+1; n =
				// 4 gives 23 and 57. Any other jobz leaves liwork at 1 and sets lwork = 2n+1.
				if (jobz == 'V')
				{
					liwork = 5 * n + 3;
					lwork = 6 * n + 2 * n * n + 1;
				}
				else
				{
					lwork = 2 * n + 1;
				}
				// The length is raised, if needed, to 2n plus n times the DSYTRD block size, so
				// the tridiagonal reduction has room for its blocked path.
				lwork = System.Math.Max(lwork, 2 * n + n * GenericLapackRoutines<T>.Ilaenv(1, "DSYTRD", ManagedLapack.ToLapackChar(storageTriangle).ToString(), n, -1, -1, -1));
			}
			// No size query is made here: Syevd receives the lengths computed above directly. This
			// method never consults the provider.
			Array1D<int> iwork = new Array1D<int>(liwork);
			Array1D<T> work = new Array1D<T>(lwork);
			GenericLapackRoutines<T>.Syevd(jobz, storageTriangle, n, a, w, work, lwork, iwork, liwork, out info);
		}

		public override void EigenvalueDecompose(char jobvl, char jobvr, int n, Array2D<T> a, Array1D<T> wr, Array1D<T> wi, Array2D<T> vl, Array2D<T> vr, out int info)
		{
			// Uses the same cubic score as inversion. On the generic path, work is sized by the -1
			// query before the second Geev call.
			if (UseNative((long)n * n * n))
			{
				nativeOperations.EigenvalueDecompose(jobvl, jobvr, n, a, wr, wi, vl, vr, out info);
			}
			else
			{
				Array1D<T> work = new Array1D<T>(1);
				GenericLapackRoutines<T>.Geev(jobvl, jobvr, n, a, wr, wi, vl, vr, work, -1, out info);
				int lwork = Operations<T>.ToInt32.Invoke(work[0]);
				work = new Array1D<T>(lwork);
				GenericLapackRoutines<T>.Geev(jobvl, jobvr, n, a, wr, wi, vl, vr, work, lwork, out info);
			}
		}

		#endregion

		/// <summary>
		/// Holds the size limit that UseNative compares against. Value is a public field and can be
		/// changed after construction.
		/// </summary>
		internal struct SizeThreshold
		{
			public long Value;

			/// <summary>
			/// true sets long.MaxValue, which no size can exceed, so UseNative would always return
			/// false. false sets 100, the value this class uses.
			/// </summary>
			public SizeThreshold(bool unlimited)
			{
				if (unlimited)
					this.Value = long.MaxValue;
				else
					this.Value = 100L;
			}
		}
	}
}
