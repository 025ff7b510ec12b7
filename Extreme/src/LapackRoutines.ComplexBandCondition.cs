using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    partial class LapackRoutines
    {
        /// <summary>
        /// FORTRAN ZGBCON estimates the reciprocal of the condition number of a complex general band matrix A, in either the 1-norm or the infinity-norm.
        /// </summary>
        /// <param name="norm">In is CHARACTER*1. Specifies whether the 1-norm condition number or the infinity-norm condition
        /// number is required: = '1' or 'O': 1-norm; = 'I': Infinity-norm.</param>
        /// <param name="n">n is INTEGER. The order of the matrix A.  N &gt; 0.</param>
        /// <param name="kl">kl is INTEGER. The number of subdiagonals within the band of A.  KL &gt;= 0.</param>
        /// <param name="ku">ku is INTEGER. The number of superdiagonals within the band of A.  KU &gt;= 0.</param>
        /// <param name="ab">ab is COMPLEX*16 array, dimension (LDAB,N). Details of the LU factorization of the band matrix A, as computed by ZGBTRF.  U is stored as an upper triangular band
        /// matrix with KL+KU superdiagonals in rows 1 to KL+KU+1, and the multipliers used during the factorization are stored in rows KL+KU+2 to 2*KL+KU+1.</param>
        /// <param name="ipiv">ipiv is INTEGER array, dimension (N). The pivot indices; for 1 &lt;= i &lt;= N, row i of the matrix was interchanged with row IPIV(i).</param>
        /// <param name="anorm">anorm is DOUBLE PRECISION. If norm = '1' or 'O', the 1-norm of the original matrix A. If norm = 'I', the infinity-norm of the original matrix A.</param>
        /// <param name="rcond">rcond is DOUBLE PRECISION. The reciprocal of the condition number of the matrix A, computed as RCOND = 1/(ANORM * AINVNM), where AINVNM is an
        /// estimate of the 1-norm of inv(A) computed in this routine.</param>
        /// <param name="work">work is COMPLEX*16 array, dimension (2*N).</param>
        /// <param name="rwork">rwork is DOUBLE PRECISION array, dimension (N).</param>
        /// <param name="info">= 0:  successful exit; &lt; 0: if info = -i, the i-th argument had an illegal value.</param>
        public static void ZGBCON(MatrixNorm norm, int n, int kl, int ku, Array2D<DoubleComplex> ab, Array1D<int> ipiv, double anorm, out double rcond, Array1D<DoubleComplex> work, Array1D<double> rwork, out int info)
        {
            rcond = 0;
            info = 0;
            LinearAlgebraOperations<double, DoubleComplex> LinearAlgebra = CoreImplementations.LinearAlgebra;
            bool onenrm = false;
            MatrixNorm normin;
            int j = 0;
            int jp = 0;
            int kase = 0;
            int kase1 = 0;
            double scale = 0.0;
            int ldab = ab.LeadingDimension;
            DoubleComplex temporary;

            Array1D<int> isave = new Array1D<int>(3);
            // agz is a shared delegate set lazily to Cabs1 (|re| + |im|), which is cheaper than
            // the modulus and is used for the overflow bound.
            if (agz == null)
                agz = Cabs1;
            Func<DoubleComplex, double> boundFunction = agz;

            //         Test the input parameters.

            info = 0;

            // Both sides test OneNorm, so only OneNorm and InfinityNorm pass the check that
            // follows.
            onenrm = norm == MatrixNorm.OneNorm
                    || norm == MatrixNorm.OneNorm;
            if (!onenrm && norm != MatrixNorm.InfinityNorm)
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
            else if (ldab < 2 * kl + ku + 1)
            {
                info = -6;
            }
            else if (anorm < 0.0)
            {
                info = -8;
            }
            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZGBCON", -info);
                return;
            }

            //
            //      Quick return if possible
            //
            rcond = 0.0;
            // An empty matrix is treated as perfectly conditioned; a zero anorm leaves rcond at 0.
            if (n == 0)
            {
                rcond = 1.0;
                return;
            }
            else if (anorm == 0.0)
            {
                return;
            }

            // The safe minimum drives the overflow guard on the rescaled vector below.
            double smlnum = DLAMCH('S');
            //
            //      Estimate the norm of inv(A).
            //
            double ainvnm = 0.0;
            normin = MatrixNorm.OneNorm;
            if (onenrm)
            {
                // ZLACN2 asks for A*x or A'*x through kase; for the infinity norm the roles swap,
                // because ||A||_inf = ||A'||_1.
                kase1 = 1;
            }
            else
            {
                kase1 = 2;
            }
            // kd is the zero-based row in ab where the multipliers begin, just below the diagonal
            // of U at row kl + ku.
            int kd = kl + ku + 1;
            bool lnoti = kl > 0;
            kase = 0;
            while (true)
            {
                // Reverse communication: the estimator reads and writes x in work[0..n-1] and uses
                // work[n..] as scratch; kase == 0 means the estimate is complete.
                ZLACN2(n, work.From(n), work, ref ainvnm, ref kase, isave);
                if (kase == 0)
                {
                    break;
                }

                if (kase == kase1)
                {
                    //
                    //              Multiply by inv(L).
                    //
                    if (lnoti)
                    {
                        for (j = 0; j < n - 1; j++)
                        {
                            // Near the bottom, fewer than kl multipliers exist; for example, n =
                            // 5, kl = 2, j = 3 gives lm = 1.
                            int lm = Math.Min(kl, n - j - 1);
                            // The pivot indices are one-based; the swap must come before the
                            // multiplier update, matching the order in which the factorization
                            // applied them.
                            jp = ipiv[j] - 1;
                            temporary = work[jp];
                            if (jp != j)
                            {
                                work[jp] = work[j];
                                work[j] = temporary;
                            }
                            LinearAlgebra.MultiplyAndAddInPlace(lm, -temporary, ab.ColumnFrom(kd, j), work.From(j + 1));
                        }
                    }
                    //
                    //              Multiply by inv(U).
                    //
                    ZLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, ab, work, out scale, rwork, out info);
                }
                else
                {
                    //
                    //              Multiply by inv(U').
                    //
                    ZLATBS(MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, normin, n, kl + ku, ab, work, out scale, rwork, out info);
                    //
                    //              Multiply by inv(L').
                    //
                    if (lnoti)
                    {
                        for (j = n - 2; j >= 0; j--)
                        {
                            int lm = Math.Min(kl, n - j - 1);
                            // Applies L' in reverse order: the dot product comes first and the
                            // pivot swap is undone afterwards.
                            work[j] = work[j] - LinearAlgebra.ConjugateDotProduct(lm, ab.ColumnFrom(kd, j), work.From(j + 1));
                            jp = ipiv[j] - 1;
                            if (jp != j)
                            {
                                temporary = work[jp];
                                work[jp] = work[j];
                                work[j] = temporary;
                            }
                        }
                    }
                }
                //
                //           Divide X by 1/SMLNUM if doing so will not cause overflow.
                //
                normin = MatrixNorm.OneNorm;
                // ZLATBS may have scaled the solution down to avoid overflow. Dividing by that
                // scale is allowed only when the result stays below 1/smlnum; otherwise the
                // routine gives up with rcond = 0.
                if (scale != 1.0)
                {
                    int ix = LinearAlgebra.AbsoluteMaxIndex(n, work);
                    if (scale < boundFunction(work[ix]) * smlnum || scale == 0.0)
                    {
                        return;
                    }
                    ZDRSCL(n, scale, work);
                }
            }

            if (ainvnm != 0.0)
            {
                // Written as two divisions rather than 1/(ainvnm*anorm) so that the product cannot
                // overflow.
                rcond = 1.0 / ainvnm / anorm;
            }
        }
    }
}
