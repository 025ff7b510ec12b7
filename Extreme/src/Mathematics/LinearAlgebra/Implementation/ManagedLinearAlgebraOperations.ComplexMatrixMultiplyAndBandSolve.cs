using System;
using Extreme.Collections;
using Standard = System.Math;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
	/// <summary>
	/// Provides managed implementations of linear algebra operations.
	/// </summary>
	public partial class ManagedLinearAlgebraOperations :
		Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, DoubleComplex>,
		Extreme.Mathematics.Implementation.ILinearAlgebraOperations<double>,
		Extreme.Mathematics.Implementation.ILinearAlgebraOperations<DoubleComplex>,
		IImplementation,
		IParallelized
	{
		#region Level 3 BLAS operations

		#region Matrix multiplication

		/// <summary>
		/// Performs the matrix-matrix operation 
		/// C <- alpha * op(A) * op(B) + beta * C
		///	where op(X) is one of:
		///	op(X) = X, op(X) = X^T, or op(X) = conj(X^T).
		/// </summary>
		/// <param name="transA">
		/// Indicates the form of op(A).
		/// </param>
		/// <param name="transB">
		/// Indicates the form of op(B).
		/// </param>
		/// <param name="m">
		/// Specifies the number of rows in the matrix op(A) and the matrix C. M must be greater or equal to zero.
		/// </param>
		/// <param name="n">
		/// Specifies the number of columns in the matrix op(B) and matrix C. N must be greater or equal to zero.
		/// </param>
		/// <param name="k">
		/// Specifies the number of columns in the matrix op(A) and the number of rows
		/// in op(B).K must be greater or equal to zero.
		/// </param>
		/// <param name="alpha">
		/// The scalar value alpha.
		/// </param>
		/// <param name="a">
		/// Specifies the matrix A. If transA == None, A is a matrix with m rows and k columns.
		/// Otherwise, A is a matrix with k rows and m columns.
		/// </param>
		/// <param name="b">
		/// Specifies the matrix B. If transB == None, B is a matrix with k rows and n columns.
		/// Otherwise, B is a matrix with n rows and k columns.
		/// </param>
		/// <param name="c">
		/// Specifies the matrix C. C must be a matrix with m rows and n columns.
		/// </param>
		/// <param name="beta">
		/// The scalar value beta.
		/// </param>
		/// <remarks>
		/// <para>
		/// The parameter transA specifies the form of op(A), which is either
		/// the matrix A or its transpose or conjugate transpose.
		/// </para>
		/// <para>
		/// The matrix A has different shapes depending on the value of transA.
		/// It has m rows and k columns if transA is None - otherwise, its dimensions
		/// are k-by-m.
		/// </para>
		/// <para>
		/// The leading dimension of A must be at least the number of rows of A.
		/// </para>
		/// <para>
		/// The parameter transB specifies the form of op(B), which is either
		/// the matrix B or its transpose or conjugate transpose.
		/// </para>
		/// <para>
		/// The matrix B has different shapes depending on the value of transB.
		/// It has k rows and n columns if transB is None - otherwise, its dimensions
		/// are n-by-k.
		/// </para>
		/// <para>
		/// The leading dimension of B must be at least the number of rows of B.
		/// </para>
		/// <para>
		/// The leading dimension of C must be at least m.
		/// </para>
		/// </remarks>
		public override void MultiplyAndAddInPlace(
			TransposeOperation transA,
			TransposeOperation transB,
			int m,
			int n,
			int k,
			DoubleComplex alpha,
			Array2D<DoubleComplex> a,
			Array2D<DoubleComplex> b,
			DoubleComplex beta,
			Array2D<DoubleComplex> c)
		{
			int i, info, j, l, nrowa, ncola, nrowb;
			bool nota = false;
			bool conja = false;
			bool conjb = false;
			bool notb = false;

			DoubleComplex temp = DoubleComplex.Zero;

			int ldc = c.LeadingDimension;

			// Test the input parameters.
			nota = transA == TransposeOperation.None;
			notb = transB == TransposeOperation.None;
			conja = transA == TransposeOperation.ConjugateTranspose;
			conjb = transB == TransposeOperation.ConjugateTranspose;

			if (transA == TransposeOperation.None)
			{
				nrowa = m;
				ncola = k;
			}
			else
			{
				nrowa = k;
				ncola = m;
			}

			if (notb)
				nrowb = k;
			else
				nrowb = n;

			int lda = a.LeadingDimension;
			int ldb = b.LeadingDimension;

			info = 0;
			// The info values are the one-based positions of the offending argument in the BLAS
			// argument list. So 8, 10 and 13 stand for lda, ldb and ldc, which this signature
			// takes from the arrays themselves. Checks run in argument order, so only the first
			// failure is reported.
			if ((!(transA == TransposeOperation.None || conja))
				&& !(transA == TransposeOperation.Transpose)) info = 1;
			else if ((!(transB == TransposeOperation.None || conjb))
				&& !(transB == TransposeOperation.Transpose)) info = 2;
			else if (m < 0) info = 3;
			else if (n < 0) info = 4;
			else if (k < 0) info = 5;
			else if (lda < Standard.Max(1, nrowa)) info = 8;
			else if (ldb < Standard.Max(1, nrowb)) info = 10;
			else if (ldc < Standard.Max(1, m)) info = 13;

			// On any argument error nothing in c is written.
			if (info != 0)
			{
				XERBLA("ZGEMM ", info);
				return;
			}

			// Quick return if possible.
			if (m == 0 || n == 0 || ((alpha == DoubleComplex.Zero || k == 0)
				&& beta == DoubleComplex.One)) return;

			// If alpha is zero
			if (alpha == DoubleComplex.Zero)
			{
				// A zero beta overwrites C rather than scaling it, so NaN or infinity already in C
				// does not survive as 0*NaN would.
				if (beta == DoubleComplex.Zero)
				{
					for (j = 0; j < n; j++)
					{
						var cColumn = c.Column(j);
						ArrayKernels.O<DoubleComplex>(m, DoubleComplex.Zero, cColumn);
						i = m;
					}
				}
				else
				{
					for (j = 0; j < n; j++)
					{
						var cColumn = c.Column(j);
						ArrayKernels.O(m, beta, cColumn);
						i = m;
					}
				}
			}

			// Start the operations
			else
			{
				// Form C := alpha * op(A) * B + beta * C.
				if (notb)
				{
					if (nota)
					{
						// Form C := alpha * A * B + beta * C.
						for (j = 0; j < n; j++)
						{
							var cColumn = c.Column(j);
							var bColumn = b.Column(j);
							// Columns of C are scaled or cleared before accumulation. A beta of
							// one needs no pass over the column.
							if (beta == DoubleComplex.Zero)
							{
								ArrayKernels.O<DoubleComplex>(m, DoubleComplex.Zero, cColumn);
								i = m;
							}
							else if (beta != DoubleComplex.One)
							{
								ArrayKernels.O(m, beta, cColumn);
								i = m;
							}

							for (l = 0; l < k; l++)
							{
								var aColumn = a.Column(l);
								// A zero entry of B adds nothing, so the column of A is skipped.
								// As a result, NaN values in that column of A do not reach C.
								if (bColumn[l] != DoubleComplex.Zero)
								{
									temp = alpha * bColumn[l];
									ArrayKernels.O(m, cColumn, temp, aColumn);
									i = m;
								}
							}
						}
					}
					else if (conja)
					{
						// Form C := alpha * conj(A^T) * B + beta * C.
						for (j = 0; j < n; j++)
						{
							var cColumn = c.Column(j);
							var bColumn = b.Column(j);
							// With op(A) transposed, C(i,j) is the dot product of column i of A
							// with column j of B, computed in one pass per element.
							for (i = 0; i < m; i++)
							{
								var aColumn = a.Column(i);
								temp = DoubleComplex.Zero;
								temp += ArrayKernels.Z(k, aColumn, bColumn);
								l = k;
								// As above, a zero beta ignores the old C value instead of
								// multiplying it.
								if (beta == DoubleComplex.Zero)
									cColumn[i] = alpha * temp;
								else cColumn[i] = alpha * temp + beta * cColumn[i];
							}
						}
					}
					else
					{
						// Form C := alpha * A^T * B + beta * C.
						for (j = 0; j < n; j++)
						{
							var cColumn = c.Column(j);
							var bColumn = b.Column(j);
							for (i = 0; i < m; i++)
							{
								var aColumn = a.Column(i);
								temp = DoubleComplex.Zero;
								temp += ArrayKernels.O(k, aColumn, bColumn);
								l = k;
								if (beta == DoubleComplex.Zero)
									cColumn[i] = alpha * temp;
								else cColumn[i] = alpha * temp + beta * cColumn[i];
							}
						}
					}
				}
				else // !notb
				{
					if (nota)
					{
						if (conjb)
						{
							// Form C := alpha * A * conj(B^T) + beta * C.
							for (j = 0; j < n; j++)
							{
								var cColumn = c.Column(j);
								// With op(B) transposed, row j of B supplies the k coefficients
								// for column j of C.
								var bRow = b.Row(j);
								if (beta == DoubleComplex.Zero)
								{
									ArrayKernels.O<DoubleComplex>(m, DoubleComplex.Zero, cColumn);
									i = m;
								}
								else if (beta != DoubleComplex.One)
								{
									ArrayKernels.O(m, beta, cColumn);
									i = m;
								}

								for (l = 0; l < k; l++)
								{
									var aColumn = a.Column(l);
									if (bRow[l] != DoubleComplex.Zero)
									{
										temp = Generic.DoubleComplexOperations.ConjugateMultiply(bRow[l], alpha);
										ArrayKernels.O(m, cColumn, temp, aColumn);
										i = m;
									}
								}
							}
						}
						else
						{
							// Form C := alpha * A * B^T + beta * C.
							for (j = 0; j < n; j++)
							{
								var cColumn = c.Column(j);
								var bRow = b.Row(j);
								if (beta == DoubleComplex.Zero)
								{
									ArrayKernels.O<DoubleComplex>(m, DoubleComplex.Zero, cColumn);
									i = m;
								}
								else if (beta != DoubleComplex.One)
								{
									ArrayKernels.O(m, beta, cColumn);
									i = m;
								}

								for (l = 0; l < k; l++)
								{
									var aColumn = a.Column(l);
									if (bRow[l] != DoubleComplex.Zero)
									{
										temp = bRow[l] * alpha;
										ArrayKernels.O(m, cColumn, temp, aColumn);
										i = m;
									}
								}
							}
						}
					}
					else if (conja)
					{
						if (conjb)
						{
							// Form C := alpha * conj(A^T) * conj(B^T) + beta * C.
							for (j = 0; j < n; j++)
							{
								var bRow = b.Row(j);
								var cColumn = c.Column(j);
								for (i = 0; i < m; i++)
								{
									var aColumn = a.Column(i);
									temp = DoubleComplex.Zero;
									for (l = 0; l < k; l++)
										temp += Generic.DoubleComplexOperations.ConjugateMultiply(aColumn[l], DoubleComplex.Conjugate(bRow[l]));
									if (beta == DoubleComplex.Zero)
										cColumn[i] = alpha * temp;
									else
										cColumn[i] = alpha * temp + beta * cColumn[i];
								}
							}
						}
						else
						{
							// Form C := alpha * conj(A^T) * B^T + beta * C.
							for (j = 0; j < n; j++)
							{
								var bRow = b.Row(j);
								var cColumn = c.Column(j);
								for (i = 0; i < m; i++)
								{
									var aColumn = a.Column(i);
									temp = DoubleComplex.Zero;
									temp += ArrayKernels.AB(k, aColumn, bRow);
									l = k;
									if (beta == DoubleComplex.Zero)
										cColumn[i] = alpha * temp;
									else
										cColumn[i] = alpha * temp + beta * cColumn[i];
								}
							}
						}
					}
					else
					{
						if (conjb)
						{
							// Form C := alpha * A^T * conj(B^T) + beta * C.
							for (j = 0; j < n; j++)
							{
								var bRow = b.Row(j);
								var cColumn = c.Column(j);
								for (i = 0; i < m; i++)
								{
									var aColumn = a.Column(i);
									temp = DoubleComplex.Zero;
									for (l = 0; l < k; l++)
										temp += Generic.DoubleComplexOperations.Multiply(aColumn[l], DoubleComplex.Conjugate(bRow[l]));
									if (beta == DoubleComplex.Zero)
										cColumn[i] = alpha * temp;
									else
										cColumn[i] = alpha * temp + beta * cColumn[i];
								}
							}
						}
						else
						{
							// Form C := alpha * A^T * B^T + beta * C.
							for (j = 0; j < n; j++)
							{
								var bRow = b.Row(j);
								var cColumn = c.Column(j);
								for (i = 0; i < m; i++)
								{
									var aColumn = a.Column(i);
									temp = DoubleComplex.Zero;
									temp += ArrayKernels.V(k, aColumn, bRow);
									l = k;
									if (beta == DoubleComplex.Zero)
										cColumn[i] = alpha * temp;
									else
										cColumn[i] = alpha * temp + beta * cColumn[i];
								}
							}
						}
					}
				}
			}
		}
		#endregion

		#region BandTriangularSolveInPlace

		/// <summary>
		/// Solves a banded triangular system of linear equations.
		/// </summary>
		/// <param name="storageTriangle">
		/// Indicates the structure of the system matrix A.
		/// </param>
		/// <param name="trans">
		/// Indicates whether the system matrix is to be transposed.
		/// </param>
		/// <param name="diag">
		/// Indicates whether the system matrix has unit or nonunit diagonal elements.
		/// </param>
		/// <param name="n">
		/// The dimension of the system.
		/// </param>
		/// <param name="k">
		/// The number of super- or subdiagonals.
		/// </param>
		/// <param name="a">
		/// The banded system matrix.
		/// </param>
		/// <param name="x">
		/// On entry, x contains the right side vector b of the system. On exit,
		/// it is overwritten with the solution vector x.
		/// </param>
		public override void BandTriangularSolveInPlace(
			MatrixTriangle storageTriangle,
			TransposeOperation trans,
			MatrixDiagonal diag,
			int n,
			int k,
			Array2D<DoubleComplex> a,
			ArraySlice<DoubleComplex> x)
		{
			int l;
			DoubleComplex tmp = DoubleComplex.Zero;
			int i, info, j, kx;
			bool nounit;
			int lda = a.LeadingDimension;
			var X = x.AsArray1D();
			int incx = x.Stride;

			// Test the input parameters
			info = 0;
			if (!(storageTriangle == MatrixTriangle.Upper || storageTriangle == MatrixTriangle.Lower)) info = 1;
			else if (!(trans == TransposeOperation.None || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose)) info = 2;
			else if (!(diag == MatrixDiagonal.UnitDiagonal || diag == MatrixDiagonal.NonUnitDiagonal)) info = 3;
			else if (n < 0) info = 4;
			else if (k < 0) info = 5;
			else if (lda < (k + 1)) info = 7;
			else if (incx == 0) info = 9;

			if (info != 0)
			{
				XERBLA("ZTBSV ", info);
				return;
			}

			// Quick return if possible

			if (n == 0) return;

			// Determine whether or not we are working on the transpose or not

			bool doTrans = trans == TransposeOperation.Transpose;

			nounit = diag == MatrixDiagonal.NonUnitDiagonal;

			// Set up the start point in X

			if (incx <= 0) kx = 1 - ((n - 1) * incx);
			else if (incx != 1) kx = 1;
			else kx = 0;

			if (trans == TransposeOperation.None)
			{
				// Form x := inverse(a)*x.

				if (storageTriangle == MatrixTriangle.Upper)
				{
					// Upper band storage keeps the diagonal in row k. Entry A(i,j) sits in row k -
					// j + i of column j, which is why l = k - j and aColumn[l + i] are used. For
					// example, k = 2, j = 5, i = 4 gives row 1.
					l = k;
					if (incx == 1)
					{
						// incx == 1

						for (j = n - 1; j >= 0; j--)
						{
							var aColumn = a.Column(j);
							// A zero right-hand entry makes its whole column contribution zero. In
							// that case neither the division by the diagonal nor the update is
							// done.
							if (X[j] != DoubleComplex.Zero)
							{
								l = k - j;
								if (nounit) X[j] /= a[k, j];
								tmp = X[j];
								// Max(1, j - k + 1) - 1 equals max(0, j - k), the first row inside
								// the band of column j. For example, j = 1 and k = 2 give 0.
								for (i = j - 1; i >= Standard.Max(1, j - k + 1) - 1; i--)
								{
									X[i] = X[i] - Generic.DoubleComplexOperations.Multiply(tmp, aColumn[l + i]);
								}
							}
						}
					}

					// Not incx == 1

					else
					{
						kx += (n - 1) * incx;
						var jx = kx - 1;
						for (j = n - 1; j >= 0; j--)
						{
							var aColumn = a.Column(j);
							kx -= incx;
							if (X[jx] != DoubleComplex.Zero)
							{
								var ix = kx - 1;
								l = k - j;
								if (nounit) X[jx] /= a[k, j];
								tmp = X[jx];
								for (i = j - 1; i >= Standard.Max(1, j - k + 1) - 1; i--)
								{
									X[ix] = X[ix] - Generic.DoubleComplexOperations.Multiply(tmp, aColumn[l + i]);
									ix -= incx;
								}
							}
							jx -= incx;
						}
					}
				}

				// Lower triangular

				else
				{
					// Lower band storage keeps the diagonal in row 0, and A(i,j) sits in row i -
					// j, hence l = -j.
					if (incx == 1)
					{
						// This is forward substitution, running from the first row down.
						for (j = 0; j < n; j++)
						{
							var aColumn = a.Column(j);
							if (X[j] != DoubleComplex.Zero)
							{
								l = -j;
								if (nounit) X[j] /= a[0, j];
								tmp = X[j];
								// Min(n, j + k + 1) stops at the last band row, or at the end of
								// the system near the bottom.
								for (i = j + 1; i < Standard.Min(n, j + k + 1); i++)
								{
									X[i] = X[i] - Generic.DoubleComplexOperations.Multiply(tmp, aColumn[l + i]);
								}
							}
						}
					}
					else
					{
						var jx = kx - 1;
						for (j = 0; j < n; j++)
						{
							var aColumn = a.Column(j);
							kx += incx;
							if (X[jx] != DoubleComplex.Zero)
							{
								var ix = kx - 1;
								l = -j;
								if (nounit) X[jx] /= a[0, j];
								tmp = X[jx];
								for (i = j + 1; i < Standard.Min(n, j + k + 1); i++)
								{
									X[ix] = X[ix] - Generic.DoubleComplexOperations.Multiply(tmp, aColumn[l + i]);
									ix += incx;
								}
							}
							jx += incx;
						}
					}
				}
			}
			else
			{
				// Form x := inverse( a' )*x or x := inverse( conj( a' ) ) * x.

				if (storageTriangle == MatrixTriangle.Upper)
				{
					if (incx == 1)
					{
						// For the transposed upper system, x[j] depends on the already solved x[i]
						// with i < j, so j runs forward. Here column j of A acts as row j of the
						// transpose.
						for (j = 0; j < n; j++)
						{
							var aColumn = a.Column(j);
							tmp = X[j];
							l = k - j;
							if (doTrans)
							{
								for (i = Standard.Max(1, j - k + 1) - 1; i < j; i++)
								{
									tmp -= Generic.DoubleComplexOperations.Multiply(aColumn[l + i], X[i]);
								}
								if (nounit) tmp /= a[k, j];
							}
							else
							{
								for (i = Standard.Max(1, j - k + 1) - 1; i < j; i++)
								{
									tmp -= Generic.DoubleComplexOperations.ConjugateMultiply(aColumn[l + i], X[i]);
								}
								// For the conjugate transpose, the diagonal is also conjugated
								// before the division.
								if (nounit) tmp /= DoubleComplex.Conjugate(a[k, j]);
							}
							X[j] = tmp;
						}
					}
					else
					{
						var jx = kx - 1;
						for (j = 0; j < n; j++)
						{
							var aColumn = a.Column(j);
							tmp = X[jx];
							var ix = kx - 1;
							l = k - j;
							if (doTrans)
							{
								for (i = Standard.Max(1, j - k + 1) - 1; i < j; i++)
								{
									tmp -= Generic.DoubleComplexOperations.Multiply(aColumn[l + i], X[ix]);
									ix += incx;
								}
								if (nounit) tmp /= a[k, j];
							}
							else
							{
								for (i = Standard.Max(1, j - k + 1) - 1; i < j; i++)
								{
									tmp -= Generic.DoubleComplexOperations.ConjugateMultiply(aColumn[l + i], X[ix]);
									ix += incx;
								}
								if (nounit) tmp /= DoubleComplex.Conjugate(a[k, j]);
							}
							X[jx] = tmp;
							jx += incx;
							// The first band row max(0, j - k) stays at 0 until j reaches k. Only
							// after that does the start of the x window move one stride each step.
							if (j + 1 > k) kx += incx;
						}
					}
				}
				else
				{
					if (incx == 1)
					{
						// For the transposed lower system, x[j] needs the later x[i] with i > j,
						// so j runs backward.
						for (j = n - 1; j >= 0; j--)
						{
							var aColumn = a.Column(j);
							tmp = X[j];
							l = -j;
							if (doTrans)
							{
								for (i = Standard.Min(n, j + k + 1) - 1; i >= j + 1; i--)
								{
									tmp -= Generic.DoubleComplexOperations.Multiply(aColumn[l + i], X[i]);
								}
								if (nounit) tmp /= a[0, j];
							}
							else
							{
								for (i = Standard.Min(n, j + k + 1) - 1; i >= j + 1; i--)
								{
									tmp -= Generic.DoubleComplexOperations.ConjugateMultiply(aColumn[l + i], X[i]);
								}
								if (nounit) tmp /= DoubleComplex.Conjugate(a[0, j]);
							}
							X[j] = tmp;
						}
					}
					else
					{
						kx += (n - 1) * incx;
						var jx = kx - 1;
						for (j = n - 1; j >= 0; j--)
						{
							var aColumn = a.Column(j);
							tmp = X[jx];
							var ix = kx - 1;
							l = -j;
							if (doTrans)
							{
								for (i = Standard.Min(n, j + k + 1) - 1; i >= j + 1; i--)
								{
									tmp -= Generic.DoubleComplexOperations.Multiply(aColumn[l + i], X[ix]);
									ix -= incx;
								}
								if (nounit) tmp /= a[0, j];
							}
							else
							{
								for (i = Standard.Min(n, j + k + 1) - 1; i >= j + 1; i--)
								{
									tmp -= Generic.DoubleComplexOperations.ConjugateMultiply(aColumn[l + i], X[ix]);
									ix -= incx;
								}
								if (nounit) tmp /= DoubleComplex.Conjugate(a[0, j]);
							}
							X[jx] = tmp;
							jx -= incx;
							// The window start moves only once the band's last row j + k lies
							// inside the system, that is, when n - j > k.
							if (n - j > k) kx -= incx;
						}
					}
				}
			}
		}
		#endregion
		#endregion
	}
}
