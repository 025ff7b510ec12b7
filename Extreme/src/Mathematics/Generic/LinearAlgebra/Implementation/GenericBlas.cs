/*
 * Implements complex-valued BLAS routines over a generic real component type T. They cover
 * matrix-matrix multiply with accumulation (GEMM), matrix-vector multiply with accumulation
 * (GEMV), and the conjugated and unconjugated rank-one updates (GERC, GERU). Each method first
 * checks its sizes, leading dimensions and strides. The first failing argument goes to XERBLA by
 * its BLAS position number, and the method returns without writing its output. Quick exits follow
 * for empty sizes or trivial scalars. Matrices are walked column by column through Column and Row
 * views: unit-stride cases go to BlasKernels helpers, and strided cases index the underlying 1-D
 * arrays by hand.
 */
using System;

using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
    /// <summary>
    /// Base class for implementations of linear algebra operations for generic types.
    /// </summary>
    public partial class GenericBlas<T> : Extreme.Mathematics.Implementation.LinearAlgebraOperations<T, Complex<T>>
    {
        #region Generic

        #region Complex numbers

        #region BLAS level 3

        #region ZGEMM

        /// <summary>
        /// <code>C := alpha*op( A )*op( B ) + beta*C</code>,
        /// </summary>
        /// <remarks>
        /// <para>
        /// Implementation of the GEMM algorithm for the <i>Extreme.Numerics</i>
        /// library.
        /// </para>
        /// </remarks>
        public override void MultiplyAndAddInPlace(TransposeOperation transa, TransposeOperation transb, int m, int n, int k, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, Complex<T> beta, Array2D<Complex<T>> c)
        {
            // Depending on the branch, temp holds either the scalar weight applied to a whole
            // column of A or one finished inner product for a single entry of C.
            Complex<T> temp;
            int info = 0, j = 0, lda, ldb, ldc = 0, nrowa, ncola, nrowb;
            int l = 0;
            bool nota, notb, ctransa, ctransb;

            #region Checking the argument for plausibility

            // A leading dimension is the storage distance between columns, so it must cover at
            // least the number of stored rows of that operand; the checks below enforce this.
            lda = a.LeadingDimension;
            ldb = b.LeadingDimension;
            ldc = c.LeadingDimension;

            // ConjugateTranspose sets neither nota nor a plain-transpose test, so the branches
            // below test ctransa first and treat any other non-None value as a plain transpose.
            nota = transa == TransposeOperation.None;
            notb = transb == TransposeOperation.None;
            ctransa = transa == TransposeOperation.ConjugateTranspose;
            ctransb = transb == TransposeOperation.ConjugateTranspose;

            // The stored shape of A depends on op: without transpose A is m by k, otherwise A is
            // stored k by m. Example: m=2, k=3, transa=Transpose gives nrowa=3, so lda must be at
            // least 3.
            if (nota)
            {
                nrowa = m;
                ncola = k;
            }
            else
            {
                nrowa = k;
                ncola = m;
            }
            // Only B's row count feeds the ldb check: B has k rows when used as is and n rows when
            // transposed.
            if (notb)
                nrowb = k;
            else
                nrowb = n;

            /* Test the input parameters. */
            info = 0;
            // The error codes are the 1-based positions of the arguments in the BLAS ZGEMM
            // signature, so a bad lda reports 8 and a bad ldc reports 13. Only the first failing
            // test in this chain is reported.
            if ((!nota) && (!ctransa) && transa != TransposeOperation.Transpose)
            {
                info = 1;
            }
            else if ((!notb) && (!ctransb) && transb != TransposeOperation.Transpose)
            {
                info = 2;
            }
            else if (m < 0)
            {
                info = 3;
            }
            else if (n < 0)
            {
                info = 4;
            }
            else if (k < 0)
            {
                info = 5;
            }
            else if (lda < Math.Max(1, nrowa))
            {
                info = 8;
            }
            else if (ldb < Math.Max(1, nrowb))
            {
                info = 10;
            }
            else if (ldc < Math.Max(1, m))
            {
                info = 13;
            }
            if (info != 0)
            {
                // After reporting, the method returns with C unchanged.
                XERBLA("ZGEMM ", info);
                return;
            }

            #endregion

            /*     Quick return if possible. */
            if (m == 0 || n == 0 || ((object.Equals(alpha, Complex<T>.Zero) || k == 0) && object.Equals(beta, Complex<T>.One)))
            {
                // C already equals the result when it has no entries, or when the product term
                // vanishes (alpha zero or k zero) and beta is one, so nothing is written.
                return;
            }

            /*     And when  alpha.eq.zero. */
            if (object.Equals(alpha, Complex<T>.Zero))
            {
                // With alpha zero only beta*C remains. A zero beta fills with zeros instead of
                // multiplying, so NaN or infinite values already in C are overwritten rather than
                // carried into the result.
                if (object.Equals(beta, Complex<T>.Zero))
                {
                    for (j = 0; j < n; j++)
                    {
                        // Column views write straight into c, so every update below is in place.
                        var Cj = c.Column(j);

                        BlasKernels<Complex<T>>.Fill(m, Complex<T>.Zero, Cj);
                    }
                }
                else
                {
                    for (j = 0; j < n; j++)
                    {
                        var Cj = c.Column(j);

                        BlasKernels<T>.Scale(m, beta, Cj);
                    }
                }

                return;
            }

            /*     Start the operations. */
            if (notb)
            {
                // Column j of C is built as a linear combination of the k columns of A, each
                // weighted by alpha*B[l,j]. C is scaled by beta (or cleared) first, so the
                // additions accumulate onto beta*C.
                if (nota)
                {

                    /*           Form  C := alpha*A*B + beta*C. */


                    for (j = 0; j < n; j++)
                    {
                        var Cj = c.Column(j);
                        var Bj = b.Column(j);

                        // A beta of one leaves the column as it is; a zero beta clears it without
                        // reading the old values.
                        if (object.Equals(beta, Complex<T>.Zero))
                        {
                            BlasKernels<Complex<T>>.Fill(m, Complex<T>.Zero, Cj);
                        }
                        else if (!object.Equals(beta, Complex<T>.One))
                        {
                            BlasKernels<T>.Scale(m, beta, Cj);
                        }

                        for (l = 0; l < k; l++)
                        {
                            var Al = a.Column(l);
                            // Zero entries of B skip the whole column update. Example: if column j
                            // of B is (0, 2i), only the second column of A is added, scaled by
                            // alpha*2i.
                            if (!object.Equals(Bj[l], Complex<T>.Zero))
                            {
                                temp = Operations<Complex<T>>.Multiply(alpha, Bj[l]);
                                // AddScaled adds temp times the m entries of column l of A to
                                // column j of C.
                                BlasKernels<T>.AddScaled(m, Cj, temp, Al);
                            }
                        }
                    }
                }
                else if (ctransa)
                {
                    /*           Form  C := alpha*conjg( A' )*B + beta*C      */


                    {
                        // Row i of conjg(A') comes from column i of A, which holds k entries
                        // because A is stored k by m. So each C[i,j] is a single conjugated dot
                        // product of length k with column j of B.
                        for (j = 0; j < n; j++)
                        {
                            var Bj = b.Column(j);
                            var Cj = c.Column(j);                            

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.ConjugateDot(k, Ai, Bj));
                                // With beta zero the old C[i,j] is never read, so whatever C held
                                // before cannot reach the result.
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }
                    }
                }
                else
                {
                    /*           Form  C := alpha*A'*B + beta*C      */

                    {
                        // Plain transpose: the same entry-by-entry inner-product scheme as above,
                        // but with an unconjugated dot of column i of A and column j of B.
                        for (j = 0; j < n; j++)
                        {
                            var Bj = b.Column(j);
                            var Cj = c.Column(j);

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.Dot(k, Ai, Bj));
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }
                    }
                }
            }
            else
            {
                // Here B is transposed and stored n by k, so column j of op(B) is row j of B, and
                // Row(j) yields its k entries.
                if (nota)
                {
                    if (ctransb)
                    {
                        /*           Form  C := alpha*A*conjg( B' ) + beta*C. */

                        for (j = 0; j < n; j++)
                        {
                            var Cj = c.Column(j);
                            var Br = b.Row(j);

                            if (object.Equals(beta, Complex<T>.Zero))
                            {
                                BlasKernels<Complex<T>>.Fill(m, Complex<T>.Zero, Cj);
                            }
                            else if (!object.Equals(beta, Complex<T>.One))
                            {
                                BlasKernels<T>.Scale(m, beta, Cj);
                            }

                            for (l = 0; l < k; l++)
                            {
                                var Al = a.Column(l);
                                if (!object.Equals(Br[l], Complex<T>.Zero))
                                {
                                    // The weight for column l of A is alpha times the conjugate of
                                    // B[j,l]. ConjugateMultiply applied to the B entry supplies
                                    // the conjugation that conjg(B') needs.
                                    temp = Operations<Complex<T>>.ConjugateMultiply(Br[l], alpha);
                                    BlasKernels<T>.AddScaled(m, Cj, temp, Al);
                                }
                            }
                        }
                    }
                    else
                    {
                        /*           Form  C := alpha*A*B' + beta*C */

                        for (j = 0; j < n; j++)
                        {
                            // This is the same column accumulation as the untransposed case, with
                            // B[j,l] from row j of B in place of B[l,j].
                            var Cj = c.Column(j);
                            var Br = b.Row(j);

                            if (object.Equals(beta, Complex<T>.Zero))
                            {
                                BlasKernels<Complex<T>>.Fill(m, Complex<T>.Zero, Cj);
                            }
                            else if (!object.Equals(beta, Complex<T>.One))
                            {
                                BlasKernels<T>.Scale(m, beta, Cj);
                            }

                            for (l = 0; l < k; l++)
                            {
                                var Al = a.Column(l);
                                if (!object.Equals(Br[l], Complex<T>.Zero))
                                {
                                    temp = Operations<Complex<T>>.Multiply(alpha, Br[l]);
                                    BlasKernels<T>.AddScaled(m, Cj, temp, Al);
                                }
                            }
                        }
                    }
                }
                else if (ctransa)
                {
                    // Each C[i,j] sums, over l, products of column i of A with row j of B, both
                    // conjugated as the formula requires. The B entry is conjugated explicitly and
                    // the A entry through ConjugateMultiply; alpha and beta are then applied as in
                    // the other inner-product branches.
                    if (ctransb)
                    {
                        /*           Form  C := alpha*conjg( A' )*conjg( B' ) + beta*C */

                        for (j = 0; j < n; j++)
                        {
                            var Br = b.Row(j);
                            var Cj = c.Column(j);

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                // This explicit loop runs over k terms: the first k entries of
                                // column i of A (A is k by m) and of row j of B (B is n by k).
                                for (l = 0; l < k; l++)
                                {
                                    temp = Operations<Complex<T>>.Add(temp, Operations<Complex<T>>.ConjugateMultiply(Ai[l], Complex<T>.Conjugate(Br[l])));
                                }
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }

                    }
                    else
                    {
                        /*           Form  C := alpha*conjg( A' )*B' + beta*C */

                        for (j = 0; j < n; j++)
                        {
                            // Mixed case: a conjugated dot of column i of A with row j of B, over
                            // k entries, through ConjugateDot.
                            var Br = b.Row(j);
                            var Cj = c.Column(j);

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.ConjugateDot(k, Ai, Br));
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }

                    }
                }
                else
                {
                    // Op(A) rows are A's columns taken unchanged, so this explicit loop conjugates
                    // only the B entries.
                    if (ctransb)
                    {
                        /*           Form  C := alpha*A'*conjg( B' ) + beta*C */

                        for (j = 0; j < n; j++)
                        {
                            var Br = b.Row(j);
                            var Cj = c.Column(j);

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                for (l = 0; l < k; l++)
                                {
                                    temp = Operations<Complex<T>>.Add(temp, Operations<Complex<T>>.Multiply(Ai[l], Complex<T>.Conjugate(Br[l])));
                                }
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }

                    }
                    else
                    {
                        /*           Form  C := alpha*A'*B' + beta*C */

                        for (j = 0; j < n; j++)
                        {
                            // Both operands are plainly transposed: an unconjugated dot of column
                            // i of A with row j of B.
                            var Br = b.Row(j);
                            var Cj = c.Column(j);

                            for (int i = 0; i < m; i++)
                            {
                                var Ai = a.Column(i);

                                temp = Complex<T>.Zero;
                                temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.Dot(k, Ai, Br));
                                if (object.Equals(beta, Complex<T>.Zero))
                                    Cj[i] = Operations<Complex<T>>.Multiply(alpha, temp);
                                else
                                    Cj[i] = Operations<Complex<T>>.Add(Operations<Complex<T>>.Multiply(alpha, temp), Operations<Complex<T>>.Multiply(beta, Cj[i]));
                            }
                        }

                    }
                }
            }
        }

        #endregion

        #endregion

        #region BLAS level 2

        #region ZGEMV

        /// <summary>
        /// Matrix-vector product: <code>y := alpha*A*x + beta*y</code>, <code>y := alpha*A'*x + beta*y</code>
        /// or <code>y := alpha*conjg( A' )*x + beta*y</code>
        /// </summary>
        public override void MultiplyAndAddInPlace(TransposeOperation trans, int m, int n, Complex<T> alpha, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x, Complex<T> beta, ArraySlice<Complex<T>> y)
        {
            Complex<T> temp;
            int info = 0, kx = 0, leny = 0, lenx = 0, jaxis, i;
            int ky, jaxisT, jy1, jx1;
            int iy;
            bool noconj;
            int ix;
            // The slices serve both as views for the unit-stride kernel calls and as raw 1-D
            // arrays walked with their strides in the loops below. Either stride may be negative.
            int lda = a.LeadingDimension;
            var vx = x.AsArray1D(); 
            int incx = x.Stride;
            var vy = y.AsArray1D(); 
            int incy = y.Stride;

            /*     Test the input parameters. */
            info = 0;
            // The error numbers follow ZGEMV argument positions (trans 1, m 2, n 3, lda 6, incx 8,
            // incy 11). A zero stride is rejected because every step of the walks below would hit
            // the same element.
            if (!(trans == TransposeOperation.None || trans == TransposeOperation.Transpose ||
                trans == TransposeOperation.ConjugateTranspose))
                info = 1;
            else if (m < 0)
            {
                info = 2;
            }
            else if (n < 0)
            {
                info = 3;
            }
            else if (lda < (Math.Max(1, m)))
            {
                info = 6;
            }
            else if (incx == 0)
            {
                info = 8;
            }
            else if (incy == 0)
            {
                info = 11;
            }
            if (info != 0)
            {
                XERBLA("ZGEMV ", info);
                return;
            }

            /*     Quick return if possible. */

            if ((m == 0 || n == 0) || (object.Equals(alpha, Complex<T>.Zero) && object.Equals(beta, Complex<T>.One)))
                return;

            // Used only when trans is not None: true selects the plain transpose, false the
            // conjugate transpose.
            noconj = trans == TransposeOperation.Transpose;

            /*     Set  LENX  and  LENY, the lengths of the vectors x and y, and set 
            up the start points in  X  and  Y. */

            if (trans == TransposeOperation.None)
            {
                // Without transpose, x runs along the n columns and y along the m rows;
                // transposed, the roles swap. Example: m=3, n=2 with Transpose gives lenx=3 and
                // leny=2.
                lenx = n;
                leny = m;
            }
            else
            {
                lenx = m;
                leny = n;
            }
            // kx and ky are 1-based start positions, so a negative stride starts at the far end of
            // the vector. Example: lenx=3, incx=-2 gives kx = 1 + 4 = 5, so after subtracting one
            // x is read at indices 4, 2, 0.
            if (incx > 0)
                kx = 1;
            else
                kx = 1 - (lenx - 1) * incx;
            if (incy > 0)
                ky = 1;
            else
                ky = 1 - (leny - 1) * incy;

            /*     Start the operations. In this version the elements of A are 
            accessed sequentially with one pass through A. 

            First form  y := beta*y. */

            if (!object.Equals(beta, Complex<T>.One))
            {
                // y is scaled by beta before alpha's part is added. This also happens when alpha
                // is zero, which the early return after this block relies on.
                if (incy == 1)
                {
                    if (object.Equals(beta, Complex<T>.Zero))
                    {
                        BlasKernels<Complex<T>>.Fill(leny, Complex<T>.Zero, y);
                    }
                    else
                    {
                        BlasKernels<T>.Scale(leny, beta, y);
                    }
                }
                else
                {
                    // The strided walk starts at ky-1. A zero beta writes zeros rather than
                    // multiplying, so old NaN or infinite values are discarded.
                    iy = ky - 1;
                    if (object.Equals(beta, Complex<T>.Zero))
                    {
                        for (i = 0; i < leny; i++)
                        {
                            vy[iy] = Complex<T>.Zero;
                            iy += incy;
                        }
                    }
                    else
                    {
                        for (i = 0; i < leny; i++)
                        {
                            vy[iy] = Operations<Complex<T>>.Multiply(beta, vy[iy]);
                            iy += incy;
                        }
                    }
                }
            }
            // With alpha zero, y already holds beta*y, the full result.
            if (object.Equals(alpha, Complex<T>.Zero))
                return;

            // Y gains alpha*A*x one column of A at a time, each weighted by alpha times the
            // matching x entry; zero x entries skip their column. The x walk starts at kx-1.
            if (trans == TransposeOperation.None)
            {
                /*           Form  y := alpha*A*x + y. */

                jx1 = kx - 1;
                if (incy == 1)
                {
                    for (jaxis = 0; jaxis < n; jaxis++)
                    {
                        var Ajaxis = a.Column(jaxis);

                        if (!object.Equals(vx[jx1], Complex<T>.Zero))
                        {
                            temp = Operations<Complex<T>>.Multiply(alpha, vx[jx1]);
                            // With unit-stride y, the kernel updates the m leading entries of y
                            // directly.
                            BlasKernels<T>.AddScaled(m, y, temp, Ajaxis);
                        }
                        jx1 += incx;
                    }
                }
                else
                {
                    for (jaxis = 0; jaxis < n; jaxis++)
                    {
                        var Ajaxis = a.Column(jaxis);

                        if (!object.Equals(vx[jx1], Complex<T>.Zero))
                        {
                            temp = Operations<Complex<T>>.Multiply(alpha, vx[jx1]);
                            // For strided y, each column restarts the y walk at ky-1 and advances
                            // by incy once per row.
                            iy = ky - 1;
                            for (jaxisT = 0; jaxisT < m; jaxisT++)
                            {
                                vy[iy] = Operations<Complex<T>>.Add(vy[iy],
                                       Operations<Complex<T>>.Multiply(temp, Ajaxis[jaxisT]));
                                iy += incy;
                            }
                        }
                        jx1 += incx;
                    }

                }
            }
            else
            {
                /*           Form  y := alpha*A'*x + y  or  y := alpha*conjg( A' )*x + y. */

                jy1 = ky - 1;
                // Each y entry j is the dot product of column j of A (m entries) with x,
                // conjugating A when trans is ConjugateTranspose. Only x's stride affects the dot;
                // y is walked separately through jy1.
                if (incx == 1)
                {
                    for (jaxis = 0; jaxis < n; jaxis++)
                    {
                        var Ajaxis = a.Column(jaxis);

                        temp = Complex<T>.Zero;

                        if (noconj)
                        {
                            temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.Dot(m, Ajaxis, x));
                        }
                        else
                        {
                            temp = Operations<Complex<T>>.Add(temp, BlasKernels<T>.ConjugateDot(m, Ajaxis, x));
                        }
                        // The product is added onto the beta-scaled y formed earlier, and the y
                        // position then advances by incy.
                        vy[jy1] = Operations<Complex<T>>.Add(vy[jy1], Operations<Complex<T>>.Multiply(alpha, temp));
                        jy1 += incy;
                    }
                }
                else
                {
                    for (jaxis = 0; jaxis < n; jaxis++)
                    {
                        var Ajaxis = a.Column(jaxis);
                        temp = Complex<T>.Zero;
                        // For strided x, the walk restarts at kx-1 for every column, since each
                        // dot uses all m entries of x.
                        ix = kx - 1;
                        if (noconj)
                        {
                            for (jaxisT = 0; jaxisT < m; jaxisT++)
                            {
                                temp = Operations<Complex<T>>.Add(temp,
                                Operations<Complex<T>>.Multiply(Ajaxis[jaxisT],
                                      vx[ix]));
                                ix += incx;
                            }
                        }
                        else
                        {
                            for (jaxisT = 0; jaxisT < m; jaxisT++)
                            {
                                temp = Operations<Complex<T>>.Add(temp,
                                    Operations<Complex<T>>.ConjugateMultiply(Ajaxis[jaxisT], vx[ix]));
                                ix += incx;
                            }
                        }
                        vy[jy1] = Operations<Complex<T>>.Add(vy[jy1], Operations<Complex<T>>.Multiply(alpha, temp));
                        jy1 += incy;
                    }

                }
            }
        }

        #endregion

        #region ZGERC

        /// <summary>
        /// Rank 1 update of a general matrix: <code>A := alpha*x*conjg( y' ) + A</code> 
        /// </summary>
        public override void ConjugateRankUpdate(int m, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, Array2D<Complex<T>> a)
        {
            Complex<T> temp;
            int info = 0, ky = 0, jaxis;
            int jaxisT, kScaleX;
            int ix;
            int lda = a.LeadingDimension;
            var vx = x.AsArray1D();
            int incx = x.Stride;
            var vy = y.AsArray1D();
            int incy = y.Stride;

            /*     Test the input parameters. */
            info = 0;
            // The error numbers follow ZGERC argument positions: m 1, n 2, incx 5, incy 7, lda 9.
            // A zero alpha or an empty size then returns with A untouched.
            if (m < 0)
            {
                info = 1;
            }
            else if (n < 0)
            {
                info = 2;
            }
            else if (incx == 0)
            {
                info = 5;
            }
            else if (incy == 0)
            {
                info = 7;
            }
            else if (lda < (Math.Max(1, m)))
            {
                info = 9;
            }
            if (info != 0)
            {
                XERBLA("ZGERC ", info);
                return;
            }

            /*     Quick return if possible. */
            if ((m == 0 || n == 0) || object.Equals(alpha, Complex<T>.Zero))
                return;

            /*     Start the operations. In this version the elements of A are 
            accessed sequentially with one pass through A. */
            if (incy > 0)
                ky = 0;
            else
                ky = 1 - (n - 1) * incy - 1;
            // ky, set just above, is already 0-based: -(n-1)*incy for negative strides. Example:
            // n=4, incy=-1 gives 3, so y is read at indices 3 down to 0. With unit-stride x,
            // AddScaled adds temp*x to each column.
            if (incx == 1)
            {

                for (jaxis = 0; jaxis < n; jaxis++)
                {
                    var Ajaxis = a.Column(jaxis);

                    // Column j of A gains x times alpha*conj(y[j]), with ConjugateMultiply on the
                    // y entry supplying the conjugation. A zero y entry is skipped because it
                    // would leave the column unchanged.
                    if (!object.Equals(vy[ky], Complex<T>.Zero))
                    {
                        temp = Operations<Complex<T>>.ConjugateMultiply(vy[ky], alpha);
                        BlasKernels<T>.AddScaled(m, Ajaxis, temp, x);
                    }
                    ky += incy;
                }
            }
            else
            {
                // kScaleX is a 1-based start, so the index below subtracts one. Example: m=3,
                // incx=-1 gives kScaleX=3 and reads x at indices 2, 1, 0.
                if (incx > 0)
                    kScaleX = 1;
                else
                    kScaleX = 1 - (m - 1) * incx;
                for (jaxis = 0; jaxis < n; jaxis++)
                {
                    var Ajaxis = a.Column(jaxis);

                    if (!object.Equals(vy[ky], Complex<T>.Zero))
                    {
                        temp = Operations<Complex<T>>.ConjugateMultiply(vy[ky], alpha);
                        // The x walk restarts for every column, because each column update uses
                        // all m entries of x.
                        ix = kScaleX - 1;
                        for (jaxisT = 0; jaxisT < m; jaxisT++)
                        {
                            Ajaxis[jaxisT] = Operations<Complex<T>>.Add(Ajaxis[jaxisT], Operations<Complex<T>>.Multiply(vx[ix], temp));
                            ix += incx;
                        }
                    }
                    ky += incy;
                }
            }
        }

        #endregion

        #region ZGERU

        /// <summary>
        /// Rank 1 update of a general matrix: <code>A := alpha*x*y' + A</code> 
        /// </summary>
        public override void RankUpdate(int m, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, Array2D<Complex<T>> a)
        {
            Complex<T> temp;
            int info = 0, ky = 0, jaxis;
            int jaxisT, kScaleX;
            int ix;
            int lda = a.LeadingDimension;
            var vx = x.AsArray1D();
            int incx = x.Stride;
            var vy = y.AsArray1D();
            int incy = y.Stride;

            /*     Test the input parameters. */
            info = 0;
            // These are the same checks and error positions as the conjugated update, reported
            // under ZGERU, with the same quick return when alpha is zero.
            if (m < 0)
            {
                info = 1;
            }
            else if (n < 0)
            {
                info = 2;
            }
            else if (incx == 0)
            {
                info = 5;
            }
            else if (incy == 0)
            {
                info = 7;
            }
            else if (lda < (Math.Max(1, m)))
            {
                info = 9;
            }
            if (info != 0)
            {
                XERBLA("ZGERU ", info);
                return;
            }

            /*     Quick return if possible. */
            if ((m == 0 || n == 0) || object.Equals(alpha, Complex<T>.Zero))
                return;

            /*     Start the operations. In this version the elements of A are 
            accessed sequentially with one pass through A. */
            if (incy > 0)
                ky = 0;
            else
                ky = 1 - (n - 1) * incy - 1;
            if (incx == 1)
            {

                // This is the same column sweep as the conjugated version, but the weight is
                // alpha*y[j] without conjugation, which gives A := alpha*x*y' + A.
                for (jaxis = 0; jaxis < n; jaxis++)
                {
                    var Ajaxis = a.Column(jaxis);

                    if (!object.Equals(vy[ky], Complex<T>.Zero))
                    {
                        temp = Operations<Complex<T>>.Multiply(alpha, vy[ky]);
                        BlasKernels<T>.AddScaled(m, Ajaxis, temp, x);
                    }
                    ky += incy;
                }
            }
            else
            {
                // The same 1-based start rule applies as in the conjugated update, so negative
                // incx begins at the last of the m entries of x.
                if (incx > 0)
                    kScaleX = 1;
                else
                    kScaleX = 1 - (m - 1) * incx;
                for (jaxis = 0; jaxis < n; jaxis++)
                {
                    var Ajaxis = a.Column(jaxis);

                    if (!object.Equals(vy[ky], Complex<T>.Zero))
                    {
                        temp = Operations<Complex<T>>.Multiply(alpha, vy[ky]);
                        ix = kScaleX - 1;
                        for (jaxisT = 0; jaxisT < m; jaxisT++)
                        {
                            // Each strided x entry is multiplied by the column's weight and added
                            // into row jaxisT of column jaxis, in place.
                            Ajaxis[jaxisT] = Operations<Complex<T>>.Add(Ajaxis[jaxisT], Operations<Complex<T>>.Multiply(vx[ix], temp));
                            ix += incx;
                        }
                    }
                    ky += incy;
                }
            }
        }

        #endregion

        #endregion

        #endregion

        #endregion
    }
}
