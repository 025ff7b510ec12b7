using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DSTERF: all eigenvalues of the symmetric tridiagonal matrix with diagonal d (n entries)
        /// and off-diagonal e (n - 1 entries), by the root-free variant of the QL or QR algorithm
        /// (Pal-Walker-Kahan). On exit d holds the eigenvalues in ascending order and e is
        /// destroyed; info &gt; 0 is the number of off-diagonal entries that did not converge
        /// to zero after 30 n sweeps.
        /// </summary>
        public static void DSTERF(int n, Array1D<double> d, Array1D<double> e, out int info)
        {
            const int maxit = 30;
            info = 0;
            if (n < 0)
            {
                info = -1;
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DSTERF", 1);
                return;
            }
            if (n <= 1) return;

            double eps = DLAMCH('E');
            double eps2 = eps * eps;
            double safmin = DLAMCH('S');
            double safmax = 1.0 / safmin;
            double ssfmax = Math.Sqrt(safmax) / 3.0;
            double ssfmin = Math.Sqrt(safmin) / eps2;

            int nmaxit = n * maxit;
            double sigma = 0.0;
            int jtot = 0;
            // Indices below are one-based as in LAPACK: d(i) is d[i - 1], e(i) is e[i - 1].
            int l1 = 1;
            int l, lsv, lend, lendsv, m, iscale;
            double anorm, p, rte, rt1, rt2, r, c, s, gamma, bb, oldc, oldgam, alpha;

        NextBlock:
            if (l1 > n) goto Sort;
            if (l1 > 1) e[l1 - 2] = 0.0;
            for (m = l1; m <= n - 1; m++)
            {
                if (Math.Abs(e[m - 1]) <= (Math.Sqrt(Math.Abs(d[m - 1])) * Math.Sqrt(Math.Abs(d[m]))) * eps)
                {
                    e[m - 1] = 0.0;
                    goto BlockFound;
                }
            }
            m = n;

        BlockFound:
            l = l1;
            lsv = l;
            lend = m;
            lendsv = lend;
            l1 = m + 1;
            if (lend == l) goto NextBlock;

            // Scale the submatrix in rows and columns l to lend.
            anorm = DLANST(Extreme.Mathematics.MatrixNorm.Maximum, lend - l + 1, d.From(l - 1), e.From(l - 1));
            iscale = 0;
            if (anorm == 0.0) goto NextBlock;
            if (anorm > ssfmax)
            {
                iscale = 1;
                O('G', 0, 0, anorm, ssfmax, lend - l + 1, 1, d.AsArray2DFrom(l - 1, n), out info);
                O('G', 0, 0, anorm, ssfmax, lend - l, 1, e.AsArray2DFrom(l - 1, n), out info);
            }
            else if (anorm < ssfmin)
            {
                iscale = 2;
                O('G', 0, 0, anorm, ssfmin, lend - l + 1, 1, d.AsArray2DFrom(l - 1, n), out info);
                O('G', 0, 0, anorm, ssfmin, lend - l, 1, e.AsArray2DFrom(l - 1, n), out info);
            }

            for (int i = l; i <= lend - 1; i++)
                e[i - 1] = e[i - 1] * e[i - 1];

            // Choose between QL and QR iteration.
            if (Math.Abs(d[lend - 1]) < Math.Abs(d[l - 1]))
            {
                lend = lsv;
                l = lendsv;
            }

            if (lend >= l)
            {
            // QL iteration: look for a small subdiagonal element.
            QlStep:
                if (l != lend)
                {
                    for (m = l; m <= lend - 1; m++)
                    {
                        if (Math.Abs(e[m - 1]) <= eps2 * Math.Abs(d[m - 1] * d[m])) goto QlSplit;
                    }
                }
                m = lend;
            QlSplit:
                if (m < lend) e[m - 1] = 0.0;
                p = d[l - 1];
                if (m == l) goto QlFound;

                // A remaining 2 by 2 block is solved by DLAE2.
                if (m == l + 1)
                {
                    rte = Math.Sqrt(e[l - 1]);
                    Z(d[l - 1], rte, d[l], out rt1, out rt2);
                    d[l - 1] = rt1;
                    d[l] = rt2;
                    e[l - 1] = 0.0;
                    l = l + 2;
                    if (l <= lend) goto QlStep;
                    goto Undo;
                }

                if (jtot == nmaxit) goto Undo;
                jtot = jtot + 1;

                // Form the shift.
                rte = Math.Sqrt(e[l - 1]);
                sigma = (d[l] - p) / (2.0 * rte);
                r = V(sigma, 1.0);
                sigma = p - (rte / (sigma + CopySign(r, sigma)));

                c = 1.0;
                s = 0.0;
                gamma = d[m - 1] - sigma;
                p = gamma * gamma;

                // Inner loop.
                for (int i = m - 1; i >= l; i--)
                {
                    bb = e[i - 1];
                    r = p + bb;
                    if (i != m - 1) e[i] = s * r;
                    oldc = c;
                    c = p / r;
                    s = bb / r;
                    oldgam = gamma;
                    alpha = d[i - 1];
                    gamma = c * (alpha - sigma) - s * oldgam;
                    d[i] = oldgam + (alpha - gamma);
                    if (c != 0.0)
                        p = (gamma * gamma) / c;
                    else
                        p = oldc * bb;
                }
                e[l - 1] = s * p;
                d[l - 1] = sigma + gamma;
                goto QlStep;

            // Eigenvalue found.
            QlFound:
                d[l - 1] = p;
                l = l + 1;
                if (l <= lend) goto QlStep;
                goto Undo;
            }
            else
            {
            // QR iteration: look for a small superdiagonal element.
            QrStep:
                for (m = l; m >= lend + 1; m--)
                {
                    if (Math.Abs(e[m - 2]) <= eps2 * Math.Abs(d[m - 1] * d[m - 2])) goto QrSplit;
                }
                m = lend;
            QrSplit:
                if (m > lend) e[m - 2] = 0.0;
                p = d[l - 1];
                if (m == l) goto QrFound;

                // A remaining 2 by 2 block is solved by DLAE2.
                if (m == l - 1)
                {
                    rte = Math.Sqrt(e[l - 2]);
                    Z(d[l - 1], rte, d[l - 2], out rt1, out rt2);
                    d[l - 1] = rt1;
                    d[l - 2] = rt2;
                    e[l - 2] = 0.0;
                    l = l - 2;
                    if (l >= lend) goto QrStep;
                    goto Undo;
                }

                if (jtot == nmaxit) goto Undo;
                jtot = jtot + 1;

                // Form the shift.
                rte = Math.Sqrt(e[l - 2]);
                sigma = (d[l - 2] - p) / (2.0 * rte);
                r = V(sigma, 1.0);
                sigma = p - (rte / (sigma + CopySign(r, sigma)));

                c = 1.0;
                s = 0.0;
                gamma = d[m - 1] - sigma;
                p = gamma * gamma;

                // Inner loop.
                for (int i = m; i <= l - 1; i++)
                {
                    bb = e[i - 1];
                    r = p + bb;
                    if (i != m) e[i - 2] = s * r;
                    oldc = c;
                    c = p / r;
                    s = bb / r;
                    oldgam = gamma;
                    alpha = d[i];
                    gamma = c * (alpha - sigma) - s * oldgam;
                    d[i - 1] = oldgam + (alpha - gamma);
                    if (c != 0.0)
                        p = (gamma * gamma) / c;
                    else
                        p = oldc * bb;
                }
                e[l - 2] = s * p;
                d[l - 1] = sigma + gamma;
                goto QrStep;

            // Eigenvalue found.
            QrFound:
                d[l - 1] = p;
                l = l - 1;
                if (l >= lend) goto QrStep;
                goto Undo;
            }

        // Undo scaling if necessary.
        Undo:
            if (iscale == 1)
                O('G', 0, 0, ssfmax, anorm, lendsv - lsv + 1, 1, d.AsArray2DFrom(lsv - 1, n), out info);
            if (iscale == 2)
                O('G', 0, 0, ssfmin, anorm, lendsv - lsv + 1, 1, d.AsArray2DFrom(lsv - 1, n), out info);

            // Without convergence after n * maxit iterations in total, count the off-diagonal
            // entries that are left.
            if (jtot < nmaxit) goto NextBlock;
            info = 0;
            for (int i = 1; i <= n - 1; i++)
                if (e[i - 1] != 0.0) info = info + 1;
            return;

        // Sort the eigenvalues in increasing order.
        Sort:
            DLASRT('I', n, d, out info);
        }
    
		/// <summary>
		/// Computes all eigenvalues and, optionally, eigenvectors of a
		/// symmetric tridiagonal matrix using the implicit QL or QR method.
		/// DSTEQR: the eigenvectors of a full or band symmetric matrix can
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
		public static void V(char compz, int n, Array1D<double> diag, Array1D<double> e, Array2D<double> z, Array1D<double> work, out int info)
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
				CoreImplementations.LinearAlgebra.XERBLA("DSTEQR", -info);
				return;
			}

			// Quick return if possible
			if (n == 0) {
				return;
			}

			if (n == 1) {
				// A 1-by-1 matrix is already diagonal; with compz 'I' the only thing to set is the
				// identity eigenvector.
				if (icompz == 2) z[0, 0] = 1.0;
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
			if (icompz == 2) O(MatrixTriangle.Both, n, n, 0.0, 1.0, z);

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
						g = diag[m] - p + e[l] / (g + CopySign(r, g));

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
						g = diag[m] - p + e[l - 1] / (g + CopySign(r, g));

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


        /// <summary>
        /// DLASR: applies the sequence of plane rotations (c(k), s(k)) to the m by n matrix a from
        /// the left or the right. pivot 'V' rotates planes (k, k+1), 'T' planes (1, k+1) and 'B'
        /// planes (k, z); direct 'F' applies them forward, 'B' backward.
        /// </summary>
        public static void O(MatrixOperationSide side, char pivot, char direct, int m, int n, Array1D<double> c, Array1D<double> s, Array2D<double> a)
        {
            if (m == 0 || n == 0) return;
            bool forward = direct == 'F';
            bool left = side == MatrixOperationSide.Left;
            // The rotations act on the rows of a from the left and on its columns from the right;
            // count is the number of rotations and size the length of each rotated line.
            int count = left ? m - 1 : n - 1;
            int last = count;
            for (int step = 0; step < count; step++)
            {
                int j = forward ? step : count - 1 - step;
                double ctemp = c[j];
                double stemp = s[j];
                if ((ctemp == 1.0) && (stemp == 0.0)) continue;
                int p, q;
                if (pivot == 'V') { p = j; q = j + 1; }
                else if (pivot == 'T') { p = 0; q = j + 1; }
                else { p = j; q = last; }
                int size = left ? n : m;
                for (int i = 0; i < size; i++)
                {
                    double xp = left ? a[p, i] : a[i, p];
                    double xq = left ? a[q, i] : a[i, q];
                    double newQ, newP;
                    if (pivot == 'B')
                    {
                        newP = ((ctemp * xp) + (stemp * xq));
                        newQ = ((ctemp * xq) - (stemp * xp));
                    }
                    else
                    {
                        newQ = ((ctemp * xq) - (stemp * xp));
                        newP = ((stemp * xq) + (ctemp * xp));
                    }
                    if (left) { a[p, i] = newP; a[q, i] = newQ; }
                    else { a[i, p] = newP; a[i, q] = newQ; }
                }
            }
        }

    }
}
