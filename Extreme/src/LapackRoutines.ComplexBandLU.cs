using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    partial class LapackRoutines
    {
        /// <summary>
        /// FORTRAN ZGBTRF computes an LU factorization of a complex m-by-n band matrix A using partial pivoting with row interchanges.
        /// </summary>
        /// <param name="m">The number of rows to be operated on; m &gt;= 0.</param>
        /// <param name="n">The number of columns to be operated on; n &gt;= 0.</param>
        /// <param name="kl">The number of subdiagonals within the band of A; kl &gt;= 0.</param>
        /// <param name="ku">The number of superdiagonals within the band of A; ku &gt;= 0.</param>
        /// <param name="ab">ab is COMPLEX*16 array, dimension (LDAB,N). On entry, the matrix A in band storage, in rows KL+1 to 2*KL+KU+1; rows 1 to KL of the array need not be set.
        /// The j-th column of A is stored in the j-th column of the array AB as follows:
        /// AB(kl+ku+1+i-j,j) = A(i,j) for max(1,j-ku)&lt;=i&lt;=min(m,j+kl)
        /// On exit, details of the factorization: U is stored as an upper triangular band matrix with KL+KU superdiagonals in rows 1 to KL+KU+1, and the multipliers used during the factorization are stored in rows KL+KU+2 to 2*KL+KU+1. See below for further details.</param>
        /// <param name="ipiv">ipiv is INTEGER array, dimension (min(M,N)). The pivot indices; for 1 &lt;= i &lt;= min(M,N), row i of the matrix was interchanged with row IPIV(i).</param>
        /// <param name="info">= 0: successful exit; &gt; 0: if info = +i, U(i,i) is exactly zero. The factorization has been completed, but the factor U is exactly singular, and division by zero will occur if it is used to solve a system of equations.</param>
        public static void ZGBTRF(int m, int n, int kl, int ku, Array2D<DoubleComplex> ab, Array1D<int> ipiv, out int info)
        {
            info = 0;
            LinearAlgebraOperations<double, DoubleComplex> LinearAlgebra = CoreImplementations.LinearAlgebra;
            int i = 0;
            int i2 = 0;
            int i3 = 0;
            int ii = 0;
            int ip = 0;
            int j = 0;
            int j2 = 0;
            int j3 = 0;
            int jb = 0;
            int jj = 0;
            int jm = 0;
            int jp = 0;
            int ju = 0;
            int k2 = 0;
            int km = 0;
            int kv = 0;
            int nb = 0;
            int nw = 0;
            int ldab = ab.LeadingDimension;
            DoubleComplex temporary = DoubleComplex.Zero;
            // The work arrays hold blocks up to 64 wide, which is why nb is capped at 64 below;
            // the 65th row is spare.
            Array2D<DoubleComplex> work13 = new Array2D<DoubleComplex>(65, 64);
            Array2D<DoubleComplex> work31 = new Array2D<DoubleComplex>(65, 64);
            Array1D<DoubleComplex> colJ;
            Array1D<DoubleComplex> workColumn;
            kv = ku + kl - 1;
            info = 0;

            //         Test the input parameters.

            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0)
            {
                info = -2;
            }
            else if (kl < 0)
            {
                info = -3;
            }
            else if (ku < 0)
            {
                info = -4;
            }
            else if (ldab < kl + kv + 2)
            {
                info = -6;
            }
            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZGBTRF", -info);
                return;
            }
            //
            //     Quick return if possible
            //
            if (m == 0 || n == 0)
            {
                return;
            }
            //
            //     Determine the block size for this environment
            //

            nb = Ilaenv(1, "ZGBTRF", " ", m, n, kl, ku);
            nb = Math.Min(nb, 64);
            // Blocking pays off only when a block fits within the subdiagonal band; otherwise the
            // unblocked routine is used.
            if (nb <= 1 || nb > kl)
            {
                //
                //        Use unblocked code
                //
                ZGBTF2(m, n, kl, ku, ab, ipiv, out info);
            }
            else
            {
                //
                //        Use blocked code
                //

                //
                //        Zero the superdiagonal elements of the work array WORK13
                //
                for (j = 0; j < nb; j++)
                {
                    // Only the strict upper triangle of work13 must be zero; the lower part is
                    // overwritten per block.
                    BlasKernels<DoubleComplex>.Fill(j, DoubleComplex.Zero, work13.Column(j));
                }
                //
                //        Zero the subdiagonal elements of the work array WORK31
                //
                for (j = 0; j < nb; j++)
                {
                    workColumn = work31.Column(j);
                    BlasKernels<DoubleComplex>.Fill(nb - j - 1, DoubleComplex.Zero, workColumn.From(j + 1));
                }
                //
                //        Set fill-in elements in columns KU+2 to KV to zero
                //
                for (j = ku + 1; j < Math.Min(kv + 1, n); j++)
                {
                    colJ = ab.Column(j);
                    BlasKernels<DoubleComplex>.Fill(kl - (kv - j) - 1, DoubleComplex.Zero, colJ.From(kv - j + 1));
                }

                //
                //        JU is the index of the last column affected by the current
                //        stage of the factorization
                //
                ju = 1;

                for (j = 0; j < Math.Min(m, n); j += nb)
                {
                    colJ = ab.Column(j);
                    jb = Math.Min(nb, Math.Min(m, n) - j);
                    // i2 counts the rows of A21 that stay inside ab, and i3 counts the rows of A31
                    // that fall below the band's lower edge, which are therefore held in work31.
                    i2 = Math.Min(kl - jb, m - j - jb);
                    i3 = Math.Min(jb, m - j - kl);

                    //
                    //           Factorize the current block of JB columns
                    //
                    for (jj = j; jj < j + jb; jj++)
                    {
                        //
                        //              Set fill-in elements in column JJ+KV to zero
                        //
                        if (jj + kv + 2 <= n)
                        {
                            BlasKernels<DoubleComplex>.Fill(kl, DoubleComplex.Zero, ab.Column(jj + kv + 1));
                        }
                        //
                        //              Find pivot and test for singularity. KM is the number of
                        //              subdiagonal elements in the current column.
                        //
                        km = Math.Min(kl, m - jj - 1);
                        jp = LinearAlgebra.AbsoluteMaxIndex(km + 1, ab.ColumnFrom(kv + 1, jj)) + 1;
                        // Inside a block, ipiv is kept relative to the block start j, which lets
                        // ZLASWP take ipiv.From(j); j is added back afterwards.
                        ipiv[jj] = jp + jj - j;
                        if (ab[kv + jp, jj] != DoubleComplex.Zero)
                        {
                            ju = Math.Max(ju, Math.Min(jj + ku + jp, n));
                            if (jp != 1)
                            {
                                //
                                //                    Apply interchange to columns J to J+JB-1
                                //
                                if (jp + jj < j + kl + 1)
                                {
                                    LinearAlgebra.Swap(jb, ab.VectorFrom(kv + jj - j + 1, j, ldab - 1), ab.VectorFrom(kv + jp + jj - j, j, ldab - 1));
                                }
                                else
                                {
                                    LinearAlgebra.Swap(jj - j, ab.VectorFrom(kv + jj - j + 1, j, ldab - 1), work31.Row(jp + jj - j - kl - 1));
                                    LinearAlgebra.Swap(j + jb - jj, ab.VectorFrom(kv + 1, jj, ldab - 1), ab.VectorFrom(kv + jp, jj, ldab - 1));
                                }
                            }
                            //
                            //                 Compute multipliers
                            //
                            LinearAlgebra.MultiplyInPlace(km, DoubleComplexOperations.Divide(DoubleComplex.One, ab[kv + 1, jj]), ab.ColumnFrom(kv + 2, jj));
                            //
                            //                 Update trailing submatrix within the band and within
                            //                 the current block
                            //
                            jm = Math.Min(ju, j + jb);
                            if (jm > jj + 1)
                            {
                                LinearAlgebra.RankUpdate(km, jm - jj - 1, -DoubleComplex.One, ab.ColumnFrom(kv + 2, jj), ab.VectorFrom(kv, jj + 1, ldab - 1), ab.From(kv + 1, jj + 1, ldab - 1));
                            }
                        }
                        else
                        {
                            //
                            //                 If pivot is zero, set INFO to the index of the pivot
                            //                 unless a zero pivot has already been found.
                            //
                            if (info == 0)
                                info = jj + 1;
                        }
                        //
                        //              Copy current column of A31 into the work array WORK31
                        //
                        nw = Math.Min(jj - j + 1, i3);
                        if (nw > 0)
                        {
                            LinearAlgebra.Copy(nw, ab.ColumnFrom(kv + kl - jj + j + 1, jj), work31.Column(jj - j));
                        }
                    }

                    if (j + jb < n)
                    {
                        //
                        //              Apply the row interchanges to the other blocks
                        //
                        j2 = Math.Min(ju - j, kv + 1) - jb;
                        j3 = Math.Max(0, ju - j - kv - 1);
                        GenericLapackRoutines<DoubleComplex>.O(j2, ab.From(kv - jb + 1, j + jb, ldab - 1), 1, jb, ipiv.From(j), 1);
                        //
                        //              Adjust the pivot indices
                        //
                        for (i = j; i < j + jb; i++)
                        {
                            ipiv[i] = ipiv[i] + j;
                        }
                        //
                        //              Apply the row interchanges to the rightmost columns
                        //              one column at a time
                        //
                        k2 = j + jb + j2;
                        // Fill-in columns are swapped one entry at a time, since the rows touched
                        // shift with each column; row ii starts at j + i because the earlier
                        // entries lie outside this column's band.
                        for (i = 0; i < j3; i++)
                        {
                            jj = k2 + i;
                            for (ii = j + i; ii < j + jb; ii++)
                            {
                                ip = ipiv[ii];
                                if (ip != ii + 1)
                                {
                                    temporary = ab[kv + ii - jj + 1, jj];
                                    ab[kv + ii - jj + 1, jj] = ab[kv + ip - jj, jj];
                                    ab[kv + ip - jj, jj] = temporary;
                                }
                            }
                        }
                        //
                        //              Update the relevant part of the trailing submatrix
                        //
                        if (j2 > 0)
                        {
                            // Computes U12 = inv(L11)*A12; the Schur updates that follow depend on
                            // this result.
                            LinearAlgebra.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, j2, DoubleComplex.One, ab.From(kv + 1, j, ldab - 1), ab.From(kv - jb + 1, j + jb, ldab - 1));
                            if (i2 > 0)
                            {
                                LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j2, jb, -DoubleComplex.One, ab.From(kv + jb + 1, j, ldab - 1), ab.From(kv - jb + 1, j + jb, ldab - 1), DoubleComplex.One, ab.From(kv + 1, j + jb, ldab - 1));
                            }
                            if (i3 > 0)
                            {
                                LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j2, jb, -DoubleComplex.One, work31, ab.From(kv - jb + 1, j + jb, ldab - 1), DoubleComplex.One, ab.From(kv + kl - jb + 1, j + jb, ldab - 1));
                            }
                        }
                        if (j3 > 0)
                        {
                            //
                            //                 Copy the lower triangle of the block into the work array WORK13
                            //
                            for (jj = 0; jj < j3; jj++)
                            {
                                workColumn = work13.Column(jj);
                                for (ii = jj; ii < jb; ii++)
                                {
                                    workColumn[ii] = ab[ii - jj, jj + j + kv + 1];
                                }
                            }
                            LinearAlgebra.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, j3, DoubleComplex.One, ab.From(kv + 1, j, ldab - 1), work13);
                            if (i2 > 0)
                            {
                                LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i2, j3, jb, -DoubleComplex.One, ab.From(kv + jb + 1, j, ldab - 1), work13, DoubleComplex.One, ab.From(jb, j + kv + 1, ldab - 1));
                            }
                            if (i3 > 0)
                            {
                                LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, i3, j3, jb, -DoubleComplex.One, work31, work13, DoubleComplex.One, ab.From(kl, j + kv + 1, ldab - 1));
                            }
                            //
                            //                 Copy the lower triangle back from the work array WORK13
                            //
                            for (jj = 0; jj < j3; jj++)
                            {
                                workColumn = work13.Column(jj);
                                for (ii = jj; ii < jb; ii++)
                                {
                                    ab[ii - jj, jj + j + kv + 1] = workColumn[ii];
                                }
                            }
                        }
                    }
                    else
                    {
                        //
                        //              Adjust the pivot indices
                        //
                        for (i = j; i < j + jb; i++)
                        {
                            ipiv[i] = ipiv[i] + j;
                        }
                    }

                    //
                    //           Partially undo the interchanges in the current block
                    //
                    for (jj = j + jb - 1; jj >= j; jj--)
                    {
                        // ipiv is absolute here, so subtracting jj recovers the one-based offset
                        // jp.
                        jp = ipiv[jj] - jj;
                        if (jp != 1)
                        {
                            if (jp + jj < j + kl + 1)
                            {
                                LinearAlgebra.Swap(jj - j, ab.VectorFrom(kv + jj - j + 1, j, ldab - 1), ab.VectorFrom(kv + jp + jj - j, j, ldab - 1));
                            }
                            else
                            {
                                LinearAlgebra.Swap(jj - j, ab.VectorFrom(kv + jj - j + 1, j, ldab - 1), work31.Row(jp + jj - j - kl - 1));
                            }
                        }
                        //
                        //              Copy the current column of A31 back into place
                        //
                        nw = Math.Min(i3, jj - j + 1);
                        if (nw > 0)
                        {
                            // Copies back the A31 values that the pivoting in work31 updated, in
                            // reverse column order to match the undo.
                            LinearAlgebra.Copy(nw, work31.Column(jj - j), ab.ColumnFrom(kv + kl - jj + j + 1, jj));
                        }
                    }
                }
            }
        }
    }
}
