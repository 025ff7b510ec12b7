using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The complex Hessenberg routines that the Schur factorization (GenericLapackRoutines.ComplexMultishiftQRAndScaledNorms, GenericLapackRoutines.ComplexEarlyDeflation, GenericLapackRoutines.ComplexSchurAndNormEstimate) calls: the
    /// single-shift QR ZLAHQR, the reduction ZGEHRD, the products with its Q (ZUNMHR, called as
    /// DORMHR), ZUNMQR and ZUNMQL (with ZUNM2L, ZLARFT and ZLARFB), in the form of the double
    /// complex ones (LapackRoutines.ComplexDrivers, LapackRoutines.ComplexTriangularSolvesAndReflectorProducts, LapackRoutines.ComplexReflectors, LapackRoutines.HermitianTridiagonal);
    /// and the small-window deflation ZLAQR2 and the multishift sweep ZLAQR5 with ZLAQR1, which
    /// no file holds (ZLAQR2 follows ZLAQR3 in GenericLapackRoutines.ComplexEarlyDeflation).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZLAHQR: the single-shift complex QR algorithm on rows and columns ilo..ihi of the upper
        /// Hessenberg matrix h: the eigenvalues go to w, the Schur form T to h when wantt, and the
        /// transformations are applied to rows iloz..ihiz of z when wantz. info &gt; 0: the
        /// eigenvalues info+1..ihi converged, iterations ran out for the others.
        /// </summary>
        public static void ZLAHQR(bool wantt, bool wantz, int n, int ilo, int ihi, Array2D<Complex<A>> h, Array1D<Complex<A>> w, int iloz, int ihiz, Array2D<Complex<A>> z, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            A dat1 = div(Operations<A>.FromInt32(3), Operations<A>.FromInt32(4));
            const int kexsh = 10;
            info = 0;
            if (n == 0) return;
            if (ilo == ihi)
            {
                w[ilo - 1] = h[ilo - 1, ilo - 1];
                return;
            }
            var ops = CoreImplementations<A>.Blas;
            // Indices below are one-based: H(i, j) is h[i - 1, j - 1].

            // Clear out the trash.
            for (int j = ilo; j <= ihi - 3; j++)
            {
                h[j + 1, j - 1] = Complex<A>.Zero;
                h[j + 2, j - 1] = Complex<A>.Zero;
            }
            if (ilo <= ihi - 2) h[ihi - 1, ihi - 3] = Complex<A>.Zero;

            // Make the subdiagonal entries real.
            int jlo = wantt ? 1 : ilo;
            int jhi = wantt ? n : ihi;
            for (int i = ilo + 1; i <= ihi; i++)
            {
                if (Operations<A>.NotEqualTo(h[i - 1, i - 2].Im, zero))
                {
                    Complex<A> sc = (h[i - 1, i - 2] / Cabs1(h[i - 1, i - 2]));
                    sc = (Complex<A>.Conjugate(sc) / Complex<A>.Abs(sc));
                    h[i - 1, i - 2] = Complex<A>.Abs(h[i - 1, i - 2]);
                    ops.MultiplyInPlace(jhi - i + 1, sc, h.RowFrom(i - 1, i - 1));
                    ops.MultiplyInPlace(Math.Min(jhi, i + 1) - jlo + 1, Complex<A>.Conjugate(sc), h.ColumnFrom(jlo - 1, i - 1));
                    if (wantz) ops.MultiplyInPlace(ihiz - iloz + 1, Complex<A>.Conjugate(sc), z.ColumnFrom(iloz - 1, i - 1));
                }
            }

            int nh = ihi - ilo + 1;
            int nz = ihiz - iloz + 1;

            // Constants for the stopping criterion.
            A safmin = DLAMCH('S');
            A safmax = div(one, safmin);
            Ignore(ref safmin, ref safmax);
            A ulp = DLAMCH('P');
            A smlnum = mul(safmin, div(Operations<A>.FromInt32(nh), ulp));

            int i1 = 1, i2 = n;
            int itmax = 30 * Math.Max(10, nh);
            int kdefl = 0;
            var v = new Array1D<Complex<A>>(2);

            // The active submatrix is in rows and columns l to i; eigenvalues i+1..ihi have
            // converged.
            int ii = ihi;
            while (ii >= ilo)
            {
                int i = ii;
                int l = ilo;
                bool converged = false;
                for (int its = 0; its <= itmax; its++)
                {
                    // Look for a single small subdiagonal entry.
                    int k;
                    for (k = i; k >= l + 1; k--)
                    {
                        if (le(Cabs1(h[k - 1, k - 2]), smlnum)) break;
                        A tst = add(Cabs1(h[k - 2, k - 2]), Cabs1(h[k - 1, k - 1]));
                        if (Operations<A>.EqualTo(tst, zero))
                        {
                            if (k - 2 >= ilo) tst = add(tst, Operations<A>.Abs(h[k - 2, k - 3].Re));
                            if (k + 1 <= ihi) tst = add(tst, Operations<A>.Abs(h[k, k - 1].Re));
                        }
                        // The conservative deflation criterion of Ahues and Kressner.
                        if (le(Operations<A>.Abs(h[k - 1, k - 2].Re), mul(ulp, tst)))
                        {
                            A ab = Operations<A>.Max(Cabs1(h[k - 1, k - 2]), Cabs1(h[k - 2, k - 1]));
                            A ba = Operations<A>.Min(Cabs1(h[k - 1, k - 2]), Cabs1(h[k - 2, k - 1]));
                            A aa = Operations<A>.Max(Cabs1(h[k - 1, k - 1]), Cabs1((h[k - 2, k - 2] - h[k - 1, k - 1])));
                            A bb = Operations<A>.Min(Cabs1(h[k - 1, k - 1]), Cabs1((h[k - 2, k - 2] - h[k - 1, k - 1])));
                            A s0 = add(aa, ab);
                            if (le(mul(ba, div(ab, s0)), Operations<A>.Max(smlnum, mul(ulp, mul(bb, div(aa, s0)))))) break;
                        }
                    }
                    l = k;
                    // h(l, l-1) is negligible.
                    if (l > ilo) h[l - 1, l - 2] = Complex<A>.Zero;

                    // A block of order 1 has split off.
                    if (l >= i)
                    {
                        converged = true;
                        break;
                    }
                    kdefl++;

                    // With eigenvalues only, only the active submatrix is transformed.
                    if (!wantt)
                    {
                        i1 = l;
                        i2 = i;
                    }

                    Complex<A> t;
                    A s;
                    if (kdefl % (2 * kexsh) == 0)
                    {
                        // Exceptional shift.
                        s = mul(dat1, Operations<A>.Abs(h[i - 1, i - 2].Re));
                        t = (s + h[i - 1, i - 1]);
                    }
                    else if (kdefl % kexsh == 0)
                    {
                        // Exceptional shift.
                        s = mul(dat1, Operations<A>.Abs(h[l, l - 1].Re));
                        t = (s + h[l - 1, l - 1]);
                    }
                    else
                    {
                        // Wilkinson's shift.
                        t = h[i - 1, i - 1];
                        Complex<A> u = (Complex<A>.Sqrt(h[i - 2, i - 1]) * Complex<A>.Sqrt(h[i - 1, i - 2]));
                        s = Cabs1(u);
                        if (Operations<A>.NotEqualTo(s, zero))
                        {
                            Complex<A> x = (half * ((h[i - 2, i - 2] - t)));
                            A sx = Cabs1(x);
                            s = Operations<A>.Max(s, Cabs1(x));
                            Complex<A> xs = (x / s), us = (u / s);
                            Complex<A> y = (s * Complex<A>.Sqrt(((xs * xs) + (us * us))));
                            if (gt(sx, zero))
                            {
                                Complex<A> xsx = (x / sx);
                                if (lt(add(mul(xsx.Re, y.Re), mul(xsx.Im, y.Im)), zero)) y = (-y);
                            }
                            t = (t - (u * ((u / ((x + y))))));
                        }
                    }

                    // Look for two consecutive small subdiagonal entries.
                    int m;
                    Complex<A> h11, h22, h11s;
                    A h21;
                    for (m = i - 1; m >= l + 1; m--)
                    {
                        // The effect of starting the single-shift step at row m.
                        h11 = h[m - 1, m - 1];
                        h22 = h[m, m];
                        h11s = (h11 - t);
                        h21 = h[m, m - 1].Re;
                        s = add(Cabs1(h11s), Operations<A>.Abs(h21));
                        h11s = (h11s / s);
                        h21 = div(h21, s);
                        v[0] = h11s;
                        v[1] = h21;
                        A h10 = h[m - 1, m - 2].Re;
                        if (le(mul(Operations<A>.Abs(h10), Operations<A>.Abs(h21)), mul(ulp, mul(Cabs1(h11s), add(Cabs1(h11), Cabs1(h22)))))) break;
                    }
                    if (m == l)
                    {
                        h11 = h[l - 1, l - 1];
                        h22 = h[l, l];
                        h11s = (h11 - t);
                        h21 = h[l, l - 1].Re;
                        s = add(Cabs1(h11s), Operations<A>.Abs(h21));
                        h11s = (h11s / s);
                        h21 = div(h21, s);
                        v[0] = h11s;
                        v[1] = h21;
                    }

                    // The single-shift QR step.
                    for (k = m; k <= i - 1; k++)
                    {
                        // The first pass makes a reflector from v and creates the bulge; each
                        // later one restores column k-1 and chases the bulge down. v(2) is real
                        // before ZLARFG, so t2 = t1 v(2) is real after it.
                        if (k > m)
                        {
                            v[0] = h[k - 1, k - 2];
                            v[1] = h[k, k - 2];
                        }
                        Complex<A> alpha = v[0];
                        V(2, ref alpha, v.From(1, 1), out Complex<A> t1);
                        v[0] = alpha;
                        if (k > m)
                        {
                            h[k - 1, k - 2] = v[0];
                            h[k, k - 2] = Complex<A>.Zero;
                        }
                        Complex<A> v2 = v[1];
                        A t2 = ((t1 * v2)).Re;

                        // Apply the reflector from the left to columns k..i2.
                        for (int j = k; j <= i2; j++)
                        {
                            Complex<A> sum = ((Complex<A>.Conjugate(t1) * h[k - 1, j - 1]) + (t2 * h[k, j - 1]));
                            h[k - 1, j - 1] -= sum;
                            h[k, j - 1] -= (sum * v2);
                        }
                        // Apply it from the right to rows i1..min(k+2, i).
                        for (int j = i1; j <= Math.Min(k + 2, i); j++)
                        {
                            Complex<A> sum = ((t1 * h[j - 1, k - 1]) + (t2 * h[j - 1, k]));
                            h[j - 1, k - 1] -= sum;
                            h[j - 1, k] -= (sum * Complex<A>.Conjugate(v2));
                        }
                        if (wantz)
                        {
                            // Accumulate the transformations in z.
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                Complex<A> sum = ((t1 * z[j - 1, k - 1]) + (t2 * z[j - 1, k]));
                                z[j - 1, k - 1] -= sum;
                                z[j - 1, k] -= (sum * Complex<A>.Conjugate(v2));
                            }
                        }

                        if (k == m && m > l)
                        {
                            // The step started at row m &gt; l: scale so that h(m, m-1) stays real.
                            Complex<A> temp = (Complex<A>.One - t1);
                            temp = (temp / Complex<A>.Abs(temp));
                            h[m, m - 1] = (h[m, m - 1] * Complex<A>.Conjugate(temp));
                            if (m + 2 <= i) h[m + 1, m] = (h[m + 1, m] * temp);
                            for (int j = m; j <= i; j++)
                            {
                                if (j != m + 1)
                                {
                                    if (i2 > j) ops.MultiplyInPlace(i2 - j, temp, h.RowFrom(j - 1, j));
                                    ops.MultiplyInPlace(j - i1, Complex<A>.Conjugate(temp), h.ColumnFrom(i1 - 1, j - 1));
                                    if (wantz) ops.MultiplyInPlace(nz, Complex<A>.Conjugate(temp), z.ColumnFrom(iloz - 1, j - 1));
                                }
                            }
                        }
                    }

                    // Make h(i, i-1) real.
                    Complex<A> tmp = h[i - 1, i - 2];
                    if (Operations<A>.NotEqualTo(tmp.Im, zero))
                    {
                        A rtemp = Complex<A>.Abs(tmp);
                        h[i - 1, i - 2] = rtemp;
                        tmp = (tmp / rtemp);
                        if (i2 > i) ops.MultiplyInPlace(i2 - i, Complex<A>.Conjugate(tmp), h.RowFrom(i - 1, i));
                        ops.MultiplyInPlace(i - i1, tmp, h.ColumnFrom(i1 - 1, i - 1));
                        if (wantz) ops.MultiplyInPlace(nz, tmp, z.ColumnFrom(iloz - 1, i - 1));
                    }
                }

                if (!converged)
                {
                    // Iterations ran out.
                    info = i;
                    return;
                }

                // h(i, i-1) is negligible: one eigenvalue has converged.
                w[i - 1] = h[i - 1, i - 1];
                kdefl = 0;
                ii = l - 1;
            }
        }

        /// <summary>
        /// ZGEHRD: reduces rows and columns ilo..ihi (one-based) of the complex matrix a to upper
        /// Hessenberg form Q^H A Q, Q stored as reflectors below the subdiagonal with tau. The
        /// reduction is done column by column (ZGEHD2).
        /// </summary>
        public static void ZGEHRD(int n, int ilo, int ihi, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array1D<Complex<A>> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool lquery = lwork == -1;
            if (n < 0)
                info = -1;
            else if (ilo < 1 || ilo > Math.Max(1, n))
                info = -2;
            else if (ihi < Math.Min(ilo, n) || ihi > n)
                info = -3;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -5;
            else if (lwork < Math.Max(1, n) && !lquery)
                info = -8;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZGEHRD", -info);
                return;
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(Math.Max(1, n)));
            if (lquery) return;

            // Entries 1..ilo-1 and ihi..n-1 of tau are zero.
            for (int i = 1; i <= ilo - 1; i++)
                tau[i - 1] = Complex<A>.Zero;
            for (int i = Math.Max(1, ihi); i <= n - 1; i++)
                tau[i - 1] = Complex<A>.Zero;
            if (ihi - ilo + 1 <= 1) return;

            // ZGEHD2.
            for (int i = ilo; i <= ihi - 1; i++)
            {
                // The reflector H(i) that annihilates a(i+2:ihi, i).
                Complex<A> alpha = a[i, i - 1];
                V(ihi - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, n) - 1, i - 1), out Complex<A> taui);
                tau[i - 1] = taui;
                a[i, i - 1] = Complex<A>.One;
                // Apply H(i) to a(1:ihi, i+1:ihi) from the right and H(i)^H to a(i+1:ihi, i+1:n)
                // from the left.
                O(MatrixOperationSide.Right, ihi, ihi - i, a.ColumnFrom(i, i - 1), taui, a.From(0, i), work);
                O(MatrixOperationSide.Left, ihi - i, n - i, a.ColumnFrom(i, i - 1), Complex<A>.Conjugate(taui), a.From(i, i), work);
                a[i, i - 1] = alpha;
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(Math.Max(1, n)));
        }

		public static void Unmqr(MatrixOperationSide side, TransposeOperation transpose, int rows, int columns, int reflectors, Array2D<Complex<A>> matrix, Array1D<Complex<A>> tau, Array2D<Complex<A>> target, Array1D<Complex<A>> work, int workLength, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			info = 0;
			var blockSize = 0;
			var workSize = 0;
			// The triangular factor holds one block of reflectors, which is why the block size is
			// capped at 64 below.
			var triangularFactor = new Array2D<Complex<A>>(65, 64);
			var matrixLeadingDimension = matrix.LeadingDimension;
			var targetLeadingDimension = target.LeadingDimension;
			var left = side == MatrixOperationSide.Left;
			var noTranspose = transpose == TransposeOperation.None;
			// A work length of -1 asks only for the optimal size, which is returned in work[0]
			// without touching the matrices.
			var workQuery = workLength == -1;
			int order, workOrder;
			if (left)
			{
				order = rows;
				workOrder = columns;
			}
			else
			{
				order = columns;
				workOrder = rows;
			}
			if (!(left || side == MatrixOperationSide.Right))
				info = -1;
			else if (!(noTranspose || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (rows < 0)
				info = -3;
			else if (columns < 0)
				info = -4;
			else if (!(reflectors >= 0 && !(reflectors > order)))
				info = -5;
			else if (matrixLeadingDimension < Math.Max(1, order))
				info = -7;
			else if (targetLeadingDimension < Math.Max(1, rows))
				info = -10;
			else if (!(workLength >= Math.Max(1, workOrder) || workQuery))
				info = -12;

			if (info == 0)
			{
				// The size is capped at 64 so that a block always fits the fixed triangular
				// factor.
				blockSize = Math.Min(64, Ilaenv(1, "ZUNMQR", ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(transpose).ToString(), rows, columns, reflectors, -1));
				workSize = Math.Max(1, workOrder) * blockSize;
				// The optimal work length is reported even when the call is only a size query.
				work[0] = new Complex<A>(Operations<A>.FromInt32(workSize));
			}
			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZUNMQR", -info);
				return;
			}
			if (workQuery)
				return;
			if (rows == 0 || columns == 0 || reflectors == 0)
			{
				work[0] = new Complex<A>(one);
				return;
			}

			var minimumBlockSize = 2;
			var workLeadingDimension = workOrder;
			if (blockSize > 1 && blockSize < reflectors)
			{
				// When the supplied work cannot hold workOrder × blockSize, the block size shrinks
				// to what fits. If it drops below the minimum, the unblocked routine takes over.
				if (workLength < workOrder * blockSize)
				{
					blockSize = workLength / workLeadingDimension;
					minimumBlockSize = Math.Max(2, Ilaenv(2, "ZUNMQR", ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(transpose).ToString(), rows, columns, reflectors, -1));
				}
			}

			// Blocking gains nothing when one block would already cover every reflector.
			if (blockSize < minimumBlockSize || blockSize >= reflectors)
			{
				int unblockedInfo;
				ZUNM2R(side, transpose, rows, columns, reflectors, matrix, tau, target, work, out unblockedInfo);
			}
			else
			{
				int first, last, step;
				if (left && !noTranspose || !left && noTranspose)
				{
					first = 1;
					last = reflectors;
					step = blockSize;
				}
				else
				{
					// The backward pass starts at the 1-based start of the last, possibly partial,
					// block. With 10 reflectors and block size 4, this gives (9/4)*4 + 1 = 9, so
					// the blocks start at 9, 5 and 1.
					first = (reflectors - 1) / blockSize * blockSize + 1;
					last = 1;
					step = -blockSize;
				}
				var rowCount = 0;
				var columnCount = 0;
				var rowOffset = 0;
				var columnOffset = 0;
				if (left)
					columnCount = columns;
				else
					rowCount = rows;

				for (var index = first - 1; step > 0 ? index <= last - 1 : index >= last - 1; index += step)
				{
					// The final block may hold fewer reflectors than blockSize.
					var currentBlockSize = Math.Min(blockSize, reflectors - index);
					ZLARFT('F', 'C', order - index, currentBlockSize, matrix.From(index, index), tau.From(index), triangularFactor);
					if (left)
					{
						rowCount = rows - index;
						rowOffset = index;
					}
					else
					{
						columnCount = columns - index;
						columnOffset = index;
					}
					ZLARFB(side, transpose, 'F', 'C', rowCount, columnCount, currentBlockSize, matrix.From(index, index), triangularFactor, target.From(rowOffset, columnOffset), work.AsArray2DFrom(0, workLeadingDimension));
				}
			}
			// work served as scratch during the update, so the optimal size is written back at the
			// end.
			work[0] = new Complex<A>(Operations<A>.FromInt32(workSize));
		}

		public static void DORMHR(MatrixOperationSide side, TransposeOperation transpose, int rows, int columns, int low, int high, Array2D<Complex<A>> matrix, Array1D<Complex<A>> tau, Array2D<Complex<A>> target, Array1D<Complex<A>> work, int workLength, out int info)
		{
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
			info = 0;
			var workSize = 0;
			var matrixLeadingDimension = matrix.LeadingDimension;
			var targetLeadingDimension = target.LeadingDimension;
			// The Hessenberg reflectors act only on rows and columns low+1..high (1-based), so
			// there are high - low of them.
			var reflectorCount = high - low;
			var left = side == MatrixOperationSide.Left;
			var workQuery = workLength == -1;
			int order, workOrder;
			if (left)
			{
				order = rows;
				workOrder = columns;
			}
			else
			{
				order = columns;
				workOrder = rows;
			}
			if (!(left || side == MatrixOperationSide.Right))
				info = -1;
			else if (!(transpose == TransposeOperation.None || transpose == TransposeOperation.ConjugateTranspose))
				info = -2;
			else if (rows < 0)
				info = -3;
			else if (columns < 0)
				info = -4;
			else if (!(low >= 1 && !(low > Math.Max(1, order))))
				info = -5;
			else if (!(high >= Math.Min(low, order) && !(high > order)))
				info = -6;
			else if (matrixLeadingDimension < Math.Max(1, order))
				info = -8;
			else if (targetLeadingDimension < Math.Max(1, rows))
				info = -11;
			else if (!(workLength >= Math.Max(1, workOrder) || workQuery))
				info = -13;

			if (info == 0)
			{
				int blockSize;
				if (left)
					blockSize = Ilaenv(1, "ZUNMQR", ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(transpose).ToString(), reflectorCount, columns, reflectorCount, -1);
				else
					blockSize = Ilaenv(1, "ZUNMQR", ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(transpose).ToString(), rows, reflectorCount, reflectorCount, -1);
				workSize = Math.Max(1, workOrder) * blockSize;
				work[0] = new Complex<A>(Operations<A>.FromInt32(workSize));
			}
			if (info != 0)
			{
				CoreImplementations<A>.Blas.XERBLA("ZUNMHR", -info);
				return;
			}
			if (workQuery)
				return;
			if (rows == 0 || columns == 0 || reflectorCount == 0)
			{
				work[0] = new Complex<A>(one);
				return;
			}

			int rowCount, columnCount, rowOffset, columnOffset;
			if (left)
			{
				rowCount = reflectorCount;
				columnCount = columns;
				rowOffset = low;
				columnOffset = 0;
			}
			else
			{
				rowCount = rows;
				columnCount = reflectorCount;
				rowOffset = 0;
				columnOffset = low;
			}
			int qrInfo;
			// Reflector i is stored below the subdiagonal of column i. The block starting at row
			// low, column low - 1 (0-based) is therefore a QR-style reflector array, and the
			// target is offset so that only the affected rows or columns change.
			Unmqr(side, transpose, rowCount, columnCount, reflectorCount, matrix.From(low, low - 1), tau.From(low - 1), target.From(rowOffset, columnOffset), work, workLength, out qrInfo);
			// The reported size is restored here, because the inner call overwrote work[0].
			work[0] = new Complex<A>(Operations<A>.FromInt32(workSize));
		}

        /// <summary>
        /// ZLARFT: forms the k by k triangular factor t of the complex block reflector
        /// H = I - V T V^H from the k reflectors stored in v (by columns for storev 'C', by rows
        /// for 'R') and their scalars tau; direct 'F' gives H = H(1)...H(k) with t upper
        /// triangular, 'B' gives H = H(k)...H(1) with t lower triangular.
        /// </summary>
        public static void ZLARFT(char direct, char storev, int n, int k, Array2D<Complex<A>> v, Array1D<Complex<A>> tau, Array2D<Complex<A>> t)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            if (n == 0) return;
            var ops = CoreImplementations<A>.Blas;
            bool columnwise = storev == 'C';
            if (direct == 'F')
            {
                for (int i = 0; i < k; i++)
                {
                    if (tau[i] == Complex<A>.Zero)
                    {
                        for (int j = 0; j <= i; j++)
                            t[j, i] = Complex<A>.Zero;
                        continue;
                    }
                    Complex<A> vii = v[i, i];
                    v[i, i] = Complex<A>.One;
                    if (columnwise)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - i, i, (-tau[i]), v.From(i, 0), v.ColumnFrom(i, i), Complex<A>.Zero, t.Column(i));
                    }
                    else
                    {
                        if (i < n - 1) O(n - i - 1, v.RowFrom(i, i + 1));
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i, (-tau[i]), v.From(0, i), v.RowFrom(i, i), Complex<A>.Zero, t.Column(i));
                        if (i < n - 1) O(n - i - 1, v.RowFrom(i, i + 1));
                    }
                    v[i, i] = vii;
                    ops.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(i));
                    t[i, i] = tau[i];
                }
            }
            else
            {
                for (int i = k - 1; i >= 0; i--)
                {
                    if (tau[i] == Complex<A>.Zero)
                    {
                        for (int j = i; j < k; j++)
                            t[j, i] = Complex<A>.Zero;
                        continue;
                    }
                    if (i < k - 1)
                    {
                        if (columnwise)
                        {
                            Complex<A> vii = v[n - k + i, i];
                            v[n - k + i, i] = Complex<A>.One;
                            ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - k + i + 1, k - i - 1, (-tau[i]), v.From(0, i + 1), v.Column(i), Complex<A>.Zero, t.ColumnFrom(i + 1, i));
                            v[n - k + i, i] = vii;
                        }
                        else
                        {
                            Complex<A> vii = v[i, n - k + i];
                            v[i, n - k + i] = Complex<A>.One;
                            O(n - k + i, v.Row(i));
                            ops.MultiplyAndAddInPlace(TransposeOperation.None, k - i - 1, n - k + i + 1, (-tau[i]), v.From(i + 1, 0), v.Row(i), Complex<A>.Zero, t.ColumnFrom(i + 1, i));
                            O(n - k + i, v.Row(i));
                            v[i, n - k + i] = vii;
                        }
                        ops.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, k - i - 1, t.From(i + 1, i + 1), t.ColumnFrom(i + 1, i));
                    }
                    t[i, i] = tau[i];
                }
            }
        }

        /// <summary>
        /// ZLARFB: applies the block reflector H = I - V T V^H or its conjugate transpose (trans)
        /// from the left or the right (side) to the m by n matrix c, for reflectors applied
        /// forward (direct 'F', T upper triangular) or backward ('B', T lower triangular) and
        /// stored by columns (storev 'C') or by rows ('R'). work holds at least n (left) or m
        /// (right) rows of k columns.
        /// </summary>
        public static void ZLARFB(MatrixOperationSide side, TransposeOperation trans, char direct, char storev, int m, int n, int k, Array2D<Complex<A>> v, Array2D<Complex<A>> t, Array2D<Complex<A>> c, Array2D<Complex<A>> work)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            if (m <= 0 || n <= 0) return;
            var ops = CoreImplementations<A>.Blas;
            TransposeOperation transt = trans == TransposeOperation.None ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            bool columnwise = storev == 'C';
            bool forward = direct == 'F';
            bool left = side == MatrixOperationSide.Left;
            Complex<A> one = Complex<A>.One;
            // order is the order of H; the k rows (left) or columns (right) of c that meet the
            // unit triangular block V2 of v come first when forward and last when backward.
            int order = left ? m : n;
            int rest = order - k;
            int blockStart = forward ? 0 : rest;
            int restStart = forward ? k : 0;
            int width = left ? n : m;
            // V2 is unit lower triangular (columns, forward; rows, backward) or unit upper
            // triangular (columns, backward; rows, forward).
            MatrixTriangle v2Triangle = columnwise == forward ? MatrixTriangle.Lower : MatrixTriangle.Upper;
            Array2D<Complex<A>> v2 = columnwise ? v.From(blockStart, 0) : v.From(0, blockStart);
            Array2D<Complex<A>> v1 = columnwise ? v.From(restStart, 0) : v.From(0, restStart);
            TransposeOperation vOp = columnwise ? TransposeOperation.None : TransposeOperation.ConjugateTranspose;
            TransposeOperation vOpH = columnwise ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            MatrixTriangle tTriangle = forward ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            if (left)
            {
                // W := C^H * V (n by k).
                for (int j = 0; j < k; j++)
                {
                    ops.Copy(n, c.Row(blockStart + j), work.Column(j));
                    O(n, work.Column(j));
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOp, MatrixDiagonal.UnitDiagonal, n, k, one, v2, work);
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, vOp, n, k, rest, one, c.From(restStart, 0), v1, one, work);
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, tTriangle, transt, MatrixDiagonal.NonUnitDiagonal, n, k, one, t, work);
                // C := C - V * W^H.
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(vOp, TransposeOperation.ConjugateTranspose, rest, n, k, (-one), v1, work, one, c.From(restStart, 0));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOpH, MatrixDiagonal.UnitDiagonal, n, k, one, v2, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < width; i++)
                        c[blockStart + j, i] = (c[blockStart + j, i] - Complex<A>.Conjugate(work[i, j]));
            }
            else
            {
                // W := C * V (m by k).
                for (int j = 0; j < k; j++)
                    ops.Copy(m, c.Column(blockStart + j), work.Column(j));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOp, MatrixDiagonal.UnitDiagonal, m, k, one, v2, work);
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, vOp, m, k, rest, one, c.From(0, restStart), v1, one, work);
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, tTriangle, trans, MatrixDiagonal.NonUnitDiagonal, m, k, one, t, work);
                // C := C - W * V^H.
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, vOpH, m, rest, k, (-one), work, v1, one, c.From(0, restStart));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOpH, MatrixDiagonal.UnitDiagonal, m, k, one, v2, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < width; i++)
                        c[i, blockStart + j] = (c[i, blockStart + j] - work[i, j]);
            }
        }

        /// <summary>
        /// ZUNM2L: overwrites c by Q c, Q^H c, c Q or c Q^H, where Q = H(k) ... H(2) H(1) is the
        /// product of the k reflectors of a QL factorization (ZGEQLF), stored in the last rows of
        /// the columns of a. Unblocked; work holds n (side Left) or m (Right) entries.
        /// </summary>
        public static void ZUNM2L(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array2D<Complex<A>> c, Array1D<Complex<A>> work, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            int nq = left ? m : n;
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNM2L", -info);
                return;
            }
            if (m == 0 || n == 0 || k == 0) return;

            int i1, i2, i3;
            if (left && notran || !left && !notran)
            {
                i1 = 1;
                i2 = k;
                i3 = 1;
            }
            else
            {
                i1 = k;
                i2 = 1;
                i3 = -1;
            }
            int mi = m, ni = n;
            for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
            {
                // H(i) or H(i)^H is applied to c(1:m-k+i, 1:n) or c(1:m, 1:n-k+i).
                if (left)
                    mi = m - k + i;
                else
                    ni = n - k + i;
                Complex<A> taui = notran ? tau[i - 1] : Complex<A>.Conjugate(tau[i - 1]);
                Complex<A> aii = a[nq - k + i - 1, i - 1];
                a[nq - k + i - 1, i - 1] = Complex<A>.One;
                O(side, mi, ni, a.Column(i - 1), taui, c, work);
                a[nq - k + i - 1, i - 1] = aii;
            }
        }

        /// <summary>
        /// ZUNMQL: ZUNM2L blocked: the reflectors are applied nb at a time as block reflectors
        /// (ZLARFT and ZLARFB, backward and columnwise). lwork -1 only returns the optimal
        /// workspace size in work[0].
        /// </summary>
        public static void ZUNMQL(MatrixOperationSide side, TransposeOperation trans, int m, int n, int k, Array2D<Complex<A>> a, Array1D<Complex<A>> tau, Array2D<Complex<A>> c, Array1D<Complex<A>> work, int lwork, out int info)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), half = Operations<A>.Divide(Operations<A>.One, Operations<A>.FromInt32(2));
            const int nbmax = 64;
            info = 0;
            bool left = side == MatrixOperationSide.Left;
            bool notran = trans == TransposeOperation.None;
            bool lquery = lwork == -1;
            int nq = left ? m : n;
            int nw = left ? Math.Max(1, n) : Math.Max(1, m);
            if (!left && side != MatrixOperationSide.Right)
                info = -1;
            else if (!notran && trans != TransposeOperation.ConjugateTranspose)
                info = -2;
            else if (m < 0)
                info = -3;
            else if (n < 0)
                info = -4;
            else if (k < 0 || k > nq)
                info = -5;
            else if (a.LeadingDimension < Math.Max(1, nq))
                info = -7;
            else if (c.LeadingDimension < Math.Max(1, m))
                info = -10;
            else if (lwork < nw && !lquery)
                info = -12;

            int nb = 1, lwkopt = 1;
            string opts = ManagedLapack.ToLapackChar(side).ToString() + ManagedLapack.ToLapackChar(trans).ToString();
            if (info == 0)
            {
                if (m == 0 || n == 0)
                    lwkopt = 1;
                else
                {
                    nb = Math.Min(nbmax, Ilaenv(1, "ZUNMQL", opts, m, n, k, -1));
                    lwkopt = nw * nb;
                }
                work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
            }
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZUNMQL", -info);
                return;
            }
            if (lquery) return;
            if (m == 0 || n == 0) return;

            int nbmin = 2;
            int ldwork = nw;
            if (nb > 1 && nb < k)
            {
                if (lwork < lwkopt)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, Ilaenv(2, "ZUNMQL", opts, m, n, k, -1));
                }
            }

            if (nb < nbmin || nb >= k)
            {
                ZUNM2L(side, trans, m, n, k, a, tau, c, work, out int iinfo);
            }
            else
            {
                var t = new Array2D<Complex<A>>(nbmax, nbmax);
                int i1, i2, i3;
                if (left && notran || !left && !notran)
                {
                    i1 = 1;
                    i2 = k;
                    i3 = nb;
                }
                else
                {
                    i1 = ((k - 1) / nb) * nb + 1;
                    i2 = 1;
                    i3 = -nb;
                }
                int mi = m, ni = n;
                for (int i = i1; i3 > 0 ? i <= i2 : i >= i2; i += i3)
                {
                    int ib = Math.Min(nb, k - i + 1);
                    // The triangular factor of the block reflector H = H(i+ib-1) ... H(i+1) H(i).
                    ZLARFT('B', 'C', nq - k + i + ib - 1, ib, a.From(0, i - 1), tau.From(i - 1), t);
                    // H or H^H is applied to c(1:m-k+i+ib-1, 1:n) or c(1:m, 1:n-k+i+ib-1).
                    if (left)
                        mi = m - k + i + ib - 1;
                    else
                        ni = n - k + i + ib - 1;
                    ZLARFB(side, trans, 'B', 'C', mi, ni, ib, a.From(0, i - 1), t, c, work.AsArray2DFrom(0, ldwork));
                }
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(lwkopt));
        }

        /// <summary>
        /// ZLAQR2: the aggressive early deflation of ZLAQR3 (GenericLapackRoutines.ComplexEarlyDeflation) for the small windows of
        /// ZLAQR4: the same steps, with the window always reduced to Schur form by the single
        /// shift QR (ZLAHQR) rather than by ZLAQR4.
        /// </summary>
        public static void ZLAQR2(bool computeSchur, bool computeVectors, int n, int top, int bottom, int windowSize, Array2D<Complex<A>> h, int iloz, int ihiz,
Array2D<Complex<A>> z, out int shiftCount, out int deflatedCount, Array1D<Complex<A>> shifts, Array2D<Complex<A>> v, int nh, Array2D<Complex<A>> t,
int nv, Array2D<Complex<A>> wv, Array1D<Complex<A>> work, int lwork) {
            shiftCount = 0;
            deflatedCount = 0;
            Complex<A> alpha = Complex<A>.Zero;
            Complex<A> s = Complex<A>.Zero;
            Complex<A> tau = Complex<A>.Zero;
            A foo = Operations<A>.Zero;
            A safeMax = Operations<A>.Zero;
            A safeMin = Operations<A>.Zero;
            A smallNum = Operations<A>.Zero;
            A ulp = Operations<A>.Zero;
            int index = 0;
            int ifst = 0;
            int ilst = 0;
            int info = 0;
            int infoQR = 0;
            int j = 0;
            int jw = 0;
            int kcol = 0;
            int kln = 0;
            int knt = 0;
            int krow = 0;
            int kwtop = 0;
            int ltop = 0;
            int lwk1 = 0;
            int lwk2 = 0;
            int optimalWork = 0;
            int ldh = h.LeadingDimension;
            int ldv = v.LeadingDimension;
            int ldt = t.LeadingDimension;
            if (abo == null) abo = Cabs1;
            System.Func<Complex<A>, A> cabs1 = abo;
            // Workspace needed: the Hessenberg reduction or the apply of its reflectors (each plus
            // jw), or the QR of the window, whichever is largest.
            jw = System.Math.Min(windowSize, bottom - top + 1);
            if (jw <= 2) {
                optimalWork = 1;
            } else {
                ZGEHRD(jw, 1, jw - 1, t, work, work, -1, out info);
                lwk1 = Operations<A>.ToInt32(work[0].Re);
                DORMHR(MatrixOperationSide.Right, TransposeOperation.None, jw, jw, 1, jw - 1, t, work, v, work, -1, out info);
                lwk2 = Operations<A>.ToInt32(work[0].Re);
                optimalWork = jw + System.Math.Max(lwk1, lwk2);
            }
            if (lwork == -1) {
                work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
                return;
            }
            shiftCount = 0;
            deflatedCount = 0;
            work[0] = Complex<A>.One;
            if (top > bottom) return;
            if (windowSize < 1) return;
            safeMin = DLAMCH('S');
            safeMax = Operations<A>.Divide(Operations<A>.One, safeMin);
            Ignore(ref safeMin, ref safeMax);
            ulp = DLAMCH('P');
            // Any value smaller than smallNum is treated as negligible, even when ulp times the
            // entry underflows.
            smallNum = Operations<A>.Multiply(safeMin, Operations<A>.Divide(Operations<A>.FromInt32(n), ulp));
            jw = System.Math.Min(windowSize, bottom - top + 1);
            kwtop = bottom - jw;
            // s is the spike, the single subdiagonal entry that ties the window to the rest of the
            // matrix; it is zero when the window begins at top.
            if (kwtop + 1 == top) {
                s = Complex<A>.Zero;
            } else {
                s = h[kwtop, kwtop - 1];
            }
            // A 1-by-1 window deflates exactly when its spike is negligible.
            if (bottom == kwtop + 1) {
                shifts[kwtop] = h[kwtop, kwtop];
                shiftCount = 1;
                deflatedCount = 0;
                if (Operations<A>.LessThanOrEqual(cabs1(s), Operations<A>.Max(smallNum, Operations<A>.Multiply(ulp,
cabs1(h[kwtop, kwtop]))))) {
                    shiftCount = 0;
                    deflatedCount = 1;
                    if (kwtop + 1 > top) {
                        h[kwtop, kwtop - 1] = Complex<A>.Zero;
                    }
                }
                work[0] = Complex<A>.One;
                return;
            }
            // The window is copied into t with its subdiagonal and reduced to Schur form. v
            // collects the Schur vectors, starting from the identity.
            O(MatrixTriangle.Upper, jw, jw, h.From(kwtop, kwtop), t);
            CoreImplementations<A>.Blas.Copy(jw - 1, h.VectorFrom(kwtop + 1, kwtop, ldh + 1), t.VectorFrom(1, 0, ldt + 1));
            O(MatrixTriangle.Both, jw, jw, Complex<A>.Zero, Complex<A>.One, v);
            ZLAHQR(true, true, jw, 1, jw, t, shifts.From(kwtop), 1, jw, v, out infoQR);
            shiftCount = jw;
            // Working from the bottom of t, an eigenvalue deflates if its spike entry s*v[0,k] is
            // negligible. Otherwise it is moved by a swap to the top of the undeflated group at
            // ilst. Rows below infoQR did not converge and are not tested.
            ilst = infoQR + 1;
            for (knt = infoQR + 1; knt <= jw; knt++) {
                foo = cabs1(t[shiftCount - 1, shiftCount - 1]);
                if (Operations<A>.EqualTo(foo, Operations<A>.Zero)) {
                    foo = cabs1(s);
                }
                if (Operations<A>.LessThanOrEqual(Operations<A>.Multiply(cabs1(s), cabs1(v[0, shiftCount - 1])),
Operations<A>.Max(smallNum, Operations<A>.Multiply(ulp, foo)))) {
                    shiftCount = shiftCount - 1;
                } else {
                    ifst = shiftCount - 1;
                    O('V', jw, t, v, ifst + 1, ilst, out info);
                    ilst = ilst + 1;
                }
            }
            // With every eigenvalue deflated, the spike is dropped and H needs no Hessenberg
            // repair.
            if (shiftCount == 0) s = Complex<A>.Zero;
            if (shiftCount < jw) {
                // The undeflated eigenvalues are sorted by decreasing size, so the largest ones
                // are taken first as shifts.
                for (index = infoQR; index < shiftCount; index++) {
                    ifst = index;
                    for (j = index + 1; j < shiftCount; j++) {
                        if (Operations<A>.GreaterThan(cabs1(t[j, j]), cabs1(t[ifst, ifst]))) {
                            ifst = j;
                        }
                    }
                    ilst = index + 1;
                    if (ifst + 1 != ilst) {
                        O('V', jw, t, v, ifst + 1, ilst, out info);
                    }
                }
            }
            for (index = infoQR; index < jw; index++) {
                shifts[kwtop + index] = t[index, index];
            }
            // Write back only when something deflated or the spike is zero; otherwise h is left
            // untouched.
            if (shiftCount < jw || s == Complex<A>.Zero) {
                // A Householder reflector made from the conjugated spike vector zeroes all but its
                // first entry. t is then reduced to Hessenberg form again so the window is again
                // Hessenberg.
                if (shiftCount > 1 && s != Complex<A>.Zero) {
                    CoreImplementations<A>.Blas.Copy(shiftCount, v.VectorFrom(0, 0, ldv), (ArraySlice<Complex<A>>)work);
                    for (index = 0; index < shiftCount; index++) {
                        work[index] = Complex<A>.Conjugate(work[index]);
                    }
                    alpha = work[0];
                    V(shiftCount, ref alpha, (ArraySlice<Complex<A>>)work.From(1), out tau);
                    work[0] = Complex<A>.One;
                    O(MatrixTriangle.Lower, jw - 2, jw - 2, Complex<A>.Zero, Complex<A>.Zero, t.From(2, 0));
                    O(MatrixOperationSide.Left, shiftCount, jw, (ArraySlice<Complex<A>>)work, Complex<A>.Conjugate(tau), t, work.From(jw));
                    O(MatrixOperationSide.Right, shiftCount, shiftCount, (ArraySlice<Complex<A>>)work, tau, t, work.From(jw));
                    O(MatrixOperationSide.Right, jw, shiftCount, (ArraySlice<Complex<A>>)work, tau, v, work.From(jw));
                    ZGEHRD(jw, 1, shiftCount, t, work, work.From(jw), lwork - jw, out info);
                }
                if (kwtop + 1 > 1) {
                    // The new subdiagonal entry at the window edge is the spike rotated by the
                    // first entry of v.
                    h[kwtop, kwtop - 1] = Complex<A>.ConjugateMultiply(v[0, 0], s);
                }
                O(MatrixTriangle.Upper, jw, jw, t, h.From(kwtop, kwtop));
                CoreImplementations<A>.Blas.Copy(jw - 1, t.VectorFrom(1, 0, ldt + 1), h.VectorFrom(kwtop + 1, kwtop, ldh + 1));
                if (shiftCount > 1 && s != Complex<A>.Zero) {
                    DORMHR(MatrixOperationSide.Right, TransposeOperation.None, jw, shiftCount, 1, shiftCount, t, work, v, work.From(jw), lwork - jw, out info);
                }
                if (computeSchur) {
                    ltop = 1;
                } else {
                    ltop = top;
                }
                // v is applied from the right to the rows above the window in blocks of nv rows,
                // using wv as the product buffer. With computeSchur these rows begin at the top of
                // the matrix.
                for (krow = ltop - 1; nv > 0 ? krow <= kwtop - 1 : krow >= kwtop - 1; krow += nv) {
                    kln = System.Math.Min(nv, kwtop - krow);
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw,
Complex<A>.One, h.From(krow, kwtop), v, Complex<A>.Zero, wv);
                    O(MatrixTriangle.Both, kln, jw, wv, h.From(krow, kwtop));
                }
                if (computeSchur) {
                    // With computeSchur, the conjugate transpose of v is applied to the columns
                    // right of the window in blocks of nh; t now serves as scratch.
                    for (kcol = bottom; nh > 0 ? kcol <= n - 1 : kcol >= n - 1; kcol += nh) {
                        kln = System.Math.Min(nh, n - kcol);
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose,
TransposeOperation.None, jw, kln, jw, Complex<A>.One, v, h.From(kwtop, kcol), Complex<A>.Zero, t);
                        O(MatrixTriangle.Both, jw, kln, t, h.From(kwtop, kcol));
                    }
                }
                if (computeVectors) {
                    for (krow = iloz - 1; nv > 0 ? krow <= ihiz - 1 : krow >= ihiz - 1; krow += nv) {
                        kln = System.Math.Min(nv, ihiz - krow);
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw,
Complex<A>.One, z.From(krow, kwtop), v, Complex<A>.Zero, wv);
                        O(MatrixTriangle.Both, kln, jw, wv, z.From(krow, kwtop));
                    }
                }
            }
            // infoQR counts window eigenvalues the QR did not converge on; they are left out of
            // the returned shift count.
            deflatedCount = jw - shiftCount;
            shiftCount = shiftCount - infoQR;
            work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
        }

        /// <summary>
        /// ZLAQR1: a multiple of the first column of (H - s1 I)(H - s2 I) for the leading 2 by 2
        /// or 3 by 3 block of h (n = 2 or 3), scaled to avoid overflow; the start of a bulge.
        /// </summary>
        public static void ZLAQR1(int n, Array2D<Complex<A>> h, Complex<A> s1, Complex<A> s2, ArraySlice<Complex<A>> v)
        {
            Func<Complex<A>, A> cabs1 = Cabs1;
            if (n == 2)
            {
                A s = Operations<A>.Add(cabs1(h[0, 0] - s2), cabs1(h[1, 0]));
                if (Operations<A>.IsZero(s))
                {
                    v[0] = Complex<A>.Zero;
                    v[1] = Complex<A>.Zero;
                }
                else
                {
                    Complex<A> h21s = h[1, 0] / s;
                    v[0] = h21s * h[0, 1] + (h[0, 0] - s1) * ((h[0, 0] - s2) / s);
                    v[1] = h21s * (h[0, 0] + h[1, 1] - s1 - s2);
                }
            }
            else
            {
                A s = Operations<A>.Add(Operations<A>.Add(cabs1(h[0, 0] - s2), cabs1(h[1, 0])), cabs1(h[2, 0]));
                if (Operations<A>.IsZero(s))
                {
                    v[0] = Complex<A>.Zero;
                    v[1] = Complex<A>.Zero;
                    v[2] = Complex<A>.Zero;
                }
                else
                {
                    Complex<A> h21s = h[1, 0] / s;
                    Complex<A> h31s = h[2, 0] / s;
                    v[0] = (h[0, 0] - s1) * ((h[0, 0] - s2) / s) + h[0, 1] * h21s + h[0, 2] * h31s;
                    v[1] = h21s * (h[0, 0] + h[1, 1] - s1 - s2) + h[1, 2] * h31s;
                    v[2] = h31s * (h[0, 0] + h[2, 2] - s1 - s2) + h21s * h[2, 1];
                }
            }
        }

        /// <summary>
        /// ZLAQR5: one multishift QR sweep over rows and columns ktop..kbot (one-based) of the
        /// Hessenberg matrix h with the nshfts shifts s, as a chain of 3 by 3 bulges (a 2 by 2 one
        /// at the bottom when needed) chased down the diagonal. With wantt the full Schur form is
        /// updated, with wantz the rows iloz..ihiz of z. kacc22 1 or 2 accumulates the reflections
        /// of each chain in u (kdu by kdu, kdu = 3 nshfts - 3) and applies them to the rest of h
        /// and to z by matrix products in blocks of nh columns (wh) and nv rows (wv); the products
        /// are taken with all of u also where kacc22 2 allows its 2 by 2 block structure. v (3 by
        /// nshfts/2) holds the reflectors.
        /// </summary>
        public static void ZLAQR5(bool wantt, bool wantz, int kacc22, int n, int ktop, int kbot, int nshfts, Array1D<Complex<A>> s,
            Array2D<Complex<A>> h, int iloz, int ihiz, Array2D<Complex<A>> z, Array2D<Complex<A>> v, Array2D<Complex<A>> u,
            int nv, Array2D<Complex<A>> wv, int nh, Array2D<Complex<A>> wh)
        {
            var blas = CoreImplementations<A>.Blas;
            Func<Complex<A>, A> cabs1 = Cabs1;
            Func<A, A, A> add = Operations<A>.Add, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan;
            Func<Complex<A>, Complex<A>> conj = Complex<A>.Conjugate;
            Complex<A> zero = Complex<A>.Zero, one = Complex<A>.One;

            // If there are no shifts, or the active block is a single row, there is nothing to do.
            if (nshfts < 2) return;
            if (ktop >= kbot) return;
            // The shifts come in pairs; an odd last one is dropped.
            int ns = nshfts - nshfts % 2;

            // Machine constants for the deflation check.
            A safmin = DLAMCH('S');
            A safmax = div(Operations<A>.One, safmin);
            Ignore(ref safmin, ref safmax);
            A ulp = DLAMCH('P');
            A smlnum = mul(safmin, div(Operations<A>.FromInt32(n), ulp));

            bool accum = kacc22 == 1 || kacc22 == 2;

            // Clear the trash below the subdiagonal at the top.
            if (ktop + 2 <= kbot) h[ktop + 1, ktop - 1] = zero;

            // nbmps bulges, each chain moved kdu columns at a time.
            int nbmps = ns / 2;
            int kdu = 6 * nbmps - 3;
            var vt = new Array1D<Complex<A>>(3);
            Complex<A> refsum, tau;

            for (int incol = 3 * (1 - nbmps) + ktop - 1; incol <= kbot - 2; incol += 3 * nbmps - 2)
            {
                int ndcol = incol + kdu;
                if (accum) O(MatrixTriangle.Both, kdu, kdu, zero, one, u);

                // Near-the-diagonal bulge chase: krcol is the column where the top bulge starts.
                int krcolEnd = Math.Min(incol + 3 * nbmps - 3, kbot - 2);
                for (int krcol = incol; krcol <= krcolEnd; krcol++)
                {
                    // Bulges mtop..mbot are active; bmp22 marks a 2 by 2 bulge at the bottom.
                    int mtop = Math.Max(1, ((ktop - 1) - krcol + 2) / 3 + 1);
                    int mbot = Math.Min(nbmps, (kbot - krcol) / 3);
                    int m22 = mbot + 1;
                    bool bmp22 = mbot < nbmps && krcol + 3 * (m22 - 1) == kbot - 2;

                    // Generate the reflections that chase the 3 by 3 bulges one column down, or
                    // that start them at the top.
                    for (int m = mtop; m <= mbot; m++)
                    {
                        int k = krcol + 3 * (m - 1);
                        if (k == ktop - 1)
                        {
                            ZLAQR1(3, h.From(ktop - 1, ktop - 1), s[2 * m - 2], s[2 * m - 1], v.Column(m - 1));
                            Complex<A> alpha = v[0, m - 1];
                            V(3, ref alpha, v.ColumnFrom(1, m - 1), out tau);
                            v[0, m - 1] = tau;
                        }
                        else
                        {
                            Complex<A> beta = h[k, k - 1];
                            v[1, m - 1] = h[k + 1, k - 1];
                            v[2, m - 1] = h[k + 2, k - 1];
                            V(3, ref beta, v.ColumnFrom(1, m - 1), out tau);
                            v[0, m - 1] = tau;

                            // A bulge may collapse: if the new row below it is zero, a fresh
                            // reflector from the shifts is tried and kept when it leaves a
                            // negligible fill-in.
                            if (h[k + 2, k - 1] != zero || h[k + 2, k] != zero || h[k + 2, k + 1] == zero)
                            {
                                h[k, k - 1] = beta;
                                h[k + 1, k - 1] = zero;
                                h[k + 2, k - 1] = zero;
                            }
                            else
                            {
                                ZLAQR1(3, h.From(k, k), s[2 * m - 2], s[2 * m - 1], vt);
                                Complex<A> alpha = vt[0];
                                V(3, ref alpha, vt.From(1), out tau);
                                vt[0] = tau;
                                refsum = conj(vt[0]) * (h[k, k - 1] + conj(vt[1]) * h[k + 1, k - 1]);
                                if (gt(add(cabs1(h[k + 1, k - 1] - refsum * vt[1]), cabs1(refsum * vt[2])),
                                    mul(ulp, add(add(cabs1(h[k - 1, k - 1]), cabs1(h[k, k])), cabs1(h[k + 1, k + 1])))))
                                {
                                    // The new reflector does not work: keep the old one.
                                    h[k, k - 1] = beta;
                                    h[k + 1, k - 1] = zero;
                                    h[k + 2, k - 1] = zero;
                                }
                                else
                                {
                                    // It does: use it and drop the negligible fill-in.
                                    h[k, k - 1] = h[k, k - 1] - refsum;
                                    h[k + 1, k - 1] = zero;
                                    h[k + 2, k - 1] = zero;
                                    v[0, m - 1] = vt[0];
                                    v[1, m - 1] = vt[1];
                                    v[2, m - 1] = vt[2];
                                }
                            }
                        }
                    }

                    // The 2 by 2 bulge at the bottom.
                    int k22 = krcol + 3 * (m22 - 1);
                    if (bmp22)
                    {
                        if (k22 == ktop - 1)
                        {
                            ZLAQR1(2, h.From(k22, k22), s[2 * m22 - 2], s[2 * m22 - 1], v.Column(m22 - 1));
                            Complex<A> beta = v[0, m22 - 1];
                            V(2, ref beta, v.ColumnFrom(1, m22 - 1), out tau);
                            v[0, m22 - 1] = tau;
                        }
                        else
                        {
                            Complex<A> beta = h[k22, k22 - 1];
                            v[1, m22 - 1] = h[k22 + 1, k22 - 1];
                            V(2, ref beta, v.ColumnFrom(1, m22 - 1), out tau);
                            v[0, m22 - 1] = tau;
                            h[k22, k22 - 1] = beta;
                            h[k22 + 1, k22 - 1] = zero;
                        }
                    }

                    // Apply the reflections to h from the left.
                    int jbot = accum ? Math.Min(ndcol, kbot) : (wantt ? n : kbot);
                    for (int j = Math.Max(ktop, krcol); j <= jbot; j++)
                    {
                        int mend = Math.Min(mbot, (j - krcol + 2) / 3);
                        for (int m = mtop; m <= mend; m++)
                        {
                            int k = krcol + 3 * (m - 1);
                            refsum = conj(v[0, m - 1]) * (h[k, j - 1] + conj(v[1, m - 1]) * h[k + 1, j - 1] + conj(v[2, m - 1]) * h[k + 2, j - 1]);
                            h[k, j - 1] = h[k, j - 1] - refsum;
                            h[k + 1, j - 1] = h[k + 1, j - 1] - refsum * v[1, m - 1];
                            h[k + 2, j - 1] = h[k + 2, j - 1] - refsum * v[2, m - 1];
                        }
                    }
                    if (bmp22)
                    {
                        for (int j = Math.Max(k22 + 1, ktop); j <= jbot; j++)
                        {
                            refsum = conj(v[0, m22 - 1]) * (h[k22, j - 1] + conj(v[1, m22 - 1]) * h[k22 + 1, j - 1]);
                            h[k22, j - 1] = h[k22, j - 1] - refsum;
                            h[k22 + 1, j - 1] = h[k22 + 1, j - 1] - refsum * v[1, m22 - 1];
                        }
                    }

                    // Apply them from the right, to h and to u (when accumulated) or z.
                    int jtop = accum ? Math.Max(ktop, incol) : (wantt ? 1 : ktop);
                    for (int m = mtop; m <= mbot; m++)
                    {
                        if (v[0, m - 1] == zero) continue;
                        int k = krcol + 3 * (m - 1);
                        for (int j = jtop; j <= Math.Min(kbot, k + 3); j++)
                        {
                            refsum = v[0, m - 1] * (h[j - 1, k] + v[1, m - 1] * h[j - 1, k + 1] + v[2, m - 1] * h[j - 1, k + 2]);
                            h[j - 1, k] = h[j - 1, k] - refsum;
                            h[j - 1, k + 1] = h[j - 1, k + 1] - refsum * conj(v[1, m - 1]);
                            h[j - 1, k + 2] = h[j - 1, k + 2] - refsum * conj(v[2, m - 1]);
                        }
                        if (accum)
                        {
                            int kms = k - incol;
                            for (int j = Math.Max(1, ktop - incol); j <= kdu; j++)
                            {
                                refsum = v[0, m - 1] * (u[j - 1, kms] + v[1, m - 1] * u[j - 1, kms + 1] + v[2, m - 1] * u[j - 1, kms + 2]);
                                u[j - 1, kms] = u[j - 1, kms] - refsum;
                                u[j - 1, kms + 1] = u[j - 1, kms + 1] - refsum * conj(v[1, m - 1]);
                                u[j - 1, kms + 2] = u[j - 1, kms + 2] - refsum * conj(v[2, m - 1]);
                            }
                        }
                        else if (wantz)
                        {
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                refsum = v[0, m - 1] * (z[j - 1, k] + v[1, m - 1] * z[j - 1, k + 1] + v[2, m - 1] * z[j - 1, k + 2]);
                                z[j - 1, k] = z[j - 1, k] - refsum;
                                z[j - 1, k + 1] = z[j - 1, k + 1] - refsum * conj(v[1, m - 1]);
                                z[j - 1, k + 2] = z[j - 1, k + 2] - refsum * conj(v[2, m - 1]);
                            }
                        }
                    }
                    if (bmp22 && v[0, m22 - 1] != zero)
                    {
                        for (int j = jtop; j <= Math.Min(kbot, k22 + 3); j++)
                        {
                            refsum = v[0, m22 - 1] * (h[j - 1, k22] + v[1, m22 - 1] * h[j - 1, k22 + 1]);
                            h[j - 1, k22] = h[j - 1, k22] - refsum;
                            h[j - 1, k22 + 1] = h[j - 1, k22 + 1] - refsum * conj(v[1, m22 - 1]);
                        }
                        if (accum)
                        {
                            int kms = k22 - incol;
                            for (int j = Math.Max(1, ktop - incol); j <= kdu; j++)
                            {
                                refsum = v[0, m22 - 1] * (u[j - 1, kms] + v[1, m22 - 1] * u[j - 1, kms + 1]);
                                u[j - 1, kms] = u[j - 1, kms] - refsum;
                                u[j - 1, kms + 1] = u[j - 1, kms + 1] - refsum * conj(v[1, m22 - 1]);
                            }
                        }
                        else if (wantz)
                        {
                            for (int j = iloz; j <= ihiz; j++)
                            {
                                refsum = v[0, m22 - 1] * (z[j - 1, k22] + v[1, m22 - 1] * z[j - 1, k22 + 1]);
                                z[j - 1, k22] = z[j - 1, k22] - refsum;
                                z[j - 1, k22 + 1] = z[j - 1, k22 + 1] - refsum * conj(v[1, m22 - 1]);
                            }
                        }
                    }

                    // Vigilant deflation check: a subdiagonal entry is set to zero when it is small
                    // next to its neighbours on the diagonal and by the Ahues-Tisseur criterion.
                    int mstart = mtop;
                    if (krcol + 3 * (mstart - 1) < ktop) mstart++;
                    int mstop = mbot;
                    if (bmp22) mstop++;
                    if (krcol == kbot - 2) mstop++;
                    for (int m = mstart; m <= mstop; m++)
                    {
                        int k = Math.Min(kbot - 1, krcol + 3 * (m - 1));
                        if (h[k, k - 1] == zero) continue;
                        A tst1 = add(cabs1(h[k - 1, k - 1]), cabs1(h[k, k]));
                        if (Operations<A>.IsZero(tst1))
                        {
                            if (k >= ktop + 1) tst1 = add(tst1, cabs1(h[k - 1, k - 2]));
                            if (k >= ktop + 2) tst1 = add(tst1, cabs1(h[k - 1, k - 3]));
                            if (k >= ktop + 3) tst1 = add(tst1, cabs1(h[k - 1, k - 4]));
                            if (k <= kbot - 2) tst1 = add(tst1, cabs1(h[k + 1, k]));
                            if (k <= kbot - 3) tst1 = add(tst1, cabs1(h[k + 2, k]));
                            if (k <= kbot - 4) tst1 = add(tst1, cabs1(h[k + 3, k]));
                        }
                        if (le(cabs1(h[k, k - 1]), Operations<A>.Max(smlnum, mul(ulp, tst1))))
                        {
                            A h12 = Operations<A>.Max(cabs1(h[k, k - 1]), cabs1(h[k - 1, k]));
                            A h21 = Operations<A>.Min(cabs1(h[k, k - 1]), cabs1(h[k - 1, k]));
                            A h11 = Operations<A>.Max(cabs1(h[k, k]), cabs1(h[k - 1, k - 1] - h[k, k]));
                            A h22 = Operations<A>.Min(cabs1(h[k, k]), cabs1(h[k - 1, k - 1] - h[k, k]));
                            A scl = add(h11, h12);
                            A tst2 = mul(h22, div(h11, scl));
                            if (Operations<A>.IsZero(tst2) || le(mul(h21, div(h12, scl)), Operations<A>.Max(smlnum, mul(ulp, tst2))))
                                h[k, k - 1] = zero;
                        }
                    }

                    // Fill in the last row of each bulge.
                    int mfill = Math.Min(nbmps, (kbot - krcol - 1) / 3);
                    for (int m = mtop; m <= mfill; m++)
                    {
                        int k = krcol + 3 * (m - 1);
                        refsum = v[0, m - 1] * v[2, m - 1] * h[k + 3, k + 2];
                        h[k + 3, k] = -refsum;
                        h[k + 3, k + 1] = -refsum * conj(v[1, m - 1]);
                        h[k + 3, k + 2] = h[k + 3, k + 2] - refsum * conj(v[2, m - 1]);
                    }
                }

                // Use the accumulated u to update the entries of h away from the diagonal, and z.
                if (accum)
                {
                    int jtop2 = wantt ? 1 : ktop;
                    int jbot2 = wantt ? n : kbot;
                    // k1 and nu place the part of u in use when bulges are brought in at the top or
                    // chased off at the bottom.
                    int k1 = Math.Max(1, ktop - incol);
                    int nu = (kdu - Math.Max(0, ndcol - kbot)) - k1 + 1;
                    // Horizontal multiply.
                    for (int jcol = Math.Min(ndcol, kbot) + 1; jcol <= jbot2; jcol += nh)
                    {
                        int jlen = Math.Min(nh, jbot2 - jcol + 1);
                        blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, nu, jlen, nu, one,
                            u.From(k1 - 1, k1 - 1), h.From(incol + k1 - 1, jcol - 1), zero, wh);
                        O(MatrixTriangle.Both, nu, jlen, wh, h.From(incol + k1 - 1, jcol - 1));
                    }
                    // Vertical multiply.
                    for (int jrow = jtop2; jrow <= Math.Max(ktop, incol) - 1; jrow += nv)
                    {
                        int jlen = Math.Min(nv, Math.Max(ktop, incol) - jrow);
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, jlen, nu, nu, one,
                            h.From(jrow - 1, incol + k1 - 1), u.From(k1 - 1, k1 - 1), zero, wv);
                        O(MatrixTriangle.Both, jlen, nu, wv, h.From(jrow - 1, incol + k1 - 1));
                    }
                    // z multiply (also vertical).
                    if (wantz)
                    {
                        for (int jrow = iloz; jrow <= ihiz; jrow += nv)
                        {
                            int jlen = Math.Min(nv, ihiz - jrow + 1);
                            blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, jlen, nu, nu, one,
                                z.From(jrow - 1, incol + k1 - 1), u.From(k1 - 1, k1 - 1), zero, wv);
                            O(MatrixTriangle.Both, jlen, nu, wv, z.From(jrow - 1, incol + k1 - 1));
                        }
                    }
                }
            }
        }

    }
}
