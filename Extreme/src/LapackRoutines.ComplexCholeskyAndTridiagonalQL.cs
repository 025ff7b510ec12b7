namespace Extreme
{
	using System;

	using Extreme.Collections;
	using Extreme.Mathematics;
	using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;
	using Extreme.Mathematics.Implementation;
	using Extreme.Mathematics.LinearAlgebra.Implementation;

	internal partial class LapackRoutines
	{
		// -- LAPACK routine (version 3.3.1) --
		/// <summary>
		/// Computes the reciprocal of the condition number
		/// (in the 1-norm) of a DOUBLE COMPLEX Hermitian positive
		/// definite matrix using the Cholesky factorization A =
		/// U**H*U or A = L*L**H computed by ZPOTRF.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="anorm">
		/// anorm
		/// </param>
		/// <param name="rcond">
		/// rcond
		/// </param>
		/// <param name="work">
		/// work
		/// </param>
		/// <param name="rwork">
		/// rwork
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Zpocon(MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, double anorm, out double rcond, Array1D<DoubleComplex> work, Array1D<double> rwork, out int info)
		{
			rcond = 0d;
			info = 0;
			bool upper = false;
			MatrixNorm normin = MatrixNorm.OneNorm;
			int ix = 0;
			int kase = 0;
			double scale = 0d;
			double ainvnm = 0d;
			double scalel = 0d;
			double scaleu = 0d;
			double smlnum = 0d;
			DoubleComplex cdum = DoubleComplex.Zero;
			Array1D<int> isave = new Array1D<int>(3);
			int lda = a.LeadingDimension;
			if (ahd == null)
				ahd = Cabs1;
			Func<DoubleComplex, double> cabs1 = ahd;

			// Test the input parameters.
			info = 0;
			upper = uplo == MatrixTriangle.Upper;

			if (!upper && uplo != MatrixTriangle.Lower) {
				info = -1;
			} else if (n < 0) {
				info = -2;
			} else if (lda < Math.Max(1, n)) {
				info = -4;
			} else if (anorm < 0d) {
				info = -5;
			}

			if (info != 0) {
				CoreImplementations.LinearAlgebra.XERBLA("ZPOCON", -info);
				return;
			}

			// Quick return if possible
			rcond = 0d;

			// An empty matrix is treated as perfectly conditioned; a zero anorm returns rcond = 0.
			if (n == 0) {
				rcond = 1d;
				return;
			} else if (anorm == 0d) {
				return;
			}

			smlnum = DLAMCH('S');

			// Estimate the 1-norm of inv(A).
			kase = 0;
			normin = MatrixNorm.OneNorm;
			while (true) {
				// Reverse-communication loop: the estimator sets kase to request a product with
				// inv(A) applied to work, and sets kase to 0 once ainvnm is final.
				ZLACN2(n, work.From(n), work, ref ainvnm, ref kase, isave);
				if (kase == 0) {
					break;
				}

				if (upper) {
					// Multiply by inv(U**H).
					ZLATRS(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, rwork, out info);
					// The second solve is given OneNorm too, so it computes the column norms in
					// rwork again.
					normin = MatrixNorm.OneNorm;

					// Multiply by inv(U).
					ZLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, rwork, out info);
				} else {
					// Multiply by inv(L).
					ZLATRS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, rwork, out info);
					normin = MatrixNorm.OneNorm;

					// Multiply by inv(L**H).
					ZLATRS(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, rwork, out info);
				}

				// Multiply by 1/SCALE if doing so will not cause overflow.
				scale = scalel * scaleu;
				if (scale != 1d) {
					ix = CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(n, work);
					// If undoing the scale would overflow, or the scale is zero, the routine
					// returns with rcond still 0, which signals an effectively singular matrix.
					if (scale < cabs1(work[ix]) * smlnum || scale == 0d) {
						return;
					}

					ZDRSCL(n, scale, work);
				}
			}

			// Compute the estimate of the reciprocal condition number.
			if (ainvnm != 0d)
				rcond = 1d / ainvnm / anorm;
		}

		// -- LAPACK routine (version 3.3.1) --
		/// <summary>
		/// Computes the Cholesky factorization of a DOUBLE COMPLEX Hermitian positive definite
		/// matrix A.
		/// The factorization has the form
		/// A = U**H * U,  if UPLO = 'U', or
		/// A = L  * L**H,  if UPLO = 'L',
		/// where U is an upper triangular matrix and L is lower triangular.
		/// This is the block version of the algorithm, calling Level 3 BLAS.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Zpotrf(MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, out int info)
		{
			LinearAlgebraOperations<double, DoubleComplex> kernel = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int j = 0;
			int jb = 0;
			int nb = 0;
			int lda = a.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;

			if (!upper && uplo != MatrixTriangle.Lower) {
				info = -1;
			} else if (n < 0) {
				info = -2;
			} else if (lda < Math.Max(1, n)) {
				info = -4;
			}

			if (info != 0) {
				kernel.XERBLA("ZPOTRF", -info);
				return;
			}

			// Quick return if possible
			if (n == 0) {
				return;
			}

			// Determine the block size for this environment.
			nb = Ilaenv(1, "ZPOTRF", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);

			// The unblocked routine is used when the block size is trivial or at least n, since
			// blocking would then give no gain.
			if (nb <= 1 || nb >= n) {
				// Use unblocked code
				Z(uplo, n, a, out info);
			} else if (upper) {
				// Compute the Cholesky factorization A = U'*U.
				j = 0;
				while ((nb > 0) ? j <= (n - 1) : j >= (n - 1)) {
					// Update and factorize the current diagonal block and test
					// for non-positive-definiteness.
					// Computing MIN
					jb = Math.Min(nb, n - j);
					// The rank-jb update subtracts the already-factored rows above the block from
					// the diagonal block before that block is factored.
					kernel.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, jb, j, -1d, a.From(0, j), 1d, a.From(j, j));

					Z(MatrixTriangle.Upper, jb, a.From(j, j), out info);
					if (info != 0) {
						// The unblocked factorization reports a position relative to its block,
						// and adding j converts it to the global column index of the failing
						// leading minor.
						info = info + j;
						return;
					}

					if ((j + jb) < n) {
						// Compute the current block row.
						kernel.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, jb, n - j - jb, j, -DoubleComplex.One, a.From(0, j), a.From(0, j + jb), DoubleComplex.One, a.From(j, j + jb));
						// The panel to the right of the block is updated, then solved against
						// U_jj^H, giving the next rows of U.
						kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, jb, n - j - jb, DoubleComplex.One, a.From(j, j), a.From(j, j + jb));
					}
					j = j + nb;
				}
			} else {
				// Compute the Cholesky factorization A = L*L'.
				j = 0;
				while ((nb > 0) ? j <= (n - 1) : j >= (n - 1)) {
					// Update and factorize the current diagonal block and test
					// for non-positive-definiteness.
					// Computing MIN
					jb = Math.Min(nb, n - j);
					kernel.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, jb, j, -1d, a.From(j, 0), 1d, a.From(j, j));

					Z(MatrixTriangle.Lower, jb, a.From(j, j), out info);
					if (info != 0) {
						info = info + j;
						return;
					}

					if ((j + jb) < n) {
						// Compute the current block column.
						kernel.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, n - j - jb, jb, j, -DoubleComplex.One, a.From(j + jb, 0), a.From(j, 0), DoubleComplex.One, a.From(j + jb, j));
						// For the lower case, the panel below the block is updated and then solved
						// on the right by L_jj^H.
						kernel.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, n - j - jb, jb, DoubleComplex.One, a.From(j, j), a.From(j + jb, j));
					}
					j = j + nb;
				}
			}
		}

		// -- LAPACK routine (version 3.3.1) --
		/// <summary>
		/// Computes the inverse of a DOUBLE COMPLEX Hermitian positive definite matrix A using
		/// the Cholesky factorization A = U**H*U or A = L*L**H computed by
		/// ZPOTRF.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Zpotri(MatrixTriangle uplo, int n, Array2D<DoubleComplex> a, out int info)
		{
			int lda = a.LeadingDimension;
			info = 0;

			if (!((uplo == MatrixTriangle.Upper) || uplo == MatrixTriangle.Lower)) {
				info = -1;
			} else if (n < 0) {
				info = -2;
			} else if (lda < Math.Max(1, n)) {
				info = -4;
			}

			if (info != 0) {
				CoreImplementations.LinearAlgebra.XERBLA("ZPOTRI", -info);
				return;
			}

			// Quick return if possible
			if (n == 0) {
				return;
			}

			// Invert the triangular Cholesky factor U or L.
			Ztrtri(uplo, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
			// A positive info means the triangular factor has a zero diagonal entry, so A is
			// singular and the product step is skipped.
			if (info > 0) {
				return;
			}

			// Form inv(U)*inv(U)^H or inv(L)^H*inv(L).
			ZLAUUM(uplo, n, a, out info);
			return;
		}

		// -- LAPACK routine (version 3.3.1) --
		/// <summary>
		/// Solves a system of linear equations A*X = B with a DOUBLE COMPLEX
		/// Hermitian positive definite matrix A using the Cholesky
		/// factorization A = U**H*U or A = L*L**H computed by ZPOTRF.
		/// </summary>
		/// <param name="uplo">
		/// uplo
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="nrhs">
		/// nrhs
		/// </param>
		/// <param name="a">
		/// a
		/// </param>
		/// <param name="b">
		/// b
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void Zpotrs(MatrixTriangle uplo, int n, int nrhs, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b, out int info)
		{
			LinearAlgebraOperations<double, DoubleComplex> kernel = CoreImplementations.LinearAlgebra;
			bool upper = false;
			int lda = a.LeadingDimension;
			int ldb = b.LeadingDimension;
			info = 0;
			upper = uplo == MatrixTriangle.Upper;

			if (!upper && uplo != MatrixTriangle.Lower) {
				info = -1;
			} else if (n < 0) {
				info = -2;
			} else if (nrhs < 0) {
				info = -3;
			} else if (lda < Math.Max(1, n)) {
				info = -5;
			} else if (ldb < Math.Max(1, n)) {
				info = -7;
			}

			if (info != 0) {
				kernel.XERBLA("ZPOTRS", -info);
				return;
			}

			// Quick return if possible
			if ((n == 0) || (nrhs == 0)) {
				return;
			}

			// The two triangular solves must run in this order, solving the conjugate-transposed
			// factor first for upper and the plain factor first for lower, because A = U^H*U or
			// L*L^H.
			if (upper) {
				// Solve A*X = B where A = U'*U.
				// Solve U'*X = B, overwriting B with X.
				kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);

				// Solve U*X = B, overwriting B with X.
				kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
			} else {
				// Solve A*X = B where A = L*L'.
				// Solve L*X = B, overwriting B with X.
				kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);

				// Solve L'*X = B, overwriting B with X.
				kernel.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
			}

			return;
		}

		// -- LAPACK routine (version 3.3.1) --
		/// <summary>
		/// Computes all eigenvalues and, optionally, eigenvectors of a
		/// symmetric tridiagonal matrix using the implicit QL or QR method.
		/// The eigenvectors of a full or band complex Hermitian matrix can
		/// also be found if the matrix was reduced to tridiagonal form.
		/// </summary>
		/// <param name="compz">
		/// compz
		/// </param>
		/// <param name="n">
		/// n
		/// </param>
		/// <param name="diag">
		/// diag
		/// </param>
		/// <param name="e">
		/// e
		/// </param>
		/// <param name="z">
		/// z
		/// </param>
		/// <param name="work">
		/// work
		/// </param>
		/// <param name="info">
		/// info
		/// </param>
		public static void V(char compz, int n, Array1D<double> diag, Array1D<double> e, Array2D<DoubleComplex> z, Array1D<double> work, out int info)
		{
			int i = 0;
			int ii = 0;
			int j = 0;
			int k = 0;
			int l = 0;
			int l1 = 0;
			int lend = 0;
			int lendsv = 0;
			int lm1 = 0;
			int lsv = 0;
			int m = 0;
			int mm = 0;
			int mm1 = 0;
			int jtot = 0;
			int nm1 = 0;
			int nmaxit = 0;
			int icompz = 0;
			int iscale = 0;
			double anorm = 0d;
			double b = 0d;
			double c = 0d;
			double eps = 0d;
			double eps2 = 0d;
			double f = 0d;
			double g = 0d;
			double p = 0d;
			double r = 0d;
			double rt1 = 0d;
			double rt2 = 0d;
			double s = 0d;
			double safmax = 0d;
			double safmin = 0d;
			double ssfmax = 0d;
			double ssfmin = 0d;
			double tst = 0d;
			int ldz = z.LeadingDimension;

			// Test the input parameters.
			info = 0;
			if (compz == 'N') {
				icompz = 0;
			} else if (compz == 'V') {
				icompz = 1;
			} else if (compz == 'I') {
				icompz = 2;
			} else {
				icompz = -1;
			}
			if (icompz < 0) {
				info = -1;
			} else if (n < 0) {
				info = -2;
			} else if (ldz < 1 || (icompz > 0 && ldz < Math.Max(1, n))) {
				info = -6;
			}
			if (info != 0) {
				CoreImplementations.LinearAlgebra.XERBLA("ZSTEQR", -info);
				return;
			}

			// Quick return if possible
			if (n == 0) {
				return;
			}

			if (n == 1) {
				// A 1-by-1 matrix is already diagonal; with compz 'I' the only thing to set is the
				// identity eigenvector.
				if (icompz == 2) z[0, 0] = DoubleComplex.One;
				return;
			}

			// Determine the unit roundoff and over/underflow thresholds.
			eps = DLAMCH('E');
			eps2 = Elementary.Pow(eps, 2);
			safmin = DLAMCH('S');
			safmax = 1d / safmin;
			ssfmax = Math.Sqrt(safmax) / 3d;
			ssfmin = Math.Sqrt(safmin) / eps2;

			// Compute the eigenvalues and eigenvectors of the tridiagonal
			// matrix.
			if (icompz == 2) ZLASET(MatrixTriangle.Both, n, n, DoubleComplex.Zero, DoubleComplex.One, z);

			nmaxit = n * 30;
			jtot = 0;

			// Determine where the matrix splits and choose QL or QR iteration
			// for each block, according to whether top or bottom diagonal
			// element is smaller.
			l1 = 1;
			nm1 = n - 1;

			while (l1 <= n) {
				if (l1 > 1) {
					// The entry just before a new block is forced to zero so that a value left
					// over from the previous block cannot couple the two blocks.
					e[l1 - 2] = 0d;
				}
				m = n - 1;
				if (l1 <= nm1) {
					m = l1 - 1;
					while (m < nm1) {
						tst = Math.Abs(e[m]);
						if (tst == 0d) {
							break;
						}
						// Splitting test: an off-diagonal no larger than eps times the geometric
						// mean of its two diagonal neighbours is set to zero, so each block
						// between zeros can be iterated on independently.
						if (tst <= Math.Sqrt(Math.Abs(diag[m])) * Math.Sqrt(Math.Abs(diag[m + 1])) * eps) {
							e[m] = 0d;
							break;
						}
						m++;
					}
				}

				l = l1 - 1;
				lsv = l;
				lend = m;
				lendsv = lend;
				// l1 moves one past the split point, so the next outer pass starts the following
				// unreduced block; a 1-by-1 block (lend == l) needs no iteration and is skipped.
				l1 = m + 2;
				if (lend == l) {
					continue;
				}

				// Scale submatrix in rows and columns L to LEND
				anorm = DLANST(MatrixNorm.InfinityNorm, lend - l + 1, diag.From(l), e.From(l));
				iscale = 0;
				if (anorm == 0d) {
					continue;
				}
				// Blocks whose infinity norm lies outside [ssfmin, ssfmax] are rescaled toward the
				// safe range so that squaring e[m] and the shift arithmetic cannot overflow or
				// underflow; the scaling is undone once the block converges.
				if (anorm > ssfmax) {
					iscale = 1;
					O('G', 0, 0, anorm, ssfmax, lend - l + 1, 1, diag.AsArray2DFrom(l, n), out info);
					O('G', 0, 0, anorm, ssfmax, lend - l, 1, e.AsArray2DFrom(l, n), out info);
				} else if (anorm < ssfmin) {
					iscale = 2;
					O('G', 0, 0, anorm, ssfmin, lend - l + 1, 1, diag.AsArray2DFrom(l, n), out info);
					O('G', 0, 0, anorm, ssfmin, lend - l, 1, e.AsArray2DFrom(l, n), out info);
				}

				// Choose between QL and QR iteration
				if (Math.Abs(diag[lend]) < Math.Abs(diag[l])) {
					lend = lsv;
					l = lendsv;
				}

				if (lend > l) {
					// QL Iteration
					while (true) {
						// Look for small subdiagonal element.
						m = lend;
						if (l != lend) {
							m = l;
							while (m < lend) {
								tst = Elementary.Pow(Math.Abs(e[m]), 2);
								// This compares squares so no square root is taken; adding safmin
								// lets an e[m] near underflow still count as negligible.
								if (tst <= eps2 * Math.Abs(diag[m]) * Math.Abs(diag[m + 1]) + safmin) {
									break;
								}
								m++;
							}
						}

						if (m < lend) {
							e[m] = 0d;
						}
						p = diag[l];
						if (m == l) {
							// Eigenvalue found.
							diag[l] = p;
							l = l + 1;
							if (l <= lend) {
								continue;
							}
							break;
						}

						// If remaining matrix is 2-by-2, compute its eigensystem directly.
						if (m == l + 1) {
							if (icompz > 0) {
								AB(diag[l], e[l], diag[l + 1], out rt1, out rt2, out c, out s);
								work[l] = c;
								// The second half of work, from index n - 1, holds the sines, so
								// work needs at least 2*(n - 1) entries when eigenvectors are
								// wanted.
								work[n - 1 + l] = s;
								O(MatrixOperationSide.Right, 'V', 'B', n, 2, work.From(l), work.From(n - 1 + l), z.From(0, l));
							} else {
								Z(diag[l], e[l], diag[l + 1], out rt1, out rt2);
							}
							diag[l] = rt1;
							diag[l + 1] = rt2;
							e[l] = 0d;
							l = l + 2;
							if (l <= lend) {
								continue;
							}
							break;
						}

						// jtot counts iterations over the whole matrix, not per block, so once
						// n*30 sweeps are used up all remaining blocks stop.
						if (jtot == nmaxit) {
							break;
						}
						jtot = jtot + 1;

						// Form shift.
						g = (diag[l + 1] - p) / (2d * e[l]);
						r = V(g, 1d);
						g = diag[m] - p + e[l] / (g + ManagedLapack.CopySign(r, g));

						s = 1d;
						c = 1d;
						p = 0d;

						// Inner loop
						mm1 = m - 1;
						i = mm1;
						while (i >= l) {
							f = s * e[i];
							b = c * e[i];
							V(g, f, out c, out s, out r);
							// The first rotation of a sweep does not write e[m], which stays zero
							// from the split test and keeps the block boundary.
							if (i + 1 != m) {
								e[i + 1] = r;
							}
							g = diag[i + 1] - p;
							r = (diag[i] - g) * s + 2d * c * b;
							p = s * r;
							diag[i + 1] = g + p;
							g = c * r - b;

							// If eigenvectors are desired, then save rotations.
							if (icompz > 0) {
								work[i] = c;
								// The sine is stored negated because the rotations are applied to
								// z in the backward direction ('B') for QL.
								work[n - 1 + i] = -s;
							}
							i = i - 1;
						}

						// If eigenvectors are desired, then apply saved rotations.
						if (icompz > 0) {
							mm = m - l + 1;
							O(MatrixOperationSide.Right, 'V', 'B', n, mm, work.From(l), work.From(n - 1 + l), z.From(0, l));
						}

						// After the chase the accumulated p is removed from the top diagonal and g
						// becomes the new leading off-diagonal; dropping either step breaks the
						// similarity transform.
						diag[l] = diag[l] - p;
						e[l] = g;
					}
				} else {
					// QR Iteration
					while (true) {
						// Look for small superdiagonal element.
						m = lend;
						if (l != lend) {
							m = l;
							while (m >= lend + 1) {
								tst = Elementary.Pow(Math.Abs(e[m - 1]), 2);
								if (tst <= eps2 * Math.Abs(diag[m]) * Math.Abs(diag[m - 1]) + safmin) {
									break;
								}
								m--;
							}
						}

						if (m > lend) {
							e[m - 1] = 0d;
						}
						p = diag[l];
						if (m == l) {
							// Eigenvalue found.
							diag[l] = p;
							l = l - 1;
							if (l >= lend) {
								continue;
							}
							break;
						}

						// If remaining matrix is 2-by-2, compute its eigensystem directly.
						if (m + 1 == l) {
							if (icompz > 0) {
								AB(diag[l - 1], e[l - 1], diag[l], out rt1, out rt2, out c, out s);
								work[m] = c;
								work[n - 1 + m] = s;
								O(MatrixOperationSide.Right, 'V', 'F', n, 2, work.From(m), work.From(n - 1 + m), z.From(0, l - 1));
							} else {
								Z(diag[l - 1], e[l - 1], diag[l], out rt1, out rt2);
							}
							diag[l - 1] = rt1;
							diag[l] = rt2;
							e[l - 1] = 0d;
							l = l - 2;
							if (l >= lend) {
								continue;
							}
							break;
						}

						if (jtot == nmaxit) {
							break;
						}
						jtot = jtot + 1;

						// Form shift.
						g = (diag[l - 1] - p) / (2d * e[l - 1]);
						r = V(g, 1d);
						// This is the mirror of the QL shift, taken from the trailing 2-by-2 block
						// for the QR direction.
						g = diag[m] - p + e[l - 1] / (g + ManagedLapack.CopySign(r, g));

						s = 1d;
						c = 1d;
						p = 0d;

						// Inner loop
						lm1 = l - 1;
						i = m;
						while (i <= lm1) {
							f = s * e[i];
							b = c * e[i];
							V(g, f, out c, out s, out r);
							if (i != m) {
								e[i - 1] = r;
							}
							g = diag[i] - p;
							r = (diag[i + 1] - g) * s + 2d * c * b;
							p = s * r;
							diag[i] = g + p;
							g = c * r - b;

							// If eigenvectors are desired, then save rotations.
							if (icompz > 0) {
								work[i] = c;
								// For QR the sine is stored unnegated, and the rotations are
								// applied forward ('F').
								work[n - 1 + i] = s;
							}
							i = i + 1;
						}

						// If eigenvectors are desired, then apply saved rotations.
						if (icompz > 0) {
							mm = l - m + 1;
							O(MatrixOperationSide.Right, 'V', 'F', n, mm, work.From(m), work.From(n - 1 + m), z.From(0, m));
						}

						diag[l] = diag[l] - p;
						e[lm1] = g;
					}
				}

				// Undo scaling if necessary
				if (iscale == 1) {
					// The rescale covers the whole original block from lsv to lendsv, because l
					// and lend may have been swapped or moved during iteration.
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv + 1, 1, diag.AsArray2DFrom(lsv, n), out info);
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv, 1, e.AsArray2DFrom(lsv, n), out info);
				} else if (iscale == 2) {
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv + 1, 1, diag.AsArray2DFrom(lsv, n), out info);
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv, 1, e.AsArray2DFrom(lsv, n), out info);
				}

				// Check for no convergence to an eigenvalue after a total
				// of N*MAXIT iterations.
				if (jtot == nmaxit) {
					// On non-convergence info counts the off-diagonal entries that are still
					// nonzero, so it is always positive; diag then holds only partly reduced
					// values and is left unsorted.
					i = 0;
					while (i <= n - 2) {
						if (e[i] != 0d) info = info + 1;
						i++;
					}
					return;
				}
			}

			// Order eigenvalues and eigenvectors.
			if (icompz == 0) {
				// Sort eigenvalues in increasing order.
				DLASRT('I', n, diag, out info);
			} else {
				// Use Selection Sort to minimize swaps of eigenvectors
				ii = 2;
				while (ii <= n) {
					i = ii - 2;
					k = i;
					p = diag[i];
					j = ii - 1;
					while (j < n) {
						if (diag[j] < p) {
							k = j;
							p = diag[j];
						}
						j++;
					}
					if (k != i) {
						diag[k] = diag[i];
						diag[i] = p;
						CoreImplementations.LinearAlgebra.Swap(n, z.Column(i), z.Column(k));
					}
					ii++;
				}
			}
		}
	}
}
