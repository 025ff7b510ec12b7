using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The symmetric tridiagonal eigensolvers that the divide and conquer routines (GenericLapackRoutines.TridiagonalDivideAndConquerAndPanel, GenericLapackRoutines.ComplexDivideAndConquerAndTriangularInverse)
    /// call: DSTERF, DSTEQR and DSTEDC, with the merge DLAED1 and its update DLAED3, in the form
    /// of the double ones (LapackRoutines.TridiagonalEigenvalues, LapackRoutines.TridiagonalDivideAndConquer).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DSTERF: all eigenvalues of the symmetric tridiagonal matrix with diagonal d (n entries)
        /// and off-diagonal e (n - 1 entries), by the root-free variant of the QL or QR algorithm
        /// (Pal-Walker-Kahan). On exit d holds the eigenvalues in ascending order and e is
        /// destroyed; info &gt; 0 is the number of off-diagonal entries that did not converge
        /// to zero after 30 n sweeps.
        /// </summary>
        public static void DSTERF(int n, Array1D<A> d, Array1D<A> e, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            const int maxit = 30;
            info = 0;
            if (n < 0)
            {
                info = -1;
                CoreImplementations<A>.Blas.XERBLA("DSTERF", 1);
                return;
            }
            if (n <= 1) return;

            A eps = DLAMCH('E');
            A eps2 = mul(eps, eps);
            A safmin = DLAMCH('S');
            A safmax = div(one, safmin);
            A ssfmax = div(Operations<A>.Sqrt(safmax), Operations<A>.FromInt32(3));
            A ssfmin = div(Operations<A>.Sqrt(safmin), eps2);

            int nmaxit = n * maxit;
            A sigma = zero;
            int jtot = 0;
            // Indices below are one-based as in LAPACK: d(i) is d[i - 1], e(i) is e[i - 1].
            int l1 = 1;
            int l, lsv, lend, lendsv, m, iscale;
            A anorm, p, rte, rt1, rt2, r, c, s, gamma, bb, oldc, oldgam, alpha;

        NextBlock:
            if (l1 > n) goto Sort;
            if (l1 > 1) e[l1 - 2] = zero;
            for (m = l1; m <= n - 1; m++)
            {
                if (le(Operations<A>.Abs(e[m - 1]), mul(mul(Operations<A>.Sqrt(Operations<A>.Abs(d[m - 1])), Operations<A>.Sqrt(Operations<A>.Abs(d[m]))), eps)))
                {
                    e[m - 1] = zero;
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
            if (Operations<A>.EqualTo(anorm, zero)) goto NextBlock;
            if (gt(anorm, ssfmax))
            {
                iscale = 1;
                O('G', 0, 0, anorm, ssfmax, lend - l + 1, 1, d.AsArray2DFrom(l - 1, n), out info);
                O('G', 0, 0, anorm, ssfmax, lend - l, 1, e.AsArray2DFrom(l - 1, n), out info);
            }
            else if (lt(anorm, ssfmin))
            {
                iscale = 2;
                O('G', 0, 0, anorm, ssfmin, lend - l + 1, 1, d.AsArray2DFrom(l - 1, n), out info);
                O('G', 0, 0, anorm, ssfmin, lend - l, 1, e.AsArray2DFrom(l - 1, n), out info);
            }

            for (int i = l; i <= lend - 1; i++)
                e[i - 1] = mul(e[i - 1], e[i - 1]);

            // Choose between QL and QR iteration.
            if (lt(Operations<A>.Abs(d[lend - 1]), Operations<A>.Abs(d[l - 1])))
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
                        if (le(Operations<A>.Abs(e[m - 1]), mul(eps2, Operations<A>.Abs(mul(d[m - 1], d[m]))))) goto QlSplit;
                    }
                }
                m = lend;
            QlSplit:
                if (m < lend) e[m - 1] = zero;
                p = d[l - 1];
                if (m == l) goto QlFound;

                // A remaining 2 by 2 block is solved by DLAE2.
                if (m == l + 1)
                {
                    rte = Operations<A>.Sqrt(e[l - 1]);
                    Z(d[l - 1], rte, d[l], out rt1, out rt2);
                    d[l - 1] = rt1;
                    d[l] = rt2;
                    e[l - 1] = zero;
                    l = l + 2;
                    if (l <= lend) goto QlStep;
                    goto Undo;
                }

                if (jtot == nmaxit) goto Undo;
                jtot = jtot + 1;

                // Form the shift.
                rte = Operations<A>.Sqrt(e[l - 1]);
                sigma = div(sub(d[l], p), mul(two, rte));
                r = Operations<A>.Hypot(sigma, one);
                sigma = sub(p, div(rte, add(sigma, ManagedLapack.CopySign<A>(r, sigma))));

                c = one;
                s = zero;
                gamma = sub(d[m - 1], sigma);
                p = mul(gamma, gamma);

                // Inner loop.
                for (int i = m - 1; i >= l; i--)
                {
                    bb = e[i - 1];
                    r = add(p, bb);
                    if (i != m - 1) e[i] = mul(s, r);
                    oldc = c;
                    c = div(p, r);
                    s = div(bb, r);
                    oldgam = gamma;
                    alpha = d[i - 1];
                    gamma = sub(mul(c, sub(alpha, sigma)), mul(s, oldgam));
                    d[i] = add(oldgam, sub(alpha, gamma));
                    if (Operations<A>.NotEqualTo(c, zero))
                        p = div(mul(gamma, gamma), c);
                    else
                        p = mul(oldc, bb);
                }
                e[l - 1] = mul(s, p);
                d[l - 1] = add(sigma, gamma);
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
                    if (le(Operations<A>.Abs(e[m - 2]), mul(eps2, Operations<A>.Abs(mul(d[m - 1], d[m - 2]))))) goto QrSplit;
                }
                m = lend;
            QrSplit:
                if (m > lend) e[m - 2] = zero;
                p = d[l - 1];
                if (m == l) goto QrFound;

                // A remaining 2 by 2 block is solved by DLAE2.
                if (m == l - 1)
                {
                    rte = Operations<A>.Sqrt(e[l - 2]);
                    Z(d[l - 1], rte, d[l - 2], out rt1, out rt2);
                    d[l - 1] = rt1;
                    d[l - 2] = rt2;
                    e[l - 2] = zero;
                    l = l - 2;
                    if (l >= lend) goto QrStep;
                    goto Undo;
                }

                if (jtot == nmaxit) goto Undo;
                jtot = jtot + 1;

                // Form the shift.
                rte = Operations<A>.Sqrt(e[l - 2]);
                sigma = div(sub(d[l - 2], p), mul(two, rte));
                r = Operations<A>.Hypot(sigma, one);
                sigma = sub(p, div(rte, add(sigma, ManagedLapack.CopySign<A>(r, sigma))));

                c = one;
                s = zero;
                gamma = sub(d[m - 1], sigma);
                p = mul(gamma, gamma);

                // Inner loop.
                for (int i = m; i <= l - 1; i++)
                {
                    bb = e[i - 1];
                    r = add(p, bb);
                    if (i != m) e[i - 2] = mul(s, r);
                    oldc = c;
                    c = div(p, r);
                    s = div(bb, r);
                    oldgam = gamma;
                    alpha = d[i];
                    gamma = sub(mul(c, sub(alpha, sigma)), mul(s, oldgam));
                    d[i - 1] = add(oldgam, sub(alpha, gamma));
                    if (Operations<A>.NotEqualTo(c, zero))
                        p = div(mul(gamma, gamma), c);
                    else
                        p = mul(oldc, bb);
                }
                e[l - 2] = mul(s, p);
                d[l - 1] = add(sigma, gamma);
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
                if (Operations<A>.NotEqualTo(e[i - 1], zero)) info = info + 1;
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
		public static void V(char compz, int n, Array1D<A> diag, Array1D<A> e, Array2D<A> z, Array1D<A> work, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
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
			A anorm = zero;
			A b = zero;
			A c = zero;
			A eps = zero;
			A eps2 = zero;
			A f = zero;
			A g = zero;
			A p = zero;
			A r = zero;
			A rt1 = zero;
			A rt2 = zero;
			A s = zero;
			A safmax = zero;
			A safmin = zero;
			A ssfmax = zero;
			A ssfmin = zero;
			A tst = zero;
			int ldz = z.LeadingDimension;

			// Test the input parameters.
			info = 0;
			if (compz == 'N')
			{
				icompz = 0;
			}
			else if (compz == 'V')
			{
				icompz = 1;
			}
			else if (compz == 'I')
			{
				icompz = 2;
			}
			else
			{
				icompz = -1;
			}
			if (icompz < 0)
			{
				info = -1;
			}
			else if (n < 0)
			{
				info = -2;
			}
			else if (ldz < 1 || (icompz > 0 && ldz < Math.Max(1, n)))
			{
				info = -6;
			}
			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("DSTEQR", -info);
				return;
			}

			// Quick return if possible
			if (n == 0)
			{
				return;
			}

			if (n == 1)
			{
				// A 1-by-1 matrix is already diagonal; with compz 'I' the only thing to set is the
				// identity eigenvector.
				if (icompz == 2) z[0, 0] = one;
				return;
			}

			// Determine the unit roundoff and over/underflow thresholds.
			eps = DLAMCH('E');
			eps2 = mul(eps, eps);
			safmin = DLAMCH('S');
			safmax = div(one, safmin);
			ssfmax = div(Operations<A>.Sqrt(safmax), Operations<A>.FromInt32(3));
			ssfmin = div(Operations<A>.Sqrt(safmin), eps2);

			// Compute the eigenvalues and eigenvectors of the tridiagonal
			// matrix.
			if (icompz == 2) O(MatrixTriangle.Both, n, n, zero, one, z);

			nmaxit = n * 30;
			jtot = 0;

			// Determine where the matrix splits and choose QL or QR iteration
			// for each block, according to whether top or bottom diagonal
			// element is smaller.
			l1 = 1;
			nm1 = n - 1;

			while (l1 <= n)
			{
				if (l1 > 1)
				{
					// The entry just before a new block is forced to zero so that a value left
					// over from the previous block cannot couple the two blocks.
					e[l1 - 2] = zero;
				}
				m = n - 1;
				if (l1 <= nm1)
				{
					m = l1 - 1;
					while (m < nm1)
					{
						tst = Operations<A>.Abs(e[m]);
						if (Operations<A>.EqualTo(tst, zero))
						{
							break;
						}
						// Splitting test: an off-diagonal no larger than eps times the geometric
						// mean of its two diagonal neighbours is set to zero, so each block
						// between zeros can be iterated on independently.
						if (le(tst, mul(mul(Operations<A>.Sqrt(Operations<A>.Abs(diag[m])), Operations<A>.Sqrt(Operations<A>.Abs(diag[m + 1]))), eps)))
						{
							e[m] = zero;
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
				if (lend == l)
				{
					continue;
				}

				// Scale submatrix in rows and columns L to LEND
				anorm = DLANST(MatrixNorm.InfinityNorm, lend - l + 1, diag.From(l), e.From(l));
				iscale = 0;
				if (Operations<A>.EqualTo(anorm, zero))
				{
					continue;
				}
				// Blocks whose infinity norm lies outside [ssfmin, ssfmax] are rescaled toward the
				// safe range so that squaring e[m] and the shift arithmetic cannot overflow or
				// underflow; the scaling is undone once the block converges.
				if (gt(anorm, ssfmax))
				{
					iscale = 1;
					O('G', 0, 0, anorm, ssfmax, lend - l + 1, 1, diag.AsArray2DFrom(l, n), out info);
					O('G', 0, 0, anorm, ssfmax, lend - l, 1, e.AsArray2DFrom(l, n), out info);
				}
				else if (lt(anorm, ssfmin))
				{
					iscale = 2;
					O('G', 0, 0, anorm, ssfmin, lend - l + 1, 1, diag.AsArray2DFrom(l, n), out info);
					O('G', 0, 0, anorm, ssfmin, lend - l, 1, e.AsArray2DFrom(l, n), out info);
				}

				// Choose between QL and QR iteration
				if (lt(Operations<A>.Abs(diag[lend]), Operations<A>.Abs(diag[l])))
				{
					lend = lsv;
					l = lendsv;
				}

				if (lend > l)
				{
					// QL Iteration
					while (true)
					{
						// Look for small subdiagonal element.
						m = lend;
						if (l != lend)
						{
							m = l;
							while (m < lend)
							{
								tst = mul(e[m], e[m]);
								// This compares squares so no square root is taken; adding safmin
								// lets an e[m] near underflow still count as negligible.
								if (le(tst, add(mul(mul(eps2, Operations<A>.Abs(diag[m])), Operations<A>.Abs(diag[m + 1])), safmin)))
								{
									break;
								}
								m++;
							}
						}

						if (m < lend)
						{
							e[m] = zero;
						}
						p = diag[l];
						if (m == l)
						{
							// Eigenvalue found.
							diag[l] = p;
							l = l + 1;
							if (l <= lend)
							{
								continue;
							}
							break;
						}

						// If remaining matrix is 2-by-2, compute its eigensystem directly.
						if (m == l + 1)
						{
							if (icompz > 0)
							{
								AB(diag[l], e[l], diag[l + 1], out rt1, out rt2, out c, out s);
								work[l] = c;
								// The second half of work, from index n - 1, holds the sines, so
								// work needs at least 2*(n - 1) entries when eigenvectors are
								// wanted.
								work[n - 1 + l] = s;
								O(MatrixOperationSide.Right, 'V', 'B', n, 2, work.From(l), work.From(n - 1 + l), z.From(0, l));
							}
							else
							{
								Z(diag[l], e[l], diag[l + 1], out rt1, out rt2);
							}
							diag[l] = rt1;
							diag[l + 1] = rt2;
							e[l] = zero;
							l = l + 2;
							if (l <= lend)
							{
								continue;
							}
							break;
						}

						// jtot counts iterations over the whole matrix, not per block, so once
						// n*30 sweeps are used up all remaining blocks stop.
						if (jtot == nmaxit)
						{
							break;
						}
						jtot = jtot + 1;

						// Form shift.
						g = div(sub(diag[l + 1], p), mul(two, e[l]));
						r = Operations<A>.Hypot(g, one);
						g = add(sub(diag[m], p), div(e[l], add(g, ManagedLapack.CopySign<A>(r, g))));

						s = one;
						c = one;
						p = zero;

						// Inner loop
						mm1 = m - 1;
						i = mm1;
						while (i >= l)
						{
							f = mul(s, e[i]);
							b = mul(c, e[i]);
							V(g, f, out c, out s, out r);
							// The first rotation of a sweep does not write e[m], which stays zero
							// from the split test and keeps the block boundary.
							if (i + 1 != m)
							{
								e[i + 1] = r;
							}
							g = sub(diag[i + 1], p);
							r = add(mul(sub(diag[i], g), s), mul(mul(two, c), b));
							p = mul(s, r);
							diag[i + 1] = add(g, p);
							g = sub(mul(c, r), b);

							// If eigenvectors are desired, then save rotations.
							if (icompz > 0)
							{
								work[i] = c;
								// The sine is stored negated because the rotations are applied to
								// z in the backward direction ('B') for QL.
								work[n - 1 + i] = Operations<A>.Negate(s);
							}
							i = i - 1;
						}

						// If eigenvectors are desired, then apply saved rotations.
						if (icompz > 0)
						{
							mm = m - l + 1;
							O(MatrixOperationSide.Right, 'V', 'B', n, mm, work.From(l), work.From(n - 1 + l), z.From(0, l));
						}

						// After the chase the accumulated p is removed from the top diagonal and g
						// becomes the new leading off-diagonal; dropping either step breaks the
						// similarity transform.
						diag[l] = sub(diag[l], p);
						e[l] = g;
					}
				}
				else
				{
					// QR Iteration
					while (true)
					{
						// Look for small superdiagonal element.
						m = lend;
						if (l != lend)
						{
							m = l;
							while (m >= lend + 1)
							{
								tst = mul(e[m - 1], e[m - 1]);
								if (le(tst, add(mul(mul(eps2, Operations<A>.Abs(diag[m])), Operations<A>.Abs(diag[m - 1])), safmin)))
								{
									break;
								}
								m--;
							}
						}

						if (m > lend)
						{
							e[m - 1] = zero;
						}
						p = diag[l];
						if (m == l)
						{
							// Eigenvalue found.
							diag[l] = p;
							l = l - 1;
							if (l >= lend)
							{
								continue;
							}
							break;
						}

						// If remaining matrix is 2-by-2, compute its eigensystem directly.
						if (m + 1 == l)
						{
							if (icompz > 0)
							{
								AB(diag[l - 1], e[l - 1], diag[l], out rt1, out rt2, out c, out s);
								work[m] = c;
								work[n - 1 + m] = s;
								O(MatrixOperationSide.Right, 'V', 'F', n, 2, work.From(m), work.From(n - 1 + m), z.From(0, l - 1));
							}
							else
							{
								Z(diag[l - 1], e[l - 1], diag[l], out rt1, out rt2);
							}
							diag[l - 1] = rt1;
							diag[l] = rt2;
							e[l - 1] = zero;
							l = l - 2;
							if (l >= lend)
							{
								continue;
							}
							break;
						}

						if (jtot == nmaxit)
						{
							break;
						}
						jtot = jtot + 1;

						// Form shift.
						g = div(sub(diag[l - 1], p), mul(two, e[l - 1]));
						r = Operations<A>.Hypot(g, one);
						// This is the mirror of the QL shift, taken from the trailing 2-by-2 block
						// for the QR direction.
						g = add(sub(diag[m], p), div(e[l - 1], add(g, ManagedLapack.CopySign<A>(r, g))));

						s = one;
						c = one;
						p = zero;

						// Inner loop
						lm1 = l - 1;
						i = m;
						while (i <= lm1)
						{
							f = mul(s, e[i]);
							b = mul(c, e[i]);
							V(g, f, out c, out s, out r);
							if (i != m)
							{
								e[i - 1] = r;
							}
							g = sub(diag[i], p);
							r = add(mul(sub(diag[i + 1], g), s), mul(mul(two, c), b));
							p = mul(s, r);
							diag[i] = add(g, p);
							g = sub(mul(c, r), b);

							// If eigenvectors are desired, then save rotations.
							if (icompz > 0)
							{
								work[i] = c;
								// For QR the sine is stored unnegated, and the rotations are
								// applied forward ('F').
								work[n - 1 + i] = s;
							}
							i = i + 1;
						}

						// If eigenvectors are desired, then apply saved rotations.
						if (icompz > 0)
						{
							mm = l - m + 1;
							O(MatrixOperationSide.Right, 'V', 'F', n, mm, work.From(m), work.From(n - 1 + m), z.From(0, m));
						}

						diag[l] = sub(diag[l], p);
						e[lm1] = g;
					}
				}

				// Undo scaling if necessary
				if (iscale == 1)
				{
					// The rescale covers the whole original block from lsv to lendsv, because l
					// and lend may have been swapped or moved during iteration.
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv + 1, 1, diag.AsArray2DFrom(lsv, n), out info);
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv, 1, e.AsArray2DFrom(lsv, n), out info);
				}
				else if (iscale == 2)
				{
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv + 1, 1, diag.AsArray2DFrom(lsv, n), out info);
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv, 1, e.AsArray2DFrom(lsv, n), out info);
				}

				// Check for no convergence to an eigenvalue after a total
				// of N*MAXIT iterations.
				if (jtot == nmaxit)
				{
					// On non-convergence info counts the off-diagonal entries that are still
					// nonzero, so it is always positive; diag then holds only partly reduced
					// values and is left unsorted.
					i = 0;
					while (i <= n - 2)
					{
						if (Operations<A>.NotEqualTo(e[i], zero)) info = info + 1;
						i++;
					}
					return;
				}
			}

			// Order eigenvalues and eigenvectors.
			if (icompz == 0)
			{
				// Sort eigenvalues in increasing order.
				DLASRT('I', n, diag, out info);
			}
			else
			{
				// Use Selection Sort to minimize swaps of eigenvectors
				ii = 2;
				while (ii <= n)
				{
					i = ii - 2;
					k = i;
					p = diag[i];
					j = ii - 1;
					while (j < n)
					{
						if (lt(diag[j], p))
						{
							k = j;
							p = diag[j];
						}
						j++;
					}
					if (k != i)
					{
						diag[k] = diag[i];
						diag[i] = p;
						CoreImplementations<A>.Blas.Swap(n, z.Column(i), z.Column(k));
					}
					ii++;
				}
			}
		}

        /// <summary>
        /// DSTEDC: all eigenvalues and, with compz 'I' (eigenvectors of the tridiagonal matrix)
        /// or 'V' (eigenvectors of the matrix reduced to tridiagonal form, z holding the
        /// reduction on entry), the eigenvectors of the symmetric tridiagonal matrix (d, e) by
        /// divide and conquer; compz 'N' gives eigenvalues only (DSTERF). Blocks of at most 25
        /// rows are solved by DSTEQR. lwork or liwork -1 only returns the workspace sizes in
        /// work[0] and iwork[0].
        /// </summary>
        public static void DSTEDC(char compz, int n, Array1D<A> d, Array1D<A> e, Array2D<A> z, Array1D<A> work, int lwork, Array1D<int> iwork, int liwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            bool lquery = lwork == -1 || liwork == -1;
            int icompz = compz == 'N' ? 0 : compz == 'V' ? 1 : compz == 'I' ? 2 : -1;
            int ldz = z.LeadingDimension;
            int lwmin = 1, liwmin = 1, smlsiz = 0;
            if (icompz < 0)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (ldz < 1 || (icompz > 0 && ldz < Math.Max(1, n)))
                info = -6;
            if (info == 0)
            {
                // Workspace requirements.
                smlsiz = Ilaenv(9, "DSTEDC", " ", 0, 0, 0, 0);
                if (n <= 1 || icompz == 0)
                {
                    liwmin = 1;
                    lwmin = 1;
                }
                else if (n <= smlsiz)
                {
                    liwmin = 1;
                    lwmin = 2 * (n - 1);
                }
                else
                {
                    int lgn = Operations<A>.ToInt32(div(Operations<A>.Log(Operations<A>.FromInt32(n)), Operations<A>.Log(two)));
                    if ((1 << lgn) < n) lgn++;
                    if ((1 << lgn) < n) lgn++;
                    if (icompz == 1)
                    {
                        lwmin = 1 + 3 * n + 2 * n * lgn + 4 * n * n;
                        liwmin = 6 + 6 * n + 5 * n * lgn;
                    }
                    else
                    {
                        lwmin = 1 + 4 * n + n * n;
                        liwmin = 3 + 5 * n;
                    }
                }
                work[0] = Operations<A>.FromInt32(lwmin);
                iwork[0] = liwmin;
                if (lwork < lwmin && !lquery)
                    info = -8;
                else if (liwork < liwmin && !lquery)
                    info = -10;
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DSTEDC", -info);
                return;
            }
            if (lquery) return;

            if (n == 0) return;
            if (n == 1)
            {
                if (icompz != 0) z[0, 0] = one;
                return;
            }

            if (icompz == 0)
            {
                // Eigenvalues only: DSTERF.
                DSTERF(n, d, e, out info);
            }
            else if (n <= smlsiz)
            {
                // Below the divide size, another solver.
                V(compz, n, d, e, z, work, out info);
            }
            else
            {
                // With compz 'V' the incoming z is kept elsewhere for later use.
                int storez = icompz == 1 ? 1 + n * n : 1;
                if (icompz == 2)
                    O(MatrixTriangle.Both, n, n, zero, one, z);

                A orgnrm = DLANST(MatrixNorm.Maximum, n, d, e);
                if (Operations<A>.EqualTo(orgnrm, zero)) goto Done;
                A eps = DLAMCH('E');

                // Split at negligible off-diagonal entries; start and finish are one-based.
                int start = 1;
                while (start <= n)
                {
                    int finish = start;
                    while (finish < n)
                    {
                        A tiny = mul(mul(eps, Operations<A>.Sqrt(Operations<A>.Abs(d[finish - 1]))), Operations<A>.Sqrt(Operations<A>.Abs(d[finish])));
                        if (gt(Operations<A>.Abs(e[finish - 1]), tiny))
                            finish++;
                        else
                            break;
                    }

                    // The subproblem from start to finish.
                    int m = finish - start + 1;
                    if (m == 1)
                    {
                        start = finish + 1;
                        continue;
                    }
                    if (m > smlsiz)
                    {
                        // Scale.
                        orgnrm = DLANST(MatrixNorm.Maximum, m, d.From(start - 1), e.From(start - 1));
                        O('G', 0, 0, orgnrm, one, m, 1, d.AsArray2DFrom(start - 1, m), out info);
                        O('G', 0, 0, orgnrm, one, m - 1, 1, e.AsArray2DFrom(start - 1, m - 1), out info);
                        int strtrw = icompz == 1 ? 1 : start;
                            DLAED0(icompz, n, m, d.From(start - 1), e.From(start - 1), z.From(strtrw - 1, start - 1), work.AsArray2DFrom(0, n), n, work.From(storez - 1), iwork, out info);
                        if (info != 0)
                        {
                            info = (info / (m + 1) + start - 1) * (n + 1) + info % (m + 1) + start - 1;
                            goto Done;
                        }
                        // Scale back.
                        O('G', 0, 0, one, orgnrm, m, 1, d.AsArray2DFrom(start - 1, m), out info);
                    }
                    else
                    {
                        if (icompz == 1)
                        {
                            // DSTEQR does not update a z wider than d, so the subproblem is solved
                            // in the workspace and multiplied back into z.
                            V('I', m, d.From(start - 1), e.From(start - 1), work.AsArray2DFrom(0, m), work.From(m * m), out info);
                            O(MatrixTriangle.Both, n, m, z.From(0, start - 1), work.AsArray2DFrom(storez - 1, n));
                                CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n, m, m, one, work.AsArray2DFrom(storez - 1, n), work.AsArray2DFrom(0, m), zero, z.From(0, start - 1));
                        }
                        else if (icompz == 2)
                            V('I', m, d.From(start - 1), e.From(start - 1), z.From(start - 1, start - 1), work, out info);
                        else
                            DSTERF(m, d.From(start - 1), e.From(start - 1), out info);
                        if (info != 0)
                        {
                            info = start * (n + 1) + finish;
                            goto Done;
                        }
                    }
                    start = finish + 1;
                }

                // Selection sort, which keeps the eigenvector swaps few.
                for (int ii = 2; ii <= n; ii++)
                {
                    int i = ii - 1;
                    int k = i;
                    A p = d[i - 1];
                    for (int j = ii; j <= n; j++)
                    {
                        if (lt(d[j - 1], p))
                        {
                            k = j;
                            p = d[j - 1];
                        }
                    }
                    if (k != i)
                    {
                        d[k - 1] = d[i - 1];
                        d[i - 1] = p;
                        CoreImplementations<A>.Blas.Swap(n, z.Column(i - 1), z.Column(k - 1));
                    }
                }
            }

        Done:
            work[0] = Operations<A>.FromInt32(lwmin);
            iwork[0] = liwmin;
        }

        /// <summary>
        /// DLAED1: merges two solved halves (cut at cutpnt) of the tridiagonal problem of order n
        /// in the divide and conquer with eigenvectors of the tridiagonal matrix: forms the z
        /// vector from the last row of q1 and the first row of q2, deflates (DLAED2), solves
        /// the secular equation and updates q (DLAED3), and returns in indxq the permutation
        /// that sorts d. work and iwork are scratch.
        /// </summary>
        public static void DLAED1(int n, Array1D<A> d, Array2D<A> q, Array1D<int> indxq, A rho, int cutpnt, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (n < 0)
                info = -1;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -4;
            else if (Math.Min(1, n / 2) > cutpnt || (n / 2) < cutpnt)
                info = -7;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED1", -info);
                return;
            }
            if (n == 0) return;

            // Offsets of the arrays DLAED2 and DLAED3 use in work and iwork.
            int iz = 0;
            int idlmda = iz + n;
            int iw = idlmda + n;
            int iq2 = iw + n;
            int indx = 0;
            int indxc = indx + n;
            int coltyp = indxc + n;
            int indxp = coltyp + n;

            // The z vector: the last row of q1 and the first row of q2.
            for (int j = 0; j < cutpnt; j++)
                work[iz + j] = q[cutpnt - 1, j];
            for (int j = cutpnt; j < n; j++)
                work[iz + j] = q[cutpnt, j];

            // Deflate eigenvalues.
                O(out int k, n, cutpnt, d, q, indxq, ref rho, work.From(iz), work.From(idlmda), work.From(iw), work.From(iq2), iwork.From(indx), iwork.From(indxc), iwork.From(indxp), iwork.From(coltyp), out info);
            if (info != 0) return;

            // Solve the secular equation.
            if (k != 0)
            {
                int iS = (iwork[coltyp] + iwork[coltyp + 1]) * cutpnt + (iwork[coltyp + 1] + iwork[coltyp + 2]) * (n - cutpnt) + iq2;
                    DLAED3(k, n, cutpnt, d, q, rho, work.From(idlmda), work.From(iq2), iwork.From(indxc), iwork.From(coltyp), work.From(iw), work.From(iS), out info);
                if (info != 0) return;

                // The permutation that sorts d.
                DLAMRG(k, n - k, d, 1, -1, indxq);
            }
            else
            {
                for (int i = 0; i < n; i++)
                    indxq[i] = i + 1;
            }
        }

        /// <summary>
        /// DLAED3: the k roots of the secular equation with poles dlamda, weights w and rho,
        /// returned in d, and the eigenvectors of the merged problem: the new vectors of the
        /// rank-one modified diagonal matrix (with w recomputed from the roots so that they stay
        /// orthogonal) multiplied into the deflated blocks of q2 (DLAED2's layout, ctot counting
        /// its column types, indx its order). s is scratch.
        /// </summary>
        public static void DLAED3(int k, int n, int n1, Array1D<A> d, Array2D<A> q, A rho, Array1D<A> dlamda, Array1D<A> q2, Array1D<int> indx, Array1D<int> ctot, Array1D<A> w, Array1D<A> s, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2);
            info = 0;
            if (k < 0)
                info = -1;
            else if (n < k)
                info = -2;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -6;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLAED3", -info);
                return;
            }
            if (k == 0) return;

            for (int j = 1; j <= k; j++)
            {
                DLAED4(k, j, dlamda, w, q.Column(j - 1), rho, out A root, out info);
                d[j - 1] = root;
                // If the zero finder fails, the computation is terminated.
                if (info != 0) return;
            }

            if (k == 2)
            {
                for (int j = 0; j < k; j++)
                {
                    w[0] = q[0, j];
                    w[1] = q[1, j];
                    q[0, j] = w[indx[0] - 1];
                    q[1, j] = w[indx[1] - 1];
                }
            }
            else if (k != 1)
            {
                // The updated w; s keeps the old weights for their signs.
                for (int i = 0; i < k; i++)
                {
                    s[i] = w[i];
                    w[i] = q[i, i];
                }
                for (int j = 0; j < k; j++)
                {
                    for (int i = 0; i < j; i++)
                        w[i] = mul(w[i], div(q[i, j], sub(dlamda[i], dlamda[j])));
                    for (int i = j + 1; i < k; i++)
                        w[i] = mul(w[i], div(q[i, j], sub(dlamda[i], dlamda[j])));
                }
                for (int i = 0; i < k; i++)
                    w[i] = ManagedLapack.CopySign<A>(Operations<A>.Sqrt(Operations<A>.Negate(w[i])), s[i]);

                // Eigenvectors of the modified rank-one modification.
                for (int j = 0; j < k; j++)
                {
                    A sumsq = zero;
                    for (int i = 0; i < k; i++)
                    {
                        s[i] = div(w[i], q[i, j]);
                        sumsq = add(sumsq, mul(s[i], s[i]));
                    }
                    A temp = Operations<A>.Sqrt(sumsq);
                    for (int i = 0; i < k; i++)
                        q[i, j] = div(s[indx[i] - 1], temp);
                }
            }

            // The updated eigenvectors.
            int n2 = n - n1;
            int n12 = ctot[0] + ctot[1];
            int n23 = ctot[1] + ctot[2];
            var ops = CoreImplementations<A>.Blas;

            O(MatrixTriangle.Both, n23, k, q.From(ctot[0], 0), s.AsArray2DFrom(0, Math.Max(1, n23)));
            int iq2 = n1 * n12;
            if (n23 != 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n2, k, n23, one, q2.AsArray2DFrom(iq2, Math.Max(1, n2)), s.AsArray2DFrom(0, n23), zero, q.From(n1, 0));
            else
                O(MatrixTriangle.Both, n2, k, zero, zero, q.From(n1, 0));

            O(MatrixTriangle.Both, n12, k, q, s.AsArray2DFrom(0, Math.Max(1, n12)));
            if (n12 != 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n1, k, n12, one, q2.AsArray2DFrom(0, Math.Max(1, n1)), s.AsArray2DFrom(0, n12), zero, q);
            else
                O(MatrixTriangle.Both, n1, k, zero, zero, q);
        }
    }
}
