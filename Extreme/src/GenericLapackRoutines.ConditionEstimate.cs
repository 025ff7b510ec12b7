using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real 1-norm estimator DLACN2 and the band condition estimates that GenericLapack calls
    /// as GenericLapackRoutines&lt;T&gt;.Gbcon and Pbcon (DGBCON, DPBCON), in the form of the double ones
    /// (LapackRoutines.RealAuxiliary, LapackRoutines.BandLUAndPivotedQR, LapackRoutines.TriangularCholesky).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DGBCON: estimates the reciprocal condition number of a band matrix in the 1-norm or the
        /// infinity-norm from the factors of Gbtrf and the norm anorm of the matrix.
        /// </summary>
        public static void Gbcon(MatrixNorm norm, int n, int kl, int ku, Array2D<A> a, Array1D<int> ipiv, A anorm, out A rcond, 
            Array1D<A> work, Array1D<int> iwork, out int innerInfo)
		{
			// rcond is assigned first because it is an out parameter, and every early return,
			// including the error path, must leave it defined. A returned 0 means either a
			// singular matrix or an estimate that was abandoned.
			rcond = Operations<A>.Zero;
			innerInfo = 0;

			// Get references to the required utility classes.
			var la = CoreImplementations<A>.Blas;

			// Variable delcarations.
			int i;
			int j;
			int kase;
			int kase1;
			int ldab;
			int kd;
			bool lnoti;
			bool lnorm;
			MatrixNorm normin;
			int isamax;
			int lm;
			A ainvnm;
			A scale;
			A smlnum;
			A t;
			Array1D<int> isave = new Array1D<int>(3);

			// Test the input parameters.

			ldab = a.LeadingDimension;
			innerInfo = 0;
			lnorm = norm == MatrixNorm.OneNorm;
			if (!lnorm && norm != MatrixNorm.InfinityNorm)
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (kl < 0)
				innerInfo = -3;
			else if (ku < 0)
				innerInfo = -4;
			else if (ldab < 2 * kl + ku + 1)
				innerInfo = -6;
			else if (Operations<A>.LessThan(anorm, Operations<A>.Zero))
				innerInfo = -8;

			if (innerInfo != 0)
			{
				la.OptimalWorkspaceSize("DGBCON", -innerInfo);
				return;
			}

			// Quick return if possible
			rcond = Operations<A>.Zero;
			if (n == 0)
			{
				rcond = Operations<A>.One;
				return;
			}
			else if (Operations<A>.IsZero(anorm))
				return;

			// smlnum is the safe minimum. It is used below to detect when rescaling the iterate by
			// 1/scale would overflow.
			smlnum = GenericLapackRoutines<A>.DLAMCH('S');

			// Estimate the norm of inv(A).
			ainvnm = Operations<A>.Zero;
			normin = MatrixNorm.OneNorm;
			if (lnorm)
			{
				// kase1 selects which of the estimator's two requests counts as a plain solve with
				// A. For the 1-norm that is kase 1, and for the infinity norm the roles of A and
				// A' swap, so kase1 is 2.
				kase1 = 1;
			}
			else
			{
				kase1 = 2;
			}

			// kd is the 0-based row of the diagonal in the band storage. Row kd+1 downwards holds
			// the kl multipliers of L for that column.
			kd = kl + ku + 1;
			lnoti = kl > 0;
			kase = 0;
			do
			{
				// This is reverse communication. Each call returns kase as 1 or 2 to request a
				// product of work with inv(A) or inv(A'), or as 0 when ainvnm holds the final
				// estimate. isave carries the estimator's state between calls and must not be
				// touched in between.
				O(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
				if (kase == 0)
					break;

				if (kase == kase1)
				{
					// Multiply by inv(L).
					if (lnoti)
					{
						for ( j = 0; j < n - 1; j++)
						{
							// The last column has no multipliers, and near the bottom the number
							// of multipliers is limited by the rows left. For example, with n = 5
							// and kl = 2, column j = 3 has only 1.
							lm = Math.Min(kl, n - j - 1);
							// The row interchange for step j is applied before its multipliers, in
							// the same order used when L was formed.
							i = ipiv[j] - 1;
							t = work[i];
							if (i != j)
							{
								work[i] = work[j];
								work[j] = t;
							}
							la.MultiplyAndAddInPlace(lm, Operations<A>.Negate(t), a.ColumnFrom(kd, j), work.From(j + 1));
						}
					}

					// Multiply by inv(U).
					O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, a, work, out scale, work.From(2 * n), out innerInfo);
				}
				else
				{
					// Multiply by inv(U').
					O(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, a, work, out scale, work.From(2 * n), out innerInfo);

					// Multiply by inv(L').
					if (lnoti)
					{
						// The transposed solve runs the steps in reverse, and each step applies
						// the interchange after its update.
						for (j = n - 2; j >= 0; j--)
						{
							lm = Math.Min(kl, n - j - 1);
							work[j] = Operations<A>.Subtract(work[j], la.DotProduct(lm, a.ColumnFrom(kd, j), work.From(j + 1)));
							i = ipiv[j] - 1;
							if (i != j)
							{
								t = work[i];
								work[i] = work[j];
								work[j] = t;
							}
						}
					}
				}

				// Divide X by 1 / scale if doing so will not cause overflow.
				normin = MatrixNorm.OneNorm;
				if (Operations<A>.NotEqualTo(scale, Operations<A>.One))
				{
					isamax = la.AbsoluteMaxIndex(n, work);
					// If dividing by scale would overflow, or scale is zero, the routine gives up
					// and leaves rcond at 0, treating the matrix as numerically singular.
					if (Operations<A>.LessThan(scale, Operations<A>.Multiply(Operations<A>.Abs(work[isamax]), smlnum)) || Operations<A>.IsZero(scale))
						return;
					O(n, scale, work);
				}

			} while (true);

			// Compute the estimate of the reciprocal condition number.
			if (Operations<A>.NotEqualTo(ainvnm, Operations<A>.Zero))
				rcond = Operations<A>.Divide(Operations<A>.Divide(Operations<A>.One, ainvnm), anorm);
		}

        /// <summary>
        /// DPBCON: DPOCON for a band matrix with kd super- or subdiagonals, from the factor that
        /// DPBTRF computed.
        /// </summary>
        public static void Pbcon(MatrixTriangle uplo, int n, int kd, Array2D<A> ab, A anorm,
            out A rcond, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            var ops = CoreImplementations<A>.Blas;
            rcond = Operations<A>.Zero;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ab.LeadingDimension < kd + 1) info = -5;
            else if (Operations<A>.LessThan(anorm, Operations<A>.Zero)) info = -6;
            if (info != 0)
            {
                ops.XERBLA("DPBCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = Operations<A>.One;
                return;
            }
            if (Operations<A>.IsZero(anorm)) return;
            A smlnum = GenericLapackRoutines<A>.DLAMCH('S');
            A ainvnm = Operations<A>.Zero;
            A scalel, scaleu;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                O(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (uplo == MatrixTriangle.Upper)
                {
                    O(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scalel, work.From(2 * n), out info);
                    O(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scaleu, work.From(2 * n), out info);
                }
                else
                {
                    O(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scalel, work.From(2 * n), out info);
                    O(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scaleu, work.From(2 * n), out info);
                }
                A scale = Operations<A>.Multiply(scalel, scaleu);
                if (Operations<A>.NotEqualTo(scale, Operations<A>.One))
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (Operations<A>.LessThan(scale, Operations<A>.Multiply(Operations<A>.Abs(work[ix]), smlnum)) || Operations<A>.IsZero(scale)) return;
                    O(n, scale, work);
                }
            }
            if (Operations<A>.NotEqualTo(ainvnm, Operations<A>.Zero))
                rcond = Operations<A>.Divide(Operations<A>.Divide(Operations<A>.One, ainvnm), anorm);
        }
    }
}
