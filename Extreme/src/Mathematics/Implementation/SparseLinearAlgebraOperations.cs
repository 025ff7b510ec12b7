/*
 * Abstract base for sparse linear algebra kernels over one real and one complex element type.
 * Sparse matrix products and triangular solves are abstract and take the matrix as a value array
 * plus row index and begin/end pointer arrays. The sparse vector kernels come with default loops.
 * Those loops work on a compressed vector: n values in x paired with n zero-based positions in
 * indx, which address elements of a strided slice y. Gather and Scatter with the same indx move
 * values out of y and back into it. Parallelism defaults to a single thread.
 */
using System;
using System.Diagnostics;
using Extreme.Collections;

namespace Extreme.Mathematics.Implementation
{
	/// <summary>
	/// Defines a set of methods to perform also called BLAS-like extensions.
	/// </summary>
	/// <remarks>This class serves only to facilitate working with sparse
	/// matrices in Compressed Sparse Row (CSR) format.</remarks>
	[DebuggerDisplay("{Name}")]
	public abstract class SparseLinearAlgebraOperations<TReal, TComplex> :
		IImplementation, IParallelized
	{
		public abstract string Name
		{
			get;
		}

		public abstract System.Reflection.ProcessorArchitecture Platform
		{
			get;
		}

		/// <summary>
		/// Abstract, so a subclass supplies the kernel. The sparse operand comes as values a with
		/// the arrays aRows, aPointerB and aPointerE. The dense operand and the result are strided
		/// slices of length governed by m and k.
		/// </summary>
		public abstract void MultiplyAndAddInPlace(
			TransposeOperation transA,
			int m, int k,
			TReal alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TReal[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			ArraySlice<TReal> x,
			TReal beta, ArraySlice<TReal> y);

		public abstract void TriangularSolve(
			TransposeOperation transA,
			int m,
			TReal alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TReal[] a, int[] aRows, int[] aPointerB, int[] aPointerE,
			ArraySlice<TReal> x,
			ArraySlice<TReal> y);

		/// <summary>
		/// Multi-column form of the product above: b and c are two-dimensional arrays, and n gives
		/// their column count.
		/// </summary>
		public abstract void MultiplyAndAddInPlace(
			TransposeOperation transA,
			int m, int n, int k,
			TReal alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TReal[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			Array2D<TReal> b,
			TReal beta, Array2D<TReal> c);

		public abstract void TriangularSolve(
			TransposeOperation transA,
			int m, int n,
			TReal alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TReal[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			Array2D<TReal> b,
			Array2D<TReal> c);
		
		/// <summary>
		/// The complex overloads mirror the real ones parameter for parameter; only the element
		/// type changes.
		/// </summary>
		public abstract void MultiplyAndAddInPlace(
			TransposeOperation transA,
			int m, int k,
			TComplex alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TComplex[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			ArraySlice<TComplex> x,
			TComplex beta, ArraySlice<TComplex> y);

		public abstract void TriangularSolve(
			TransposeOperation transA,
			int m,
			TComplex alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TComplex[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			ArraySlice<TComplex> x,
			ArraySlice<TComplex> y);

		public abstract void MultiplyAndAddInPlace(
			TransposeOperation transA,
			int m, int n, int k,
			TComplex alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TComplex[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			Array2D<TComplex> b,
			TComplex beta, Array2D<TComplex> c);

		public abstract void TriangularSolve(
			TransposeOperation transA,
			int m, int n,
			TComplex alpha,
			MatrixStructure structure,
			MatrixTriangle storageTriangle,
			MatrixDiagonal matrixDiagonal,
			TComplex[] a, int[] aRows, int[] aPointerB,  int[] aPointerE,
			Array2D<TComplex> b,
			Array2D<TComplex> c);

		/// <summary>
		/// Returns the abstract base type rather than GetType(), so every subclass reports this
		/// same type.
		/// </summary>
		public Type ImplementedType
		{
			get
			{
				return typeof(SparseLinearAlgebraOperations<TReal, TComplex>);
			}
		}

		/// <summary>
		/// Defaults to one thread. A subclass must override both accessors for a setting to take
		/// effect.
		/// </summary>
		public virtual int MaxDegreeOfParallelism
		{
			get
			{
				return 1;
			}

			// The empty setter discards the value, so the getter above keeps returning 1.
			set
			{}
		}

		public virtual bool HasSharedDegreeOfParallelism
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// BLAS operation: Dot product.
		/// </summary>
		/// <remarks>Represents 'ddot'.</remarks>
		public virtual TReal DotProduct(
			int n,
			Array1D<TReal> x, Array1D<int> indx,
			ArraySlice<TReal> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Accumulates x[i]*y[indx[i]] over i < n. For example, x={2,3}, indx={0,4}, y[0]=1 and
			// y[4]=5 give 2*1+3*5=17. When n is 0, the result is Zero.
			var r = Operations<TReal>.Zero;
			for (int i = 0; i < n; i++)
			{
				var j = indx[i];
				r = Operations<TReal>.Add(r,
					Operations<TReal>.Multiply(x[i], y[j]));
			}
			return r;
		}

		/// <summary>
		/// BLAS operation: Scaling and adding two vectors.
		/// </summary>
		/// <remarks>
		/// Represents 'daxpy'.
		/// </remarks>
		public virtual void ScaleAndAddInPlace(int n, TReal alpha,
			Array1D<TReal> x, Array1D<int> indx,
			ArraySlice<TReal> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Computes the storage position yo + j*ys directly instead of going through the
			// indexer. For example, offset 2, stride 3 and j=4 address Values[14]. A repeated
			// index in indx adds alpha*x[i] to the same element more than once.
			int ys = y.Stride, yo = y.Offset;
			for (int i = 0; i < n; i++)
			{
				var j = indx[i];
				var k = yo + j * ys;
				y.Values[k] = Operations<TReal>.Add(y.Values[k],
					Operations<TReal>.Multiply(alpha, x[i]));
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Gather vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dgthr'.
		/// </remarks>
		public virtual void Gather(int n,
			ArraySlice<TReal> y, Array1D<TReal> x, Array1D<int> indx)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Reads the raw arrays and offsets once before the loop. x is addressed as Values[xo +
			// i], so no stride is applied to it.
			var xv = x.Values;
			var yv = y.Values;
			var iv = indx.Values;
			var xo = x.Offset;
			var yo = y.Offset;
			var io = indx.Offset;
			int ys = y.Stride;

			// With unit stride the multiply is skipped. Both branches address the same element of
			// y.
			if (ys == 1)
			{
				for (int i = 0; i < n; i++)
				{
					xv[i + xo] = yv[iv[i + io] + yo];
				}
			}
			else
			{
				for (int i = 0; i < n; i++)
				{
					// For example, ys=2, yo=1 and indx[i]=3 read yv[7].
					xv[i + xo] = yv[ys * iv[i + io] + yo];
				}
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Gather vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dgthrz'.
		/// </remarks>
		public virtual void GatherAndZero(int n,
			ArraySlice<TReal> y, Array1D<TReal> x, Array1D<int> indx)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Each addressed y element is read into x before it is zeroed. With a repeated index,
			// the second read therefore sees the zero written by the first.
			var zero = Operations<TReal>.Zero;

			// Both branches map the logical index through y.GetIndex, so stride is handled the
			// same way in each.
			if (y.Stride == 1)
			{
				for (int i = 0; i < n; i++)
				{
					var j = y.GetIndex(indx[i]);
					x[i] = y.Values[j];
					y.Values[j] = zero;
				}
			}
			else
			{
				for (int i = 0; i < n; i++)
				{
					var j = y.GetIndex(indx[i]);
					x[i] = y.Values[j];
					y.Values[j] = zero;
				}
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Scatter vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dsctr'.
		/// </remarks>
		public void Scatter(int n,
			Array1D<TReal> x, Array1D<int> indx,
			ArraySlice<TReal> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// For distinct indices this undoes Gather. If an index repeats, the later x value
			// overwrites the earlier one. The method is not virtual, so subclasses cannot replace
			// it.
			for (int i = 0; i < n; i++)
			{
				// 0-based, as in Gather.
				y[indx[i]] = x[i];
			}
		}

		/// <summary>
		/// BLAS operation: Dot product.
		/// </summary>
		/// <remarks>Represents 'ddot'.</remarks>
		public virtual TComplex DotProduct(
			int n,
			Array1D<TComplex> x, Array1D<int> indx,
			ArraySlice<TComplex> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Plain products are summed; neither operand is conjugated.
			var r = Operations<TComplex>.Zero;
			for (int i = 0; i < n; i++)
			{
				var j = indx[i];
				r = Operations<TComplex>.Add(r,
					Operations<TComplex>.Multiply(x[i], y[j]));
			}
			return r;
		}

		/// <summary>
		/// BLAS operation: Scaling and adding two vectors.
		/// </summary>
		/// <remarks>
		/// Represents 'daxpy'.
		/// </remarks>
		public virtual void ScaleAndAddInPlace(int n, TComplex alpha,
			Array1D<TComplex> x, Array1D<int> indx,
			ArraySlice<TComplex> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Unlike the real overload, this one addresses y through its indexer rather than
			// computing storage positions.
			for (int i = 0; i < n; i++)
			{
				var j = indx[i];
				y[j] = Operations<TComplex>.Add(y[j],
					Operations<TComplex>.Multiply(alpha, x[i]));
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Gather vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dgthr'.
		/// </remarks>
		public virtual void Gather(int n,
			ArraySlice<TComplex> y, Array1D<TComplex> x, Array1D<int> indx)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// Both sides go through their indexers, so offsets and the stride of y are applied by
			// the slice types.
			for (int i = 0; i < n; i++)
			{
				x[i] = y[indx[i]];
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Gather vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dgthrz'.
		/// </remarks>
		public virtual void GatherAndZero(int n,
			ArraySlice<TComplex> y, Array1D<TComplex> x, Array1D<int> indx)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			var zero = Operations<TComplex>.Zero;

			// The read must come before the zeroing write, or x would receive zero.
			for (int i = 0; i < n; i++)
			{
				var j = indx[i];
				x[i] = y[j];
				y[j] = zero;
			}
		}

		/// <summary>
		/// Sparse BLAS operation: Scatter vector elements.
		/// </summary>
		/// <remarks>
		/// Represents 'dsctr'.
		/// </remarks>
		public void Scatter(int n,
			Array1D<TComplex> x, Array1D<int> indx,
			ArraySlice<TComplex> y)
		{
			if (ReferenceEquals(x, null)) throw new ArgumentNullException("x");
			if (ReferenceEquals(indx, null)) throw new ArgumentNullException("indx");
			if (ReferenceEquals(y, null)) throw new ArgumentNullException("y");

			// The complex Scatter follows the same rules as the real one: later duplicates win,
			// and it cannot be overridden.
			for (int i = 0; i < n; i++)
			{
				// 0-based, as in Gather.
				y[indx[i]] = x[i];
			}
		}
	}
}
