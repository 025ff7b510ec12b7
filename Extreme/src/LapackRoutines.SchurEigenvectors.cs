using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
	partial class LapackRoutines
	{
	  /// <summary>
	  /// Computes right and/or left eigenvectors of the upper quasi-triangular matrix t, whose 2x2
	  /// diagonal blocks hold complex conjugate pairs. On return m is the number of columns used in
	  /// vl/vr; info &lt; 0 names the first invalid argument by position.
	  /// </summary>
	  public static void O(Extreme.Mathematics.MatrixOperationSide side, char
		howMany, Extreme.Collections.Array1D<bool> select, int n, Extreme.Collections.Array2D<
		double> t, Extreme.Collections.Array2D<double> vl, Extreme.Collections.Array2D<
		double> vr, int mm, out int m, Extreme.Collections.Array1D<double> work, out int
		info)
	  {
		m = 0;
		info = 0;
		Extreme.Mathematics.Implementation.LinearAlgebraOperations<double,
		  Extreme.Mathematics.DoubleComplex> lapack = Extreme.Mathematics.CoreImplementations
		  .LinearAlgebra;
		bool allVectors = false;
		bool bothSides = false;
		bool leftVectors = false;
		bool backTransform = false;
		bool pair = false;
		bool rightVectors = false;
		bool someVectors = false;
		int i = 0;
		int ierr = 0;
		int maxIndex = 0;
		int ip = 0;
		int col = 0;
		int j = 0;
		int j1 = 0;
		int j2 = 0;
		int jnxt = 0;
		int k = 0;
		int ki = 0;
		int n2 = 0;
		double beta = 0d;
		double bignum = 0d;
		double emax = 0d;
		double ovfl = 0d;
		double rec = 0d;
		double remax = 0d;
		double scale = 0d;
		double smin = 0d;
		double smlnum = 0d;
		double ulp = 0d;
		double unfl = 0d;
		double vcrit = 0d;
		double vmax = 0d;
		double wi = 0d;
		double wr = 0d;
		double xnorm = 0d;
		Extreme.Collections.Array2D<double> x = new Extreme.Collections.Array2D
		  <double>(2, 2);
		int ldt = t.LeadingDimension;
		int ldvl = vl.LeadingDimension;
		int ldvr = vr.LeadingDimension;
		// MatrixOperationSide.Left selects both sides, and the default enum value selects left
		// only; the three flags follow that mapping rather than the member names.
		bothSides = side == Extreme.Mathematics.MatrixOperationSide.Left;
		rightVectors = side == Extreme.Mathematics.MatrixOperationSide.Right || bothSides;
		leftVectors = side == default(Extreme.Mathematics.MatrixOperationSide) || bothSides;
		allVectors = howMany == 'A';
		backTransform = howMany == 'B';
		someVectors = howMany == 'S';
		info = 0;
		Extreme.Collections.Array1D<double> column, tColumn, vrColumn;
		Extreme.Collections.ArraySlice<double> tRow;
		Extreme.Collections.Array1D<double> vlColumn;
		if (!rightVectors && !leftVectors) info = -1;
		else if (!allVectors && !backTransform && !someVectors) info = -2;
		else if (n < 0) info = -4;
		else if (ldt < System.Math.Max(1, n)) info = -6;
		else if (ldvl < 1 || (leftVectors && ldvl < n)) info = -8;
		else if (ldvr < 1 || (rightVectors && ldvr < n)) info = -10;
		else {
		  // With 'S', a complex pair is selected as a whole if either of its two entries is
		  // selected; the first entry is set true, the second false, and the pair counts as two
		  // columns toward m.
		  if (someVectors) {
			m = 0;
			pair = false;
			for (j = 0; j < n; j++) {
			  // The second row of a 2x2 block was already handled with the first, so its flag is
			  // cleared and it is skipped.
			  if (pair) {
				pair = false;
				select[j] = false;
			  }
			  else if (j + 1 < n) {
				if (t[j + 1, j] == 0d) {
				  if (select[j]) m = m + 1;
				}
				else {
				  pair = true;
				  if (select[j] || select[j + 1]) {
					select[j] = true;
					m = m + 2;
				  }
				}
			  }
			  else {
				if (select[n - 1]) m = m + 1;
			  }
			}
		  }
		  else m = n;
		  // The selected vectors must fit in the mm columns supplied; otherwise argument 11 is
		  // reported.
		  if (mm < m) info = -11;
		}
		if (info != 0) {
		  lapack.XERBLA("DTREVC", -info);
		  return;
		}
		// An empty matrix needs no work once the arguments have passed the checks.
		if (n == 0) return;
		unfl = DLAMCH('S');
		ovfl = 1d / unfl;
		Ignore(ref unfl, ref ovfl);
		ulp = DLAMCH('P');
		// smlnum is the smallest magnitude treated as nonzero in the solves, and bignum its
		// reciprocal bound; for example, with n = 100 the threshold is unfl * 100 / ulp.
		smlnum = unfl * (n / ulp);
		bignum = (1d - ulp) / smlnum;
		// work[j] holds the 1-norm of the strictly upper part of column j; these norms bound the
		// growth of each update and are checked against bignum / xnorm before updating, to avoid
		// overflow.
		work[0] = 0d;
		for (j = 1; j < n; j++) {
		  column = t.Column(j);
		  work[j] = 0d;
		  for (i = 0; i < j; i++)
			work[j] += System.Math.Abs(column[i]);
		}
		// work is used as three blocks of length n: column norms in [0,n), the real part in [n,2n)
		// and the imaginary part in [2n,3n), so work needs at least 3n entries.
		n2 = 2 * n;
		if (rightVectors) {
		  ip = 0;
		  col = m - 1;
		  // Right vectors run from the last eigenvalue backward and are stored from column m-1
		  // down, so each one fills the slot just before the previous one.
		  for (ki = n - 1; ki >= 0; ki--) {
			tColumn = t.Column(ki);
			vrColumn = vr.Column(ki);
			// ip is 0 for a real eigenvalue, -1 at the second row of a pair (processed there) and
			// 1 at the first row of a pair already done, which is then skipped.
			if (ip != 1) {
			  if (ki > 0 && t[ki, ki - 1] != 0d) ip = -1;
			  if (!someVectors || (ip == 0 ? select[ki] : select[ki - 1])) {
				wr = t[ki, ki];
				wi = 0d;
				// For a 2x2 block in standard form, the imaginary part is sqrt(|b|)*sqrt(|c|) from
				// the two off-diagonal entries; taking the roots separately keeps the product from
				// overflowing.
				if (ip != 0) wi = System.Math.Sqrt(System.Math.Abs(t[ki, ki - 1])) * System.Math.Sqrt(System.Math.Abs(t[
				  ki - 1, ki]));
				// smin stops the shifted diagonal from dropping below a relative tolerance, so the
				// small solves stay finite when eigenvalues nearly coincide.
				smin = System.Math.Max(ulp * (System.Math.Abs(wr) + System.Math.Abs(wi)), smlnum);
				if (ip == 0) {
				  work[ki + n] = 1d;
				  for (k = 0; k < ki; k++)
					work[k + n] = -tColumn[k];
				  jnxt = ki;
				  // Back-substitution upward; jnxt skips the row already consumed as the top of a
				  // 2x2 block.
				  for (j = ki - 1; j >= 0; j--) {
					if (j + 1 <= jnxt) {
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j;
					  if (j + 1 > 1 && t[j, j - 1] != 0d) {
						j1 = j;
						jnxt = j - 1;
					  }
					  if (j1 == j2) {
						DLALN2(false, 1, 1, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr, 0d,
						  x, out scale, out xnorm, out ierr);
						// If adding x times the column could exceed bignum, x is scaled down
						// first, and scale records the factor so the whole vector stays
						// consistent.
						if (xnorm > 1d && work[j] > bignum / xnorm) {
						  x[0, 0] /= xnorm;
						  scale /= xnorm;
						}
						// The scale factor is applied to the whole partial solution, including
						// entries already computed, so all of them share one scale.
						if (scale != 1d) lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n));
						work[j + n] = x[0, 0];
						lapack.MultiplyAndAddInPlace(j, -x[0, 0], (Extreme.Collections.ArraySlice<double>)t.Column(j),
						  (Extreme.Collections.ArraySlice<double>)work.From(n));
					  }
					  else {
						DLALN2(false, 2, 1, smin, 1d, t.From(j - 1, j - 1), 1d, 1d, work.AsArray2DFrom(j + n - 1,
						  n), wr, 0d, x, out scale, out xnorm, out ierr);
						if (xnorm > 1d) {
						  beta = System.Math.Max(work[j - 1], work[j]);
						  if (beta > bignum / xnorm) {
							x[0, 0] /= xnorm;
							x[1, 0] /= xnorm;
							scale /= xnorm;
						  }
						}
						if (scale != 1d) lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n));
						work[j + n - 1] = x[0, 0];
						work[j + n] = x[1, 0];
						lapack.MultiplyAndAddInPlace(j - 1, -x[0, 0], (Extreme.Collections.ArraySlice<double>
						  )t.Column(j - 1), (Extreme.Collections.ArraySlice<double>)work.From(n));
						lapack.MultiplyAndAddInPlace(j - 1, -x[1, 0], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j), (Extreme.Collections.ArraySlice<double>)work.From(n));
					  }
					}
				  }
				  if (!backTransform) {
					lapack.Copy(ki + 1, (Extreme.Collections.ArraySlice<double>)work.From(n), (Extreme.Collections.ArraySlice<double>)vr.Column(
					  col));
					// Scaled so its largest entry has magnitude 1; rows below ki are zero because
					// t is upper quasi-triangular.
					maxIndex = lapack.AbsoluteMaxIndex(ki + 1, (Extreme.Collections.ArraySlice<double>)vr.Column(col));
					remax = 1d / System.Math.Abs(vr[maxIndex, col]);
					lapack.MultiplyInPlace(ki + 1, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(col));
					ArrayKernels.O<double>(n - ki - 1, 0d, vr.ColumnFrom(ki + 1, col));
				  }
				  else {
					// Back-transforms with the supplied matrix in vr: the first ki columns are
					// combined with the solution and added to column ki times its diagonal weight,
					// in place.
					if (ki + 1 > 1) lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, ki,
					  1d, vr, (Extreme.Collections.ArraySlice<double>)work.From(n), work[ki + n], (Extreme.Collections.ArraySlice<
					  double>)vr.Column(ki));
					maxIndex = lapack.AbsoluteMaxIndex(n, (Extreme.Collections.ArraySlice<double>)vr.Column(ki));
					remax = 1d / System.Math.Abs(vr[maxIndex, ki]);
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(ki));
				  }
				}
				else {
				  // The starting vector for the pair is chosen from the larger off-diagonal entry,
				  // which avoids dividing by a tiny one.
				  if (System.Math.Abs(t[ki - 1, ki]) >= System.Math.Abs(t[ki, ki - 1])) {
					work[ki + n - 1] = 1d;
					work[ki + n2] = wi / t[ki - 1, ki];
				  }
				  else {
					work[ki + n - 1] = -wi / t[ki, ki - 1];
					work[ki + n2] = 1d;
				  }
				  work[ki + n] = 0d;
				  work[ki + n2 - 1] = 0d;
				  for (k = 0; k <= ki - 2; k++) {
					work[k + n] = -work[ki + n - 1] * t[k, ki - 1];
					work[k + n2] = -work[ki + n2] * tColumn[k];
				  }
				  jnxt = ki - 1;
				  for (j = ki - 2; j >= 0; j--) {
					if (j + 1 <= jnxt) {
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j;
					  if (j + 1 > 1 && t[j, j - 1] != 0d) {
						j1 = j;
						jnxt = j - 1;
					  }
					  if (j1 == j2) {
						DLALN2(false, 1, 2, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr, wi,
						  x, out scale, out xnorm, out ierr);
						if (xnorm > 1d && work[j] > bignum / xnorm) {
						  x[0, 0] /= xnorm;
						  x[0, 1] /= xnorm;
						  scale /= xnorm;
						}
						if (scale != 1d) {
						  lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n));
						  lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						lapack.MultiplyAndAddInPlace(j, -x[0, 0], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j), (Extreme.Collections.ArraySlice<double>)work.From(n));
						lapack.MultiplyAndAddInPlace(j, -x[0, 1], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j), (Extreme.Collections.ArraySlice<double>)work.From(n2));
					  }
					  else {
						DLALN2(false, 2, 2, smin, 1d, t.From(j - 1, j - 1), 1d, 1d, work.AsArray2DFrom(j + n - 1,
						  n), wr, wi, x, out scale, out xnorm, out ierr);
						if (xnorm > 1d) {
						  beta = System.Math.Max(work[j - 1], work[j]);
						  if (beta > bignum / xnorm) {
							rec = 1d / xnorm;
							x[0, 0] *= rec;
							x[0, 1] *= rec;
							x[1, 0] *= rec;
							x[1, 1] *= rec;
							scale *= rec;
						  }
						}
						if (scale != 1d) {
						  lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n));
						  lapack.MultiplyInPlace(ki + 1, scale, (Extreme.Collections.ArraySlice<double>)work.From(n2));
						}
						work[j + n - 1] = x[0, 0];
						work[j + n] = x[1, 0];
						work[j + n2 - 1] = x[0, 1];
						work[j + n2] = x[1, 1];
						lapack.MultiplyAndAddInPlace(j - 1, -x[0, 0], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j - 1), (Extreme.Collections.ArraySlice<double>)work.From(n));
						lapack.MultiplyAndAddInPlace(j - 1, -x[1, 0], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j), (Extreme.Collections.ArraySlice<double>)work.From(n));
						lapack.MultiplyAndAddInPlace(j - 1, -x[0, 1], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j - 1), (Extreme.Collections.ArraySlice<double>)work.From(n2));
						lapack.MultiplyAndAddInPlace(j - 1, -x[1, 1], (Extreme.Collections.ArraySlice<double>)t.Column(
						  j), (Extreme.Collections.ArraySlice<double>)work.From(n2));
					  }
					}
				  }
				  // For complex pairs the real part goes to col-1 and the imaginary part to col;
				  // both are divided by the largest |re|+|im| so that this quantity is 1.
				  if (!backTransform) {
					lapack.Copy(ki + 1, (Extreme.Collections.ArraySlice<double>)work.From(n), (Extreme.Collections.ArraySlice<double>)vr.Column(col -
					  1));
					lapack.Copy(ki + 1, (Extreme.Collections.ArraySlice<double>)work.From(n2), (Extreme.Collections.ArraySlice<double>)vr.Column(col));
					emax = 0d;
					for (k = 0; k <= ki; k++)
					  emax = System.Math.Max(emax, System.Math.Abs(vr[k, col - 1]) + System.Math.Abs(vr[k, col]));
					remax = 1d / emax;
					lapack.MultiplyInPlace(ki + 1, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(col - 1));
					lapack.MultiplyInPlace(ki + 1, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(col));
					for (k = ki + 1; k < n; k++) {
					  vr[k, col - 1] = 0d;
					  vr[k, col] = 0d;
					}
				  }
				  else {
					// With ki+1 == 2 there are no earlier columns to combine, so the two columns
					// are only rescaled by their diagonal weights.
					if (ki + 1 > 2) {
					  lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, ki - 1,
						1d, vr, (Extreme.Collections.ArraySlice<double>)work.From(n), work[ki + n - 1], (Extreme.Collections.ArraySlice<
						double>)vr.Column(ki - 1));
					  lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, ki - 1,
						1d, vr, (Extreme.Collections.ArraySlice<double>)work.From(n2), work[ki + n2], (Extreme.Collections.ArraySlice<
						double>)vr.Column(ki));
					}
					else {
					  lapack.MultiplyInPlace(n, work[ki + n - 1], (Extreme.Collections.ArraySlice<double>)vr.Column(
						ki - 1));
					  lapack.MultiplyInPlace(n, work[ki + n2], (Extreme.Collections.ArraySlice<double>)vr.Column(ki));
					}
					emax = 0d;
					for (k = 0; k < n; k++)
					  emax = System.Math.Max(emax, System.Math.Abs(vr[k, ki - 1]) + System.Math.Abs(vrColumn[k]));
					remax = 1d / emax;
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(ki - 1));
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vr.Column(ki));
				  }
				}
				// One column is used for a real eigenvalue and two for a complex pair.
				col--;
				if (ip != 0) col--;
			  }
			}
			// This advances the pair state: a completed second row becomes "skip the next row".
			if (ip == 1) ip = 0;
			if (ip == -1) ip = 1;
		  }
		}
		if (leftVectors) {
		  ip = 0;
		  col = 0;
		  // Left vectors run forward and fill vl from column 0 upward, solving the transposed
		  // system from ki toward n-1.
		  for (ki = 0; ki < n; ki++) {
			tRow = t.Row(ki);
			vlColumn = vl.Column(ki);
			if (ip != -1) {
			  if (ki + 1 != n && t[ki + 1, ki] != 0d) ip = 1;
			  if (!someVectors || select[ki]) {
				wr = t[ki, ki];
				wi = 0d;
				if (ip != 0) wi = System.Math.Sqrt(System.Math.Abs(t[ki, ki + 1])) * System.Math.Sqrt(System.Math.Abs(t[ki
				  + 1, ki]));
				smin = System.Math.Max(ulp * (System.Math.Abs(wr) + System.Math.Abs(wi)), smlnum);
				if (ip == 0) {
				  work[ki + n] = 1d;
				  for (k = ki + 1; k < n; k++)
					work[k + n] = -tRow[k];
				  // vmax tracks the largest entry of the vector so far and vcrit = bignum / vmax;
				  // when a column norm exceeds vcrit, the vector is divided by vmax before the dot
				  // product, so it cannot overflow.
				  vmax = 1d;
				  vcrit = bignum;
				  jnxt = ki + 2;
				  for (j = ki + 1; j < n; j++) {
					if (j + 1 >= jnxt) {
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j + 2;
					  if (j + 1 < n && t[j + 1, j] != 0d) {
						j2 = j + 2;
						jnxt = j + 3;
					  }
					  if (j1 == j2) {
						if (work[j] > vcrit) {
						  rec = 1d / vmax;
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  vmax = 1d;
						  vcrit = bignum;
						}
						// Dot product with the entries already solved between ki+1 and j-1; the
						// count is zero for the first row.
						work[j + n] -= lapack.DotProduct(j - ki - 1, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 1, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n + 1));
						DLALN2(false, 1, 1, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr,
						  0d, x, out scale, out xnorm, out ierr);
						if (scale != 1d) lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(
						  ki + n));
						work[j + n] = x[0, 0];
						vmax = System.Math.Max(System.Math.Abs(work[j + n]), vmax);
						vcrit = bignum / vmax;
					  }
					  else {
						beta = System.Math.Max(work[j], work[j + 1]);
						if (beta > vcrit) {
						  rec = 1d / vmax;
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  vmax = 1d;
						  vcrit = bignum;
						}
						work[j + n] -= lapack.DotProduct(j - ki - 1, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 1, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n + 1));
						work[j + n + 1] -= lapack.DotProduct(j - ki - 1, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 1, j + 1), (Extreme.Collections.ArraySlice<double>)work.From(
						  ki + n + 1));
						// The first argument true solves with the transposed 2x2 block, since left
						// vectors satisfy the transposed equation.
						DLALN2(true, 2, 1, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr,
						  0d, x, out scale, out xnorm, out ierr);
						if (scale != 1d) lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(
						  ki + n));
						work[j + n] = x[0, 0];
						work[j + n + 1] = x[1, 0];
						vmax = System.Math.Max(System.Math.Abs(work[j + n]), System.Math.Max(System.Math.Abs(
						  work[j + n + 1]), vmax));
						vcrit = bignum / vmax;
					  }
					}
				  }
				  if (!backTransform) {
					lapack.Copy(n - ki, (Extreme.Collections.ArraySlice<double>)work.From(ki + n), (Extreme.Collections.ArraySlice<
					  double>)vl.ColumnFrom(ki, col));
					maxIndex = lapack.AbsoluteMaxIndex(n - ki, (Extreme.Collections.ArraySlice<double>)vl.ColumnFrom(ki,
					  col)) + ki;
					remax = 1d / System.Math.Abs(vl[maxIndex, col]);
					lapack.MultiplyInPlace(n - ki, remax, (Extreme.Collections.ArraySlice<double>)vl.ColumnFrom(ki,
					  col));
					// Entries above ki are zero for a left vector of a quasi-triangular matrix.
					ArrayKernels.O<double>(ki, 0d, vl.Column(col));
				  }
				  else {
					if (ki + 1 < n) lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, n
					  - ki - 1, 1d, vl.From(0, ki + 1), (Extreme.Collections.ArraySlice<double>)work.From(ki + n + 1),
					  work[ki + n], (Extreme.Collections.ArraySlice<double>)vl.Column(ki));
					maxIndex = lapack.AbsoluteMaxIndex(n, (Extreme.Collections.ArraySlice<double>)vl.Column(ki));
					remax = 1d / System.Math.Abs(vl[maxIndex, ki]);
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vl.Column(ki));
				  }
				}
				else {
				  if (System.Math.Abs(t[ki, ki + 1]) >= System.Math.Abs(t[ki + 1, ki])) {
					// For a left pair the roles of the two off-diagonal entries are swapped
					// compared with the right case.
					work[ki + n] = wi / t[ki, ki + 1];
					work[ki + n2 + 1] = 1d;
				  }
				  else {
					work[ki + n] = 1d;
					work[ki + n2 + 1] = -wi / t[ki + 1, ki];
				  }
				  work[ki + n + 1] = 0d;
				  work[ki + n2] = 0d;
				  for (k = ki + 2; k < n; k++) {
					work[k + n] = -work[ki + n] * tRow[k];
					work[k + n2] = -work[ki + n2 + 1] * t[ki + 1, k];
				  }
				  vmax = 1d;
				  vcrit = bignum;
				  jnxt = ki + 3;
				  for (j = ki + 2; j < n; j++) {
					if (j + 1 >= jnxt) {
					  j1 = j + 1;
					  j2 = j + 1;
					  jnxt = j + 2;
					  if (j + 1 < n && t[j + 1, j] != 0d) {
						j2 = j + 2;
						jnxt = j + 3;
					  }
					  if (j1 == j2) {
						if (work[j] > vcrit) {
						  rec = 1d / vmax;
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n2));
						  vmax = 1d;
						  vcrit = bignum;
						}
						work[j + n] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n + 2));
						work[j + n2] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n2 + 2));
						// -wi is passed because the left vector of a pair goes with the conjugate
						// eigenvalue in this formulation.
						DLALN2(false, 1, 2, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr,
						  -wi, x, out scale, out xnorm, out ierr);
						if (scale != 1d) {
						  lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						vmax = System.Math.Max(System.Math.Abs(work[j + n]), System.Math.Max(System.Math.Abs(
						  work[j + n2]), vmax));
						vcrit = bignum / vmax;
					  }
					  else {
						beta = System.Math.Max(work[j], work[j + 1]);
						if (beta > vcrit) {
						  rec = 1d / vmax;
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  lapack.MultiplyInPlace(n - ki, rec, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n2));
						  vmax = 1d;
						  vcrit = bignum;
						}
						work[j + n] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n + 2));
						work[j + n2] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j), (Extreme.Collections.ArraySlice<double>)work.From(ki +
						  n2 + 2));
						work[j + n + 1] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j + 1), (Extreme.Collections.ArraySlice<double>)work.From(
						  ki + n + 2));
						work[j + n2 + 1] -= lapack.DotProduct(j - ki - 2, (Extreme.Collections.ArraySlice<
						  double>)t.ColumnFrom(ki + 2, j + 1), (Extreme.Collections.ArraySlice<double>)work.From(
						  ki + n2 + 2));
						DLALN2(true, 2, 2, smin, 1d, t.From(j, j), 1d, 1d, work.AsArray2DFrom(j + n, n), wr, -
						  wi, x, out scale, out xnorm, out ierr);
						if (scale != 1d) {
						  lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n));
						  lapack.MultiplyInPlace(n - ki, scale, (Extreme.Collections.ArraySlice<double>)work.From(ki +
							n2));
						}
						work[j + n] = x[0, 0];
						work[j + n2] = x[0, 1];
						work[j + n + 1] = x[1, 0];
						work[j + n2 + 1] = x[1, 1];
						vmax = System.Math.Max(System.Math.Abs(x[0, 0]), System.Math.Max(System.Math.Abs(
						  x[0, 1]), System.Math.Max(System.Math.Abs(x[1, 0]), System.Math.Max(System.Math.Abs(
						  x[1, 1]), vmax))));
						vcrit = bignum / vmax;
					  }
					}
				  }
				  if (!backTransform) {
					lapack.Copy(n - ki, (Extreme.Collections.ArraySlice<double>)work.From(ki + n), (Extreme.Collections.ArraySlice<
					  double>)vl.ColumnFrom(ki, col));
					lapack.Copy(n - ki, (Extreme.Collections.ArraySlice<double>)work.From(ki + n2), (Extreme.Collections.ArraySlice<
					  double>)vl.ColumnFrom(ki, col + 1));
					emax = 0d;
					for (k = ki; k < n; k++)
					  emax = System.Math.Max(emax, System.Math.Abs(vl[k, col]) + System.Math.Abs(vl[k, col +
						1]));
					remax = 1d / emax;
					lapack.MultiplyInPlace(n - ki, remax, (Extreme.Collections.ArraySlice<double>)vl.ColumnFrom(
					  ki, col));
					lapack.MultiplyInPlace(n - ki, remax, (Extreme.Collections.ArraySlice<double>)vl.ColumnFrom(
					  ki, col + 1));
					for (k = 0; k < ki; k++) {
					  vl[k, col] = 0d;
					  vl[k, col + 1] = 0d;
					}
				  }
				  else {
					// Only when a trailing part exists beyond the pair are the remaining columns
					// of vl combined; otherwise the two columns are just rescaled.
					if (ki + 1 < n - 1) {
					  lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, n - ki
						- 2, 1d, vl.From(0, ki + 2), (Extreme.Collections.ArraySlice<double>)work.From(ki + n + 2),
						work[ki + n], (Extreme.Collections.ArraySlice<double>)vl.Column(ki));
					  lapack.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, n, n - ki
						- 2, 1d, vl.From(0, ki + 2), (Extreme.Collections.ArraySlice<double>)work.From(ki + n2 +
						2), work[ki + n2 + 1], (Extreme.Collections.ArraySlice<double>)vl.Column(ki + 1));
					}
					else {
					  lapack.MultiplyInPlace(n, work[ki + n], (Extreme.Collections.ArraySlice<double>)vl.Column(ki
						));
					  lapack.MultiplyInPlace(n, work[ki + n2 + 1], (Extreme.Collections.ArraySlice<double>)vl.Column(
						ki + 1));
					}
					emax = 0d;
					for (k = 0; k < n; k++)
					  emax = System.Math.Max(emax, System.Math.Abs(vlColumn[k]) + System.Math.Abs(vl[k, ki +
						1]));
					remax = 1d / emax;
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vl.Column(ki));
					lapack.MultiplyInPlace(n, remax, (Extreme.Collections.ArraySlice<double>)vl.Column(ki + 1));
				  }
				}
				col++;
				if (ip != 0) col++;
			  }
			}
			// For left vectors ip = 1 marks the first row of a pair, and -1 marks the following
			// row, which is skipped.
			if (ip == -1) ip = 0;
			if (ip == 1) ip = -1;
		  }
		}
	  }
	}
}
