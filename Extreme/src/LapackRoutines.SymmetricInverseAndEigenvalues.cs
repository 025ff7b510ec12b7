using System;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.Optimization;
using Extreme.Mathematics.Generic;
using Extreme.Statistics;
using Extreme.Statistics.Distributions;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using Extreme.Mathematics.SignalProcessing;
using Extreme.Collections;

namespace Extreme
{
	internal partial class LapackRoutines
	{
		/// <summary>
		/// Inverts a symmetric matrix in place from its pivoted factorization A = P*U*D*U'*P' or
		/// P*L*D*L'*P'. Only the chosen triangle is read and overwritten. A positive ipiv entry
		/// marks a 1x1 block, a non-positive one marks a 2x2 block. work needs at least n entries.
		/// </summary>
		public static void Dsytri(MatrixTriangle uplo, int n, Array2D<double> a, Array1D<int> ipiv, Array1D<double> work, out int info)
		{
			info = 0;
			LinearAlgebraOperations<double, DoubleComplex> linearAlgebra = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int k = 0;
			int kp = 0;
			int kstep = 0;
			double ak = 0;
			double akkp1 = 0;
			double akp1 = 0;
			double d = 0;
			double t = 0;
			double temp = 0;
			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			if (!upper && uplo != MatrixTriangle.Lower)
				info = -1;
			else if (n < 0)
				info = -2;
			else if (lda < Math.Max(1, n))
				info = -4;

			if (info != 0)
			{
				linearAlgebra.XERBLA("DSYTRI", -info);
				return;
			}
			if (n == 0)
				return;

			if (upper)
			{
				// Checks for a singular D before touching A. Info is left at the 1-based index of
				// the first zero 1x1 pivot found, and A is returned unchanged.
				info = n;
				while (info >= 1)
				{
					if (ipiv[info - 1] > 0 && a[info - 1, info - 1] == 0)
						return;
					info = info - 1;
				}
			}
			else
			{
				info = 1;
				while (info <= n)
				{
					if (ipiv[info - 1] > 0 && a[info - 1, info - 1] == 0)
						return;
					info = info + 1;
				}
			}
			// Info is reset here because the singularity scan above leaves it at 0 or n+1.
			info = 0;
			if (upper)
			{
				/* Compute inv(A) from the factorization A = P*U*D*(U'*P'). */
				k = 0;
				while (true)
				{
					if (!(k + 1 <= n))
						break;
					// The upper factor is walked from the top-left corner, so every column already
					// finished lies above row k and can be used in the symmetric product.
					if (ipiv[k] > 0)
					{

						/* 1 x 1 diagonal block */
						a[k, k] = 1 / a[k, k];

						/* Compute column N of the matrix inverse. */
						if (k + 1 > 1)
						{
							// work keeps the old column because the product writes into that same
							// column. The dot product then subtracts column' * inv(A11) * column
							// from the diagonal entry.
							linearAlgebra.Copy(k, (ArraySlice<double>)a.Column(k), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, k, -1, a, (ArraySlice<double>)work, 0, (ArraySlice<double>)a.Column(k));
							a[k, k] = a[k, k] - linearAlgebra.DotProduct(k, (ArraySlice<double>)work, (ArraySlice<double>)a.Column(k));
						}
						kstep = 1;
					}
					else
					{
						/* 2 x 2 diagonal block */
						/* Invert the 2 x 2 symmetric diagonal block. */
						t = Math.Abs(a[k, k + 1]);
						ak = a[k, k] / t;
						akp1 = a[k + 1, k + 1] / t;
						akkp1 = a[k, k + 1] / t;
						d = t * (ak * akp1 - 1);
						a[k, k] = akp1 / d;
						a[k + 1, k + 1] = ak / d;
						a[k, k + 1] = -akkp1 / d;

						/* Compute columns N and N+1 of the matrix inverse. */
						if (k + 1 > 1)
						{
							linearAlgebra.Copy(k, (ArraySlice<double>)a.Column(k), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, k, -1, a, (ArraySlice<double>)work, 0, (ArraySlice<double>)a.Column(k));
							a[k, k] = a[k, k] - linearAlgebra.DotProduct(k, (ArraySlice<double>)work, (ArraySlice<double>)a.Column(k));

							// This must run after column k has been updated and before column k+1
							// is, since it mixes the new column k with the old column k+1.
							a[k, k + 1] = a[k, k + 1] - linearAlgebra.DotProduct(k, (ArraySlice<double>)a.Column(k), (ArraySlice<double>)a.Column(k + 1));

							linearAlgebra.Copy(k, (ArraySlice<double>)a.Column(k + 1), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, k, -1, a, (ArraySlice<double>)work, 0, (ArraySlice<double>)a.Column(k + 1));
							a[k + 1, k + 1] = a[k + 1, k + 1] - linearAlgebra.DotProduct(k, (ArraySlice<double>)work, (ArraySlice<double>)a.Column(k + 1));
						}
						kstep = 2;
					}

					// Both block kinds store a 1-based row index, possibly negated, so abs minus 1
					// gives the 0-based row to swap with. For a 2x2 block this reads the entry at
					// k, the block's first column in the upper case.
					kp = Math.Abs(ipiv[k]) - 1;

					if (kp != k)
					{

						/* Interchange rows and columns P and N. */
						linearAlgebra.Swap(kp, (ArraySlice<double>)a.Column(k), (ArraySlice<double>)a.Column(kp));
						// This swaps the part strictly between kp and k: column k below kp against
						// row kp right of kp. The count k-kp-1 is zero when the two are adjacent.
						linearAlgebra.Swap(k - kp - 1, (ArraySlice<double>)a.ColumnFrom(kp + 1, k), a.RowFrom(kp, kp + 1));
						temp = a[k, k];
						a[k, k] = a[kp, kp];
						a[kp, kp] = temp;
						if (kstep == 2)
						{
							temp = a[k, k + 1];
							a[k, k + 1] = a[kp, k + 1];
							a[kp, k + 1] = temp;
						}
					}
					k += kstep;
				}
			}
			else
			{
				/* Compute inv(A) from the factorization A = P*L*D*(L'*P'). */
				k = n - 1;
				while (true)
				{
					// The lower factor is walked from the bottom-right corner, so finished columns
					// lie below row k. A 2x2 block here covers k-1 and k.
					if (!(k + 1 >= 1))
						break;
					if (ipiv[k] > 0)
					{
						/* 1 x 1 diagonal block */
						a[k, k] = 1 / a[k, k];
						/* Compute column N of the matrix inverse. */
						if (k + 1 < n)
						{
							linearAlgebra.Copy(n - k - 1, (ArraySlice<double>)a.ColumnFrom(k + 1, k), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, n - k - 1, -1, a.From(k + 1, k + 1), (ArraySlice<double>)work, 0, (ArraySlice<double>)a.ColumnFrom(k + 1, k));
							a[k, k] = a[k, k] - linearAlgebra.DotProduct(n - k - 1, (ArraySlice<double>)work, (ArraySlice<double>)a.ColumnFrom(k + 1, k));

						}
						kstep = 1;
					}
					else
					{
						/* 2 x 2 diagonal block   *
						 * Invert the 2x2 symmetric diagonal block */
						t = Math.Abs(a[k, k - 1]);
						ak = a[k - 1, k - 1] / t;
						akp1 = a[k, k] / t;
						akkp1 = a[k, k - 1] / t;
						d = t * (ak * akp1 - 1);
						a[k - 1, k - 1] = akp1 / d;
						a[k, k] = ak / d;
						a[k, k - 1] = -akkp1 / d;
						/* Compute columns N-1 and N of the matrix inverse */
						if (k + 1 < n)
						{
							linearAlgebra.Copy(n - k - 1, (ArraySlice<double>)a.ColumnFrom(k + 1, k), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, n - k - 1, -1, a.From(k + 1, k + 1), (ArraySlice<double>)work, 0, (ArraySlice<double>)a.ColumnFrom(k + 1, k));

							a[k, k] = a[k, k] - linearAlgebra.DotProduct(n - k - 1, (ArraySlice<double>)work, (ArraySlice<double>)a.ColumnFrom(k + 1, k));
							a[k, k - 1] = a[k, k - 1] - linearAlgebra.DotProduct(n - k - 1, (ArraySlice<double>)a.ColumnFrom(k + 1, k), (ArraySlice<double>)a.ColumnFrom(k + 1, k - 1));

							linearAlgebra.Copy(n - k - 1, (ArraySlice<double>)a.ColumnFrom(k + 1, k - 1), (ArraySlice<double>)work);
							linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, n - k - 1, -1, a.From(k + 1, k + 1), (ArraySlice<double>)work, 0, (ArraySlice<double>)a.ColumnFrom(k + 1, k - 1));
							a[k - 1, k - 1] = a[k - 1, k - 1] - linearAlgebra.DotProduct(n - k - 1, (ArraySlice<double>)work, (ArraySlice<double>)a.ColumnFrom(k + 1, k - 1));
						}
						kstep = 2;
					}
					kp = Math.Abs(ipiv[k]) - 1;
					if (kp != k)
					{
						/* Interchange rows and columns P and N. */
						if (kp + 1 < n)
							linearAlgebra.Swap(n - kp - 1, (ArraySlice<double>)a.ColumnFrom(kp + 1, k), (ArraySlice<double>)a.ColumnFrom(kp + 1, kp));
						linearAlgebra.Swap(kp - k - 1, (ArraySlice<double>)a.ColumnFrom(k + 1, k), a.RowFrom(kp, k + 1));
						temp = a[k, k];
						a[k, k] = a[kp, kp];
						a[kp, kp] = temp;
						if (kstep == 2)
						{
							temp = a[k, k - 1];
							a[k, k - 1] = a[kp, k - 1];
							a[kp, k - 1] = temp;
						}
					}

					k -= kstep;
				}
			}
		}

		/// <summary>
		/// Estimates the reciprocal 1-norm condition number 1/(anorm*||inv(A)||1) from the
		/// factorization without forming the inverse. anorm must be the 1-norm of the original
		/// matrix. work needs 2n entries, with the first n holding the vectors the estimator asks
		/// to be solved.
		/// </summary>
		public static void Dsycon(MatrixTriangle uplo, int n, Array2D<double> a, Array1D<int> ipiv, double anorm, out double rcond, Array1D<double> work, Array1D<int> iwork, out int info)
		{
			rcond = 0;
			info = 0;
			bool upper = false;
			int i = 0;
			int kase = 0;
			double ainvnm = 0;
			Array1D<int> isave = new Array1D<int>(3);
			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			if (!upper && uplo != MatrixTriangle.Lower)
				info = -1;
			else if (n < 0)
				info = -2;
			else if (lda < Math.Max(1, n))
				info = -4;
			else if (anorm < 0)
				info = -6;

			if (info != 0)
			{
				CoreImplementations.LinearAlgebra.XERBLA("DSYCON", -info);
				return;
			}

			rcond = 0;
			if (n == 0)
			{
				// An empty matrix counts as perfectly conditioned. A zero anorm leaves rcond at 0.
				rcond = 1;
				return;
			}
			else if (anorm <= 0)
			{
				return;
			}
			if (upper)
			{
				i = n - 1;
				while (i >= 0)
				{
					// An exactly singular D leaves rcond at 0, since the estimate would divide by
					// zero.
					if (ipiv[i] > 0 && a[i, i] == 0)
						return;
					i--;
				}
			}
			else
			{
				i = 0;
				while (i < n)
				{
					if (ipiv[i] > 0 && a[i, i] == 0)
						return;
					i++;
				}
			}

			kase = 0;

			// Reverse communication: each nonzero kase asks for a solve with A on work[0..n).
			// Since A is symmetric, the same solve serves both kase values. The loop ends when the
			// estimator sets kase back to 0.
			while (true)
			{
				/* Estimate the 1-norm of inv(A). */
				DLACN2(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
				if (kase == 0)
				{
					break;
				}
				Dsytrs(uplo, n, 1, a, ipiv, work.AsArray2DFrom(0, n), out info);
			}

			if (ainvnm != 0)
				rcond = 1 / ainvnm / anorm;
		}

		/// <summary>
		/// Unblocked reduction to tridiagonal form Q'*A*Q = T. d gets the diagonal (n entries), e
		/// the off-diagonal (n-1 entries), and tau the reflector scalars. The reflector vectors
		/// overwrite the unused part of the chosen triangle. tau also serves as scratch for w.
		/// </summary>
		public static void V(MatrixTriangle uplo, int n, Array2D<double> a, Array1D<double> d, Array1D<double> e, Array1D<double> tau, out int info)
		{
			info = 0;
			LinearAlgebraOperations<double, DoubleComplex> linearAlgebra = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int i = 0;
			double alpha = 0;
			double taui = 0;
			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			if (!upper && uplo != MatrixTriangle.Lower)
				info = -1;
			else if (n < 0)
				info = -2;
			else if (lda < Math.Max(1, n))
				info = -4;

			if (info != 0)
			{
				linearAlgebra.XERBLA("DSYTD2", -info);
				return;
			}

			if (n <= 0)
				return;

			if (upper)
			{
				/* Reduce the upper triangle of A */
				for (i = n - 2; i >= 0; i--)
				{
					/* Generate elementary reflector H(i) = I - tau * v * v'
					 * to annihilate A(1:i-1,i+1) */
					O(i + 1, ref a.Values[a.GetIndex(i, i + 1)], (ArraySlice<double>)a.Column(i + 1), out taui);
					e[i] = a[i, i + 1];

					if (taui != 0)
					{
						/* Apply H(i) from both sides to A(1:i,1:i) */
						a[i, i + 1] = 1;

						/* Compute x := tau * A * v storing x in TAU(1:i) */
						linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, i + 1, taui, a, (ArraySlice<double>)a.Column(i + 1), 0, (ArraySlice<double>)tau);

						/* Compute  w := x - 1/2 * tau * (x'*v) * v */
						alpha = -0.5 * taui * linearAlgebra.DotProduct(i + 1, (ArraySlice<double>)tau, (ArraySlice<double>)a.Column(i + 1));
						linearAlgebra.MultiplyAndAddInPlace(i + 1, alpha, (ArraySlice<double>)a.Column(i + 1), (ArraySlice<double>)tau);

						/* Apply the transformation as a rank-2 update:
						 *	A := A - v * w' - w * v' */
						linearAlgebra.SymmetricRankUpdate(uplo, i + 1, -1, (ArraySlice<double>)a.Column(i + 1), (ArraySlice<double>)tau, a);
						a[i, i + 1] = e[i];
					}
					// The diagonal entry is read only after the update, because the rank-2 update
					// changes it.
					d[i + 1] = a[i + 1, i + 1];
					tau[i] = taui;
				}
				d[0] = a[0, 0];
			}
			else
			{
				/* Reduce the lower triangle of A */
				for (i = 0; i < n - 1; i++)
				{
					/* Generate elementary reflector H(i) = I - tau * v * v'
					 * to annihilate A(i+2:n,i) */
					O(n - i - 1, ref a.Values[a.GetIndex(i + 1, i)], (ArraySlice<double>)a.ColumnFrom(Math.Min(i + 3, n) - 1, i), out taui);
					e[i] = a[i + 1, i];

					if (taui != 0)
					{
						/* Apply H(i) from both sides to A(i+1:n,i+1:n) */
						a[i + 1, i] = 1;

						/* Compute x := tau * A * v storing y in TAU(i:n-1) */
						linearAlgebra.SymmetricMultiplyAndAddInPlace(uplo, n - i - 1, taui, a.From(i + 1, i + 1), (ArraySlice<double>)a.ColumnFrom(i + 1, i), 0, (ArraySlice<double>)tau.From(i));

						/* Compute  w := x - 1/2 * tau * (x'*v) * v */
						alpha = -0.5 * taui * linearAlgebra.DotProduct(n - i - 1, (ArraySlice<double>)tau.From(i), (ArraySlice<double>)a.ColumnFrom(i + 1, i));
						linearAlgebra.MultiplyAndAddInPlace(n - i - 1, alpha, (ArraySlice<double>)a.ColumnFrom(i + 1, i), (ArraySlice<double>)tau.From(i));

						/* Apply the transformation as a rank-2 update:
						 *	A = A - v * w' - w * v' */
						linearAlgebra.SymmetricRankUpdate(uplo, n - i - 1, -1, (ArraySlice<double>)a.ColumnFrom(i + 1, i), (ArraySlice<double>)tau.From(i), a.From(i + 1, i + 1));
						a[i + 1, i] = e[i];
					}
					d[i] = a[i, i];
					tau[i] = taui;
				}
				d[n - 1] = a[n - 1, n - 1];
			}
		}
		/// <summary>
		/// Reduces a symmetric matrix to tridiagonal form by an orthogonal similarity transformation.
		/// </summary>
		/// <param name="n">Number of rows and columns in the symmetric matrix.</param>
		public static void Z(MatrixTriangle uplo, int n, Array2D<double> a, Array1D<double> d, Array1D<double> e, Array1D<double> tau, Array1D<double> work, int lwork, out int info)
		{

			info = 0;
			LinearAlgebraOperations<double, DoubleComplex> linearAlgebra = CoreImplementations.LinearAlgebra;
			bool lquery = false;
			bool upper = false;
			int i = 0;
			int iinfo = 0;
			int iws = 0;
			int j = 0;
			int kk = 0;
			int ldwork = 0;
			int lwkopt = 0;
			int nb = 0;
			int nbmin = 0;
			int nx = 0;

			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;
			lquery = lwork == -1;
			if (!upper && uplo != MatrixTriangle.Lower)
				info = -1;
			else if (n < 0)
				info = -2;
			else if (lda < Math.Max(1, n))
				info = -4;
			else if (lwork < 1 && !lquery)
				info = -9;

			if (info == 0)
			{
				nb = Ilaenv(1, "DSYTRD", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);
				lwkopt = n * nb;
				work[0] = lwkopt;
			}

			if (info != 0)
			{
				linearAlgebra.XERBLA("DSYTRD", -info);
				return;
			}
			else if (lquery)
			{
				return;
			}
			if (n == 0)
			{
				work[0] = 1;
				return;
			}
			nx = n;
			iws = 1;
			if (nb > 1 && nb < n)
			{
				nx = Math.Max(nb, Ilaenv(3, "DSYTRD", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1));
				if (nx < n)
				{
					ldwork = n;
					iws = ldwork * nb;
					if (lwork < iws)
					{
						// When lwork is too small, the block size is shrunk to what fits. Blocking
						// is dropped altogether if that falls below the minimum block size.
						// Example: n=100 and lwork=1000 give nb=10.
						nb = Math.Max(lwork / ldwork, 1);
						nbmin = Ilaenv(2, "DSYTRD", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);
						if (nb < nbmin)
							nx = n;
					}
				}
				else
					nx = n;
			}
			else
				nb = 1;

			if (upper)
			{
				// kk is the size of the leading part left for unblocked code. Panels are peeled
				// off from the bottom-right in steps of nb, and kk is chosen so that the remainder
				// has more than nx-nb... columns rounded to whole blocks.
				kk = n - (n - nx + nb - 1) / nb * nb;
				for (i = n - nb; -nb > 0 ? i <= kk : i >= kk; i -= nb)
				{
					DLATRD(uplo, i + nb, nb, a, e, tau, work.AsArray2DFrom(0, ldwork));

					linearAlgebra.SymmetricRankUpdate(uplo, TransposeOperation.None, i, nb, -1, a.From(0, i), work.AsArray2DFrom(0, ldwork), 1, a);

					for (j = i; j < i + nb; j++)
					{
						// The panel routine left 1 in the superdiagonal for the update. The true
						// off-diagonal values are put back from e.
						a[j - 1, j] = e[j - 1];
						d[j] = a[j, j];
					}
				}
				V(uplo, kk, a, d, e, tau, out iinfo);
			}
			else
			{
				for (i = 0; nb > 0 ? i <= n - nx - 1 : i >= n - nx - 1; i += nb)
				{
					DLATRD(uplo, n - i, nb, a.From(i, i), e.From(i), tau.From(i), work.AsArray2DFrom(0, ldwork));

					linearAlgebra.SymmetricRankUpdate(uplo, TransposeOperation.None, n - i - nb, nb, -1, a.From(i + nb, i), work.AsArray2DFrom(nb, ldwork), 1, a.From(i + nb, i + nb));

					for (j = i; j < i + nb; j++)
					{
						a[j + 1, j] = e[j];
						d[j] = a[j, j];
					}
				}
				// i here is the first row after the last full panel, as left by the loop.
				V(uplo, n - i, a.From(i, i), d.From(i), e.From(i), tau.From(i), out iinfo);
			}
			work[0] = lwkopt;
		}

		/// <summary>
		/// Computes all eigenvalues (jobz 'N') or eigenvalues and eigenvectors (jobz 'V') of a
		/// symmetric matrix, which are written over A. Eigenvalues go to w in ascending order. If
		/// lwork or liwork is -1, the routine only reports the minimum and optimal sizes in work[0]
		/// and iwork[0].
		/// </summary>
		public static void Dsyevd(char jobz, MatrixTriangle uplo, int n, Array2D<double> a, Array1D<double> w, Array1D<double> work, int lwork, Array1D<int> iwork, int liwork, out int info)
		{
			info = 0;
			bool lower = false;
			bool lquery = false;
			bool wantz = false;
			int iinfo = 0;
			int inde = 0;
			int indtau = 0;
			int indwk2 = 0;
			int indwrk = 0;
			int iscale = 0;
			int liopt = 0;
			int liwmin = 0;
			int llwork = 0;
			int llwrk2 = 0;
			int lopt = 0;
			int lwmin = 0;
			double anrm = 0;
			double bignum = 0;
			double eps = 0;
			double rmax = 0;
			double rmin = 0;
			double safmin = 0;
			double sigma = 0;
			double smlnum = 0;
			int lda = a.LeadingDimension;
			wantz = jobz == 'V';
			lower = uplo == MatrixTriangle.Lower;
			lquery = lwork == -1 || liwork == -1;
			info = 0;
			if (!wantz && jobz != 'N')
				info = -1;
			else if (!lower && uplo != MatrixTriangle.Upper)
				info = -2;
			else if (n < 0)
				info = -3;
			else if (lda < Math.Max(1, n))
				info = -5;

			if (info == 0)
			{
				if (n <= 1)
				{
					liwmin = 1;
					lwmin = 1;
					lopt = lwmin;
					liopt = liwmin;
				}
				else
				{
					if (wantz)
					{
						liwmin = 5 * n + 3;
						// Eigenvectors need an n*n block for the tridiagonal eigenvectors and a
						// second n*n-sized area for the divide-and-conquer solver. These come on
						// top of e, tau and scratch. Example: n=10 gives 6*10+200+1 = 261.
						lwmin = 6 * n + 2 * (int)Elementary.Pow(n, 2) + 1;
					}
					else
					{
						liwmin = 1;
						lwmin = 2 * n + 1;
					}

					lopt = Math.Max(lwmin, 2 * n + n * Ilaenv(1, "DSYTRD", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1));
					liopt = liwmin;
				}
				work[0] = lopt;
				iwork[0] = liopt;
				if (lwork < lwmin && !lquery)
					info = -8;
				else if (liwork < liwmin && !lquery)
					info = -10;
			}

			if (info != 0)
			{
				CoreImplementations.LinearAlgebra.XERBLA("DSYEVD", -info);
				return;
			}
			if (lquery)
			{
				return;
			}

			/* Quick return if possible */
			if (n == 0)
			{
				return;
			}
			if (n == 1)
			{
				w[0] = a[0, 0];
				if (wantz)
					a[0, 0] = 1;
				return;
			}

			/* Get machine constants. */
			safmin = DLAMCH('S');
			eps = DLAMCH('P');
			smlnum = safmin / eps;
			bignum = 1 / smlnum;
			rmin = Math.Sqrt(smlnum);
			rmax = Math.Sqrt(bignum);

			/* Scale matrix to allowable range, if necessary. */
			anrm = DLANSY(MatrixNorm.Maximum, uplo, n, a, work);
			iscale = 0;
			// Scaling the norm into [sqrt(safmin/eps), sqrt(1/that)] keeps the reduction and
			// iteration from overflowing or losing precision to underflow. The eigenvalues are
			// scaled back at the end.
			if ((anrm > 0) && (anrm < rmin))
			{
				iscale = 1;
				sigma = rmin / anrm;
			}
			else if (anrm > rmax)
			{
				iscale = 1;
				sigma = rmax / anrm;
			}
			if (iscale == 1)
			{
				O(ManagedLapack.ToLapackChar(uplo), 0, 0, 1, sigma, n, n, a, out info);
			}
			// work layout: e at 0, tau at n, and the eigenvector block at 2n with size n*n.
			// Scratch follows from 2n+n*n.
			inde = 0;
			indtau = inde + n;
			indwrk = indtau + n;
			llwork = lwork - indwrk;
			indwk2 = indwrk + n * n;
			llwrk2 = lwork - indwk2;
			Z(uplo, n, a, w, work.From(inde), work.From(indtau), work.From(indwrk), llwork, out iinfo);

			/* For eigenvalues only, call DSTERF. */
			if (!wantz)
			{
				DSTERF(n, w, work.From(inde), out info);
			}
			else
			{

				/* For eigenvalues and eigenvectors, call DSTEDC, which calls DSTEQR. */
				DSTEDC('I', n, w, work.From(inde), work.AsArray2DFrom(indwrk, n), work.From(indwk2), llwrk2, iwork, liwork, out info);

				/* Apply orthogonal matrix used in reduction to tridiagonal form to eigenvectors returned by DSTEDC. */
				DORMTR(MatrixOperationSide.Left, uplo, TransposeOperation.None, n, n, a, work.From(indtau), work.AsArray2DFrom(indwrk, n), work.From(indwk2), llwrk2, out iinfo);

				/* Copy results to Z. */
				V(MatrixTriangle.Both, n, n, work.AsArray2DFrom(indwrk, n), a);
			}
			/* If matrix was scaled, then rescale eigenvalues appropriately. */
			if (iscale == 1)
				CoreImplementations.LinearAlgebra.MultiplyInPlace(n, 1 / sigma, (ArraySlice<double>)w);

			work[0] = lopt;
			iwork[0] = liopt;
		}
	}
}
