using System;

using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme.Mathematics.LinearAlgebra.Implementation {
	/// <summary>
	/// Represents a default implementation of the <b>ILinearAlgebraOperations</b> interface in managed code.
	/// </summary>
	public partial class ManagedLinearAlgebraOperations :
		LinearAlgebraOperations<Double, DoubleComplex>,

		ILinearAlgebraOperations<Double>,
		ILinearAlgebraOperations<DoubleComplex>,
		IImplementation,
		IParallelized
	{
		/// <summary>
		/// Computes a triangular solve with the specified matrix.
		/// </summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="transA">Indicates whether to transpose the matrix.</param>
		/// <param name="diag">Indicates whether the matrix is unit triangular.</param>
		/// <param name="n">The dimensions of the matrix.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <returns>The result of the operation.</returns>
		/// <remarks>
		/// <para>The result of the operation overwrites <paramref name="x"/>.</para>
		/// <para>If the <paramref name="diag"/> argument equals <b>MatrixDiagonal.Unit</b>,
		/// the diagonal elements of <paramref name="a"/> are not used and
		/// are assumed to be 1.</para>
		/// </remarks>
		public override void TriangularSolveInPlace(
			MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag,
			Int32 n, Array2D<Double> a, ArraySlice<Double> x
		) {
			// An empty system has nothing to solve; x is returned unchanged.
			if (n == 0) return;
			// Small problems, or calls made when no faster backend is present (m_implementation null), stay in
			// managed code. The order has to be at least HB before dispatching is worth it.
			if (n <= dg.HB || m_implementation == null) {
				SDOperations.TriangularSolveInPlace(
					storageTriangle, transA, diag, n, a, x);
			} else {
				m_implementation.TriangularSolveInPlace(
					storageTriangle, transA, diag, n, a, x);
			}
		}

		/// <summary>Performs the operation <i>y</i> = <i>&#x3B1;Ax</i> + <i>&#x3B2;y</i>.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="n">The dimensions of the matrix <paramref name="a"/>.</param>
		/// <param name="alpha">A scalar value.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <param name="beta">A scalar value.</param>
		/// <param name="y">The vector the results are added to.</param>
		/// <remarks>
		/// <para>The results of this operation overwrite the array <paramref name="y"/>.</para>
		/// </remarks>
		public override void SymmetricMultiplyAndAddInPlace(
			MatrixTriangle storageTriangle,
			Int32 n, Double alpha, Array2D<Double> a, ArraySlice<Double> x,
			Double beta, ArraySlice<Double> y
		) {
			// Alpha zero with beta one leaves y exactly as it is, so the call returns without
			// reading a or x.
			if (n == 0 || alpha == 0 && beta == 1)
				return;

			// With alpha zero the product term vanishes, so only y is scaled by beta and a is
			// never touched.
			if (alpha == 0) {
				MultiplyInPlace(n, beta, y);
				return;
			}

			SDOperations.SymmetricMultiplyAndAddInPlace(
				storageTriangle, n, alpha, a, x, beta, y);
		}

		/// <summary>Performs the rank-1 update <b>A</b> &#x2190; &#x3B1;<b>xy</b><sup>T</sup> + A.</summary>
		/// <param name="m">The number of rows of the matrix <paramref name="a"/>.</param>
		/// <param name="n">The number of columns of the matrix <paramref name="a"/>.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="x">The vector <i>x</i>.</param>
		/// <param name="y">The vector <i>y</i>.</param>
		/// <param name="a">The matrix <i>A</i> to be updated.</param>
		/// <remarks>
		/// <para>This method computes the matrix <paramref name="a"/> updated with the rank-1 result matrix
		/// defined by <paramref name="alpha"/>, <paramref name="x"/> and <paramref name="y"/>.</para>
		/// <para>This method overwrites <paramref name="a"/> with the resulting matrix.</para>
		/// </remarks>
		public override void RankUpdate(
			Int32 m, Int32 n, Double alpha, ArraySlice<Double> x, ArraySlice<Double> y, Array2D<Double> a
		) {
			// Any zero dimension, or alpha zero, leaves a unchanged, so no work is dispatched.
			if (m == 0 || n == 0 || alpha == 0) return;
			// The work is measured as the number of entries updated, m*n. For example, a 100 by 50
			// update counts as 5000 against the threshold Z.
			if (m * n <= dg.Z || m_implementation == null) {
				SDOperations.RankUpdate(
					m, n, alpha, x, y, a);
			} else {
				m_implementation.RankUpdate(m, n, alpha, x, y, a);
			}
		}

		/// <summary>Performs the symmetric rank-1 update <b>A</b> &#x2190; &#x3B1;<b>xx</b><sup>T</sup> + A.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="n">The number of rows of the matrix <paramref name="a"/>.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="x">The vector <i>x</i>.</param>
		/// <param name="a">The matrix <i>A</i> to be updated.</param>
		/// <remarks>
		/// <para>This method computes the matrix <paramref name="a"/> updated with the rank-1 result matrix
		/// defined by <paramref name="alpha"/> and <paramref name="x"/>.</para>
		/// <para>This method overwrites <paramref name="a"/> with the resulting matrix.</para>
		/// </remarks>
		public override void SymmetricRankUpdate(
		MatrixTriangle storageTriangle,
		Int32 n, Double alpha, ArraySlice<Double> x, Array2D<Double> a
	) {
			if (n == 0 || alpha == 0) return;
			// The size is measured as n*n entries, compared with CB. Other thresholds decide the
			// other operations.
			if (n * n <= dg.CB || m_implementation == null) {
				SDOperations.SymmetricRankUpdate(
					storageTriangle, n, alpha, x, a);
			} else {
				m_implementation.SymmetricRankUpdate(
					storageTriangle, n, alpha, x, a);
			}
		}

		/// <summary>Performs the symmetric rank-2 update <b>A</b> &#x2190; &#x3B1;<b>xy</b><sup>T</sup> + &#x3B1;<b>yx</b><sup>T</sup> + A.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="n">The number of rows and columns of the matrix <paramref name="a"/>.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="x">The vector <i>x</i>.</param>
		/// <param name="y">The vector <i>y</i>.</param>
		/// <param name="a">The matrix <i>A</i> to be updated.</param>
		/// <remarks>
		/// <para>This method computes the matrix <paramref name="a"/> updated with the rank-2 result matrix
		/// defined by <paramref name="alpha"/>, <paramref name="x"/> and <paramref name="y"/>.</para>
		/// <para>This method overwrites <paramref name="a"/> with the resulting matrix.</para>
		/// </remarks>
		public override void SymmetricRankUpdate(
			MatrixTriangle storageTriangle, Int32 n, Double alpha, ArraySlice<Double> x,
			ArraySlice<Double> y, Array2D<Double> a
	) {
			if (n == 0 || alpha == 0) return;
			// The rank-2 update uses its own threshold DB, so changing CB does not move this
			// cut-off.
			if (n * n <= dg.DB || m_implementation == null) {
				SDOperations.SymmetricRankUpdate(
					storageTriangle, n, alpha, x, y, a);
			} else {
				m_implementation.SymmetricRankUpdate(
					storageTriangle, n, alpha, x, y, a);
			}
		}

		/// <summary>Performs the operation <i>y</i> = <i>&#x3B1;Ax</i> + <i>&#x3B2;y</i> for a general band matrix.</summary>
		/// <param name="transA">Indicates whether to use the transpose of the matrix <paramref name="a"/>
		/// in the operation.</param>
		/// <param name="m">The number of rows of the strictly rectangular matrix <paramref name="a"/>.</param>
		/// <param name="n">The number of columns of the strictly rectangular matrix <paramref name="a"/>.</param>
		/// <param name="kl">The number of sub-diagonals of the matrix <paramref name="a"/>.</param>
		/// <param name="ku">The number of super-diagonals of the matrix <paramref name="a"/>.</param>
		/// <param name="alpha">A scalar value.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <param name="beta">A scalar value.</param>
		/// <param name="y">The vector the results are added to.</param>
		/// <remarks>
		/// <para>The results of this operation overwrite the array <paramref name="y"/>.</para>
		/// </remarks>
		public override void BandMultiplyAndAddInPlace(
			TransposeOperation transA, Int32 m, Int32 n, Int32 kl, Int32 ku,
			Double alpha, Array2D<Double> a, ArraySlice<Double> x, Double beta, ArraySlice<Double> y
		) {
			// Band product cost is roughly (kl+ku) times the shorter dimension. For example, m = n
			// = 1000 with kl = ku = 2 gives 4000.
			if (m == 0 || n == 0 || alpha == 0 && beta == 1)
				return;

			// There is no separate alpha-zero branch here, so beta scaling with alpha zero is left
			// to whichever backend is chosen.
			if ((ku + kl) * Math.Min(m, n) <= dg.O ||
				m_implementation == null) {
				SDOperations.BandMultiplyAndAddInPlace(
					transA, m, n, kl, ku, alpha, a, x, beta, y);
			} else {
				m_implementation.BandMultiplyAndAddInPlace(
					transA, m, n, kl, ku, alpha, a, x, beta, y);
			}
		}

		/// <summary>Performs the operation <i>y</i> = <i>&#x3B1;Ax</i> + <i>&#x3B2;y</i> for a symmetric band
		/// matrix.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="n">The dimensions of the symmetric matrix <paramref name="a"/>.</param>
		/// <param name="k">The bandwidth of the diagonal band matrix <paramref name="a"/>.</param>
		/// <param name="alpha">A scalar value.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <param name="beta">A scalar value.</param>
		/// <param name="y">The vector the results are added to.</param>
		/// <remarks>
		/// <para>The results of this operation overwrite the array <paramref name="y"/>.</para>
		/// </remarks>
		public override void BandSymmetricMultiplyAndAddInPlace(
			MatrixTriangle storageTriangle,
			Int32 n, Int32 k,
			Double alpha, Array2D<Double> a, ArraySlice<Double> x, Double beta, ArraySlice<Double> y
		) {
			if (n == 0 || alpha == 0 && beta == 1)
				return;

			if (alpha == 0) {
				MultiplyInPlace(n, beta, y);
				return;
			}

			// The symmetric band touches about 2k off-diagonal entries per row, hence 2*k*n. For
			// example, n = 500 and k = 3 gives 3000.
			if (2 * k * n <= dg.AB ||
				m_implementation == null) {
				SDOperations.BandSymmetricMultiplyAndAddInPlace(
					storageTriangle, n, k, alpha, a, x, beta, y
				);
			} else {
				m_implementation.BandSymmetricMultiplyAndAddInPlace(
					storageTriangle, n, k, alpha, a, x, beta, y
				);
			}
		}

		/// <summary>Computes the product of a band matrix <i>A</i> and a vector
		/// <i>x</i>.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="transA">Indicates whether to use the transpose of the matrix <paramref name="a"/>
		/// in the operation.</param>
		/// <param name="diag">Indicates whether the matrix is unit triangular.</param>
		/// <param name="n">The dimensions of the triangular band matrix <paramref name="a"/>.</param>
		/// <param name="k">The bandwidth of the diagonal band matrix <paramref name="a"/>.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <remarks>
		/// <para>The result of the operation overwrites <paramref name="x"/>.</para>
		/// <para>If the <paramref name="diag"/> argument equals <b>MatrixDiagonal.Unit</b>,
		/// the diagonal elements of <paramref name="a"/> are not used and
		/// are assumed to be 1.</para>
		/// </remarks>
		public override void BandTriangularMultiplyInPlace(
			MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag,
			Int32 n, Int32 k,
			Array2D<Double> a, ArraySlice<Double> x
		) {
			if (n == 0) return;
			// Work grows as k*n. A diagonal-only matrix (k zero) always stays in managed code,
			// since 0 is at most any nonnegative threshold.
			if (k * n <= dg.EB ||
				m_implementation == null) {
				SDOperations.BandTriangularMultiplyInPlace(
					storageTriangle, transA, diag, n, k, a, x);
			} else {
				m_implementation.BandTriangularMultiplyInPlace(
					storageTriangle, transA, diag, n, k, a, x);
			}
		}

		/// <summary>Computes a triangular solve with the specified band matrix.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="a"/> stores the
		/// relevant part of the matrix.</param>
		/// <param name="transA">Indicates whether to transpose the matrix.</param>
		/// <param name="diag">Indicates whether the matrix is unit triangular.</param>
		/// <param name="n">The dimensions of the triangular band matrix <paramref name="a"/>.</param>
		/// <param name="k">The bandwidth of the diagonal band matrix <paramref name="a"/>.</param>
		/// <param name="a">The matrix that defines the linear operator.</param>
		/// <param name="x">The vector that the linear operator is applied to.</param>
		/// <remarks>
		/// <para>The result of the operation overwrites <paramref name="x"/>.</para>
		/// <para>If the <paramref name="diag"/> argument equals <b>MatrixDiagonal.Unit</b>,
		/// the diagonal elements of <paramref name="a"/> are not used and
		/// are assumed to be 1.</para>
		/// </remarks>
		public override void BandTriangularSolveInPlace(
			MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, Int32 n, Int32 k,
			Array2D<Double> a, ArraySlice<Double> x
		) {
			if (n == 0) return;
			if (k * n <= dg.FB ||
				m_implementation == null) {
				SDOperations.BandTriangularSolveInPlace(
					storageTriangle, transA, diag, n, k, a, x);
			} else {
				m_implementation.BandTriangularSolveInPlace(
					storageTriangle, transA, diag, n, k, a, x);
			}
		}


		/// <summary>
		/// Scales the top-left m by n block of c by alpha. When the columns are packed with no gap
		/// (m equal to the leading dimension), the block is one contiguous run of m*n values and is
		/// scaled in a single pass.
		/// </summary>
		private void ScaleMatrix(Int32 m, Int32 n, Double alpha, Array2D<Double> c) {
			if (m == c.LeadingDimension) {
				// Take a shortcut - apply to the entire array slice
				MultiplyInPlace(m * n, alpha, c.AsArraySlice());
			} else if (alpha == 0) {
				// Alpha zero assigns zero rather than multiplying, so existing NaN or infinite
				// entries are cleared.
				for (Int32 j = 0; j < n; j++)
					for (Int32 i = 0; i < m; i++)
						c[i, j] = 0;
			} else if (alpha != 1) {
				for (Int32 j = 0; j < n; j++)
					for (Int32 i = 0; i < m; i++)
						c[i, j] = c[i, j] * alpha;
			}
		}

		/// <summary>
		/// Scales only the stored triangle of a, so entries outside it are left as they were. Upper
		/// column j has j+1 entries down to the diagonal; lower column j has n-j entries starting
		/// at the diagonal.
		/// </summary>
		private static void ScaleMatrix(
			Int32 m, Int32 n, MatrixTriangle triangle, Double alpha, Array2D<Double> a
		) {
			if (triangle == MatrixTriangle.Upper) {
				if (alpha == 0) {
					LapackRoutines.O(triangle, m, n, 0, 0, a);
				} else if (alpha != 1) {
					for (Int32 j = 0; j < n; j++) {
						CoreImplementations.LinearAlgebra.MultiplyInPlace(j + 1, alpha, a.Column(j));
					}
				}
			} else {
				if (alpha == 0) {
					LapackRoutines.O(triangle, m, n, 0, 0, a);
				} else if (alpha != 1) {
					for (Int32 j = 0; j < n; j++) {
						CoreImplementations.LinearAlgebra.MultiplyInPlace(n - j, alpha, a.ColumnFrom(j, j));
					}
				}
			}
		}

		/// <summary>Computes a matrix-matrix product plus a matrix.</summary>
		/// <param name="transA">Indicates whether the first matrix is transposed.</param>
		/// <param name="transB">Indicates whether the second matrix is transposed.</param>
		/// <param name="m">The number of rows of the first strictly rectangular matrix.</param>
		/// <param name="n">The number of columns of the second strictly rectangular matrix.</param>
		/// <param name="k">If <paramref name="transA"/> = <c>TransposeOperation.None</c>, the number of
		/// columns of the first rectangular matrix. Otherwise the number of rows.</param>
		/// <param name="alpha">The scalar factor applied to the product matrix.</param>
		/// <param name="a">The first matrix.</param>
		/// <param name="b">The second matrix.</param>
		/// <param name="beta">The scalar factor applied to the matrix <paramref name="c"/>.</param>
		/// <param name="c">The matrix that the product is added to.</param>
		/// <remarks>
		/// <para>The result of the operation is stored in the
		/// matrix <paramref name="c"/>, overwriting the existing contents.</para>
		/// </remarks>
		public override void MultiplyAndAddInPlace(
			TransposeOperation transA, TransposeOperation transB,
			Int32 m, Int32 n, Int32 k, Double alpha, Array2D<Double> a, Array2D<Double> b, Double beta,
			Array2D<Double> c
		) {
			// Alpha zero or k zero both make the product term vanish, so with beta one c is left
			// as it is.
			if (m == 0 || n == 0 || (alpha == 0 || k == 0) && beta == 1)
				return;

			if (alpha == 0) {
				ScaleMatrix(m, n, beta, c);
			} else {
				// Work is measured as m*n*k in 64-bit arithmetic so that large dimensions cannot
				// overflow Int32. For example, 2000 cubed is 8e9, which exceeds Int32.MaxValue.
				if (ReferenceEquals(m_implementation, null) ||
					(Int64)m * n * k <= dt.O) {
					SDOperations.MultiplyAndAddInPlace(
						transA, transB, m, n, k, alpha, a, b, beta, c);
				} else {
					m_implementation.MultiplyAndAddInPlace(
						transA, transB, m, n, k, alpha, a, b, beta, c);
				}
			}
		}

		/// <summary>Computes a matrix-matrix product plus a matrix for a symmetric matrix.</summary>
		/// <param name="side">Indicates whether the symric matrix <paramref name="a"/> is to the
		/// left or right of the second matrix <paramref name="b"/> in the operation.</param>
		/// <param name="storageTriangle">Indicates which triangle of the symmetric matrix <paramref name="a"/>
		/// stores the relevant part of the matrix.</param>
		/// <param name="m">The number of rows of the strictly rectangular matrix <paramref name="c"/>.</param>
		/// <param name="n">The number of columns of the strictly rectangular matrix <paramref name="c"/>.</param>
		/// <param name="alpha">The scalar factor applied to the product matrix.</param>
		/// <param name="a">The symmetric matrix.</param>
		/// <param name="b">The strictly rectangular matrix to be multiplied with <paramref name="a"/>.</param>
		/// <param name="beta">The scalar factor applied to the matrix <paramref name="c"/>.</param>
		/// <param name="c">The strictly rectangular matrix that the product is added to.</param>
		/// <remarks>
		/// <para>The order of the factors in the result is determined by the value of the
		/// <paramref name="side"/> argument.</para>
		/// <para>The resulting matrix replaces the contents of <paramref name="c"/>.</para>
		/// </remarks>
		public override void SymmetricMultiplyAndAddInPlace(
			MatrixOperationSide side, MatrixTriangle storageTriangle,
			Int32 m, Int32 n, Double alpha, Array2D<Double> a, Array2D<Double> b, Double beta,
			Array2D<Double> c
		) {
			// With alpha zero the symmetric operand is never read; c is only scaled by beta.
			if (m == 0 || n == 0 || alpha == 0 && beta == 1)
				return;

			if (alpha == 0) {
				ScaleMatrix(m, n, beta, c);
			} else {
				// The cost estimate m*n*n is computed in 64 bits for the same overflow reason as
				// the general product.
				if (ReferenceEquals(m_implementation, null) ||
					(Int64)m * n * n <= dt.V) {
					SDOperations.SymmetricMultiplyAndAddInPlace(
						side, storageTriangle, m, n, alpha, a, b, beta, c);
				} else {
					m_implementation.SymmetricMultiplyAndAddInPlace(
						side, storageTriangle, m, n, alpha, a, b, beta, c);
				}
			}
		}

		/// <summary>Computes a triangular matrix-matrix product.</summary>
		/// <param name="side">Indicates whether the triangular matrix <paramref name="a"/> is to the
		/// left or right of the strictly rectangular matrix <paramref name="b"/> in the operation.</param>
		/// <param name="storageTriangle">Indicates which triangle of the symmetric matrix <paramref name="a"/>
		/// stores the relevant part of the matrix.</param>
		/// <param name="transA">Indicates whether the triangular matrix <paramref name="a"/> is to
		/// be transposed in the operation.</param>
		/// <param name="diag">Indicates whether the triangular matrix <paramref name="a"/>
		/// is unit triangular.</param>
		/// <param name="m">The number of rows of the strictly rectangular matrix <paramref name="b"/>.</param>
		/// <param name="n">The number of columns of the strictly rectangular matrix <paramref name="b"/>.</param>
		/// <param name="alpha">The scalar factor applied to the product matrix.</param>
		/// <param name="a">The triangular matrix.</param>
		/// <param name="b">The strictly rectangular matrix to be multiplied with <paramref name="a"/>.</param>
		/// <remarks>
		/// <para>The order of the factors in the result is determined by the value of the
		/// <paramref name="side"/> argument.</para>
		/// <para>The resulting matrix replaces the contents of <paramref name="b"/>.</para>
		/// </remarks>
		public override void TriangularMultiplyInPlace(
			MatrixOperationSide side, MatrixTriangle storageTriangle,
			TransposeOperation transA, MatrixDiagonal diag,
			Int32 m, Int32 n, Double alpha, Array2D<Double> a, Array2D<Double> b
		) {
			if (m == 0 || n == 0)
				return;

			// With alpha zero the result is the zero matrix whatever a holds, so b is cleared
			// through ScaleMatrix with a factor of zero.
			if (alpha == 0) {
				ScaleMatrix(m, n, alpha, b);
			} else {
				if (ReferenceEquals(m_implementation, null) ||
					(Int64)m * n * n <= dt.Z) {
					SDOperations.TriangularMultiplyInPlace(
						side, storageTriangle, transA, diag, m, n, alpha, a, b);
				} else {
					m_implementation.TriangularMultiplyInPlace(
						side, storageTriangle, transA, diag, m, n, alpha, a, b);
				}
			}
		}

		/// <summary>Computes a triangular matrix equation solve.</summary>
		/// <param name="side">Indicates whether the triangular matrix <paramref name="a"/> is to the
		/// left or right of the strictly rectangular matrix <paramref name="b"/> in the operation.</param>
		/// <param name="storageTriangle">Indicates which triangle of the symmetric matrix <paramref name="a"/>
		/// stores the relevant part of the matrix.</param>
		/// <param name="transA">Indicates whether the triangular matrix <paramref name="a"/> is to
		/// be transposed in the operation.</param>
		/// <param name="diag">Indicates whether the triangular matrix <paramref name="a"/>
		/// is unit triangular.</param>
		/// <param name="m">The number of rows of the strictly rectangular matrix <paramref name="b"/>.</param>
		/// <param name="n">The number of columns of the strictly rectangular matrix <paramref name="b"/>.</param>
		/// <param name="alpha">The scalar factor applied to the result matrix.</param>
		/// <param name="a">The triangular matrix.</param>
		/// <param name="b">The strictly rectangular matrix.</param>
		/// <remarks>
		/// <para>The order of the factors in the result is determined by the value of the
		/// <paramref name="side"/> argument.</para>
		/// <para>The resulting matrix replaces the contents of <paramref name="b"/>.</para>
		/// </remarks>
		public override void TriangularSolveInPlace(
			MatrixOperationSide side, MatrixTriangle storageTriangle,
			TransposeOperation transA, MatrixDiagonal diag,
			Int32 m, Int32 n, Double alpha, Array2D<Double> a, Array2D<Double> b
		) {
			if (m == 0 || n == 0)
				return;

			// Solving with alpha zero gives a zero right-hand side, so b is zeroed without reading
			// the triangular matrix.
			if (alpha == 0) {
				ScaleMatrix(m, n, alpha, b);
			} else {
				if (ReferenceEquals(m_implementation, null) ||
					(Int64)m * n * n <= dt.AB) {
					SDOperations.TriangularSolveInPlace(
						side, storageTriangle, transA, diag, m, n, alpha, a, b);
				} else {
					m_implementation.TriangularSolveInPlace(
						side, storageTriangle, transA, diag, m, n, alpha, a, b);
				}
			}
		}

		/// <summary>Performs the rank-k update <b>C</b> &#x2190; &#x3B1;<b>AA</b><sup>T</sup> + &#x3B2;<b>C</b>.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="c"/> stores the
		/// relevant part of the symmetric result matrix.</param>
		/// <param name="trans">Indicates whether to use the transpose of the matrix <paramref name="a"/>
		/// in the operation.</param>
		/// <param name="n">The dimension of the symmetric matrix <paramref name="c"/>.</param>
		/// <param name="k">The number of columns of the matrix <paramref name="a"/> in the operation.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="a">The matrix <i>A</i>.</param>
		/// <param name="beta">The scalar <i>&#x3B2;</i> .</param>
		/// <param name="c">The symmetric matrix <i>C</i> to be updated.</param>
		/// <remarks>
		/// <para>This method computes the symmetric matrix <paramref name="c"/> updated with the rank-k
		/// update matrix defined by <paramref name="alpha"/>, <paramref name="trans"/> and <paramref name="a"/>.
		/// This method is like the BLAS <c>dsyrk</c> method, but assumes zero leading dimensions for the
		/// matrices.</para>
		/// <para>This method overwrites <paramref name="c"/> with the resulting matrix.</para>
		/// </remarks>
		public override void SymmetricRankUpdate(
			MatrixTriangle storageTriangle, TransposeOperation trans,
			Int32 n, Int32 k, Double alpha, Array2D<Double> a, Double beta,
			Array2D<Double> c
		) {
			if (n == 0) return;
			// Beta one with no update term (alpha zero or k zero) leaves c unchanged.
			if (beta == 1 && (alpha == 0 || k == 0)) return;
			// With alpha zero only the stored triangle of c is scaled, through the triangle-aware
			// overload, so the opposite triangle keeps its contents.
			if (alpha == 0) {
				ScaleMatrix(n, n, storageTriangle, beta, c);
				return;
			}

			if (ReferenceEquals(m_implementation, null) ||
				(Int64)n * n * k <= dt.BB) {
				SDOperations.SymmetricRankUpdate(
					storageTriangle, trans, n, k, alpha, a, beta, c);
			} else {
				m_implementation.SymmetricRankUpdate(
					storageTriangle, trans, n, k, alpha, a, beta, c);
			}
		}

		/// <summary>Performs the symmetric rank-k update
		/// <b>C</b> &larr; &alpha;(<b>A</b><b>B</b><sup>T</sup> + <b>B</b><b>A</b><sup>T</sup>) + &beta;<b>C</b>.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="c"/> stores the
		/// relevant part of the symmetric result matrix.</param>
		/// <param name="trans">Indicates whether to use the transpose of the matrix <paramref name="a"/>
		/// and <paramref name="b"/> in the operation.</param>
		/// <param name="n">The dimension of the symmetric matrix <paramref name="c"/>.</param>
		/// <param name="k">The number of columns of the matrix <paramref name="a"/> in the operation.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="a">The matrix <i>A</i>.</param>
		/// <param name="b">The matrix <i>B</i>.</param>
		/// <param name="beta">The scalar <i>&#x3B2;</i> .</param>
		/// <param name="c">The symmetric matrix <i>C</i> to be updated.</param>
		/// <remarks>
		/// <para>This method performs the symmetric rank-k update of the
		/// matrix <paramref name="c"/>: </para>
		/// <para>This method computes the symmetric matrix <paramref name="c"/> updated with the rank-k
		/// update matrix defined by <paramref name="alpha"/>, <paramref name="trans"/>, <paramref name="a"/>
		/// and <paramref name="b"/>.
		/// This method is like the BLAS <c>dsyr2k</c> method, but assumes zero leading dimensions and sequential
		/// storage for all the matrices.</para>
		/// <para>This method overwrites <paramref name="c"/> with the resulting matrix.</para>
		/// </remarks>
		public override void SymmetricRankUpdate(
			MatrixTriangle storageTriangle, TransposeOperation trans,
			Int32 n, Int32 k,
			Double alpha, Array2D<Double> a, Array2D<Double> b, Double beta,
			Array2D<Double> c
		) {
			// The same quick exits as the rank-k update: an empty c, or beta one with a vanishing
			// update term.
			if (n == 0 || (beta == 1 && (alpha == 0 || k == 0)))
				return;

			if (alpha == 0) {
				ScaleMatrix(n, n, storageTriangle, beta, c);
				return;
			}
			// The n*n*k product is widened to 64 bits before it is compared with the threshold.
			if (ReferenceEquals(m_implementation, null) ||
				(Int64)n * n * k <= dt.CB) {
				SDOperations.SymmetricRankUpdate(
					storageTriangle, trans, n, k,
					alpha, a, b, beta, c);
			} else {
				m_implementation.SymmetricRankUpdate(
					storageTriangle, trans, n, k,
					alpha, a, b, beta, c);
			}
		}

		#region Complex operations
		/// <summary>Computes a matrix-matrix product plus a matrix.</summary>
		/// <param name="side">Indicates whether the symric matrix <paramref name="a"/> is to the
		/// left or right of the second matrix <paramref name="b"/> in the operation.</param>
		/// <param name="storageTriangle">Indicates which triangle of the symmetric matrix <paramref name="a"/>
		/// stores the relevant part of the matrix.</param>
		/// <param name="m">The number of rows of the strictly rectangular matrix <paramref name="c"/>.</param>
		/// <param name="n">The number of columns of the strictly rectangular matrix <paramref name="c"/>.</param>
		/// <param name="alpha">The scalar factor applied to the product matrix.</param>
		/// <param name="a">The symmetric matrix.</param>
		/// <param name="b">The strictly rectangular matrix to be multiplied with <paramref name="a"/>.</param>
		/// <param name="beta">The scalar factor applied to the matrix <paramref name="c"/>.</param>
		/// <param name="c">The strictly rectangular matrix that the product is added to.</param>
		/// <remarks>
		/// <para>The order of the factors in the result is determined by the value of the
		/// <paramref name="side"/> argument.</para>
		/// <para>The resulting matrix replaces the contents of <paramref name="c"/>.</para>
		/// </remarks>
		public override void SymmetricMultiplyAndAddInPlace(
			MatrixOperationSide side, MatrixTriangle storageTriangle,
			int m, int n, DoubleComplex alpha, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b,
			DoubleComplex beta, Array2D<DoubleComplex> c
		) {
			// Managed complex symmetric matrix-matrix product (plain transpose, no conjugation).
			// It checks arguments in the style of ZSYMM, reports the first bad one through XERBLA with
			// its position number and returns without touching c.
			DoubleComplex temp1 = DoubleComplex.Zero;
			DoubleComplex temp2 = DoubleComplex.Zero;
			Int32 i = 0, j = 0, info = 0, nrowa = 0;
			Boolean upper = false;
			Int32 lda = a.LeadingDimension;
			Int32 ldb = b.LeadingDimension;
			Int32 ldc = c.LeadingDimension;

			// A is m by m when it multiplies from the left and n by n from the right, so the
			// leading dimension of a is checked against that order.
			if (side == MatrixOperationSide.Left) {
				nrowa = m;
			} else {
				nrowa = n;
			}
			upper = (storageTriangle == MatrixTriangle.Upper);

			// Test the input parameters
			info = 0;
			if (side != MatrixOperationSide.Left && side != MatrixOperationSide.Right) {
				info = 1;
			} else if (!upper && storageTriangle != MatrixTriangle.Lower) {
				info = 2;
			} else if (m < 0) {
				info = 3;
			} else if (n < 0) {
				info = 4;
			} else if (lda < Math.Max(1, nrowa)) {
				info = 7;
			} else if (ldb < Math.Max(1, m)) {
				info = 9;
			} else if (ldc < Math.Max(1, m)) {
				info = 12;
			}
			// A nonzero info means nothing was computed; c keeps its old contents.
			if (info != 0) {
				XERBLA("ZSYMM ", info);
				return;
			}

			// Quick return if possible
			if (m == 0 || n == 0 || (alpha == DoubleComplex.Zero && beta == DoubleComplex.One)) {
				return;
			}

			// And when alpha = 0
			if (alpha == DoubleComplex.Zero) {
				// With beta zero, c is overwritten with zeros rather than multiplied, so NaN or
				// infinity already in c does not carry into the result.
				if (beta == DoubleComplex.Zero) {
					for (j = 0; j < n; j++) {
						ArrayKernels.O<DoubleComplex>(m, DoubleComplex.Zero, c.Column(j));
					}
				} else {
					for (j = 0; j < n; j++) {
						ArrayKernels.O(m, beta, c.Column(j));
					}
				}
				return;
			}

			// Start the operations
			if (side == MatrixOperationSide.Left) {
				// Form C := alpha * A * B + beta * C.
				if (upper) {
					// Upper storage: only a[k, i] with k <= i is read. Column i of A above the
					// diagonal supplies both the scatter into c[k] for k < i and the dot product
					// for c[i], so each stored element is used twice.
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> bColumn = b.Column(j);
						Array1D<DoubleComplex> cColumn = c.Column(j);
						for (i = 0; i < m; i++) {
							Array1D<DoubleComplex> aColumn = a.Column(i);
							temp1 = alpha * bColumn[i];
							temp2 = DoubleComplex.Zero;
							// Rows k < i of cColumn are updated before row i is finished. This
							// only works because i runs upward: c[k] was already given its beta
							// scaling when i was k.
							for (Int32 k = 0; k < i; k++) {
								cColumn[k] = cColumn[k] + temp1 * aColumn[k];
								temp2 = temp2 + bColumn[k] * aColumn[k];
							}
							// Beta zero writes c[i] without reading it, so an uninitialized c does
							// not leak into the result.
							if (beta == DoubleComplex.Zero) {
								cColumn[i] = temp1 * a[i, i] + alpha * temp2;
							} else {
								cColumn[i] = beta * cColumn[i] + temp1 * a[i, i] + alpha * temp2;
							}
						}
					}
				} else {
					// Lower storage mirrors the upper case. i runs downward so that the rows k >
					// i, touched by the inner loop, were already scaled by beta on earlier
					// iterations.
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> bColumn = b.Column(j);
						Array1D<DoubleComplex> cColumn = c.Column(j);
						for (i = m - 1; i >= 0; i--) {
							Array1D<DoubleComplex> aColumn = a.Column(i);
							temp1 = alpha * bColumn[i];
							temp2 = DoubleComplex.Zero;
							for (Int32 k = i + 1; k < m; k++) {
								cColumn[k] = cColumn[k] + temp1 * aColumn[k];
								temp2 = temp2 + bColumn[k] * aColumn[k];
							}
							if (beta == DoubleComplex.Zero) {
								cColumn[i] = temp1 * a[i, i] + alpha * temp2;
							} else {
								cColumn[i] = beta * cColumn[i] + temp1 * a[i, i] + alpha * temp2;
							}
						}
					}
				}
			} else {
				// Form  C := alpha * B * A + beta * C.
				for (j = 0; j < n; j++) {
					Array1D<DoubleComplex> cColumn = c.Column(j);
					Array1D<DoubleComplex> bColumn = b.Column(j);
					Array1D<DoubleComplex> aColumn = a.Column(j);

					ArraySlice<DoubleComplex> aRow = a.Row(j);

					// The diagonal term also applies the beta scaling, so it must come before the
					// two accumulation loops, which only add.
					temp1 = alpha * a[j, j];

					if (beta == DoubleComplex.Zero) {
						for (i = 0; i < m; i++) {
							cColumn[i] = temp1 * bColumn[i];
						}
					} else {
						for (i = 0; i < m; i++) {
							cColumn[i] = beta * cColumn[i] + temp1 * bColumn[i];
						}
					}

					// For k < j, A(k,j) lies above the diagonal. Upper storage reads it from
					// column j, lower storage from row j, which holds A(j,k) and equals it by
					// symmetry.
					for (Int32 k = 0; k < j; k++) {
						Array1D<DoubleComplex> bColumn1 = b.Column(k);
						if (upper) {
							temp1 = alpha * aColumn[k];
						} else {
							temp1 = alpha * aRow[k];
						}
						ArrayKernels.O(m, cColumn, temp1, bColumn1);
					}

					// For k > j the roles swap: upper storage reads A(j,k) from row j, lower
					// storage reads A(k,j) from column j.
					for (Int32 k = j + 1; k < n; k++) {
						Array1D<DoubleComplex> bColumn1 = b.Column(k);
						if (upper) {
							temp1 = alpha * aRow[k];
						} else {
							temp1 = alpha * aColumn[k];
						}
						ArrayKernels.O(m, cColumn, temp1, bColumn1);
					}

				}
			}
		}

		/// <summary>Performs the symmetric rank-k update
		/// <b>C</b> &larr; &alpha;<b>A</b><b>A</b><sup>T</sup> + &beta;<b>C</b>.</summary>
		/// <param name="storageTriangle">Indicates which triangle of the matrix <paramref name="c"/> stores the
		/// relevant part of the symmetric result matrix.</param>
		/// <param name="trans">Indicates whether to use the transpose of the matrix <paramref name="a"/>
		/// in the operation.</param>
		/// <param name="n">The dimension of the symmetric matrix <paramref name="c"/>.</param>
		/// <param name="k">The number of columns of the matrix <paramref name="a"/> in the operation.</param>
		/// <param name="alpha">The scalar <i>&#x3B1;</i>.</param>
		/// <param name="a">The matrix <i>A</i>.</param>
		/// <param name="beta">The scalar <i>&#x3B2;</i> .</param>
		/// <param name="c">The symmetric matrix <i>C</i> to be updated.</param>
		/// <remarks>
		/// <para>This method computes the symmetric matrix <paramref name="c"/> updated with the rank-k
		/// update matrix defined by <paramref name="alpha"/>, <paramref name="trans"/> and <paramref name="a"/>.
		/// This method is like the BLAS <c>dsyrk</c> method, but assumes zero leading dimensions for the
		/// matrices.</para>
		/// <para>This method overwrites <paramref name="c"/> with the resulting matrix.</para>
		/// </remarks>
		public override void SymmetricRankUpdate(
			MatrixTriangle storageTriangle, TransposeOperation trans,
			int n, int k, DoubleComplex alpha, Array2D<DoubleComplex> a, DoubleComplex beta,
			Array2D<DoubleComplex> c
		) {
			// Managed complex symmetric rank-k update in the style of ZSYRK, with plain transpose
			// and no conjugation. Only the chosen triangle of c is read or written; the other
			// triangle is left unchanged.
			DoubleComplex temp = DoubleComplex.Zero;
			Int32 i = 0, j = 0, info = 0, nrowa = 0;
			Boolean upper = false;
			Int32 lda = a.LeadingDimension;
			Int32 ldc = c.LeadingDimension;

			// With no transpose, A is n by k, so C = alpha*A*A^T + beta*C. Otherwise A is k by n
			// and C = alpha*A^T*A + beta*C. The leading dimension of a is checked against the row
			// count for that case.
			if (trans == TransposeOperation.None) {
				nrowa = n;
			} else {
				nrowa = k;
			}
			upper = (storageTriangle == MatrixTriangle.Upper);

			// Test the input parameters
			info = 0;
			if (!upper && storageTriangle != MatrixTriangle.Lower) {
				info = 1;
			} else if (trans != TransposeOperation.None && trans != TransposeOperation.Transpose) {
				info = 2;
			} else if (n < 0) {
				info = 3;
			} else if (k < 0) {
				info = 4;
			} else if (lda < Math.Max(1, nrowa)) {
				info = 7;
			} else if (ldc < Math.Max(1, n)) {
				info = 10;
			}
			// An argument error is reported through XERBLA with the failing position, and c is not
			// modified.
			if (info != 0) {
				XERBLA("ZSYRK ", info);
				return;
			}

			// Quick return if possible.
			if (n == 0 || (alpha == DoubleComplex.Zero || k == 0) && beta == DoubleComplex.One) {
				return;
			}

			// And when alpha.eq.zero.
			if (alpha == DoubleComplex.Zero) {
				if (upper) {
					if (beta == DoubleComplex.Zero) {
						for (j = 0; j < n; j++) {
							ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, c.Column(j));
						}
					} else {
						for (j = 0; j < n; j++) {
							ArrayKernels.O(j + 1, beta, c.Column(j));
						}
					}
				} else {
					if (beta == DoubleComplex.Zero) {
						for (j = 0; j < n; j++) {
							ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, c.Column(j).From(j));
						}
					} else {
						for (j = 0; j < n; j++) {
							ArrayKernels.O(n - j, beta, c.Column(j).From(j));
						}
					}
				}
				return;
			}

			// Start the operations.
			if (trans == TransposeOperation.None) {
				// Column-oriented form: C(0..j, j) += alpha*A(j,l)*A(0..j, l) for each l. This
				// keeps the inner loop on contiguous columns of A and C.
				if (upper) {
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> cColumn = c.Column(j);
						ArraySlice<DoubleComplex> aRowJ = a.Row(j);

						// Beta is applied once per column, before any accumulation. Beta zero
						// clears the column instead of multiplying, and beta one skips the pass.
						if (beta == DoubleComplex.Zero) {
							ArrayKernels.O<DoubleComplex>(j + 1, DoubleComplex.Zero, cColumn);
						} else if (beta != DoubleComplex.One) {
							ArrayKernels.O(j + 1, beta, cColumn);
						}

						for (Int32 l = 0; l < k; l++) {
							Array1D<DoubleComplex> aColumnL = a.Column(l);
							// Columns whose multiplier A(j,l) is exactly zero are skipped. This
							// saves work and also keeps inf or NaN in the other entries of column
							// l out of C.
							if (aRowJ[l] != DoubleComplex.Zero) {
								temp = alpha * aRowJ[l];
								ArrayKernels.O(j + 1, cColumn, temp, aColumnL);
							}
						}
					}
				} else {
					// Lower storage touches rows j through n-1 of column j, so both c and a are
					// offset to row j with From(j).
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> cColumn = c.Column(j);
						ArraySlice<DoubleComplex> aRowJ = a.Row(j);

						if (beta == DoubleComplex.Zero) {
							ArrayKernels.O<DoubleComplex>(n - j, DoubleComplex.Zero, cColumn.From(j));

						} else if (beta != DoubleComplex.One) {
							ArrayKernels.O(n - j, beta, cColumn.From(j));
						}

						for (Int32 l = 0; l < k; l++) {
							Array1D<DoubleComplex> aColumnL = a.Column(l);
							if (aRowJ[l] != DoubleComplex.Zero) {
								temp = alpha * aRowJ[l];
								ArrayKernels.O(n - j, cColumn.From(j), temp, aColumnL.From(j));
							}
						}
					}
				}
			} else {
				// Transposed form: C(i,j) = alpha * (column i of A · column j of A) + beta*C(i,j).
				// Each stored entry is computed with one dot product of length k.
				if (upper) {
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> aColumnJ = a.Column(j);
						Array1D<DoubleComplex> cColumn = c.Column(j);
						// The upper triangle covers rows 0..j of column j, including the diagonal.
						for (i = 0; i <= j; i++) {
							Array1D<DoubleComplex> aColumnI = a.Column(i);

							temp = DoubleComplex.Zero;
							temp += ArrayKernels.O(k, aColumnI, aColumnJ);

							// Beta zero overwrites the entry without reading it, so old contents
							// of c never reach the result.
							if (beta == DoubleComplex.Zero) {
								cColumn[i] = alpha * temp;
							} else {
								cColumn[i] = alpha * temp + beta * cColumn[i];
							}
						}
					}
				} else {
					for (j = 0; j < n; j++) {
						Array1D<DoubleComplex> aColumnJ = a.Column(j);
						Array1D<DoubleComplex> cColumn = c.Column(j);
						// The lower triangle covers rows j..n-1 of column j, starting at the
						// diagonal.
						for (i = j; i < n; i++) {
							Array1D<DoubleComplex> aColumnI = a.Column(i);

							temp = DoubleComplex.Zero;
							temp += ArrayKernels.O(k, aColumnI, aColumnJ);

							if (beta == DoubleComplex.Zero) {
								cColumn[i] = alpha * temp;
							} else {
								cColumn[i] = alpha * temp + beta * cColumn[i];
							}
						}
					}
				}
			}
		}

		#endregion
	}
}
