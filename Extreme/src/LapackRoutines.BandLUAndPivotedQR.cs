using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    /// <summary>
    /// Ports of LAPACK routines for double and double complex matrices.
    /// </summary>
	internal partial class LapackRoutines
  {
    #region DGEQPF

    /// <summary>
    /// Computes a QR factorization with column pivoting of an m-by-n matrix <c>a</c>.
    /// </summary>
    /// <param name="m">The number of rows of the matrix <c>a</c>.</param>
    /// <param name="n">The number of columns of the matrix <c>a</c>.</param>
    /// <param name="a">The matrix to factorize.</param>
    /// <param name="jpvt">A vector with indicators for reordering the columns.</param>
    /// <param name="tau">Upon return the scalar factors of the Householder reflectors.</param>
    /// <param name="work">A work matrix.</param>
    /// <param name="innerInfo">Returns 0 if successful or the negative index of the parameter that is invalid.</param>
		public static void Z(int m, int n, Array2D<double> a, Array1D<int> jpvt, Array1D<double> tau, Array1D<double> work, out int innerInfo)                                                             
		{
			innerInfo = 0;

			// Get references to the required utility classes.
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;

			// Variable delcarations.
			int nextColumn;
			int i;
			int j;
			int mn;
			double aii;
			double temp;
			double temp2;
			double tol3z;
			int ldim = a.LeadingDimension;

			// Test the input arguments.
			innerInfo = 0;
			if (m < 0)
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (ldim < Math.Max(1, m))
				innerInfo = -4;

			if (innerInfo != 0)
			{
				la.OptimalWorkspaceSize("DGEQPF", -innerInfo);
				return;
			}

			// Compute factorization.
			mn = Math.Min(m, n);
			tol3z = Math.Sqrt(DLAMCH('E'));

			// Move initial columns up front.
			nextColumn = 0;
			// Columns with a nonzero jpvt entry are moved to the front, in their original relative
			// order, and are factorized first without pivoting. On exit jpvt[i] holds the 1-based
			// original index of the column now at position i.
			for (i = 0; i < n; i++)
			{
				if (jpvt[i] != 0)
				{
					if (i != nextColumn)
					{
						la.Swap(m, a.Column(i), a.Column(nextColumn));
						jpvt[i] = jpvt[nextColumn];
						jpvt[nextColumn] = i + 1;
					}
					else
						jpvt[i] = i + 1;

					nextColumn++;
				}
				else
					jpvt[i] = i + 1;
			}

			// After this decrement, nextColumn is the 0-based index of the last fixed column, or
			// -1 when no column was fixed.
			nextColumn--;

			// Factorize fixed columns
			// "-----------------------
			// Compute the QR factorization of the fixed columns and
			// update remaining columns.
			if (nextColumn >= 0)
			{
				// The fixed block may have more columns than rows, so only min(fixed count, m)
				// reflectors are formed. The rest of the matrix is then updated with the transpose
				// of their product.
				i = Math.Min(nextColumn + 1, m);
				V(m, i, a, tau, work, out innerInfo);
				if (i < n)
					DORM2R(MatrixOperationSide.Left, TransposeOperation.Transpose, m, n - i, i, a, tau, a.From(0, i), work, out innerInfo);
			}

			// Factorize free columns
			// ----------------------
			if (nextColumn < mn - 1)
			{
				// Compute the squared column norms.
				for (j = nextColumn + 1; j < n; j++)
				{
					// work[0..n) holds the current partial norms and work[n..2n) keeps the norm as
					// it was last fully computed. The second copy is the reference that decides
					// when a downdated norm has lost too much accuracy. The area from 2n on is
					// scratch space for applying the reflector.
					work[j] = la.TwoNorm(m - nextColumn - 1, a.ColumnFrom(nextColumn + 1, j));
					work[n + j] = work[j];
				}

				// Compute factorization and update remaining columns.
                for (i = nextColumn + 1; i < mn; i++)
                {
                    // This row is read after the reflector has been applied, so columni[j] is the
                    // new entry R(i, j) that the norm downdate removes from column j.
                    var columni = a.Row(i);
                    // Determine the pivot column.
                    j = i + la.AbsoluteMaxIndex(n - i, work.From(i));

                    // The pivot is the free column with the largest remaining partial norm. Both
                    // norm slots and the jpvt entry move with the column so that they stay aligned
                    // with it.
                    if (j != i)
                    {
                        // Pivot columns.
                        la.Swap(m, a.Column(j), a.Column(i));
                        nextColumn = jpvt[j] - 1;
                        jpvt[j] = jpvt[i];
                        jpvt[i] = nextColumn + 1;
                        work[j] = work[i];
                        work[n + j] = work[n + i];
                    }

                    // Decompose current column.
                    if (i + 1 < m)
                        O(m - i, ref a.Values[a.GetIndex(i, i)], a.ColumnFrom(i + 1, i), out tau.Values[tau.GetIndex(i)]);
                    else // Last value.
                    {
                        // When i is m-1 a single entry remains. A reflector of order 1 is still
                        // formed so that tau[m-1] gets a value.
                        O(1, ref a.Values[a.GetIndex(m - 1, m - 1)], a.ColumnFrom(m - 1, m - 1), out tau.Values[tau.GetIndex(m - 1)]);
                    }

                        // Apply Householder matrix to remaining columns.
                    if (i + 1 < n)
                    {
                        // The diagonal entry is temporarily set to 1 so that column i, from row i
                        // down, forms the full Householder vector v = (1, v2, ...). The computed
                        // R(i,i) is restored right afterwards.
                        aii = a[i, i];
                        a[i, i] = 1.0;
                        O(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), tau[i], a.From(i, i + 1), work.From(2 * n));
                        a[i, i] = aii;
                    }

                    // Update partial column norms.
                    for (j = i + 1; j < n; j++)
                    {
                        // A column whose norm has already reached zero has nothing left to
                        // downdate. Skipping it also avoids a division by zero.
                        if (work[j] == 0)
                            continue;
                        // This is the downdate norm_new = norm_old * sqrt(1 - (|r_ij| /
                        // norm_old)^2). The factored form (1+t)(1-t) keeps precision when t is
                        // near 1. The clamp at zero absorbs rounding that would otherwise make the
                        // square root negative.
                        temp = Math.Abs(columni[j]) / work[j];
                        temp = Math.Max(0.0, (1 + temp)*(1 - temp));
                        temp2 = temp*Elementary.Pow(work[j]/work[n + j], 2);

                        // temp2 is the remaining norm squared relative to the last fully computed
                        // norm. Once it falls below sqrt(eps), cancellation has eroded the
                        // downdated value, so the norm is recomputed directly from the remaining
                        // rows. For example, when the last full norm is 4 and the downdated norm
                        // is 0.001, temp2 is much smaller than 1.5e-8 times the reference.
                        if (temp2 <= tol3z)
                        {
                            // When no rows remain below row i, the column is fully consumed and
                            // its norm is set to exactly zero.
                            if (m - i - 1 > 0)
                            {
                                work[j] = la.TwoNorm(m - i - 1, a.ColumnFrom(i + 1, j));
                                work[n + j] = work[j];
                            }
                            else
                            {
                                work[j] = 0.0;
                                work[n + j] = 0.0;
                            }
                        }
                        else
                            work[j] *= Math.Sqrt(temp);
                    }
				}
			}
		}

		#endregion

		#region DGERQ2
		/// <summary>
		/// Computes an RQ factorization of an m-by-n matrix <c>a</c>.
		/// </summary>
		/// <param name="m">The number of rows of the matrix <c>a</c>.</param>
		/// <param name="n">The number of columns of the matrix <c>a</c>.</param>
		/// <param name="a">The matrix to factorize.</param>
		/// <param name="tau">Upon return the scalar factors of the Householder reflectors.</param>
		/// <param name="work">A work matrix.</param>
		/// <param name="innerInfo">Returns 0 if successful or the negative index of the parameter that is invalid.</param>
        public static void AB(int m, int n, Array2D<double> a, Array1D<double> tau, Array1D<double> work, out int innerInfo)
		{
			innerInfo = 0;

			// Variable delcarations.
			int k;
            double aii;
			int ldim = a.LeadingDimension;

			// Test the input arguments.
			innerInfo = 0;
			if (m < 0)
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (ldim < Math.Max(1, m))
				innerInfo = -4;

            if (innerInfo != 0)
            {
                CoreImplementations.LinearAlgebra.OptimalWorkspaceSize("DGERQ2", -innerInfo);
                return;
            }

			// The RQ factorization works from the bottom row upwards. Row m-mn+k is reduced
			// against column n-mn+k, so R ends up in the last mn columns of the upper trapezoid.
			int mn = Math.Min(m, n);

			// Compute Householder transformation for A(k,:).
			for (k = mn - 1; k >= 0; k--)
			{
				// Decompose row into parameter and vector part.
				O(n - mn + k + 1, 
                    ref a.Values[a.GetIndex(m - mn + k, n - mn + k)], a.Row(m - mn + k), out tau.Values[tau.GetIndex(k)]);

				// Apply elementary matrix to column from top and left.
				aii = a[m - mn + k, n - mn + k];
				// This is the same unit-diagonal trick as in the QR case. The reflector stored in
				// this row is applied from the right to all rows above it, over the leading
				// n-mn+k+1 columns.
				a[m - mn + k, n - mn + k] = 1.0;
				DLARF(MatrixOperationSide.Right, m - mn + k, n - mn + k + 1, a.Row(m - mn + k), tau[k], a, work);
				a[m - mn + k, n - mn + k] = aii;
			}
		}
		#endregion

		#region DGBCON
		/// <summary>
		/// Performs conditional estimation of a norm <c>norm</c> of a banded
		/// matrix <c>a</c> given its LU factorization by the help of the driver
		/// function <c>DGBTRF</c>.
		/// </summary>
		/// <param name="norm">The matrix norm to use.</param>
		/// <param name="n">The order of the matrix <c>a</c>.</param>
		/// <param name="kl">The number of subdiagonal which have non-zero entries.</param>
		/// <param name="ku">The number of superdiagonal which have non-zero entries.</param>
		/// <param name="a">
		/// The factors <c>L</c> and <c>U</c> from the factorization <c>a</c> = <c>PLU</c>
		/// as computed by <c>DGBTRF</c>.
		/// <c>U</c> is banded with <c>kl</c> + <c>ku</c> superdiagonals in rows
		/// 1, ... <c>kl + ku + 1</c>, and the multiplies needed to form <c>L</c> are
		/// stored in the first <c>kl</c> rows.
		/// </param>
		/// <param name="ipiv">The pivot indices.</param>
		/// <param name="anorm">
		/// norm of the original matrix a, if norm is MatrixNorm.OneNorm; 
		/// norm of the infinity-norm of a otherwise.
		/// </param>
		/// <param name="rcond">On return, an estimate of the reciprocal condition number of the matrix <c>a</c>.</param>
		/// <param name="work">A work vector.</param>
		/// <param name="iwork">A work vector.</param>
		/// <param name="innerInfo">Returns 0 if successful or the parameter that is invalid.</param>
        public static void Dgbcon(MatrixNorm norm, int n, int kl, int ku, Array2D<double> a, Array1D<int> ipiv, double anorm, out double rcond, 
            Array1D<double> work, Array1D<int> iwork, out int innerInfo)
		{
			// rcond is assigned first because it is an out parameter, and every early return,
			// including the error path, must leave it defined. A returned 0 means either a
			// singular matrix or an estimate that was abandoned.
			rcond = 0;
			innerInfo = 0;

			// Get references to the required utility classes.
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;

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
			double ainvnm;
			double scale;
			double smlnum;
			double t;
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
			else if (anorm < 0)
				innerInfo = -8;

			if (innerInfo != 0)
			{
				la.OptimalWorkspaceSize("DGBCON", -innerInfo);
				return;
			}

			// Quick return if possible
			rcond = 0.0;
			if (n == 0)
			{
				rcond = 1.0;
				return;
			}
			else if (anorm == 0.0)
				return;

			// smlnum is the safe minimum. It is used below to detect when rescaling the iterate by
			// 1/scale would overflow.
			smlnum = DLAMCH('S');

			// Estimate the norm of inv(A).
			ainvnm = 0.0;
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
				DLACN2(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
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
							la.MultiplyAndAddInPlace(lm, -t, a.ColumnFrom(kd, j), work.From(j + 1));
						}
					}

					// Multiply by inv(U).
					DLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, a, work, out scale, work.From(2 * n), out innerInfo);
				}
				else
				{
					// Multiply by inv(U').
					DLATBS(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, a, work, out scale, work.From(2 * n), out innerInfo);

					// Multiply by inv(L').
					if (lnoti)
					{
						// The transposed solve runs the steps in reverse, and each step applies
						// the interchange after its update.
						for (j = n - 2; j >= 0; j--)
						{
							lm = Math.Min(kl, n - j - 1);
							work[j] -= la.DotProduct(lm, a.ColumnFrom(kd, j), work.From(j + 1));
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
				if (scale != 1.0)
				{
					isamax = la.AbsoluteMaxIndex(n, work);
					// If dividing by scale would overflow, or scale is zero, the routine gives up
					// and leaves rcond at 0, treating the matrix as numerically singular.
					if (scale < Math.Abs(work[isamax]) * smlnum || scale == 0.0)
						return;
					DRSCL(n, scale, work);
				}

			} while (true);

			// Compute the estimate of the reciprocal condition number.
			if (ainvnm != 0.0)
				rcond = (1.0 / ainvnm) / anorm;
		}
		#endregion

		#region DGBTF2
		/// <summary>
		/// Performs an LU factorization of a general band matrix using partial
		/// pivoting with row interchanges.
		/// </summary>
		/// <param name="m">Number of rows of the matrix <c>a</c>.</param>
		/// <param name="n">Number of columns of the matrix <c>a</c>.</param>
		/// <param name="kl">Number of subdiagonals inside the band of <c>a</c>.</param>
		/// <param name="ku">Number of superdiagonals inside the band of <c>a</c>.</param>
		/// <param name="a">The matrix to be factorized.</param>
		/// <param name="ipiv">
		/// On return, it contains the pivot indices; for 1 &lt; i &lt; min(M,N),
		/// row i was interchanged with row ipiv(i).
		/// </param>
		/// <param name="innerInfo">
		/// If successful, returns 0.
		/// If parameter <c>innerInfo</c> is -1 to -6, this is the index of the parameter that is invalid.
		/// If after the factorization <c>a</c>[j * (m-1) + j] is 0, <c>innerInfo</c> is j+1,
		/// indicating that the factorization was completed; however, U(j+1,j+1)
		/// is exactly zero. Division by zero might follow.
		/// </param>
        public static void AB(int m, int n, int kl, int ku, Array2D<double> a, Array1D<int> ipiv, out int innerInfo)
		{
			innerInfo = 0;

            // Get references to Extreme.Mathematics utility classes.
            LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;

            // Variable declarations
			int j;
			int jp;
			int ju;
			int km;
            Array1D<double> column;

			int ldab = a.LeadingDimension;

			// kv is one less than the usual ku+kl. Band rows are indexed from 0 here, so the
			// diagonal of column j sits at row kv+1, which is kl+ku.
			int kv = ku + kl - 1;	// Row of the band storage just above the diagonal.

			// Test the input parameters.
			innerInfo = 0;
			if (m < 0) 
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (kl < 0)
				innerInfo = -3;
			else if (ku < 0)
				innerInfo = -4;
			else if (ldab < kl + kv + 2)
				innerInfo = -6;

            if (innerInfo != 0)
            {
                la.OptimalWorkspaceSize("DGBTF2", -innerInfo);
                return;
            }

            // Quick return if possible

			if (m == 0 || n== 0)
				return;

			// Gaussian elimination with partial pivoting
			// Set fill-in elements in columns ku+2 to kv to zero.
			for (j = ku+1; j < Math.Min(kv + 1,n); j++) 
            {
                column = a.Column(j);
                // Columns ku+1..kv have band slots above their stored band that pivoting can fill
                // later. These slots must start at zero, because row swaps bring their contents
                // into U.
                ArrayKernels.O<double>(kl-(kv-j)-1, 0, column.From(kv-j+1));
			}

			// JU is the index of the last column affected by the
			// current stage of the factorization.
  
			ju = 1;

            // ju tracks the furthest column, exclusive, that any pivot so far has pushed fill
            // into. Row swaps and updates are limited to columns before ju so that zero parts of
            // the band are not processed.
            for (j = 0; j < Math.Min(m, n); j++)
            {
                // Set fill-in elements in column j + kv + 1 to zero.
                if (j + kv + 1 < n)
                {
                    // Column j+kv+1 first enters the band at this step. Its fill-in rows must be
                    // cleared before a swap can move values into them.
                    ArrayKernels.O<double>(kl, 0, a.Column(j + kv + 1));
                }

                km = Math.Min(kl, m - j - 1);

                // Find pivot and test for singularity.
                jp = la.AbsoluteMaxIndex(km + 1, a.ColumnFrom(kv + 1, j)) + 1;
                ipiv.Values[ipiv.GetIndex(j)] = jp + j;

                // A zero pivot makes the whole subcolumn zero. No swap or scaling is done, the
                // step is skipped, and only the first such column is reported in innerInfo.
                if (a[kv + jp, j] != 0.0)
                {
                    // The pivot row jp-1 below the diagonal carries entries up to column
                    // j+ku+jp-1. This extends the range of columns that later steps must touch,
                    // capped at n.
                    ju = Math.Max(ju, Math.Min(j + ku + jp, n));

                    // Apply the interchange to columns J to JU.
                    if (jp != 1)
                        la.Swap(ju - j, a.VectorFrom(kv + jp, j, ldab - 1), a.VectorFrom(kv + 1, j, ldab - 1));

                    if (km > 0)
                    {
                        // Compute multipliers
                        la.MultiplyInPlace(km, 1.0 / a[kv + 1, j], a.ColumnFrom(kv + 2, j));

                        // Update trailing submatrix within the band.
                        if (ju > j + 1)
                            la.RankUpdate(km, ju - j - 1, -1.0, a.ColumnFrom(kv + 2, j), a.VectorFrom(kv, j + 1, ldab - 1), a.From(kv + 1, j + 1, ldab - 1));
                    }
                }
                else
                {
                    // If pivot is zero, set INFO to current column index
                    if (innerInfo == 0)
                        innerInfo = j + 1;
                }
            }
		}
		#endregion

		#region DGBTRF
		/// <summary>
		/// Factorizes a banded matrix using a block algorithm.
		/// </summary>
		/// <param name="m">Number of rows of the matrix <c>a</c>.</param>
		/// <param name="n">Number of columns of the matrix <c>a</c>.</param>
		/// <param name="kl">Number of subdiagonals inside the band of <c>a</c>.</param>
		/// <param name="ku">Number of superdiagonals inside the band of <c>a</c>.</param>
		/// <param name="a">The matrix to be factorized.</param>
		/// <param name="ipiv">
		/// On return, it contains the pivot indices; for 1 &lt; i &lt; min(M,N),
		/// row i was interchanged with row <c>ipiv</c>[i].
		/// </param>
		/// <param name="innerInfo">
		/// If successful, returns 0.
		/// If parameter <c>innerInfo</c> is -1 to -6, this is the index of the parameter that is invalid.
		/// If after the factorization <c>a</c>[j * (m-1) + j] is 0, <c>innerInfo</c> is j+1,
		/// indicating that the factorization was completed; however, U(j+1,j+1)
		/// is exactly zero. Division by zero might follow.
		/// </param>
        public static void Dgbtrf(int m, int n, int kl, int ku, Array2D<double> a, Array1D<int> ipiv, out int innerInfo)
		{
			innerInfo = 0;

			// Get references to the required utility classes.
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;

			// Variable declarations
            int i;
			int i2;
			int i3;
			int ii;
			int ip;
            int j;
			int j2;
			int j3;
			int jb;
            int jj;
			int jm;
			int jp;
			int ju;
			int k2;
			int km;
			int kv;
            int nb;
			int nw;
			double temp;
			Array2D<double> work13 = new Array2D<double>(65, 64);
            Array2D<double> work31 = new Array2D<double>(65, 64);

			int ldab = a.LeadingDimension;
            kv = ku + kl - 1;

			// Test the input parameters.
			innerInfo = 0;
			if (m < 0) 
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (kl < 0)
				innerInfo = -3;
			else if (ku < 0)
				innerInfo = -4;
			else if (ldab < kl+kv+2)
				innerInfo = -6;

			if (innerInfo != 0) 
			{
				la.OptimalWorkspaceSize("DGBTRF", -innerInfo);
				return;
			}

			// Quick return if possible.
			if (m == 0 || n == 0)
				return;

			// The block size comes from the tuning query and is capped at 64, because the fixed
			// 65-by-64 work arrays hold at most one block. If the block is 1, or wider than kl,
			// the unblocked routine is used, since the blocked code assumes nb <= kl.
			nb = Ilaenv(1, "DGBTRF", " ", m, n, kl, ku);
			nb = Math.Min(nb, 64);

			if (nb <= 1 || nb > kl)
				// Use unblocked code. 
				AB(m,n, kl, ku, a, ipiv, out innerInfo);
			else 
			{
				// Use blocked code.

				// Zero the superdiagonal elements of the work array WORK13.
                for (j = 0; j < nb; j++)
                {
                    var column = work13.Column(j);
                    // Only the strictly upper part of WORK13 is cleared here. The lower triangle
                    // is overwritten from A13 in each block before it is used.
                    ArrayKernels.O<double>(j, 0d, column);
                }

				// Zero the subdiagonal elements of the work array WORK31.
				for (j = 0; j < nb; j++)
                {
                    var columnj = work31.Column(j);
                    ArrayKernels.O<double>(nb - j - 1, 0d, columnj.From(j + 1));
                }

				// Set fill-in elements in columns ku+2 to kv to zero.
				for (j = ku + 1; j < Math.Min(kv + 1, n); j++)
                {
                    var column = a.Column(j);
                    ArrayKernels.O<double>(kl - (kv - j) - 1, 0, column.From(kv - j + 1));
				}

				ju = 1;
				for (j = 0; j < Math.Min(m, n); j += nb) 
				{
					var columnj = a.Column(j);

					// Factorize diagonal and subdiagonal blocks and test
					// for exact singularity.
					jb = Math.Min(nb, Math.Min(m, n) - j);

					// Determine the number of rows of A21.
					i2 = Math.Min(kl - jb, m - j - jb);

					// Determine the number of rows of A31.
					i3 = Math.Min(jb, m - j - kl);

					// The active part of the matrix is partitioned 
					//
					//    A11   A12   A13
					//    A21   A22   A23
					//    A31   A32   A33
					//
					// Here A11, A21 and A31 denote the current block of 
					// JB columns. The lower triangle of A13 is kept
					// in the matrix WORK13 and the upper triangle of A31
					// in the matrix WORK31.

					for (jj = j; jj < j + jb; jj++) 
					{
						// Set fill-in elements in column jj + kv + 1 to zero.
						if (jj + kv + 1 < n)
							ArrayKernels.O<double>(kl, 0, a.Column(jj + kv + 1));

						km = Math.Min(kl, m - jj - 1);

						// Find pivot element and swap rows if necessary.
						jp = la.AbsoluteMaxIndex(km + 1, a.ColumnFrom(kv + 1, jj)) + 1;
						// Inside a block, ipiv is first stored relative to the block start j. This
						// is the form the row-interchange routine expects. The entries are made
						// absolute after that routine has run.
						ipiv.Values[ipiv.GetIndex(jj)] = jp + jj - j;

						if (a[kv + jp, jj] != 0.0) 
						{
							ju = Math.Max(ju, Math.Min(jj + ku + jp, n));
							if (jp != 1) 
							{
								// Apply the interchange to columns J to J+JB-1.
								if (jp + jj < j + kl + 1) 
                                {
                                    la.Swap(jb,
                                        a.VectorFrom(kv + jj - j + 1, j, ldab - 1),
                                        a.VectorFrom(kv + jp + jj - j, j, ldab - 1));
                                } 
                                else 
								{
                                    la.Swap(jj - j,
                                        a.VectorFrom(kv + jj - j + 1, j, ldab - 1),
                                        work31.Row(jp + jj - j - kl - 1));
                                    la.Swap(j + jb - jj,
                                        a.VectorFrom(kv + 1, jj, ldab - 1),
                                        a.VectorFrom(kv + jp, jj, ldab - 1));
								}
							}

							// Compute multipliers
							la.MultiplyInPlace(km, 1.0 / a[kv + 1, jj], a.ColumnFrom(kv + 2, jj));

							// Update trailing submatrix within the band 
							// and within the current block.  Subsequent updates
							// to the submatrix within the band within the
							// current parameter block are restricted by JU.
							jm = Math.Min(ju, j + jb);

							if (jm > jj + 1)
                                la.RankUpdate(km, jm - jj - 1, -1d, a.ColumnFrom(kv + 2, jj), a.VectorFrom(kv, jj + 1, ldab - 1), a.From(kv + 1, jj + 1, ldab - 1));
						}
						else if (innerInfo == 0)					// if (pivot is zero)
							innerInfo = jj + 1;

						// Copy the current column of A31 into WORK31.
						nw = Math.Min(jj - j + 1, i3);
						// Parts of A31 that later steps will touch are copied to WORK31 after each
						// column, so that the row swaps above can reach them there.
						if (nw > 0)
							la.Copy(nw, a.ColumnFrom(kv + kl - jj + j + 1, jj), work31.Column(jj - j));
					}

					if (j + jb < n) 
					{
						// Apply the row interchanges to the other blocks.

						// J2 and J3 denote the numbers of columns behind the current
						// block which need to be updated.
						j2 = Math.Min(ju - j, kv + 1) - jb;
						j3 = Math.Max(0, ju - j - kv - 1);

						O(j2, a.From(kv - jb + 1, j + jb, ldab - 1), 1, jb, ipiv.From(j), 1);

                        // Adjust IPIV.
                        for (i = j; i < j + jb; i++)
                            ipiv.Values[ipiv.GetIndex(i)] += j;

						// Apply the row interchanges to A13, A23 and A33 columnwise.
						k2 = j + jb + j2;
						// These columns are partly outside the band storage, so their swaps are
						// done element by element. Column k2+i only has rows from j+i onward
						// within the band.
						for (i = 0; i < j3; i++)
						{
							jj = k2 + i;
							for (ii = j + i; ii < j + jb; ii++)
							{
								ip = ipiv[ii];
								if (ip != ii + 1)
								{
									temp = a[kv + ii - jj + 1, jj];
									a[kv + ii - jj + 1, jj] = a[kv + ip - jj, jj];
									a[kv + ip - jj, jj] = temp;
								}
							}
						}

						// The order is fixed. A12 must be solved with L11 before it can be used in
						// the A22 and A32 updates.
						if (j2 > 0)
						{
							// Update A12.
                            la.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None,
                                MatrixDiagonal.UnitDiagonal, jb, j2, 1.0, a.From(kv + 1, j, ldab - 1), a.From(kv - jb + 1, j + jb, ldab - 1));

							// Update A22.
                            if (i2 > 0)
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j2, jb, -1.0, 
                                    a.From(kv + jb + 1, j, ldab - 1), a.From(kv - jb + 1, j + jb, ldab - 1), 1.0, a.From(kv + 1, j + jb, ldab - 1));

							// Update A32.
                            if (i3 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j2,
                                    jb, -1.0, work31, a.From(kv - jb + 1, j + jb, ldab - 1), 1.0, a.From(kv + kl - jb + 1, j + jb, ldab - 1));
                            }
						}

						if (j3 > 0)
						{
							// Copy the lower triangle of A13 into WORK13.
							for (jj = 0; jj < j3; jj++)
							{
                                var columnjj = work13.Column(jj);
								for (ii = jj; ii < jb; ii++)
								{
									// The lower triangle of A13 is collected into a dense block so
									// that the triangular solve and the matrix products can run on
									// it. It is copied back afterwards.
									columnjj[ii] = a[ii - jj, jj + j + kv + 1];
								}
							}

							// Update A13 in the work array.
                            la.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None,
                                MatrixDiagonal.UnitDiagonal, jb, j3, 1.0, a.From(kv + 1, j, ldab - 1), work13);

                            // Update A23.
                            if (i2 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j3,
                                    jb, -1.0, a.From(kv + jb + 1, j, ldab - 1), work13, 1.0, a.From(jb, j + kv + 1, ldab - 1));
                            }

                            // Update A33.
                            if (i3 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j3,
                                    jb, -1.0, work31, work13, 1.0, a.From(kl, j + kv + 1, ldab - 1));
                            }

                            // Copy the temporary results back
                            for (jj = 0; jj < j3; jj++)
                            {
                                var columnjj = work13.Column(jj);
                                for (ii = jj; ii < jb; ii++)
                                {
                                    a[ii - jj, jj + j + kv + 1] = columnjj[ii];
                                }
                            }
						}
					}
					else
					{
						//  Adjust IPIV

						for (i = j; i < j + jb; i++)
						{
							ipiv.Values[ipiv.GetIndex(i)] += j;
						}
					}

					// Partially undo the interchanges in the current block
					// and copy the upper triangle of A31 back into place.

					for (jj = j + jb - 1; jj >= j; jj--)
					{
                        jp = ipiv[jj] - jj;
						if (jp != 1)
						{
							if (jp + jj < j + kl + 1)
							{
                                la.Swap(jj - j, a.VectorFrom(kv + jj - j + 1, j, ldab - 1), a.VectorFrom(kv + jp + jj - j, j, ldab - 1));
							}
							else
                            {
                                la.Swap(jj - j, a.VectorFrom(kv + jj - j + 1, j, ldab - 1), work31.Row(jp + jj - j - kl - 1));
							}
						}

                        nw = Math.Min(i3, jj - j + 1);

                        if (nw > 0)
                            la.Copy(nw, work31.Column(jj - j), a.ColumnFrom(kv + kl - jj + j + 1, jj));
					}
				}
			}
		}
		#endregion

		#region DGBTRS
		/// <summary>
		/// Solves a system of linear equations
		///  A * X = B  or  <c>A</c>' * X = B
		/// with a general band matrix <c>A</c> using the <c>LU</c> factorization
		/// computed by <c>DGBTRF</c>.
		/// </summary>
		/// <param name="trans">
		/// Specifies the form of the system of equations:
		/// 'N':  A * X = B  (No transpose)
		/// 'T':  A'* X = B  (Transpose)
		/// 'C':  A'* X = B  (Conjugate transpose = Transpose if real)
		/// </param>
		/// <param name="n">The order of the matrix <c>a</c>.</param>
		/// <param name="kl">The number of subdiagonals inside the band of the matrix <c>a</c>.</param>
		/// <param name="ku">The number of superdiagonals inside the band of the matrix <c>a</c>.</param>
		/// <param name="nrhs">The number of right-hand column.</param>
		/// <param name="a">
		/// Contains the  <c>L</c> and <c>U</c> factors from the factorization <c>a</c> = <c>P L U</c>
		/// as returned by <c>DGBTRF</c>.
		/// </param>
        /// <param name="ipiv">
        /// The pivot indices.
        /// ipiv contains the pivot indices from DGBTRF; for 1&lt;=i&lt;=N, row i of the
        /// matrix was interchanged with row IPIV(i).
        /// </param>
		/// <param name="b">On entry, contains the <c>n</c>-by-<c>nrhs</c> right-hand side
		/// matrix <c>B</c>. On exit, the solution matrix <c>X</c>.</param>
		/// <param name="innerInfo">Returns 0 if successful or the index of the invalid parameter.</param>
        public static void Dgbtrs(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<double> a, Array1D<int> ipiv, 
            Array2D<double> b, out int innerInfo)
		{
			innerInfo = 0;

			// Get references to the required utility classes.
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;

			// Variable declarations
			bool lnoti;
			bool notran;
			int i;
			int j;
			int l;
			int kd;
			int lm;

			int ldab = a.LeadingDimension;
			int ldb = b.LeadingDimension;
			notran = trans == TransposeOperation.None;

			// Test the input parameters.
			innerInfo = 0;
			if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose)
				innerInfo = -1;
			else if (n < 0)
				innerInfo = -2;
			else if (kl < 0)
				innerInfo = -3;
			else if (ku < 0)
				innerInfo = -4;
			else if (nrhs < 0)
				innerInfo = -5;
			else if (ldab < 2 * kl + ku + 1)
				innerInfo = -7;
			else if (ldb < Math.Max(1, n))
				innerInfo = -10;

			if (innerInfo != 0)
			{
				la.OptimalWorkspaceSize("DGBTRS", -innerInfo);
				return;
			}

			// Quick return if possible.
			if (n == 0 || nrhs == 0)
				return;

			// kd is the band row of the diagonal, as in the factorization. The L multipliers for
			// column j start at row kd+1.
			kd = ku + kl + 1;
			lnoti = kl > 0;

			if (notran) 
			{
				if (lnoti) 
				{
					// Solve A*X = B.
					// Solve L*X = B.
					for (j = 0; j < n - 1; j++)
					{
						lm = Math.Min(kl, n - j - 1);
						l = ipiv[j] - 1;

						if (l != j)
							la.Swap(nrhs, b.Row(l), b.Row(j));
						// L is applied as a sequence of swaps and rank-1 updates in the order of
						// the factorization. L is never formed as one triangle, because pivoting
						// mixes it with P.
						la.RankUpdate(lm, nrhs, -1.0, a.ColumnFrom(kd, j), b.Row(j), b.From(j + 1, 0));
					}
				}

				// Solve U*X = B.
				for (i = 0; i < nrhs; i++)
				{
					la.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, a, b.Column(i));
				}
			}
			else
			{ 

				// Solve A'*X = B.
				// Solve U'*X = B.
				for (i = 0; i < nrhs; i++)
					la.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, a, b.Column(i));

				// Solve L'*X = B.
				if (lnoti) 
				{
					for (j = n - 2; j >= 0; j--)
					{
						lm = Math.Min(kl, n - j - 1);
                        // The transposed solve reverses both the step order and the order within a
                        // step: update first, then swap.
                        la.MultiplyAndAddInPlace(TransposeOperation.Transpose, lm, nrhs, -1.0, b.From(j + 1, 0), a.ColumnFrom(kd, j), 1.0, b.Row(j));
                        l = ipiv[j] - 1;

						if (l != j)
							la.Swap(nrhs, b.Row(l), b.Row(j));
					}

				}
            }
		}
		#endregion


	}
}
