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
        /// FORTRAN ZGBTF2 computes an LU factorization of a complex m-by-n band matrix A using partial pivoting with row interchanges.
        /// This is the unblocked version of the algorithm.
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
        public static void ZGBTF2(int m, int n, int kl, int ku, Array2D<DoubleComplex> ab, Array1D<int> ipiv, out int info)
        {
            info = 0;
            LinearAlgebraOperations<double, DoubleComplex> LinearAlgebra = CoreImplementations.LinearAlgebra;
            int km = 0;
            int ju = 0;
            int kv = 0;
            int jp = 0;
            int j = 0;
            int ldab = ab.LeadingDimension;
            // kv is the zero-based row of the top fill-in band, because ab reserves kl extra rows
            // above U for superdiagonals created by pivoting.
            kv = ku + kl - 1;
            info = 0;
            //
            //     Test the input parameters.
            //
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
                LinearAlgebra.XERBLA("ZGBTF2", -info);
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
            //     Gaussian elimination with partial pivoting
            //
            //     Set fill-in elements in columns KU+2 to KV to zero.
            //
            for (j = ku + 1; j < Math.Min(kv + 1, n); j++)
            {
                Array1D<DoubleComplex> colJ = ab.Column(j);
                BlasKernels<DoubleComplex>.Fill(kl - (kv - j) - 1, DoubleComplex.Zero, colJ.From(kv - j + 1));
            }
            //
            //     JU is the index of the last column affected by the current
            //     stage of the factorization.
            //
            ju = 1;

            for (j = 0; j < Math.Min(m, n); j++)
            {
                //
                //        Set fill-in elements in column J+KV to zero.
                //
                if (j + kv + 2 <= n)
                {
                    BlasKernels<DoubleComplex>.Fill(kl, DoubleComplex.Zero, ab.Column(j + kv + 1));
                }
                //
                //        Find pivot and test for singularity. KM is the number of
                //        subdiagonal elements in the current column.
                //
                km = Math.Min(kl, m - j - 1);
                // jp is a one-based offset from the diagonal, so ipiv stores the absolute
                // one-based row j + jp.
                jp = LinearAlgebra.AbsoluteMaxIndex(km + 1, ab.ColumnFrom(kv + 1, j)) + 1;
                ipiv[j] = jp + j;
                if (ab[kv + jp, j] != DoubleComplex.Zero)
                {
                    // The swapped row reaches at most ku + jp - 1 columns past j, which widens the
                    // set of affected columns.
                    ju = Math.Max(ju, Math.Min(j + ku + jp, n));
                    if (jp != 1)
                    {
                        //
                        //              Apply interchange to columns J to JU
                        //
                        LinearAlgebra.Swap(ju - j, ab.VectorFrom(kv + jp, j, ldab - 1), ab.VectorFrom(kv + 1, j, ldab - 1));
                    }
                    if (km > 0)
                    {
                        //
                        //              Compute multipliers
                        //
                        LinearAlgebra.MultiplyInPlace(km, DoubleComplexOperations.Divide(DoubleComplex.One, ab[kv + 1, j]), ab.ColumnFrom(kv + 2, j));
                        //
                        //              Update trailing submatrix within the band
                        //
                        if (ju > j + 1)
                        {
                            LinearAlgebra.RankUpdate(km, ju - j - 1, -DoubleComplex.One, ab.ColumnFrom(kv + 2, j), ab.VectorFrom(kv, j + 1, ldab - 1), ab.From(kv + 1, j + 1, ldab - 1));
                        }
                    }
                }
                else
                {
                    //
                    //           If pivot is zero, set INFO to the index of the pivot
                    //           unless a zero pivot has already been found.
                    //
                    if (info == 0)
                        info = j + 1;
                }
            }
        }

    }
}
