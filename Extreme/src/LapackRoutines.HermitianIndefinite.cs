using System;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;
namespace Extreme
{
	internal partial class LapackRoutines
	{
		private static Func<DoubleComplex, double> absoluteValue;
		public static void O(MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, out int info)
		{
			info = 0;
			LinearAlgebraOperations<double, DoubleComplex> linearAlgebra = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int row;
			int imax = 0;
			int j;
			int jmax;
			int kk;
			int kp;
			int k;
			int kstep;
			double absakk;
			double d;
			double colmax;
			double alpha;
			double rowmax;
			double r1;
			double d22;
			double d11;
			double tt;
			DoubleComplex d12;
			DoubleComplex d21;
			DoubleComplex wk;
			DoubleComplex wkm1;
			DoubleComplex wkp1;
			DoubleComplex temp;
			Array1D<DoubleComplex> column;
			int lda = a.LeadingDimension;
			if(absoluteValue == null)
				absoluteValue = new Func<DoubleComplex, double>(Cabs1);
			Func<DoubleComplex, double> abs1;
			abs1 = absoluteValue;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			if(!(upper || uplo == MatrixTriangle.Lower))
				info = -1;
			else
				if(!(n >= 0))
					info = -2;
				else
					if(!(lda >= System.Math.Max(1, n)))
						info = -4;
			if(!(info == 0))
				linearAlgebra.XERBLA("ZHETF2", -info);
			else
			{
				// Growth-bounding pivot threshold, about 0.6404: (1 + 4.1231) / 8. A diagonal
				// entry at least alpha times the largest off-diagonal in its column is accepted as
				// a 1x1 pivot without any interchange.
				alpha = (1d + System.Math.Sqrt(17d)) / 8;
				if(upper)
				{
					k = n - 1;
					while(k + 1 >= 1)
					{
						kstep = 1;
						absakk = System.Math.Abs(a[k, k].Re);
						if(k + 1 > 1)
						{
							imax = linearAlgebra.AbsoluteMaxIndex(k, a.Column(k));
							colmax = abs1(a[imax, k]);
						}
						else
							colmax = 0;
						// A column whose diagonal and off-diagonal maxima are both zero, or whose
						// diagonal fails the O test, is recorded as singular. Only the first such
						// column is kept in info, as a 1-based index, and the factorization still
						// goes on.
						if(!(System.Math.Max(absakk, colmax) != 0 && !O(absakk)))
						{
							if(info == 0)
								info = k + 1;
							kp = k;
							// The diagonal of a Hermitian matrix must be real, so any imaginary
							// part left from storage or rounding is dropped here.
							a[k, k] = new DoubleComplex(a[k, k].Re);
						}
						else
						{
							if(absakk >= alpha * colmax)
								kp = k;
							else
							{
								// rowmax is the largest off-diagonal magnitude in row or column
								// imax. The upper triangle holds row imax to the right of the
								// diagonal and column imax above it, so both parts are scanned.
								jmax = imax + linearAlgebra.AbsoluteMaxIndex(k - imax, a.RowFrom(imax, imax + 1)) + 1;
								rowmax = abs1(a[imax, jmax]);
								if(imax + 1 > 1)
								{
									jmax = linearAlgebra.AbsoluteMaxIndex(imax, a.Column(imax));
									rowmax = System.Math.Max(rowmax, abs1(a[jmax, imax]));
								}
								// This is the second Bunch-Kaufman test. If absakk * rowmax >=
								// alpha * colmax^2, column k can still be a 1x1 pivot without an
								// interchange.
								if(absakk >= alpha * colmax * (colmax / rowmax))
									kp = k;
								else
									if(System.Math.Abs(a[imax, imax].Re) >= alpha * rowmax)
										kp = imax;
									else
									{
										kp = imax;
										// Neither diagonal is large enough, so rows k-1 and k
										// (after moving imax to k-1) form a 2x2 pivot block.
										kstep = 2;
									}
							}
							// kk is the row that will receive kp: k for a 1x1 pivot, k-1 for a 2x2
							// pivot.
							kk = k - kstep + 1;
							if(kp != kk)
							{
								linearAlgebra.Swap(kp, a.Column(kk), a.Column(kp));
								// Only one triangle is stored, so the segment strictly between kp
								// and kk is exchanged between a column and a row. Conjugation
								// keeps it Hermitian, and a[kp,kk] lies on both paths, so it is
								// conjugated once on its own.
								for(j = kp + 1; j < kk; j++)
								{
									temp = DoubleComplex.Conjugate(a[j, kk]);
									a[j, kk] = DoubleComplex.Conjugate(a[kp, j]);
									a[kp, j] = temp;
								}
								a[kp, kk] = DoubleComplex.Conjugate(a[kp, kk]);
								r1 = a[kk, kk].Re;
								a[kk, kk] = new DoubleComplex(a[kp, kp].Re);
								a[kp, kp] = new DoubleComplex(r1);
								if(kstep == 2)
								{
									a[k, k] = new DoubleComplex(a[k, k].Re);
									temp = a[k - 1, k];
									a[k - 1, k] = a[kp, k];
									a[kp, k] = temp;
								}
							}
							else
							{
								a[k, k] = new DoubleComplex(a[k, k].Re);
								if(kstep == 2)
									a[k - 1, k - 1] = new DoubleComplex(a[k - 1, k - 1].Re);
							}
							if(kstep == 1)
							{
								r1 = 1d / a[k, k].Re;
								// Schur complement of a 1x1 pivot: A11 -= (1/d) * v * v^H, and
								// then v is scaled to become the multiplier column of U. The
								// update has to come first because it reads the unscaled v.
								linearAlgebra.HermitianRankUpdate(uplo, k, -r1, a.Column(k), a);
								linearAlgebra.MultiplyInPlace(k, r1, a.Column(k));
							}
							else
								if(k + 1 > 2)
								{
									// The 2x2 block is inverted in a scaled form, with every entry
									// divided by |a[k-1,k]|. This avoids forming the determinant
									// directly, which could overflow or cancel. tt = 1/(d11*d22 -
									// 1) is the scaled inverse determinant.
									d = V(a[k - 1, k].Re, a[k - 1, k].Im);
									d22 = a[k - 1, k - 1].Re / d;
									d11 = a[k, k].Re / d;
									tt = 1d / (d11 * d22 - 1);
									d12 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k - 1, k], d);
									d = tt / d;
									for(j = k + -2; j >= 0; j--)
									{
										column = a.Column(j);
										wkm1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d, Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d11, a[j, k - 1]), Extreme.Mathematics.Generic.DoubleComplexOperations.ConjugateMultiply(d12, a[j, k])));
										wk = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d, Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d22, a[j, k]), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d12, a[j, k - 1])));
										// Rank-2 update of the leading block using both multiplier
										// columns. wk and wkm1 are written back only after the
										// column is finished, because the inner loop still reads
										// a[row,k] and a[row,k-1] at row == j.
										for(row = j; row >= 0; row--)
											column[row] = Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(column[row], Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(a[row, k], DoubleComplex.Conjugate(wk))), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(a[row, k - 1], DoubleComplex.Conjugate(wkm1)));
										a[j, k] = wk;
										a[j, k - 1] = wkm1;
										a[j, j] = new DoubleComplex(a[j, j].Re, 0);
									}
								}
						}
						// Pivot encoding: a positive 1-based value marks a 1x1 block. A 2x2 block
						// stores the same negative 1-based value in both of its rows, which tells
						// the solver to take two steps.
						if(kstep == 1)
							ipiv[k] = kp + 1;
						else
						{
							ipiv[k] = -(kp + 1);
							ipiv[k - 1] = -(kp + 1);
						}
						k -= kstep;
					}
				}
				else
					for(k = 0; k + 1 <= n; k += kstep)
					{
						kstep = 1;
						absakk = System.Math.Abs(a[k, k].Re);
						if(k + 1 >= n)
							colmax = 0;
						else
						{
							// In the lower case the column is scanned below the diagonal, so the
							// index is offset by k + 1.
							imax = k + linearAlgebra.AbsoluteMaxIndex(n - k - 1, a.ColumnFrom(k + 1, k)) + 1;
							colmax = abs1(a[imax, k]);
						}
						if(!(System.Math.Max(absakk, colmax) != 0 && !O(absakk)))
						{
							if(info == 0)
								info = k + 1;
							kp = k;
							a[k, k] = new DoubleComplex(a[k, k].Re);
						}
						else
						{
							if(absakk >= alpha * colmax)
								kp = k;
							else
							{
								// Row imax to the left of the diagonal lies in row storage from
								// column k. Column imax below the diagonal is scanned next.
								jmax = k + linearAlgebra.AbsoluteMaxIndex(imax - k, a.RowFrom(imax, k));
								rowmax = abs1(a[imax, jmax]);
								if(imax + 1 < n)
								{
									jmax = imax + linearAlgebra.AbsoluteMaxIndex(n - imax - 1, a.ColumnFrom(imax + 1, imax)) + 1;
									rowmax = System.Math.Max(rowmax, abs1(a[jmax, imax]));
								}
								if(absakk >= alpha * colmax * (colmax / rowmax))
									kp = k;
								else
									if(System.Math.Abs(a[imax, imax].Re) >= alpha * rowmax)
										kp = imax;
									else
									{
										kp = imax;
										kstep = 2;
									}
							}
							// In the lower case the block grows downward, so kk is k or k+1.
							kk = k + kstep - 1;
							if(kp != kk)
							{
								if(kp + 1 < n)
									linearAlgebra.Swap(n - kp - 1, a.ColumnFrom(kp + 1, kk), a.ColumnFrom(kp + 1, kp));
								for(j = kk + 1; j < kp; j++)
								{
									temp = DoubleComplex.Conjugate(a[j, kk]);
									a[j, kk] = DoubleComplex.Conjugate(a[kp, j]);
									a[kp, j] = temp;
								}
								a[kp, kk] = DoubleComplex.Conjugate(a[kp, kk]);
								r1 = a[kk, kk].Re;
								a[kk, kk] = new DoubleComplex(a[kp, kp].Re);
								a[kp, kp] = new DoubleComplex(r1);
								if(kstep == 2)
								{
									a[k, k] = new DoubleComplex(a[k, k].Re);
									temp = a[k + 1, k];
									a[k + 1, k] = a[kp, k];
									a[kp, k] = temp;
								}
							}
							else
							{
								a[k, k] = new DoubleComplex(a[k, k].Re);
								if(kstep == 2)
									a[k + 1, k + 1] = new DoubleComplex(a[k + 1, k + 1].Re);
							}
							if(kstep == 1)
							{
								if(k + 1 < n)
								{
									r1 = 1d / a[k, k].Re;
									// Trailing Schur complement of the lower part. It is skipped
									// on the last column, where nothing remains below the pivot.
									linearAlgebra.HermitianRankUpdate(uplo, n - k - 1, -r1, a.ColumnFrom(k + 1, k), a.From(k + 1, k + 1));
									linearAlgebra.MultiplyInPlace(n - k - 1, r1, a.ColumnFrom(k + 1, k));
								}
							}
							else
								if(k + 1 < n - 1)
								{
									// Lower form of the scaled 2x2 inverse, with d21 below the
									// diagonal in place of d12. The roles of d11 and d22 are
									// therefore swapped compared with the upper branch.
									d = V(a[k + 1, k].Re, a[k + 1, k].Im);
									d11 = a[k + 1, k + 1].Re / d;
									d22 = a[k, k].Re / d;
									tt = 1d / (d11 * d22 - 1);
									d21 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k + 1, k], d);
									d = tt / d;
									for(j = k + 2; j < n; j++)
									{
										column = a.Column(j);
										wk = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d, Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d11, a[j, k]), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d21, a[j, k + 1])));
										wkp1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d, Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(d22, a[j, k + 1]), Extreme.Mathematics.Generic.DoubleComplexOperations.ConjugateMultiply(d21, a[j, k])));
										for(row = j; row < n; row++)
											column[row] = Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(column[row], Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(a[row, k], DoubleComplex.Conjugate(wk))), Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(a[row, k + 1], DoubleComplex.Conjugate(wkp1)));
										a[j, k] = wk;
										a[j, k + 1] = wkp1;
										a[j, j] = new DoubleComplex(a[j, j].Re, 0);
									}
								}
						}
						if(kstep == 1)
							ipiv[k] = kp + 1;
						else
						{
							ipiv[k] = -(kp + 1);
							ipiv[k + 1] = -(kp + 1);
						}
					}
			}
		}
		/// <summary>
		/// Blocked factorization. It hands panels of nb columns to the panel routine O(..., nb, out
		/// kb, ...) and finishes the last small part with the unblocked routine. lwork == -1 only
		/// reports the optimal size in work[0].
		/// </summary>
		public static void Zhetrf(MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, Array1D<DoubleComplex> work, int lwork, out int info)
		{
			info = 0;
			bool lquery = false;
			bool upper = false;
			int iinfo = 0;
			int j;
			int k;
			int kb = 0;
			int ldwork;
			int iws;
			int lwkopt = 0;
			int nb = 0;
			int nbmin;
			int lda;
			lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			lquery = lwork == -1;
			if(!(upper || uplo == MatrixTriangle.Lower))
				info = -1;
			else
				if(!(n >= 0))
					info = -2;
				else
					if(!(lda >= System.Math.Max(1, n)))
						info = -4;
					else
						if(!(lwork >= 1 || lquery))
							info = -7;
			if(info == 0)
			{
				nb = Ilaenv(1, "ZHETRF", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);
				// Optimal workspace is n * nb. For example, n = 1000 with nb = 64 gives 64000
				// elements.
				lwkopt = n * nb;
				work[0] = new DoubleComplex(lwkopt);
			}
			if(!(info == 0))
			{
				CoreImplementations.LinearAlgebra.XERBLA("ZHETRF", -info);
			}
			else
				if(!lquery)
				{
					nbmin = 2;
					ldwork = n;
					if(nb > 1 && nb < n)
					{
						iws = ldwork * nb;
						// If the workspace is too small, nb shrinks to fit lwork / n columns. When
						// that drops below nbmin, nb is set to n, so the whole matrix is handled
						// by the unblocked routine.
						if(!(lwork >= iws))
						{
							nb = System.Math.Max(lwork / ldwork, 1);
							nbmin = System.Math.Max(2, Ilaenv(2, "ZHETRF", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1));
						}
					}
					else
						iws = 1;
					if(!(nb >= nbmin))
						nb = n;
					if(upper)
						for(k = n - 1; k + 1 >= 1; k -= kb)
						{
							// Panels are taken from the bottom-right corner. kb may differ from
							// nb, because a 2x2 pivot cannot be split across a panel boundary.
							if(k + 1 > nb)
								O(uplo, k + 1, nb, out kb, a, ipiv, work.AsArray2DFrom(0, n), out iinfo);
							else
							{
								O(uplo, k + 1, a, ipiv, out iinfo);
								kb = k + 1;
							}
							if(!(info != 0 || !(iinfo > 0)))
								info = iinfo;
						}
					else
						for(k = 0; k + 1 <= n; k += kb)
						{
							// The lower factorization works on the trailing submatrix a.From(k,k).
							// Its info and pivot indices are relative to that submatrix and are
							// shifted by k below.
							if(!(k >= n - nb))
								O(uplo, n - k, nb, out kb, a.From(k, k), ipiv.From(k), work.AsArray2DFrom(0, n), out iinfo);
							else
							{
								O(uplo, n - k, a.From(k, k), ipiv.From(k), out iinfo);
								kb = n - k;
							}
							if(!(info != 0 || !(iinfo > 0)))
								info = iinfo + k;
							for(j = k; j < k + kb; j++)
							{
								// The sign carries the 1x1 or 2x2 meaning, so the offset is added
								// to the magnitude: for example -3 with k = 10 becomes -13.
								if(ipiv[j] > 0)
									ipiv[j] += k;
								else
									ipiv[j] -= k;
							}
						}
					// work[0] is written again because the panel routines use work as scratch
					// space.
					work[0] = new DoubleComplex(lwkopt);
				}
		}
		/// <summary>
		/// Solves A*X = B using the factorization and pivots from the routines above. B is
		/// overwritten with X.
		/// </summary>
		public static void Zhetrs(MatrixTriangle uplo, int n, int nrhs, Array2D<DoubleComplex> a, Array1D<int> ipiv, Array2D<DoubleComplex> b, out int info)
		{
			info = 0;
			LinearAlgebraOperations<double, DoubleComplex> linearAlgebra = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int j;
			int k;
			int kp;
			double scale;
			DoubleComplex ak;
			DoubleComplex akm1;
			DoubleComplex akm1k;
			DoubleComplex bk;
			DoubleComplex bkm1;
			DoubleComplex denom;
			int lda;
			int ldb;
			lda = a.LeadingDimension;
			ldb = b.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			if(!(upper || uplo == MatrixTriangle.Lower))
				info = -1;
			else
				if(!(n >= 0))
					info = -2;
				else
					if(!(nrhs >= 0))
						info = -3;
					else
						if(!(lda >= System.Math.Max(1, n)))
							info = -5;
						else
							if(!(ldb >= System.Math.Max(1, n)))
								info = -8;
			if(!(info == 0))
			{
				linearAlgebra.XERBLA("ZHETRS", -info);
			}
			else
			{
				if(n == 0 || nrhs == 0)
					return;
				if(upper)
				{
					k = n - 1;
					while(k + 1 >= 1)
					{
						// First solve with U and D, going from the last row upward and applying
						// each interchange before eliminating its column.
						if(ipiv[k] > 0)
						{
							kp = ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							linearAlgebra.RankUpdate(k, nrhs, -DoubleComplex.One, a.Column(k), b.Row(k), b.From(0, 0));
							scale = DoubleComplex.One.Re / a[k, k].Re;
							linearAlgebra.MultiplyInPlace(nrhs, scale, b.Row(k));
							k--;
						}
						else
						{
							kp = -ipiv[k] - 1;
							// For a 2x2 block the interchange was made with row k-1, not with row
							// k.
							if(kp + 1 != k)
								linearAlgebra.Swap(nrhs, b.Row(k - 1), b.Row(kp));
							linearAlgebra.RankUpdate(k + -1, nrhs, -DoubleComplex.One, a.Column(k), b.Row(k), b.From(0, 0));
							linearAlgebra.RankUpdate(k + -1, nrhs, -DoubleComplex.One, a.Column(k - 1), b.Row(k - 1), b.From(0, 0));
							akm1k = a[k - 1, k];
							// The 2x2 system is solved using entries scaled by the off-diagonal
							// element akm1k. This is the same determinant-free form used in the
							// factorization.
							akm1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k - 1, k - 1], akm1k);
							ak = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k, k], DoubleComplex.Conjugate(akm1k));
							denom = Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(akm1, ak), DoubleComplex.One);
							for(j = 0; j < nrhs; j++)
							{
								bkm1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(b[k - 1, j], akm1k);
								bk = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(b[k, j], DoubleComplex.Conjugate(akm1k));
								b[k - 1, j] = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(ak, bkm1), bk), denom);
								b[k, j] = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(akm1, bk), bkm1), denom);
							}
							k += -2;
						}
					}
					// Second pass applies U^H from the top down. The interchanges are undone in
					// the reverse order of the first pass.
					k = 0;
					while(k + 1 <= n)
					{
						if(ipiv[k] > 0)
						{
							if(k + 1 > 1)
							{
								// The row is passed to dpd before and after the
								// conjugate-transpose product. Both calls are needed to keep the
								// row in the form the product expects.
								ZLACGV(nrhs, b.Row(k));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, k, nrhs, -DoubleComplex.One, b, a.Column(k), DoubleComplex.One, b.Row(k));
								ZLACGV(nrhs, b.Row(k));
							}
							kp = ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							k++;
						}
						else
						{
							if(k + 1 > 1)
							{
								ZLACGV(nrhs, b.Row(k));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, k, nrhs, -DoubleComplex.One, b, a.Column(k), DoubleComplex.One, b.Row(k));
								ZLACGV(nrhs, b.Row(k));
								ZLACGV(nrhs, b.Row(k + 1));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, k, nrhs, -DoubleComplex.One, b, a.Column(k + 1), DoubleComplex.One, b.Row(k + 1));
								ZLACGV(nrhs, b.Row(k + 1));
							}
							kp = -ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							k += 2;
						}
					}
				}
				else
				{
					k = 0;
					while(k + 1 <= n)
					{
						if(ipiv[k] > 0)
						{
							kp = ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							if(k + 1 < n)
								linearAlgebra.RankUpdate(n - k - 1, nrhs, -DoubleComplex.One, a.ColumnFrom(k + 1, k), b.Row(k), b.From(k + 1, 0));
							scale = DoubleComplex.One.Re / a[k, k].Re;
							linearAlgebra.MultiplyInPlace(nrhs, scale, b.Row(k));
							k++;
						}
						else
						{
							kp = -ipiv[k] - 1;
							// For a lower 2x2 block the interchange involves row k+1. The test
							// compares 1-based kp with k+2.
							if(kp + 1 != k + 2)
								linearAlgebra.Swap(nrhs, b.Row(k + 1), b.Row(kp));
							if(k + 1 < n - 1)
							{
								linearAlgebra.RankUpdate(n - k - 2, nrhs, -DoubleComplex.One, a.ColumnFrom(k + 2, k), b.Row(k), b.From(k + 2, 0));
								linearAlgebra.RankUpdate(n - k - 2, nrhs, -DoubleComplex.One, a.ColumnFrom(k + 2, k + 1), b.Row(k + 1), b.From(k + 2, 0));
							}
							akm1k = a[k + 1, k];
							akm1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k, k], DoubleComplex.Conjugate(akm1k));
							ak = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(a[k + 1, k + 1], akm1k);
							denom = Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(akm1, ak), DoubleComplex.One);
							for(j = 0; j < nrhs; j++)
							{
								bkm1 = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(b[k, j], DoubleComplex.Conjugate(akm1k));
								bk = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(b[k + 1, j], akm1k);
								b[k, j] = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(ak, bkm1), bk), denom);
								b[k + 1, j] = Extreme.Mathematics.Generic.DoubleComplexOperations.Divide(Extreme.Mathematics.Generic.DoubleComplexOperations.Subtract(Extreme.Mathematics.Generic.DoubleComplexOperations.Multiply(akm1, bk), bkm1), denom);
							}
							k += 2;
						}
					}
					// The lower back-substitution runs from the bottom up. A 2x2 block is entered
					// at its second row k and also covers row k-1.
					k = n - 1;
					while(k + 1 >= 1)
					{
						if(ipiv[k] > 0)
						{
							if(k + 1 < n)
							{
								ZLACGV(nrhs, b.Row(k));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, -DoubleComplex.One, b.From(k + 1, 0), a.ColumnFrom(k + 1, k), DoubleComplex.One, b.Row(k));
								ZLACGV(nrhs, b.Row(k));
							}
							kp = ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							k--;
						}
						else
						{
							if(k + 1 < n)
							{
								ZLACGV(nrhs, b.Row(k));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, -DoubleComplex.One, b.From(k + 1, 0), a.ColumnFrom(k + 1, k), DoubleComplex.One, b.Row(k));
								ZLACGV(nrhs, b.Row(k));
								ZLACGV(nrhs, b.Row(k - 1));
								linearAlgebra.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, -DoubleComplex.One, b.From(k + 1, 0), a.ColumnFrom(k + 1, k - 1), DoubleComplex.One, b.Row(k - 1));
								ZLACGV(nrhs, b.Row(k - 1));
							}
							kp = -ipiv[k] - 1;
							if(kp != k)
								linearAlgebra.Swap(nrhs, b.Row(k), b.Row(kp));
							k += -2;
						}
					}
				}
			}
		}
	}
}
