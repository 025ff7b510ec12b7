using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
	internal partial class GenericLapackRoutines<A>
	{
		/// <summary>
		/// Solves A*X = B in place in rhs, where factor holds the Cholesky factor of a Hermitian
		/// positive-definite A. On return rhs holds X. info is 0 on success, or minus the position
		/// of the first bad argument.
		/// </summary>
		public static void Potrs(MatrixTriangle storedTriangle, int order, int rightHandSides, Array2D<Complex<A>> factor, Array2D<Complex<A>> rhs, out int info)
		{
			int factorLeadingDimension = factor.LeadingDimension;
			int rhsLeadingDimension = rhs.LeadingDimension;
			info = 0;
			bool upper = storedTriangle == MatrixTriangle.Upper;
			// Argument checks run in order, so only the first failing argument is reported.
			if (!upper && storedTriangle != MatrixTriangle.Lower) info = -1;
			else if (order < 0) info = -2;
			else if (rightHandSides < 0) info = -3;
			else if (factorLeadingDimension < Math.Max(1, order)) info = -5;
			else if (rhsLeadingDimension < Math.Max(1, order)) info = -7;
			if (info != 0)
			{
				// Errors go to the shared handler with the positive argument position, and nothing
				// is solved.
				CoreImplementations<A>.Blas.XERBLA("ZPOTRS", -info);
				return;
			}
			// An empty system or no right-hand sides leaves rhs untouched.
			if (order == 0 || rightHandSides == 0) return;
			// With A = U^H*U, solve U^H*Y = B first, then U*X = Y. The order matters because each
			// solve consumes the previous result.
			if (upper)
			{
				CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, order, rightHandSides, Complex<A>.One, factor, rhs);
				CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, order, rightHandSides, Complex<A>.One, factor, rhs);
			}
			else
			{
				// With A = L*L^H, solve L*Y = B first, then L^H*X = Y.
				CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, order, rightHandSides, Complex<A>.One, factor, rhs);
				CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, order, rightHandSides, Complex<A>.One, factor, rhs);
			}
		}

		/// <summary>
		/// Computes all eigenvalues of the symmetric tridiagonal matrix (diag, offDiag) in
		/// ascending order in diag. compz 'N' gives eigenvalues only. 'V' updates the existing z
		/// with the rotations. 'I' starts z from the identity. offDiag is destroyed. When z is in
		/// use, work must hold at least 2*(order-1) values.
		/// </summary>
		public static void V(char compz, int order, Array1D<A> diag, Array1D<A> offDiag, Array2D<Complex<A>> z, Array1D<A> work, out int info)
		{
			int ldz = z.LeadingDimension;
			info = 0;
			int icompz;
			if (compz == 'N') icompz = 0;
			else if (compz == 'V') icompz = 1;
			else if (compz == 'I') icompz = 2;
			else icompz = -1;
			if (icompz < 0) info = -1;
			else if (order < 0) info = -2;
			else if (ldz < 1 || (icompz > 0 && ldz < Math.Max(1, order))) info = -6;
			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZSTEQR", -info);
				return;
			}
			// A 1x1 matrix is already diagonal; only the 'I' case needs z set.
			if (order == 0) return;
			if (order == 1)
			{
				if (icompz == 2) z[0, 0] = Complex<A>.One;
				return;
			}

			A p, g, r, rt1, rt2, cs, sn;
			A eps = DLAMCH('E');
			A eps2 = Operations<A>.Pow(eps, 2);
			A safmin = DLAMCH('S');
			A safmax = Operations<A>.Divide.Invoke(Operations<A>.One, safmin);
			// The scaling thresholds keep squares of entries inside the representable range during
			// the iteration.
			A ssfmax = Operations<A>.Divide.Invoke(Operations<A>.Sqrt(safmax), Operations<A>.FromInt32.Invoke(3));
			A ssfmin = Operations<A>.Divide.Invoke(Operations<A>.Sqrt(safmin), eps2);
			if (icompz == 2) O(MatrixTriangle.Both, order, order, Complex<A>.Zero, Complex<A>.One, z);
			// The budget is shared across all blocks, 30 sweeps per row on average.
			int maxIterations = order * 30;
			int iterations = 0;
			int l1 = 1;
			int nm1 = order - 1;
			while (l1 <= order)
			{
				// Clears the coupling left behind the previous block so the blocks stay
				// independent.
				if (l1 > 1) offDiag[l1 - 2] = Operations<A>.Zero;
				int m = l1 - 1;
				bool split = false;
				while (m < nm1)
				{
					A tst = Operations<A>.Abs(offDiag[m]);
					if (Operations<A>.EqualTo.Invoke(tst, Operations<A>.Zero))
					{
						split = true;
						break;
					}
					// A negligible off-diagonal entry splits the matrix. Each block [l, m] is then
					// reduced on its own.
					if (Operations<A>.LessThanOrEqual.Invoke(tst, Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Sqrt(Operations<A>.Abs(diag[m])), Operations<A>.Sqrt(Operations<A>.Abs(diag[m + 1]))), eps)))
					{
						offDiag[m] = Operations<A>.Zero;
						split = true;
						break;
					}
					m++;
				}
				if (!split) m = order - 1;

				int l = l1 - 1;
				int lsv = l;
				int lend = m;
				int lendsv = lend + 1;
				l1 = m + 2;
				// A 1x1 block is already an eigenvalue.
				if (lend == l) continue;

				A anorm = DLANST(MatrixNorm.InfinityNorm, lend - l + 1, diag.From(l), offDiag.From(l));
				int iscale = 0;
				if (Operations<A>.EqualTo.Invoke(anorm, Operations<A>.Zero)) continue;
				// Blocks whose norm is too large or too small are scaled into range first, and
				// scaled back after the block converges.
				if (Operations<A>.GreaterThan.Invoke(anorm, ssfmax))
				{
					iscale = 1;
					O('G', 0, 0, anorm, ssfmax, lend - l + 1, 1, diag.AsArray2DFrom(l, order), out info);
					O('G', 0, 0, anorm, ssfmax, lend - l, 1, offDiag.AsArray2DFrom(l, order), out info);
				}
				else if (Operations<A>.LessThan.Invoke(anorm, ssfmin))
				{
					iscale = 2;
					O('G', 0, 0, anorm, ssfmin, lend - l + 1, 1, diag.AsArray2DFrom(l, order), out info);
					O('G', 0, 0, anorm, ssfmin, lend - l, 1, offDiag.AsArray2DFrom(l, order), out info);
				}

				// The direction is chosen so that the smaller-magnitude end is deflated first. QR
				// sweeps toward the top when the top end is smaller.
				if (Operations<A>.LessThan.Invoke(Operations<A>.Abs(diag[lend]), Operations<A>.Abs(diag[l])))
				{
					lend = lsv;
					l = lendsv - 1;
				}

				if (lend > l)
				{
					// QL iteration
					while (true)
					{
						m = l;
						// Deflation test: offDiag[m]^2 <= eps^2*|d[m]|*|d[m+1]| + safmin.
						while (m < lend && !Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Pow(Operations<A>.Abs(offDiag[m]), 2), Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(eps2, Operations<A>.Abs(diag[m])), Operations<A>.Abs(diag[m + 1])), safmin)))
						{
							m++;
						}
						if (m < lend) offDiag[m] = Operations<A>.Zero;
						p = diag[l];
						if (m == l)
						{
							diag[l] = p;
							l++;
							if (l <= lend) continue;
							break;
						}
						// A 2x2 block is solved directly. With vectors, its single rotation is
						// also applied to columns l and l+1 of z.
						if (m == l + 1)
						{
							if (icompz > 0)
							{
								AB(diag[l], offDiag[l], diag[l + 1], out rt1, out rt2, out cs, out sn);
								work[l] = cs;
								work[order + l - 1] = sn;
								ZLASR(MatrixOperationSide.Right, 'V', 'B', order, 2, work.From(l), work.From(order + l - 1), z.From(0, l));
							}
							else Z(diag[l], offDiag[l], diag[l + 1], out rt1, out rt2);
							diag[l] = rt1;
							diag[l + 1] = rt2;
							offDiag[l] = Operations<A>.Zero;
							l += 2;
							if (l <= lend) continue;
							break;
						}
						// If the budget is exhausted, the loop exits with the block unfinished.
						// This is handled below.
						if (iterations == maxIterations) break;
						iterations++;
						// The Wilkinson shift is computed from the leading 2x2 of the block. The
						// shift is taken with the sign of g, which avoids cancellation.
						g = Operations<A>.Divide.Invoke(Operations<A>.Subtract.Invoke(diag[l + 1], p), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), offDiag[l]));
						r = doa(g, Operations<A>.One);
						g = Operations<A>.Add.Invoke(Operations<A>.Subtract.Invoke(diag[m], p), Operations<A>.Divide.Invoke(offDiag[l], Operations<A>.Add.Invoke(g, Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign<A>(r, g))));
						sn = Operations<A>.One;
						cs = Operations<A>.One;
						p = Operations<A>.Zero;
						for (int i = m - 1; i >= l; i--)
						{
							A f = Operations<A>.Multiply.Invoke(sn, offDiag[i]);
							A bb = Operations<A>.Multiply.Invoke(cs, offDiag[i]);
							// Each rotation chases the bulge one step. Rotations are stored in
							// work so z can be updated in one batch after the sweep.
							V(g, f, out cs, out sn, out r);
							if (i + 1 != m) offDiag[i + 1] = r;
							g = Operations<A>.Subtract.Invoke(diag[i + 1], p);
							r = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Subtract.Invoke(diag[i], g), sn), Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), cs), bb));
							p = Operations<A>.Multiply.Invoke(sn, r);
							diag[i + 1] = Operations<A>.Add.Invoke(g, p);
							g = Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(cs, r), bb);
							if (icompz > 0)
							{
								work[i] = cs;
								// QL stores the negated sine, matching the backward ('B')
								// application to z. QR stores sn as is, with forward ('F')
								// application.
								work[order + i - 1] = Operations<A>.Negate.Invoke(sn);
							}
						}
						if (icompz > 0)
						{
							int mm = m - l + 1;
							ZLASR(MatrixOperationSide.Right, 'V', 'B', order, mm, work.From(l), work.From(order + l - 1), z.From(0, l));
						}
						diag[l] = Operations<A>.Subtract.Invoke(diag[l], p);
						offDiag[l] = g;
					}
				}
				else
				{
					// QR iteration
					while (true)
					{
						m = l;
						while (m > lend && !Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Pow(Operations<A>.Abs(offDiag[m - 1]), 2), Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(eps2, Operations<A>.Abs(diag[m])), Operations<A>.Abs(diag[m - 1])), safmin)))
						{
							m--;
						}
						if (m > lend) offDiag[m - 1] = Operations<A>.Zero;
						p = diag[l];
						if (m == l)
						{
							diag[l] = p;
							l--;
							if (l >= lend) continue;
							break;
						}
						if (m + 1 == l)
						{
							if (icompz > 0)
							{
								AB(diag[l - 1], offDiag[l - 1], diag[l], out rt1, out rt2, out cs, out sn);
								work[m] = cs;
								work[order + m - 1] = sn;
								ZLASR(MatrixOperationSide.Right, 'V', 'F', order, 2, work.From(m), work.From(order + m - 1), z.From(0, l - 1));
							}
							else Z(diag[l - 1], offDiag[l - 1], diag[l], out rt1, out rt2);
							diag[l - 1] = rt1;
							diag[l] = rt2;
							offDiag[l - 1] = Operations<A>.Zero;
							l -= 2;
							if (l >= lend) continue;
							break;
						}
						if (iterations == maxIterations) break;
						iterations++;
						g = Operations<A>.Divide.Invoke(Operations<A>.Subtract.Invoke(diag[l - 1], p), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), offDiag[l - 1]));
						r = doa(g, Operations<A>.One);
						g = Operations<A>.Add.Invoke(Operations<A>.Subtract.Invoke(diag[m], p), Operations<A>.Divide.Invoke(offDiag[l - 1], Operations<A>.Add.Invoke(g, Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign<A>(r, g))));
						sn = Operations<A>.One;
						cs = Operations<A>.One;
						p = Operations<A>.Zero;
						int lm1 = l - 1;
						for (int i = m; i <= lm1; i++)
						{
							A f = Operations<A>.Multiply.Invoke(sn, offDiag[i]);
							A bb = Operations<A>.Multiply.Invoke(cs, offDiag[i]);
							V(g, f, out cs, out sn, out r);
							if (i != m) offDiag[i - 1] = r;
							g = Operations<A>.Subtract.Invoke(diag[i], p);
							r = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Subtract.Invoke(diag[i + 1], g), sn), Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), cs), bb));
							p = Operations<A>.Multiply.Invoke(sn, r);
							diag[i] = Operations<A>.Add.Invoke(g, p);
							g = Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(cs, r), bb);
							if (icompz > 0)
							{
								work[i] = cs;
								work[order + i - 1] = sn;
							}
						}
						if (icompz > 0)
						{
							int mm = l - m + 1;
							ZLASR(MatrixOperationSide.Right, 'V', 'F', order, mm, work.From(m), work.From(order + m - 1), z.From(0, m));
						}
						diag[l] = Operations<A>.Subtract.Invoke(diag[l], p);
						offDiag[lm1] = g;
					}
				}

				if (iscale == 1)
				{
					// Undoes the scaling over the original block range, because l and lend have
					// been modified.
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv, 1, diag.AsArray2DFrom(lsv, order), out info);
					O('G', 0, 0, ssfmax, anorm, lendsv - lsv - 1, 1, offDiag.AsArray2DFrom(lsv, order), out info);
				}
				else if (iscale == 2)
				{
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv, 1, diag.AsArray2DFrom(lsv, order), out info);
					O('G', 0, 0, ssfmin, anorm, lendsv - lsv - 1, 1, offDiag.AsArray2DFrom(lsv, order), out info);
				}

				// On failure, info counts the off-diagonal entries that did not converge to zero.
				// diag is then left unsorted.
				if (iterations == maxIterations)
				{
					for (int i = 0; i <= order - 2; i++)
					{
						if (Operations<A>.NotEqualTo.Invoke(offDiag[i], Operations<A>.Zero)) info = info + 1;
					}
					return;
				}
			}

			if (icompz == 0)
			{
				// Without vectors, a plain sort suffices.
				DLASRT('I', order, diag, out info);
			}
			else
			{
				// A selection sort is used so that each eigenvalue move swaps the matching column
				// of z. This keeps eigenvectors paired with their eigenvalues, at O(n^2)
				// comparisons and at most n-1 swaps.
				for (int ii = 2; ii <= order; ii++)
				{
					int i = ii - 2;
					int k = i;
					p = diag[i];
					for (int j = ii - 1; j < order; j++)
					{
						if (Operations<A>.LessThan.Invoke(diag[j], p))
						{
							k = j;
							p = diag[j];
						}
					}
					if (k != i)
					{
						diag[k] = diag[i];
						diag[i] = p;
						CoreImplementations<A>.Blas.Swap(order, (ArraySlice<Complex<A>>)z.Column(i), (ArraySlice<Complex<A>>)z.Column(k));
					}
				}
			}
		}
	}
}
