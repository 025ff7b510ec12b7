/*
 * Computes two complex band matrix-vector products in place using managed loops: a general band
 * product that overwrites y with alpha times op(A) times x plus beta times y, and a triangular
 * band product that overwrites x with op(A) times x. Both methods first check their arguments and
 * report the position of the first bad one to XERBLA, doing no arithmetic in that case. Band
 * columns are read through a.Column(j), and a column-dependent offset maps matrix row i to a
 * storage row of the band array. Strided vectors are walked with one-based start points (kx, ky)
 * that are shifted to zero-based indices into the underlying arrays, so negative strides start
 * from the far end of storage.
 */
using System;

using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Provides implementations for linear algebra operations using
    /// only managed code.
    /// </summary>
    public partial class ManagedLinearAlgebraOperations : LinearAlgebraOperations<double, DoubleComplex>, ILinearAlgebraOperations<double>, ILinearAlgebraOperations<DoubleComplex>, IImplementation, IParallelized
    {
        #region BLAS operations

        /// <summary>
        /// Performs the band matrix-vector operation y := a * op(A) * x + b * y.
        /// </summary>
        /// <param name="trans">Kind of tranposition to apply to <paramref name="a"/>.</param>
        /// <param name="m">The number of rows of the matrix <paramref name="a"/>.</param>
        /// <param name="n">The number of columns of the matrix <paramref name="a"/>.</param>
        /// <param name="kl">The number of subdiagonals in <paramref name="a"/>.</param>
        /// <param name="ku">The number of superdiagonals in <paramref name="a"/>.</param>
        /// <param name="alpha">A complex number. If <paramref name="alpha"/> is zero, the object
        /// <paramref name="a"/> is not referenced nor is the object <paramref name="x"/>.</param>
        /// <param name="a">A band matrix with <paramref name="kl"/> subdiagonals and
        /// <paramref name="ku"/> superdiagonals, stored in band format.</param>
        /// <param name="x">A vector.</param>
        /// <param name="beta">A complex number. If <paramref name="beta"/> is zero, the object
        /// <paramref name="y"/> need not be set on input.</param>
        /// <param name="y">A vector.</param>
        public override void BandMultiplyAndAddInPlace(TransposeOperation trans, int m, int n, int kl, int ku, DoubleComplex alpha, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            DoubleComplex temp = DoubleComplex.Zero;
            int i = 0;
            int info = 0;
            int ix = 0;
            int iy = 0;
            int j = 0;
            int jx = 0;
            int jy = 0;
            int kplus1 = 0;
            int kx = 0;
            int ky = 0;
            int lenx = 0;
            int leny = 0;
            int offset = 0;
            bool noconj = false;
            // The band layout needs kl + ku + 1 stored rows per column, so the leading dimension
            // is read up front and checked below. Vector elements are then addressed through the
            // base arrays with explicit strides rather than through the slices.
            int lda = a.LeadingDimension;
            Array1D<DoubleComplex> x_base = x.AsArray1D();
            int x_inc = x.Stride;
            Array1D<DoubleComplex> y_base = y.AsArray1D();
            int y_inc = y.Stride;
            //
            //     Test the input parameters.
            //
            info = 0;
            // Checks run in argument order and stop at the first failure, so info holds that
            // argument's position in the ZGBMV calling sequence: trans 1, m 2, n 3, kl 4, ku 5,
            // lda 8, x stride 10, y stride 13.
            if (!(trans == TransposeOperation.None || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose))
            {
                info = 1;
            } else if (m < 0)
            {
                info = 2;
            }
            else if (n < 0)
            {
                info = 3;
            }
            else if (kl < 0)
            {
                info = 4;
            }
            else if (ku < 0)
            {
                info = 5;
            }
            else if (lda < (kl + ku + 1))
            {
                // For example, kl = 1 and ku = 2 need at least 4 stored rows: two superdiagonals,
                // the diagonal and one subdiagonal.
                info = 8;
            }
            else if (x_inc == 0)
            {
                info = 10;
            }
            else if (y_inc == 0)
            {
                info = 13;
            }
            // When a check fails, the error goes to XERBLA and neither vector is touched.
            if (info != 0)
            {
                this.XERBLA("ZGBMV ", info);
            } else {
                //
                //     Quick return if possible.
                //
                if (!((m == 0) || (n == 0) || ((alpha == DoubleComplex.Zero) && (beta == DoubleComplex.One))))
                {
                    // Work is done only when both dimensions are nonzero and the call is not the
                    // identity case alpha = 0, beta = 1. The validation above leaves three
                    // transpose values, so noconj false here means ConjugateTranspose.
                    noconj = trans == TransposeOperation.Transpose;
                    //
                    //     Set  LENX  and  LENY, the lengths of the vectors x and y, and set
                    //     up the start points in  X  and  Y.
                    //
                    if (trans == TransposeOperation.None)
                     {
                        // Without transposition, x runs along the n columns and y along the m
                        // rows. With either transposition the roles swap, so x has m elements and
                        // y has n.
                        lenx = n;
                        leny = m;
                    }
                    else {
                        lenx = m;
                        leny = n;
                    }
                    if (x_inc > 0)
                    {
                        kx = 1;
                    }
                    else {
                        // With a negative stride, the first logical element sits at the far end of
                        // storage. For example, lenx = 3 and x_inc = -2 give kx = 5, so indices 4,
                        // 2, 0 are visited in that order.
                        kx = 1 - ((lenx - 1) * x_inc);
                    }
                    if (y_inc > 0)
                    {
                        ky = 1;
                    }
                    else {
                        ky = 1 - ((leny - 1) * y_inc);
                    }
                    //
                    //     Start the operations. In this version the elements of A are
                    //     accessed sequentially with one pass through the band part of A.
                    //
                    //     First form  y := beta*y.
                    //
                    if (beta != DoubleComplex.One)
                    {
                        // y is scaled once before any product terms are added, so the accumulation
                        // loops below only ever add into y.
                        if (y_inc == 1)
                        {
                            if (beta == DoubleComplex.Zero)
                            {
                                ArrayKernels.O<DoubleComplex>(leny, DoubleComplex.Zero, y);
                            }
                            else {
                                ArrayKernels.O(leny, beta, y);
                            }
                        }
                        else {
                            iy = ky - 1;
                            if (beta == DoubleComplex.Zero)
                            {
                                i = 0;
                                while (i < leny)
                                {
                                    // With beta zero, elements are assigned zero rather than
                                    // multiplied, so y need not hold valid numbers on input.
                                    // Multiplying by zero would carry NaN or infinity through.
                                    y_base[iy] = DoubleComplex.Zero;
                                    iy = iy + y_inc;
                                    i = i + 1;
                                }
                            }
                            else {
                                i = 0;
                                while (i < leny)
                                {
                                    y_base[iy] = beta * y_base[iy];
                                    iy = iy + y_inc;
                                    i = i + 1;
                                }
                            }
                        }
                    }
                    // With alpha zero, A and x are never read, as the parameter documentation
                    // promises.
                    if (alpha != DoubleComplex.Zero)
                    {
                        // kplus1 - 1 = ku is the storage row holding the diagonal. offset = ku - j
                        // then maps matrix row i of column j to storage row ku + i - j.
                        kplus1 = ku + 1;
                        if (trans == TransposeOperation.None)
                        {
                            //
                            //           Form  y := alpha*A*x + y.
                            //
                            jx = kx - 1;
                            if (y_inc == 1)
                            {
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    // A zero x element adds nothing to y, so its whole column is
                                    // skipped.
                                    if (x_base[jx] != DoubleComplex.Zero)
                                    {
                                        temp = alpha * x_base[jx];
                                        // For example, with ku = 1 and j = 2, offset = -1, so row
                                        // i = 1 is read from storage row 0 (the superdiagonal) and
                                        // row i = 2 from storage row 1 (the diagonal).
                                        offset = (kplus1 - j) - 1;
                                        // Only rows inside the band are visited: max(0, j - ku)
                                        // through min(m, j + kl + 1) - 1. For example, ku = 1, kl
                                        // = 1, m = 5 and j = 3 visit rows 2, 3 and 4.
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            y_base[i] += temp * a_column[offset + i];
                                        }
                                    }
                                    jx = jx + x_inc;
                                    j = j + 1;
                                }
                            } else {
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    if (x_base[jx] != DoubleComplex.Zero)
                                    {
                                        temp = alpha * x_base[jx];
                                        // iy restarts at ky for each column, so ky must already
                                        // point at the y element for this column's first band row.
                                        iy = ky - 1;
                                        offset = (kplus1 - j) - 1;
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            y_base[iy] += temp * a_column[offset + i];
                                            iy += y_inc;
                                        }
                                    }
                                    jx = jx + x_inc;
                                    // Once j reaches ku, the first band row of the next column
                                    // moves down by one, so ky steps one y element forward to keep
                                    // iy aligned with that row.
                                    if (j + 1 > ku)
                                    {
                                        ky += y_inc;
                                    }
                                    j = j + 1;
                                }
                            }
                        } else {
                            //
                            //           Form  y := alpha*A'*x + y  or  y := alpha*conjg(A')*x + y.
                            //
                            jy = ky - 1;
                            // Each column j of A becomes one dot product with x and updates y
                            // element j. The band row range is the same as in the non-transposed
                            // case, but here it indexes x.
                            if (x_inc == 1)
                            {
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    temp = DoubleComplex.Zero;
                                    offset = (kplus1 - j) - 1;
                                    if (noconj)
                                    {
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            temp = temp + a_column[offset + i] * x_base[i];
                                        }
                                    }
                                    else {
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            // For ConjugateTranspose, each band element is
                                            // combined with x through
                                            // DoubleComplexOperations.ConjugateMultiply instead of
                                            // a plain product.
                                            temp = temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[i]);
                                        }
                                    }
                                    // alpha is applied once to the finished dot product rather
                                    // than to each term.
                                    y_base[jy] = y_base[jy] + alpha * temp;
                                    jy = jy + y_inc;
                                    j = j + 1;
                                }
                            } else {
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    temp = DoubleComplex.Zero;
                                    // ix restarts at kx for each column and must point at the x
                                    // element for row max(0, j - ku).
                                    ix = kx - 1;
                                    offset = (kplus1 - j) - 1;
                                    if (noconj)
                                    {
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            temp = temp + a_column[offset + i] * x_base[ix];
                                            ix = ix + x_inc;
                                        }
                                    }
                                    else {
                                        for (i = Math.Max(1, j - ku + 1) - 1; i < Math.Min(m, j + kl + 1); i++)
                                        {
                                            temp = temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[ix]);
                                            ix = ix + x_inc;
                                        }
                                    }
                                    y_base[jy] = y_base[jy] + alpha * temp;
                                    jy = jy + y_inc;
                                    // As with ky above, kx moves one x element forward once j
                                    // reaches ku, because the next column's band starts one row
                                    // lower.
                                    if (j + 1 > ku)
                                    {
                                        kx = kx + x_inc;
                                    }
                                    j = j + 1;
                                }
                            }
                        }
                    }
                }
            }
            return;
        }

        /// <summary>
        /// Performs the band matrix-vector operation x := A*x or A'*x or conjg(A')*x, where A is
        /// a complex band matrix.
        /// </summary>
        /// <param name="storageTriangle">A flag indicating whether the elements of <paramref name="a"/>
        /// are upper or lower triangular.</param>
        /// <param name="trans">Whether matrix <paramref name="a"/> is to be transposed.</param>
        /// <param name="diag">Whether the diagonal elements of <paramref name="a"/> are equal to 1.</param>
        /// <param name="n">The number of columns of the matrix <paramref name="a"/>.</param>
        /// <param name="k">The number of rows of <paramref name="a"/> that contain the boundary of the triangle.</param>
        /// <param name="a">An array made up of <paramref name="k"/>+ 1 rows of <paramref name="n"/> columns.
        /// The upper or lower triangle of <paramref name="a"/> is stored in this array
        /// in band storage.</param>
        /// <param name="x">The vector to be multipled by <paramref name="a"/>.</param>
        public override void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation trans, MatrixDiagonal diag, int n, int k, Array2D<DoubleComplex> a, ArraySlice<DoubleComplex> x)
        {
            DoubleComplex temp = DoubleComplex.Zero;
            int i = 0;
            int ix = 0;
            int info = 0;
            int j = 0;
            int jx = 0;
            int kplus1 = 0;
            int kx = 0;
            int offset = 0;
            int lda = 0;
            bool noconj = false;
            bool nounit = false;
            lda = a.LeadingDimension;
            Array1D<DoubleComplex> x_base = x.AsArray1D();
            int x_inc = x.Stride;

            //
            //        Test the input parameters.
            //
            info = 0;
            // Failures are reported with the argument's position in the ZTBMV calling sequence:
            // triangle 1, trans 2, diag 3, n 4, k 5, lda 7, x stride 9.
            if (!(storageTriangle == MatrixTriangle.Upper || storageTriangle == MatrixTriangle.Lower))
            {
                info = 1;
            } else if (!(trans == TransposeOperation.None || trans == TransposeOperation.Transpose
                || trans == TransposeOperation.ConjugateTranspose))
             {
                info = 2;
            }
            else if (!(diag == MatrixDiagonal.UnitDiagonal || diag == MatrixDiagonal.NonUnitDiagonal))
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
            else if (lda < (k + 1))
            {
                // A triangular band with k off-diagonals needs k + 1 stored rows per column.
                info = 7;
            }
            else if (x_inc == 0)
            {
                info = 9;
            }
            if (info != 0)
            {
                // After an error report x is left unchanged.
                this.XERBLA("ZTBMV ", info);
            } else {
                //
                //        Quick return if possible.
                //
                if (!(n == 0))
                {
                    // nounit decides whether the stored diagonal is used. With a unit diagonal,
                    // the diagonal row is never read and is treated as one.
                    noconj = trans == TransposeOperation.Transpose;
                    nounit = diag == MatrixDiagonal.NonUnitDiagonal;
                    //
                    //        Set up the start point in X if the increment is not unity. This
                    //        will be  ( N - 1 )*INCX   too small for descending loops.
                    //
                    if (x_inc <= 0)
                    {
                        // Only the strided paths use kx. For example, n = 3 and x_inc = -2 give kx
                        // = 5, so logical element 0 is at index 4.
                        kx = 1 - ((n - 1) * x_inc);
                    }
                    else if (x_inc != 1)
                    {
                        kx = 1;
                    }
                    //
                    //        Start the operations. In this version the elements of A are
                    //        accessed sequentially with one pass through A.
                    //
                    if (trans == TransposeOperation.None)
                    {
                        //
                        //           Form  x := A*x.
                        //
                        if (storageTriangle == MatrixTriangle.Upper)
                        {
                            // Despite its name, kplus1 here holds k, the storage row of the
                            // diagonal in upper band storage. offset = k - j maps matrix row i to
                            // storage row k + i - j.
                            kplus1 = k;
                            if (x_inc == 1)
                            {
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    // Columns go in ascending order so that x[j] is read before
                                    // any later column writes to it. Column j only adds into rows
                                    // above j, whose original values earlier columns have already
                                    // used.
                                    if (x_base[j] != DoubleComplex.Zero)
                                    {
                                        temp = x_base[j];
                                        offset = (kplus1 - j);
                                        // The rows above the diagonal inside the band run from
                                        // max(0, j - k) to j - 1. For example, k = 2 and j = 5
                                        // update rows 3 and 4.
                                        for (i = Math.Max(1, j - k + 1) - 1; i < j; i++)
                                        {
                                            x_base[i] = x_base[i] + temp * a_column[offset + i];
                                        }
                                        if (nounit)
                                        {
                                            // The diagonal is applied only after x[j] has been
                                            // used as the multiplier for the rows above it, since
                                            // that step needs its original value.
                                            x_base[j] = x_base[j] * a[kplus1, j];
                                        }
                                    }
                                    j = j + 1;
                                }
                            } else {
                                jx = kx - 1;
                                j = 0;
                                while (j < n)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    if (x_base[jx] != DoubleComplex.Zero)
                                    {
                                        temp = x_base[jx];
                                        ix = kx - 1;
                                        offset = (kplus1 - j);
                                        for (i = Math.Max(1, j - k + 1) - 1; i < j; i++)
                                        {
                                            x_base[ix] = x_base[ix] + temp * a_column[offset + i];
                                            ix = ix + x_inc;
                                        }
                                        if (nounit)
                                        {
                                            x_base[jx] = x_base[jx] * a[kplus1, j];
                                        }
                                    }
                                    jx = jx + x_inc;
                                    // After column j reaches k, the next column's first band row
                                    // moves down by one, so kx advances to keep ix aligned with x
                                    // element j + 1 - k.
                                    if (j + 1 > k)
                                    {
                                        kx = kx + x_inc;
                                    }
                                    j = j + 1;
                                }
                            }
                        } else {
                            if (x_inc == 1)
                            {
                                // Lower storage is processed from the last column down, so each
                                // x[j] is still original when read. Column j only writes rows
                                // below j, which later steps have already finished using.
                                j = n - 1;
                                while (j >= 0)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    if (x_base[j] != DoubleComplex.Zero)
                                    {
                                        temp = x_base[j];
                                        // In lower band storage the diagonal is storage row 0.
                                        // offset = -j maps matrix row i to storage row i - j.
                                        offset = -j;
                                        // Rows below the diagonal are walked from the bottom of
                                        // the band, min(n, j + k + 1) - 1, up to j + 1.
                                        for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i += -1)
                                        {
                                            x_base[i] = x_base[i] + temp * a_column[offset + i];
                                        }
                                        if (nounit)
                                        {
                                            x_base[j] = x_base[j] * a[0, j];
                                        }
                                    }
                                    j = j - 1;
                                }

                            } else {
                                // The strided lower pass starts at the last logical element. For
                                // example, n = 3 and x_inc = 2 move kx from 1 to 5, so jx = 4.
                                // With x_inc = -2, kx goes from 5 back to 1, so jx = 0.
                                kx = kx + (n - 1) * x_inc;
                                jx = kx - 1;
                                j = n - 1;
                                while (j >= 0)
                                {
                                    Array1D<DoubleComplex> a_column = a.Column(j);
                                    if (x_base[jx] != DoubleComplex.Zero)
                                    {
                                        temp = x_base[jx];
                                        ix = kx - 1;
                                        offset = -j;
                                        for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i += -1)
                                        {
                                            x_base[ix] = x_base[ix] + temp * a_column[offset + i];
                                            ix = ix - x_inc;
                                        }
                                        if (nounit)
                                        {
                                            x_base[jx] = x_base[jx] * a[0, j];
                                        }
                                    }
                                    jx = jx - x_inc;
                                    // ix starts at the band's bottom row for each column. Once n -
                                    // j exceeds k, that bottom row for the next column is one row
                                    // higher, so kx steps back one element.
                                    if (n - j > k)
                                    {
                                        kx = kx - x_inc;
                                    }
                                    j = j - 1;
                                }

                            }
                        }
                    } else if (storageTriangle == MatrixTriangle.Upper)
                    {
                        //
                        //           Form  x := A'*x  or  x := conjg(A')*x.
                        //
                        kplus1 = k;
                        if (x_inc == 1)
                        {
                            // Each new x[j] is a dot product of column j with x over rows up to j.
                            // Going from the last column down means x[0..j-1] still hold their
                            // original values when read.
                            j = n - 1;
                            while (j >= 0)
                            {
                                Array1D<DoubleComplex> a_column = a.Column(j);
                                temp = x_base[j];
                                offset = kplus1 - j;
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        // The diagonal term starts the sum before the
                                        // above-diagonal terms are added.
                                        temp = temp * a[kplus1, j];
                                    }
                                    for (i = j - 1; i >= Math.Max(1, j - k + 1) - 1; i += -1)
                                    {
                                        temp = temp + a_column[offset + i] * x_base[i];
                                    }
                                } else {
                                    if (nounit)
                                    {
                                        // For ConjugateTranspose the diagonal term also goes
                                        // through ConjugateMultiply, matching the off-diagonal
                                        // terms.
                                        temp = DoubleComplexOperations.ConjugateMultiply(a[kplus1, j], temp);
                                    }
                                    for (i = j - 1; i >= Math.Max(1, j - k + 1) - 1; i += -1)
                                    {
                                        temp = (temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[i]));
                                    }
                                }
                                // x[j] is overwritten only after its original value has been used
                                // as the diagonal term.
                                x_base[j] = temp;
                                j = j - 1;
                            }
                        } else {
                            kx = kx + (n - 1) * x_inc;
                            jx = kx - 1;
                            j = n - 1;
                            while (j >= 0)
                            {
                                Array1D<DoubleComplex> a_column = a.Column(j);
                                temp = x_base[jx];
                                // kx is stepped back before use, so ix starts at element j - 1,
                                // where the downward inner loop begins. For example, n = 3 and
                                // x_inc = 2 give jx = 4 and, for j = 2, ix = 2.
                                kx = kx - x_inc;
                                ix = kx - 1;
                                offset = kplus1 - j;
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        temp = temp * a[kplus1, j];
                                    }
                                    for (i = j - 1; i >= Math.Max(1, j - k + 1) - 1; i += -1)
                                    {
                                        temp = temp + a_column[offset + i] * x_base[ix];
                                        ix = ix - x_inc;
                                    }
                                } else {
                                    if (nounit)
                                    {
                                        temp = DoubleComplexOperations.ConjugateMultiply(a[kplus1, j], temp);
                                    }
                                    for (i = j - 1; i >= Math.Max(1, j - k + 1) - 1; i += -1)
                                    {
                                        temp = (temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[ix]));
                                        ix = ix - x_inc;
                                    }
                                }
                                x_base[jx] = temp;
                                jx = jx - x_inc;
                                j = j - 1;
                            }

                        }
                    } else {
                        // Lower transposed storage goes from the first column up, so the elements
                        // below j used in each dot product have not yet been overwritten.
                        if (x_inc == 1)
                        {
                            j = 0;
                            while (j < n)
                            {
                                Array1D<DoubleComplex> a_column = a.Column(j);
                                temp = x_base[j];
                                offset = -j;
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        temp = temp * a[0, j];
                                    }
                                    // Terms come from the rows below the diagonal inside the band,
                                    // j + 1 to min(n, j + k + 1) - 1.
                                    for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                    {
                                        temp = temp + a_column[offset + i] * x_base[i];
                                    }
                                } else {
                                    if (nounit)
                                    {
                                        temp = DoubleComplexOperations.ConjugateMultiply(a[0, j], temp);
                                    }
                                    for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                    {
                                        temp = (temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[i]));
                                    }
                                }
                                x_base[j] = temp;
                                j = j + 1;
                            }
                        } else {
                            jx = kx - 1;
                            j = 0;
                            while (j < n)
                            {
                                Array1D<DoubleComplex> a_column = a.Column(j);
                                temp = x_base[jx];
                                // kx is stepped forward before use, so ix starts at element j + 1,
                                // the first row below the diagonal.
                                kx = kx + x_inc;
                                ix = kx - 1;
                                offset = -j;
                                if (noconj)
                                {
                                    if (nounit)
                                    {
                                        temp = temp * a[0, j];
                                    }
                                    for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                    {
                                        temp = temp + a_column[offset + i] * x_base[ix];
                                        ix = ix + x_inc;
                                    }
                                } else {
                                    if (nounit)
                                    {
                                        temp = DoubleComplexOperations.ConjugateMultiply(a[0, j], temp);
                                    }
                                    for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                    {
                                        temp = (temp + DoubleComplexOperations.ConjugateMultiply(a_column[offset + i], x_base[ix]));
                                        ix = ix + x_inc;
                                    }
                                }
                                // Each x element is written once, after its own dot product is
                                // finished.
                                x_base[jx] = temp;
                                jx = jx + x_inc;
                                j = j + 1;
                            }
                        }
                    }
                }
            }
            return;
        }

        #endregion
    }
}
