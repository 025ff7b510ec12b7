using System;
using System.Diagnostics;
using Extreme.Collections;

namespace Extreme.Mathematics.Implementation
{
	/// <summary>
	/// Contract for dense BLAS-like back-ends, with one overload set for the real element type
	/// and one for the complex type. Norms and scale factors of complex operands are real.
	/// </summary>
	[DebuggerDisplay("{Name}")]
	public abstract class LinearAlgebraOperations<TReal, TComplex> :
		IImplementation, IParallelized
	{
		protected LinearAlgebraOperations()
		{
		}

		#region Error reporting

		/// <summary>
		/// Reports that argument number info of the routine srname had an illegal value.
		/// </summary>
		public virtual void XERBLA(string srname, int info)
		{
			Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ThrowLapackError(srname.Trim(), info);
		}

		/// <summary>
		/// Called by the routines in the place of XERBLA with the routine name and the position
		/// of the bad argument.
		/// </summary>
		public virtual void OptimalWorkspaceSize(string srname, int info)
		{
			XERBLA(srname, info);
		}

		#endregion

		#region Real operations

		public abstract void MultiplyInPlace(int n, TReal alpha, ArraySlice<TReal> x);
		public abstract void MultiplyAndAddInPlace(int n, TReal alpha, ArraySlice<TReal> x, ArraySlice<TReal> y);
		public abstract void Swap(int n, ArraySlice<TReal> x, ArraySlice<TReal> y);
		public abstract void Copy(int n, ArraySlice<TReal> x, ArraySlice<TReal> y);
		public abstract TReal TwoNorm(int n, ArraySlice<TReal> x);
		public abstract TReal OneNorm(int n, ArraySlice<TReal> x);
		public abstract int AbsoluteMaxIndex(int n, ArraySlice<TReal> x);
		public abstract void CreateGivensRotation(ref TReal a, ref TReal b, ref TReal c, ref TReal s);
		public abstract void CreateModifiedGivensRotation(ref TReal d1, ref TReal d2, ref TReal x1, TReal y1, TReal[] param);
		public abstract void ApplyModifiedGivensRotation(int n, ArraySlice<TReal> x, ArraySlice<TReal> y, TReal[] param);
		public abstract void Rotate(int n, ArraySlice<TReal> x, ArraySlice<TReal> y, TReal c, TReal s);
		public abstract TReal DotProduct(int n, ArraySlice<TReal> x, ArraySlice<TReal> y);
		public abstract void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, TReal alpha, Array2D<TReal> a, ArraySlice<TReal> x, TReal beta, ArraySlice<TReal> y);
		public abstract void TriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<TReal> a, ArraySlice<TReal> x);
		public abstract void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<TReal> a, ArraySlice<TReal> x);
		public abstract void SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, TReal alpha, Array2D<TReal> a, ArraySlice<TReal> x, TReal beta, ArraySlice<TReal> y);
		public abstract void RankUpdate(int m, int n, TReal alpha, ArraySlice<TReal> x, ArraySlice<TReal> y, Array2D<TReal> a);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, TReal alpha, ArraySlice<TReal> x, Array2D<TReal> a);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, TReal alpha, ArraySlice<TReal> x, ArraySlice<TReal> y, Array2D<TReal> a);
		public abstract void BandMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int kl, int ku, TReal alpha, Array2D<TReal> a, ArraySlice<TReal> x, TReal beta, ArraySlice<TReal> y);
		public abstract void BandSymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, int k, TReal alpha, Array2D<TReal> a, ArraySlice<TReal> x, TReal beta, ArraySlice<TReal> y);
		public abstract void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<TReal> a, ArraySlice<TReal> x);
		public abstract void BandTriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<TReal> a, ArraySlice<TReal> x);
		public abstract void MultiplyAndAddInPlace(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, TReal alpha, Array2D<TReal> a, Array2D<TReal> b, TReal beta, Array2D<TReal> c);
		public abstract void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, TReal alpha, Array2D<TReal> a, Array2D<TReal> b, TReal beta, Array2D<TReal> c);
		public abstract void TriangularMultiplyInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, TReal alpha, Array2D<TReal> a, Array2D<TReal> b);
		public abstract void TriangularSolveInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, TReal alpha, Array2D<TReal> a, Array2D<TReal> b);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TReal alpha, Array2D<TReal> a, TReal beta, Array2D<TReal> c);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TReal alpha, Array2D<TReal> a, Array2D<TReal> b, TReal beta, Array2D<TReal> c);
		public abstract void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<TReal> a, Array2D<TReal> b);
		public abstract TReal FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<TReal> a);
		public abstract TReal TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<TReal> a);
		public abstract TReal SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<TReal> a);

		#endregion

		#region Complex operations

		public abstract void MultiplyInPlace(int n, TReal alpha, ArraySlice<TComplex> x);
		public abstract void MultiplyInPlace(int n, TComplex alpha, ArraySlice<TComplex> x);
		public abstract void MultiplyAndAddInPlace(int n, TComplex alpha, ArraySlice<TComplex> x, ArraySlice<TComplex> y);
		public abstract void Swap(int n, ArraySlice<TComplex> x, ArraySlice<TComplex> y);
		public abstract void Copy(int n, ArraySlice<TComplex> x, ArraySlice<TComplex> y);
		public abstract TReal TwoNorm(int n, ArraySlice<TComplex> x);
		public abstract TReal RealOneNorm(int n, ArraySlice<TComplex> x);
		public abstract int AbsoluteMaxIndex(int n, ArraySlice<TComplex> x);
		public abstract void Rotate(int n, ArraySlice<TComplex> x, ArraySlice<TComplex> y, TReal c, TReal s);
		public abstract TComplex DotProduct(int n, ArraySlice<TComplex> x, ArraySlice<TComplex> y);
		public abstract TComplex ConjugateDotProduct(int n, ArraySlice<TComplex> x, ArraySlice<TComplex> y);
		public abstract void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, TComplex alpha, Array2D<TComplex> a, ArraySlice<TComplex> x, TComplex beta, ArraySlice<TComplex> y);
		public abstract void TriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<TComplex> a, ArraySlice<TComplex> x);
		public abstract void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<TComplex> a, ArraySlice<TComplex> x);
		public abstract void RankUpdate(int m, int n, TComplex alpha, ArraySlice<TComplex> x, ArraySlice<TComplex> y, Array2D<TComplex> a);
		public abstract void ConjugateRankUpdate(int m, int n, TComplex alpha, ArraySlice<TComplex> x, ArraySlice<TComplex> y, Array2D<TComplex> a);
		public abstract void HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, TComplex alpha, Array2D<TComplex> a, ArraySlice<TComplex> x, TComplex beta, ArraySlice<TComplex> y);
		public abstract void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, TReal alpha, ArraySlice<TComplex> x, Array2D<TComplex> a);
		public abstract void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, TComplex alpha, ArraySlice<TComplex> x, ArraySlice<TComplex> y, Array2D<TComplex> a);
		public abstract void BandMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int kl, int ku, TComplex alpha, Array2D<TComplex> a, ArraySlice<TComplex> x, TComplex beta, ArraySlice<TComplex> y);
		public abstract void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<TComplex> a, ArraySlice<TComplex> x);
		public abstract void BandTriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<TComplex> a, ArraySlice<TComplex> x);
		public abstract void MultiplyAndAddInPlace(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b, TComplex beta, Array2D<TComplex> c);
		public abstract void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b, TComplex beta, Array2D<TComplex> c);
		public abstract void HermitianMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b, TComplex beta, Array2D<TComplex> c);
		public abstract void TriangularMultiplyInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b);
		public abstract void TriangularSolveInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TComplex alpha, Array2D<TComplex> a, TComplex beta, Array2D<TComplex> c);
		public abstract void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b, TComplex beta, Array2D<TComplex> c);
		public abstract void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TReal alpha, Array2D<TComplex> a, TReal beta, Array2D<TComplex> c);
		public abstract void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, TComplex alpha, Array2D<TComplex> a, Array2D<TComplex> b, TReal beta, Array2D<TComplex> c);
		public abstract void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<TComplex> a, Array2D<TComplex> b);
		public abstract TReal FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<TComplex> a);
		public abstract TReal TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<TComplex> a);
		public abstract TReal SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<TComplex> a);
		public abstract TReal HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<TComplex> a);

		/// <summary>
		/// y := alpha * A * x + beta * y for the complex symmetric (not Hermitian) band matrix A of
		/// order n with k off-diagonals, whose storageTriangle half is stored by columns in a with
		/// the diagonal in row k (upper) or row 0 (lower).
		/// </summary>
		public virtual void BandSymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, int k, TComplex alpha, Array2D<TComplex> a, ArraySlice<TComplex> x, TComplex beta, ArraySlice<TComplex> y)
		{
			if (n == 0 || (Operations<TComplex>.IsZero(alpha) && Operations<TComplex>.IsOne(beta)))
				return;
			if (!Operations<TComplex>.IsOne(beta))
			{
				for (int i = 0; i < n; i++)
					y[i] = Operations<TComplex>.IsZero(beta) ? Operations<TComplex>.Zero : Operations<TComplex>.Multiply(beta, y[i]);
			}
			if (Operations<TComplex>.IsZero(alpha))
				return;
			bool upper = storageTriangle == MatrixTriangle.Upper;
			for (int j = 0; j < n; j++)
			{
				TComplex temp1 = Operations<TComplex>.Multiply(alpha, x[j]);
				TComplex temp2 = Operations<TComplex>.Zero;
				int first = upper ? Math.Max(0, j - k) : j + 1;
				int last = upper ? j - 1 : Math.Min(n - 1, j + k);
				int offset = upper ? k - j : -j;
				for (int i = first; i <= last; i++)
				{
					TComplex aij = a[offset + i, j];
					y[i] = Operations<TComplex>.Add(y[i], Operations<TComplex>.Multiply(temp1, aij));
					temp2 = Operations<TComplex>.Add(temp2, Operations<TComplex>.Multiply(aij, x[i]));
				}
				TComplex diagonal = a[upper ? k : 0, j];
				y[j] = Operations<TComplex>.Add(y[j], Operations<TComplex>.Add(Operations<TComplex>.Multiply(temp1, diagonal), Operations<TComplex>.Multiply(alpha, temp2)));
			}
		}

		#endregion

		#region IImplementation Members

		public abstract string Name
		{
			get;
		}

		/// <summary>
		/// Fixed to the abstract type itself so every derived back-end registers under the same
		/// contract.
		/// </summary>
		public Type ImplementedType
		{
			get { return typeof(LinearAlgebraOperations<TReal, TComplex>); }
		}

		public abstract System.Reflection.ProcessorArchitecture Platform
		{
			get;
		}

		#endregion

		#region IParallelized Members

		public virtual int MaxDegreeOfParallelism
		{
			get { return 1; }
			set { }
		}

		public virtual bool HasSharedDegreeOfParallelism
		{
			get { return false; }
		}

		#endregion
	}
}
