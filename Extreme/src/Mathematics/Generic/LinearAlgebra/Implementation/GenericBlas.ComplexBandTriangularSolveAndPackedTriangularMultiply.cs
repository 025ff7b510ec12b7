namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
    using System;

    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;
    using Extreme.Mathematics.LinearAlgebra;
    using Extreme.Mathematics.Implementation;
    using Extreme.Mathematics.LinearAlgebra.Implementation;

    using Extreme.Collections;

    /// <summary>
    /// Provides basic linear algebra operation implementations that work
    /// with generic real and complex values.
    /// </summary>
    public partial class GenericBlas<T> : Extreme.Mathematics.Implementation.LinearAlgebraOperations<T, Complex<T>>, Extreme.Mathematics.Implementation.ILinearAlgebraOperations<T>, Extreme.Mathematics.Implementation.ILinearAlgebraOperations<Complex<T>>, IImplementation, IParallelized
    {
        /// <summary>
        /// Solves a triangular banded system of equations.
        /// </summary>
        /// <param name="uplo">
        /// <para>Specifies whether the matrix is an upper or lower triangular matrix as follows:</para>
        /// <para><list type="table">
        /// <listheader><description>Value</description><description>Meaning</description></listheader>
        /// <item><description><c>Upper</c></description><description>
        /// <paramref name="a"/> is an upper triangular matrix.</description></item>
        /// <item><description><c>Lower</c></description><description>
        /// <paramref name="a"/> is a lower triangular matrix.</description></item>
        /// </list></para>
        /// </param>
        /// <param name="trans">
        /// <para>Operation to be carried out when solving the system:</para>
        /// <para><list type="table">
        /// <listheader><description>Value</description><description>Meaning</description></listheader>
        /// <item><description><c>None</c></description><description><paramref name="x"/> becomes <m>\textbf A^{-1} \textbf x</m>.</description></item>
        /// <item><description><c>Transpose</c></description><description><paramref name="x"/> becomes <m>(\textbf A^T)^{-1} \textbf x</m>.</description></item>
        /// <item><description><c>ConjugateTranspose</c></description><description><paramref name="x"/> becomes <m>(\textbf A^H)^{-1} \textbf x</m>.</description></item></list></para></param>
        /// <param name="diag">
        /// <para>Specifies whether the triangular matrix is unit triangular as follows:</para>
        /// <para><list type="table">
        /// <listheader><description>Value</description><description>Meaning</description></listheader>
        /// <item><description><c>UnitDiagonal</c></description><description>
        /// <paramref name="a"/> has a unit main diagonal, which need not be tested by the routine.</description></item>
        /// <item><description><c>NonUnitDiagonal</c></description><description>
        /// <paramref name="a"/> has a proper main diagonal.</description></item>
        /// </list></para>
        /// </param>
        /// <param name="n">
        /// <para>the order of the matrix <paramref name="a"/>; must be at least zero.</para>
        /// </param>
        /// <param name="k">
        /// <para>the number of superdiagonals or subdiagonals of the banded matrix
        /// <paramref name="a"/>; must be at least zero.</para>
        /// </param>
        /// <param name="a">
        /// <para>a triangular banded matrix of order <paramref name="n"/>, with
        /// <paramref name="k"/> semi-bandwidth.</para>
        /// <para><strong>Input:</strong></para>
        /// <para>The matrix <paramref name="a"/> is provided in packed format: an upper triangular matrix
        /// contains its diagonal elements and its first <paramref name="k"/> superdiagonals along the
        /// columns of <paramref name="a"/>. To be more precise, the element
        /// <m>A_{i, j + k - i}</m> is stored in <m>B_{i, j}</m>, where
        /// <m>\max(0, k - i) \leq k - i \leq k</m>.</para>
        /// <para>In other words, the matrix
        /// <m>
        /// \mathbf A
        /// =
        /// \begin{bmatrix} A_{11} &amp; A_{12} &amp; A_{13} &amp; A_{14} &amp; A_{15} &amp; \\
        ///                A_{21} &amp; A_{22} &amp; A_{23} &amp; A_{24} &amp; A_{25} &amp; A_{26} \\
        ///                       &amp; A_{32} &amp; A_{33} &amp; A_{34} &amp; A_{35} &amp; A_{36} \\
        ///                       &amp;        &amp; A_{43} &amp; A_{44} &amp; A_{45} &amp; A_{46} \\
        ///                       &amp;        &amp;        &amp; A_{54} &amp; A_{55} &amp; A_{56} \\
        ///                       &amp;        &amp;        &amp;        &amp; A_{65} &amp; A_{66}
        /// \end{bmatrix}
        /// </m>
        /// with semi-bandwidth <paramref name="k"/> = 2 is stored as:
        /// </para>
        /// <para>
        /// <m>
        /// \begin{bmatrix}
        ///  * &amp; * &amp; A_{13} &amp; A_{24} &amp; A_{35} &amp; A_{46} \\
        ///  * &amp; A_{12} &amp; A_{23} &amp; A_{34} &amp; A_{45} &amp; A_{56} \\
        ///   A_{11} &amp; A_{22} &amp; A_{33} &amp; A_{44} &amp; A_{55} &amp; A_{66}
        /// \end{bmatrix}
        /// </m>
        /// </para>
        /// <para>A lower triangular matrix contains its diagonal elements and its first
        /// <paramref name="k"/> subdiagonals along the columns of <paramref name="a"/>. To be more
        /// precise, the element <m>A_{i, j}</m> is stored in <m>B_{i - j + 1, j}</m>,
        /// with <m>0 &lt;= i - j + 1 &lt;= k + 1</m>.</para>
        /// <para>In other words, the matrix
        /// <m>
        /// \mathbf A
        /// =
        /// \begin{bmatrix} A_{11} &amp; A_{12} &amp; A_{13} &amp; A_{14} &amp; A_{15} &amp; \\
        ///                A_{21} &amp; A_{22} &amp; A_{23} &amp; A_{24} &amp; A_{25} &amp; A_{26} \\
        ///                       &amp; A_{32} &amp; A_{33} &amp; A_{34} &amp; A_{35} &amp; A_{36} \\
        ///                       &amp;        &amp; A_{43} &amp; A_{44} &amp; A_{45} &amp; A_{46} \\
        ///                       &amp;        &amp;        &amp; A_{54} &amp; A_{55} &amp; A_{56} \\
        ///                       &amp;        &amp;        &amp;        &amp; A_{65} &amp; A_{66}
        /// \end{bmatrix}
        /// </m>
        /// with semi-bandwidth <paramref name="k"/> = 2 is stored as:
        /// </para>
        /// <para>
        /// <m>
        ///\begin{bmatrix}
        /// A_{11} &amp; A_{22} &amp; A_{33} &amp; A_{44} &amp; A_{55} &amp; A_{66} \\
        /// A_{21} &amp; A_{32} &amp; A_{43} &amp; A_{54} &amp; A_{65} &amp; * \\
        ///   A_{31} &amp; A_{42} &amp; A_{53} &amp; A_{64} &amp; * &amp; *
        ///\end{bmatrix}
        /// </m>
        /// </para>
        /// <para>Elements in the array <paramref name="a"/> marked with '*' are not used by the routine.</para></param>
        /// <param name="x">
        /// On entry, the right hand side vector <m>b</m>;
        /// on exit, the solution vector <m>x</m>.</param>
        /// <remarks>
        /// This routine implements the BLAS routine ZTBSV.
        /// </remarks>
        public override void BandTriangularSolveInPlace(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, int n, int k, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x)
        {
            Complex<T> temp = Complex<T>.Zero;
            int kx = 0;
            int i, j;
            int info;
            int kplus1;
            int l;
            bool noconj, nounit;
            int INCX;
            //*
            //*     Test the input parameters.
            //*
            info = 0;

            // The solve runs on the storage under x, at positions computed from the stride. The
            // elements between strides are never touched.
            Array1D<Complex<T>> aX0d = x.AsArray1D();
            INCX = x.Stride;
            // info records the position of the first invalid argument in the BLAS argument list.
            // That is why the band array check reports 7 and the stride check reports 9. Only the
            // first failure is reported, and the method then returns without touching x.
            if ((!(uplo == MatrixTriangle.Upper || uplo == MatrixTriangle.Lower)))
                info = 1;
            else if ((!(
              trans == TransposeOperation.None || trans == TransposeOperation.Transpose ||
              trans == TransposeOperation.ConjugateTranspose)))
                info = 2;
            else if ((!(
              diag == MatrixDiagonal.UnitDiagonal || diag == MatrixDiagonal.NonUnitDiagonal)))
                info = 3;
            else if ((n < 0))
                info = 4;
            else if ((k < 0))
                info = 5;
            else if ((a.LeadingDimension < k + 1))
                info = 7;
            else if ((INCX == 0)) info = 9;
            // On invalid arguments the error goes to XERBLA and x is left unchanged.
            if ((info != 0))
            {
                XERBLA("ZTBSV ", info);
                return;
            }
            //*
            //*     Quick return if possible.
            //*
            if ((n == 0))
                return;
            //*
            noconj = (trans == TransposeOperation.Transpose);
            nounit = (diag == MatrixDiagonal.NonUnitDiagonal);

            // kx is a 1-based start position in the strided vector, so every use subtracts 1. With
            // a negative stride the logical first element sits at the far end: for n = 4 and INCX
            // = -2, kx = 1 + 3*2 = 7, and element 0 is at storage index 6. For a stride of 1, kx
            // stays 0 because those branches index x directly.
            if (INCX <= 0)
                kx = 1 - (n - 1) * INCX;
            else if ((INCX != 1))
                kx = 1;
            //*
            //*     Start the operations. In this version the elements of A are
            //*     accessed sequentially with one pass through A.
            //*
            if (trans == TransposeOperation.None)
            {
                //*
                //*        Form  x := inv( A )*x.
                //*
                if (uplo == MatrixTriangle.Upper)
                {
                    // In the upper band layout the diagonal is in row k of each column. A(i, j) is
                    // in row k - j + i, so with l = k - j, Aj[l + i] is A(i, j). For example, with
                    // k = 2, A(3, 4) is in row 1 of column 4. Despite its name, kplus1 holds k,
                    // not k + 1, because rows are 0-based.
                    kplus1 = k;
                    if (INCX == 1)
                    {
                        // This is back substitution by columns. x[j] is final once every later
                        // column has been subtracted from it, so j must run downward. The loop
                        // then removes x[j] times column j from the rows above it that lie in the
                        // band.
                        for (j = n - 1; j >= 0; j--)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            // If x[j] is zero, column j adds nothing to the other rows, so the
                            // whole update can be skipped. The comparison uses value equality.
                            // This only saves work, and the result is the same.
                            if (!object.Equals(aX0d[j], Complex<T>.Zero))
                            {
                                l = kplus1 - j;
                                // x[j] is divided by the diagonal before it is used as the
                                // multiplier. Reordering these two steps would scale the other
                                // rows by an unsolved value. A zero diagonal is not checked here,
                                // and the outcome then depends on Complex<T> division.
                                if (nounit) aX0d[j] = Operations<Complex<T>>.Divide.Invoke(aX0d[j], a[kplus1, j]);
                                temp = aX0d[j];
                                for (i = j - 1; i >= Math.Max(0, j - k); i--)
                                {
                                    aX0d[i] = Operations<Complex<T>>.Subtract.Invoke(aX0d[i], Operations<Complex<T>>.Multiply.Invoke(temp, Aj[l + i]));
                                }
                            }
                        }
                    }
                    else
                    {
                        // For descending loops the start point moves to the last logical element.
                        // kx is pre-decremented inside the loop, so that ix begins at element j -
                        // 1.
                        kx += (n - 1) * INCX;
                        int jx = kx - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            // This step comes before the test so that kx stays in step with j even
                            // when a column is skipped.
                            kx -= INCX;
                            if (!object.Equals(aX0d[jx], Complex<T>.Zero))
                            {
                                int ix = kx - 1;
                                l = kplus1 - j;
                                if (nounit) aX0d[jx] = Operations<Complex<T>>.Divide.Invoke(aX0d[jx], a[kplus1, j]);
                                temp = aX0d[jx];
                                for (i = j - 1; i >= Math.Max(0, j - k); i--)
                                {
                                    aX0d[ix] = Operations<Complex<T>>.Subtract.Invoke(aX0d[ix], Operations<Complex<T>>.Multiply.Invoke(temp, Aj[l + i]));
                                    ix -= INCX;
                                }
                            }
                            jx -= INCX;
                        }
                    }
                }
                else
                {
                    if (INCX == 1)
                    {
                        // This is forward substitution by columns. It must run upward because row
                        // j only receives contributions from earlier columns, and those have
                        // already been applied.
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            if (!object.Equals(aX0d[j], Complex<T>.Zero))
                            {
                                // In the lower band layout the diagonal is in row 0. A(i, j) is in
                                // row i - j, so with l = -j, Aj[l + i] is A(i, j).
                                l = -j;
                                if (nounit) aX0d[j] = Operations<Complex<T>>.Divide.Invoke(aX0d[j], a[0, j]);
                                temp = aX0d[j];
                                for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                {
                                    aX0d[i] = Operations<Complex<T>>.Subtract.Invoke(aX0d[i], Operations<Complex<T>>.Multiply.Invoke(temp, Aj[l + i]));
                                }
                            }
                        }
                    }
                    else
                    {
                        int jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            kx += INCX;
                            if (!object.Equals(aX0d[jx], Complex<T>.Zero))
                            {
                                int ix = kx - 1;
                                l = -j;
                                if (nounit) aX0d[jx] = Operations<Complex<T>>.Divide.Invoke(aX0d[jx], a[0, j]);
                                temp = aX0d[jx];
                                for (i = j + 1; i < Math.Min(n, j + k + 1); i++)
                                {
                                    aX0d[ix] = Operations<Complex<T>>.Subtract.Invoke(aX0d[ix], Operations<Complex<T>>.Multiply.Invoke(temp, Aj[l + i]));
                                    ix += INCX;
                                }
                            }
                            jx += INCX;
                        }
                    }
                }
            }
            else
            {
                //*
                //*        Form  x := inv( A' )*x  or  x := inv( conjg( A' ) )*x.
                //*
                if (uplo == MatrixTriangle.Upper)
                {
                    kplus1 = k;
                    if (INCX == 1)
                    {
                        // The transposed solve works row by row as a dot product. x[j] is final
                        // once the already-solved x[i] above it, inside the band, have been
                        // subtracted. So j must increase for the upper form and decrease for the
                        // lower form.
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            temp = aX0d[j];
                            l = kplus1 - j;
                            if (noconj)
                            {
                                for (i = Math.Max(0, j - k); i < j; i++)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.Multiply.Invoke(Aj[l + i], aX0d[i]));
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, a[kplus1, j]);
                            }
                            else
                            {
                                for (i = Math.Max(0, j - k); i < j; i++)
                                {
                                    // The matrix element is passed as the first operand, so that
                                    // it, and not the vector entry, is the one conjugated.
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.ConjugateMultiply.Invoke(Aj[l + i], aX0d[i]));
                                }
                                // For ConjugateTranspose, both the off-diagonal products and the
                                // diagonal divisor use conjugated matrix entries. Plain Transpose
                                // (noconj) uses them unchanged.
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, Complex<T>.Conjugate(a[kplus1, j]));
                            }
                            aX0d[j] = temp;
                        }
                    }
                    else
                    {
                        int jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            temp = aX0d[jx];
                            int ix = kx - 1;
                            l = kplus1 - j;
                            if (noconj)
                            {
                                for (i = Math.Max(0, j - k); i < j; i++)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp,
                                      Operations<Complex<T>>.Multiply.Invoke(Aj[l + i], aX0d[ix]));
                                    ix += INCX;
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, a[kplus1, j]);
                            }
                            else
                            {
                                for (i = Math.Max(0, j - k); i < j; i++)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.ConjugateMultiply.Invoke(Aj[l + i], aX0d[ix]));
                                    ix += INCX;
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, Complex<T>.Conjugate(a[kplus1, j]));
                            }
                            aX0d[jx] = temp;
                            jx += INCX;
                            // The rows read for column j run from max(0, j - k) to j - 1. That
                            // window only starts moving once j reaches k + 1, so kx, the storage
                            // position of its first row, advances only from then on. With k = 2,
                            // columns 0, 1 and 2 all start at row 0, and column 3 starts at row 1.
                            // Advancing kx earlier would misalign every later dot product.
                            if (j + 1 > k) kx += INCX;

                        }
                    }
                }
                else
                {
                    if (INCX == 1)
                    {
                        for (j = n - 1; j >= 0; j--)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            temp = aX0d[j];
                            l = -j;
                            if (noconj)
                            {
                                for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i--)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.Multiply.Invoke(Aj[l + i], aX0d[i]));
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, a[0, j]);
                            }
                            else
                            {
                                for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i--)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.ConjugateMultiply.Invoke(Aj[l + i], aX0d[i]));
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, Complex<T>.Conjugate(a[0, j]));
                            }
                            aX0d[j] = temp;
                        }
                    }
                    else
                    {
                        kx += (n - 1) * INCX;
                        int jx = kx - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            Array1D<Complex<T>> Aj = a.Column(j);
                            temp = aX0d[jx];
                            int ix = kx - 1;
                            l = -j;
                            if (noconj)
                            {
                                for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i--)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.Multiply.Invoke(Aj[l + i], aX0d[ix]));
                                    ix -= INCX;
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, a[0, j]);
                            }
                            else
                            {
                                for (i = Math.Min(n, j + k + 1) - 1; i >= j + 1; i--)
                                {
                                    temp = Operations<Complex<T>>.Subtract.Invoke(temp, Operations<Complex<T>>.ConjugateMultiply.Invoke(Aj[l + i], aX0d[ix]));
                                    ix -= INCX;
                                }
                                if (nounit) temp = Operations<Complex<T>>.Divide.Invoke(temp, Complex<T>.Conjugate(a[0, j]));
                            }
                            aX0d[jx] = temp;
                            jx -= INCX;
                            // This mirrors the upper case from the bottom. The rows read for
                            // column j end at min(n, j + k + 1) - 1, so that end moves up only
                            // when n - j > k. kx must track the highest row read, because the
                            // inner loop walks downward from it.
                            if (n - j > k) kx -= INCX;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Performs one of the matrix-vector operations `x := A*x` or `x := A'*x`,
        /// where `x` is an `n` element vector and `A` is an triangular matrix,
        /// supplied in packed form.
        /// </summary>
        /// <param name="uplo">
        /// Specifies whether the matrix is an upper or
        /// lower triangular matrix as follows:
        /// </param>
        /// <param name="trans">
        /// Specifies the operation to be performed as follows:
        /// </param>
        /// <param name="diag">
        /// Specifies whether or not <paramref name="ap"/> is unit triangular
        /// as follows:
        /// </param>
        /// <param name="n">
        /// Specifies the order of the matrix `A`.
        /// `n` must be at least zero.
        /// </param>
        /// <param name="ap">
        /// a one-dimensional array containing the packed version of a triangular matrix.
        /// <para>
        /// When <paramref name="uplo"/> is <see cref="MatrixTriangle.Upper"/>, the elements of the
        /// matrix are stored columnwise, with the diagonal element next
        /// to the first element of the second column. Thus, element `A[i, j]` is stored in
        /// `Ap1[i + j * (j + 1) / 2]`, with `0 &lt;= i &lt;= j &lt; n`. In other words, the
        /// triangular matrix
        /// </para>
        /// <m>
        /// \begin{bmatrix}
        ///  A_{1 1} &amp; A_{1 2} &amp; A_{1 3} &amp; A_{1 4} \\
        ///          &amp; A_{2 2} &amp; A_{2 3} &amp; A_{2 4} \\
        ///          &amp;         &amp; A_{3 3} &amp; A_{3 4} \\
        ///          &amp;         &amp;         &amp; A_{4 4}
        /// \end{bmatrix}
        /// </m>
        /// <para>is stored as:</para>
        /// <m>
        /// \begin{bmatrix}
        ///  A_{1 1} &amp; A_{1 2} &amp; A_{2 2} &amp; A_{1 3} &amp; A_{2 3} &amp; A_{3 3} &amp; A_{1 4} &amp; A_{2 4} &amp; A_{3 4} &amp; A_{4 4}
        /// \end{bmatrix}
        /// </m>
        /// <para>
        /// When <paramref name="uplo"/> is <see cref="MatrixTriangle.Lower"/>, the elements of the
        /// matrix are stored columnwise, with the diagonal element first
        /// in the column. Thus, element `A[i, j]` is stored in
        /// `Ap1[i + (2 * n - j - 1) * j / 2]`, with `0 &lt;= j &lt;= i &lt; n`. In other words,
        /// the lower triangular matrix
        /// </para>
        /// <m>
        /// \begin{bmatrix}
        ///  A_{1 1} &amp;         &amp;         &amp;         \\
        ///  A_{2 1} &amp; A_{2 2} &amp;         &amp;         \\
        ///  A_{3 1} &amp; A_{3 2} &amp; A_{3 3} &amp;         \\
        ///  A_{4 1} &amp; A_{4 2} &amp; A_{4 3} &amp; A_{4 4}
        /// \end{bmatrix}
        /// </m>
        /// <para>is stored as:</para>
        /// <m>
        /// \begin{bmatrix}
        ///  A_{1 1} &amp; A_{2 1} &amp; A_{3 1} &amp; A_{4 1} &amp; A_{2 2} &amp; A_{3 2} &amp; A_{4 2} &amp; A_{3 3} &amp; A_{4 3} &amp; A_{4 4}
        /// \end{bmatrix}
        /// </m>
        /// </param>
        /// <param name="x">
        /// On input, the vector `x`, on output, the result of the operation.
        /// </param>
        /// <remarks>
        /// This routine implements the BLAS routine ZTPMV.
        /// </remarks>
        public void PackedTriangularMultiplyInPlace(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, int n, Array1D<Complex<T>> ap, ArraySlice<Complex<T>> x)
        {
            Complex<T> temp=Complex<T>.Zero;
            int k = 0;
            int kk = 0;
            int kx = 0;
            int i,j;
            int info=0;
            int INCX;
            //*
            //*     Test the input parameters.
            //*
            Array1D<Complex<T>> X = x.AsArray1D();
            INCX = x.Stride;
            kx = 0;
            if ((!(uplo == MatrixTriangle.Upper || uplo == MatrixTriangle.Lower)))
                info = 1;

            else if ((!(
               trans == TransposeOperation.None || trans == TransposeOperation.Transpose ||
               trans == TransposeOperation.ConjugateTranspose)))
                info = 2;
            else if ((!(
              diag == MatrixDiagonal.UnitDiagonal || diag == MatrixDiagonal.NonUnitDiagonal)))
                info = 3;
            else if ((n < 0))
                info = 4;
            else if ((INCX == 0))
                info = 7;
            // On an invalid argument the error goes to XERBLA and x is left unchanged. info follows
            // the BLAS argument positions, so a zero stride reports 7.
            if ((info != 0))
            {
                XERBLA("ZTPMV ", info);
                return;
            }
            //*
            //*     Quick return if possible.
            //*
            if ((n == 0))
                return;
            // noconj is true only for Transpose. ConjugateTranspose selects the branches that use
            // ConjugateMultiply.
            bool noconj = trans == TransposeOperation.Transpose;
            bool nounit = (diag == MatrixDiagonal.NonUnitDiagonal);
            //*
            //*     Set up the start point in X if the increment is not unity. This
            //*     will be  ( N - 1 )*INCX   too small for descending loops.
            //*
            if (INCX <= 0)
                kx = 1 - (n - 1) * INCX;
            else if ((INCX != 1))
                kx = 1;
            //*
            //*     Start the operations. In this version the elements of AP are
            //*     accessed sequentially with one pass through AP.
            //*
            if (trans == TransposeOperation.None)
            {
                //*
                //*        Form  x:= A*x.
                //*
                if (uplo == MatrixTriangle.Upper)
                {
                    // In upper packed storage, column j holds rows 0 to j, so its first element is
                    // at j(j + 1)/2. kk tracks that start, and the diagonal is at kk + j. For n =
                    // 3, the columns start at 0, 1 and 3.
                    kk = 0;
                    if (INCX == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            // The upper product runs in increasing j because column j only adds to
                            // rows 0 to j - 1. Those rows already hold their final contributions
                            // from earlier columns, and x[j] itself is still the input value when
                            // it is read here.
                            if (!object.Equals(X[j], Complex<T>.Zero))
                            {
                                temp = X[j];
                                k = kk;
                                for (i = 0; i < j; i++)
                                {
                                    X[i] = Operations<Complex<T>>.Add.Invoke(X[i],
                                      Operations<Complex<T>>.Multiply.Invoke(temp, ap[k]));
                                    k = k + 1;
                                }
                                // x[j] is scaled only after it has been used as the multiplier for
                                // the rows above, so the original value feeds those updates.
                                if (nounit) X[j] = Operations<Complex<T>>.Multiply.Invoke(X[j], ap[kk+j]);
                            }
                            kk += j + 1;
                        }
                    }
                    else
                    {
                        int jx = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            if (!object.Equals(X[jx], Complex<T>.Zero))
                            {
                                temp = X[jx];
                                var ix = kx - 1;
                                k = kk;
                                for (i = 0; i < j; i++)
                                {
                                    X[ix] = Operations<Complex<T>>.Add.Invoke(X[ix],
                                      Operations<Complex<T>>.Multiply.Invoke(temp, ap[k]));
                                    
                                    ix += INCX;
                                    k = k + 1;
                                }
                                if (nounit) X[jx] = Operations<Complex<T>>.Multiply.Invoke(X[jx], ap[kk+j]);
                            }
                            jx += INCX;
                            kk = kk + j + 1;

                        }
                    }
                }
                else
                {
                    // In lower packed storage, column j holds rows j to n - 1, starting at the
                    // diagonal. Starting kk at the last element, n(n + 1)/2 - 1, lets kk mark the
                    // end of column j as j descends. Its diagonal is then at kk - (n - j - 1) = kk
                    // - n + j + 1. For n = 3, column 1 occupies positions 3 and 4, and with kk = 4
                    // the diagonal is at 4 - 3 + 1 + 1 = 3.
                    kk = n * (n + 1) / 2 - 1;
                    if (INCX == 1)
                    {
                        // The lower product runs in decreasing j for the same reason: column j
                        // updates only the rows below it, and each x[j] must still hold its input
                        // value when it is read.
                        for (j = n - 1; j >= 0; j--)
                        {
                            if (!object.Equals(X[j], Complex<T>.Zero))
                            {
                                temp = X[j];
                                k = kk;
                                for (i = n - 1; i >= j + 1; i--)
                                {
                                    X[i] = Operations<Complex<T>>.Add.Invoke(X[i], 
                                        Operations<Complex<T>>.Multiply.Invoke(temp, ap[k]));
                                    k = k - 1;
                                }
                                if (nounit) X[j] = Operations<Complex<T>>.Multiply.Invoke(X[j], ap[kk-n+j+1]);
                            }
                            // This steps kk back by the length of column j, n - j, to the end of
                            // column j - 1.
                            kk = kk - n + j;
                        }
                    }
                    else
                    {
                        // The start moves to the last logical element for the descending loop. ix
                        // restarts at that end for each column, because the rows touched always
                        // run from n - 1 downward.
                        kx += (n - 1) * INCX;
                        int jx = kx - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            if (!object.Equals(X[jx], Complex<T>.Zero))
                            {
                                temp = X[jx];
                                var ix = kx - 1;
                                k = kk;
                                for (i = n - 1; i >= j + 1; i--)
                                {
                                    X[ix] = Operations<Complex<T>>.Add.Invoke(X[ix], 
                                        Operations<Complex<T>>.Multiply.Invoke(temp, ap[k]));
                                    ix = ix - INCX;
                                    k = k - 1;
                                }
                                if (nounit) X[jx] = Operations<Complex<T>>.Multiply.Invoke(X[jx], ap[kk-n+j+1]);
                            }
                            jx = jx - INCX;
                            kk = kk - (n - j);

                        }
                    }
                }
            }
            else
            {
                //*
                //*        Form  x := A'*x  or  x := conjg( A' )*x.
                //*
                if (uplo == MatrixTriangle.Upper)
                {
                    // For the transposed upper product, kk starts at the diagonal of the last
                    // column and k walks up that column from kk - 1. Moving to column j - 1
                    // subtracts j + 1, the length of column j.
                    kk = n * (n + 1) / 2 - 1;
                    if (INCX == 1)
                    {
                        // Each x[j] becomes a dot product over rows 0 to j, so j must descend.
                        // That keeps the x[i] it reads, with i < j, at their input values.
                        for (j = n - 1; j >= 0; j--)
                        {
                            temp = X[j];
                            k = kk - 1;
                            if (noconj)
                            {
                                if (nounit) temp = Operations<Complex<T>>.Multiply.Invoke(temp, ap[kk]);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.Multiply.Invoke(ap[k], X[i]));
                                    k = k - 1;
                                }
                            }
                            else
                            {
                                // The diagonal is applied before the off-diagonal terms. Either
                                // order gives the same sum, but temp must start from x[j] itself.
                                if (nounit) temp = Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[kk], temp);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[k], X[i]));
                                    k = k - 1;
                                }
                            }
                            X[j] = temp;
                            kk = kk - (j + 1);
                        }
                    }
                    else
                    {
                        // This is the storage position of the last logical element. The whole
                        // expression carries the 1-based kx, so the -1 converts it to 0-based.
                        int ix = kx + (n - 1) * INCX - 1;
                        for (j = n - 1; j >= 0; j--)
                        {
                            temp = X[ix];
                            int jx = ix;
                            k = kk - 1;
                            if (noconj)
                            {
                                if (nounit) temp = Operations<Complex<T>>.Multiply.Invoke(temp, ap[kk]);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    // jx moves before each read because the starting position is
                                    // x[j] itself, which is already held in temp.
                                    jx -= INCX;
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                        Operations<Complex<T>>.Multiply.Invoke(ap[k], X[jx]));
                                    k = k - 1;
                                }
                            }
                            else
                            {
                                if (nounit) temp = Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[kk], temp);
                                for (i = j - 1; i >= 0; i--)
                                {
                                    jx -= INCX;
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                        Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[k], X[jx]));
                                    k = k - 1;
                                }
                            }
                            X[ix] = temp;
                            ix -= INCX;
                            kk = kk - (j + 1);

                        }
                    }
                }
                else
                {
                    // For the transposed lower product, kk is the diagonal at the start of column
                    // j. Adding n - j skips to the next column's diagonal, and j ascends so that
                    // the x[i] with i > j are still unchanged.
                    kk = 0;
                    if (INCX == 1)
                    {
                        for (j = 0; j < n; j++)
                        {
                            temp = X[j];
                            k = kk + 1;
                            if (noconj)
                            {
                                if (nounit) temp = Operations<Complex<T>>.Multiply.Invoke(temp, ap[kk]);
                                for (i = j + 1; i < n; i++)
                                {
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.Multiply.Invoke(ap[k], X[i]));
                                    k = k + 1;
                                }
                            }
                            else
                            {
                                if (nounit) temp = Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[kk], temp);
                                for (i = j + 1; i < n; i++)
                                {
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[k], X[i]));
                                    k = k + 1;
                                }
                            }
                            X[j] = temp;
                            kk = kk + n - j;
                        }
                    }
                    else
                    {
                        int ix = kx - 1;
                        for (j = 0; j < n; j++)
                        {
                            temp = X[ix];
                            var jx = ix;
                            k = kk + 1;
                            if (noconj)
                            {
                                if (nounit) temp = Operations<Complex<T>>.Multiply.Invoke(temp, ap[kk]);
                                for (i = j + 1; i < n; i++)
                                {
                                    jx += INCX;
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.Multiply.Invoke(ap[k], X[jx]));
                                    k = k + 1;
                                }
                            }
                            else
                            {
                                if (nounit) temp = Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[kk], temp);
                                for (i = j + 1; i < n; i++)
                                {
                                    jx += INCX;
                                    temp = Operations<Complex<T>>.Add.Invoke(temp, 
                                      Operations<Complex<T>>.ConjugateMultiply.Invoke(ap[k], X[jx]));
                                    k = k + 1;
                                }
                            }

                            X[ix] = temp;
                            ix += INCX;
                            kk = kk + n - j;
                        }
                    }
                }
            }
        }
    }
}
