using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;
namespace Extreme
{
    partial class LapackRoutines
    {
        /// <summary>
        /// FORTRAN ZGEQPF computes a QR factorization with column pivoting of a COMPLEX m by n matrix A: A*P = Q*R.
        /// </summary>
        /// <param name="m">The number of rows to be operated on; m &gt;= 0.</param>
        /// <param name="n">The number of columns to be operated on; n &gt;= 0.</param>
        /// <param name="a">A is COMPLEX*16 array, dimension (LDA,N). On entry, the M-by-N matrix A.</param>
        /// <param name="jpvt">jpvt is INTEGER array, dimension (N). On entry, if JPVT(i) .ne. 0, the i-th column of A is permuted to the front of A*P (a leading column); if JPVT(i) = 0,
        /// the i-th column of A is a free column. On exit, if JPVT(i) = k, then the i-th column of A*P was the k-th column of A.</param>
        /// <param name="tau">tau is COMPLEX*16 array, dimension (min(M,N)). The scalar factors of the elementary reflectors.</param>
        /// <param name="work">work is COMPLEX*16 array, dimension (3*N)</param>
        /// <param name="rwork">rwork is DOUBLE PRECISION array, dimension (2*N).</param>
        /// <param name="info">= 0: successful exit; &lt; 0: if info = -i, the i-th argument had an illegal value.</param>
        public static void ZGEQPF(int m, int n, Array2D<DoubleComplex> a, Array1D<int> jpvt, Array1D<DoubleComplex> tau, Array1D<DoubleComplex> work, Array1D<double> rwork, out int info)
        {
            info = 0;
            LinearAlgebraOperations<double, DoubleComplex> LinearAlgebra = CoreImplementations.LinearAlgebra;
            int k = 0;
            int ma = 0;
            int lda = 0;
            int mn = 0;
            int ioff = 0;
            double epsilon_1 = 0.0;
            double cmax = 0.0;
            double smax = 0.0;
            DoubleComplex tmp = DoubleComplex.Zero;

            // Only the leading dimension is validated; the sizes of a, jpvt, tau, work and rwork
            // are taken on trust from the caller.
            lda = a.LeadingDimension;

            //
            //  Test the input arguments
            //
            info = 0;
            if (m < 0)
            {
                info = -1;
            }
            else if (n < 0)
            {
                info = -2;
            }
            else if (lda < Math.Max(1, m))
            {
                info = -4;
            }
            if (info != 0)
            {
                LinearAlgebra.XERBLA("ZGEQPF", -info);
                return;
            }

            //
            //  Move initial columns up front
            //
            mn = Math.Min(m, n);
            // The square root of machine epsilon is the threshold below which a downdated column
            // norm is treated as too inaccurate and recomputed.
            epsilon_1 = Math.Sqrt(DLAMCH('E'));
            k = 0;
            // On entry jpvt flags leading columns with nonzero entries; on exit every entry holds
            // a one-based original column index, so every branch below must write jpvt[j].
            for (int j = 0; j < n; j++)
            {
                if (jpvt[j] != 0)
                {
                    if (j != k)
                    {
                        LinearAlgebra.Swap(m, a.Column(j), a.Column(k));
                        // The column moved out of slot k takes the index already recorded there;
                        // slot k gets the one-based index j + 1.
                        jpvt[j] = jpvt[k];
                        jpvt[k] = j + 1;
                    }
                    else
                    {
                        jpvt[j] = j + 1;
                    }
                    k = k + 1;
                }
                else
                {
                    jpvt[j] = j + 1;
                }
            }
            // After this line k is the zero-based index of the last leading column, or -1 when no
            // column was flagged.
            k = k - 1;
            //
            //  Factorize fixed columns
            //      =======================
            //
            //  Compute the QR factorization of fixed columns and update
            //  remaining columns.
            //
            if (k + 1 > 0)
            {
                // With more flagged columns than rows, only m reflectors can be formed; for
                // example, k + 1 = 5 and m = 3 gives ma = 3.
                ma = Math.Min(k + 1, m);
                ZGEQR2(m, ma, a, tau, work, out info);
                if (ma < n)
                {
                    // Applies Q' from the fixed-column factorization to the remaining columns, so
                    // the free-column norms below are taken on the updated data.
                    O(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose, m, n - ma, ma, a, tau, a.From(0, ma), work, out info);
                }
            }

            //
            //  Factorize free columns
            //
            if (k + 1 < mn)
            {
                ioff = k + 1;

                //
                //  Compute the pivot column norms and store them in RWORK(1:N)
                //
                for (int i1 = ioff; i1 < n; i1++)
                {
                    // The first half of rwork holds the running partial norms and the second half
                    // keeps the norm last computed exactly, which is the reference for the
                    // downdate test.
                    rwork[i1] = LinearAlgebra.TwoNorm(m - k - 1, a.ColumnFrom(k + 1, i1));
                    rwork[n + i1] = rwork[i1];
                }

                for (int j = ioff; j < mn; j++)
                {
                    //
                    //  Determine ith pivot column and swap if necessary
                    //
                    ArraySlice<DoubleComplex> row_j = a.Row(j);
                    // Pivots on the largest partial norm among the remaining columns; the index is
                    // relative to j.
                    int pvt = j + LinearAlgebra.AbsoluteMaxIndex(n - j, rwork.From(j));

                    if (pvt != j)
                    {
                        LinearAlgebra.Swap(m, a.Column(pvt), a.Column(j));
                        // k is reused here as scratch for the one-based pivot index; its earlier
                        // meaning is no longer needed at this point.
                        k = jpvt[pvt] - 1;
                        jpvt[pvt] = jpvt[j];
                        jpvt[j] = k + 1;
                        rwork[pvt] = rwork[j];
                        rwork[n + pvt] = rwork[n + j];
                    }

                    //
                    //  Generate elementary reflector H(i)
                    //
                    tmp = a[j, j];
                    // The reflector's tail starts at row j + 1, or at row m - 1 when j is the last
                    // row, so the vector view stays in range.
                    ZLARFG(m - j, ref tmp, a.ColumnFrom(Math.Min(j + 2, m) - 1, j), out tau.Values[tau.GetIndex(j)]);
                    a[j, j] = tmp;

                    if (j + 1 < n)
                    {
                        //
                        //  Apply H(i)' to A(k:m,i+1:n) from the left
                        //
                        tmp = a[j, j];
                        // The stored diagonal temporarily becomes 1 so that column j reads as the
                        // full Householder vector v; the beta value is restored right after.
                        a[j, j] = DoubleComplex.One;
                        // Passing the conjugate of tau applies H(i)' rather than H(i).
                        ZLARF(MatrixOperationSide.Left, m - j, n - j - 1, a.ColumnFrom(j, j), DoubleComplex.Conjugate(tau[j]), a.From(j, j + 1), work);
                        a[j, j] = tmp;
                    }

                    //
                    //  Update partial column norms
                    //
                    for (int i1 = j + 1; i1 < n; i1++)
                    {
                        // A column whose norm is already exactly zero stays zero and is skipped,
                        // which also avoids dividing by it.
                        if (rwork[i1] != 0.0)
                        {
                            //
                            //  NOTE: The following 4 lines follow from the
                            //        analysis in Lapack Working Note 176.
                            //
                            smax = DoubleComplex.Abs(row_j[i1]) / rwork[i1];
                            // Computes 1 - (|a[j,i1]|/norm)^2 as a product to limit cancellation,
                            // clamped at zero against rounding. For example, a ratio of 0.6 gives
                            // 0.64.
                            smax = Math.Max(0.0, (1.0 + smax) * (1.0 - smax));
                            // Scales the remaining fraction by how far the norm has already shrunk
                            // since it was last computed exactly; when the result is small, too
                            // much accuracy has been lost.
                            cmax = smax * Elementary.Pow(rwork[i1] / rwork[n + i1], 2);
                            if (cmax <= epsilon_1)
                            {
                                // When no rows remain below j, the column has nothing left to
                                // measure and its norm becomes zero.
                                if (m - j - 1 > 0)
                                {
                                    rwork[i1] = LinearAlgebra.TwoNorm(m - j - 1, a.ColumnFrom(j + 1, i1));
                                    rwork[n + i1] = rwork[i1];
                                }
                                else
                                {
                                    rwork[i1] = 0.0;
                                    rwork[n + i1] = 0.0;
                                }
                            }
                            else
                            {
                                // The cheap downdate: the new norm equals the old norm times
                                // sqrt(1 - ratio^2).
                                rwork[i1] = rwork[i1] * Math.Sqrt(smax);
                            }
                        }
                    }
                }
            }
        }

    }
}
