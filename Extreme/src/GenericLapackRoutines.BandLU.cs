using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real band LU factorization that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Gbtrf (DGBTRF with
    /// DGBTF2), in the form of the double one in LapackRoutines.BandLUAndPivotedQR.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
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
        public static void Gbtf2(int m, int n, int kl, int ku, Array2D<A> a, Array1D<int> ipiv, out int innerInfo)
		{
			innerInfo = 0;

            // Get references to Extreme.Mathematics utility classes.
            var la = CoreImplementations<A>.Blas;

            // Variable declarations
			int j;
			int jp;
			int ju;
			int km;
            Array1D<A> column;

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
                ArrayKernels.O<A>(kl-(kv-j)-1, Operations<A>.Zero, column.From(kv-j+1));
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
                    ArrayKernels.O<A>(kl, Operations<A>.Zero, a.Column(j + kv + 1));
                }

                km = Math.Min(kl, m - j - 1);

                // Find pivot and test for singularity.
                jp = la.AbsoluteMaxIndex(km + 1, a.ColumnFrom(kv + 1, j)) + 1;
                ipiv.Values[ipiv.GetIndex(j)] = jp + j;

                // A zero pivot makes the whole subcolumn zero. No swap or scaling is done, the
                // step is skipped, and only the first such column is reported in innerInfo.
                if (Operations<A>.NotEqualTo(a[kv + jp, j], Operations<A>.Zero))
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
                        la.MultiplyInPlace(km, Operations<A>.Divide(Operations<A>.One, a[kv + 1, j]), a.ColumnFrom(kv + 2, j));

                        // Update trailing submatrix within the band.
                        if (ju > j + 1)
                            la.RankUpdate(km, ju - j - 1, Operations<A>.MinusOne, a.ColumnFrom(kv + 2, j), a.VectorFrom(kv, j + 1, ldab - 1), a.From(kv + 1, j + 1, ldab - 1));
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
        public static void Gbtrf(int m, int n, int kl, int ku, Array2D<A> a, Array1D<int> ipiv, out int innerInfo)
		{
			innerInfo = 0;

			// Get references to the required utility classes.
			var la = CoreImplementations<A>.Blas;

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
			A temp;
			Array2D<A> work13 = new Array2D<A>(65, 64);
            Array2D<A> work31 = new Array2D<A>(65, 64);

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
			nb = GenericLapackRoutines<A>.Ilaenv(1, "DGBTRF", " ", m, n, kl, ku);
			nb = Math.Min(nb, 64);

			if (nb <= 1 || nb > kl)
				// Use unblocked code. 
				Gbtf2(m,n, kl, ku, a, ipiv, out innerInfo);
			else 
			{
				// Use blocked code.

				// Zero the superdiagonal elements of the work array WORK13.
                for (j = 0; j < nb; j++)
                {
                    var column = work13.Column(j);
                    // Only the strictly upper part of WORK13 is cleared here. The lower triangle
                    // is overwritten from A13 in each block before it is used.
                    ArrayKernels.O<A>(j, Operations<A>.Zero, column);
                }

				// Zero the subdiagonal elements of the work array WORK31.
				for (j = 0; j < nb; j++)
                {
                    var columnj = work31.Column(j);
                    ArrayKernels.O<A>(nb - j - 1, Operations<A>.Zero, columnj.From(j + 1));
                }

				// Set fill-in elements in columns ku+2 to kv to zero.
				for (j = ku + 1; j < Math.Min(kv + 1, n); j++)
                {
                    var column = a.Column(j);
                    ArrayKernels.O<A>(kl - (kv - j) - 1, Operations<A>.Zero, column.From(kv - j + 1));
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
							ArrayKernels.O<A>(kl, Operations<A>.Zero, a.Column(jj + kv + 1));

						km = Math.Min(kl, m - jj - 1);

						// Find pivot element and swap rows if necessary.
						jp = la.AbsoluteMaxIndex(km + 1, a.ColumnFrom(kv + 1, jj)) + 1;
						// Inside a block, ipiv is first stored relative to the block start j. This
						// is the form the row-interchange routine expects. The entries are made
						// absolute after that routine has run.
						ipiv.Values[ipiv.GetIndex(jj)] = jp + jj - j;

						if (Operations<A>.NotEqualTo(a[kv + jp, jj], Operations<A>.Zero)) 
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
							la.MultiplyInPlace(km, Operations<A>.Divide(Operations<A>.One, a[kv + 1, jj]), a.ColumnFrom(kv + 2, jj));

							// Update trailing submatrix within the band 
							// and within the current block.  Subsequent updates
							// to the submatrix within the band within the
							// current parameter block are restricted by JU.
							jm = Math.Min(ju, j + jb);

							if (jm > jj + 1)
                                la.RankUpdate(km, jm - jj - 1, Operations<A>.MinusOne, a.ColumnFrom(kv + 2, jj), a.VectorFrom(kv, jj + 1, ldab - 1), a.From(kv + 1, jj + 1, ldab - 1));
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
                                MatrixDiagonal.UnitDiagonal, jb, j2, Operations<A>.One, a.From(kv + 1, j, ldab - 1), a.From(kv - jb + 1, j + jb, ldab - 1));

							// Update A22.
                            if (i2 > 0)
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j2, jb, Operations<A>.MinusOne, 
                                    a.From(kv + jb + 1, j, ldab - 1), a.From(kv - jb + 1, j + jb, ldab - 1), Operations<A>.One, a.From(kv + 1, j + jb, ldab - 1));

							// Update A32.
                            if (i3 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j2,
                                    jb, Operations<A>.MinusOne, work31, a.From(kv - jb + 1, j + jb, ldab - 1), Operations<A>.One, a.From(kv + kl - jb + 1, j + jb, ldab - 1));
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
                                MatrixDiagonal.UnitDiagonal, jb, j3, Operations<A>.One, a.From(kv + 1, j, ldab - 1), work13);

                            // Update A23.
                            if (i2 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j3,
                                    jb, Operations<A>.MinusOne, a.From(kv + jb + 1, j, ldab - 1), work13, Operations<A>.One, a.From(jb, j + kv + 1, ldab - 1));
                            }

                            // Update A33.
                            if (i3 > 0)
                            {
                                la.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j3,
                                    jb, Operations<A>.MinusOne, work31, work13, Operations<A>.One, a.From(kl, j + kv + 1, ldab - 1));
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
    }
}
