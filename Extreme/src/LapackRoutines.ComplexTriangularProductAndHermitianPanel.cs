using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// LAUU2 computes the product U * U' or L' * L, where the triangular
    /// factor U or L is stored in the upper or lower triangular part of
    /// the array A.
    ///
    /// If UPLO = 'U' or 'u' then the upper triangle of the result is stored,
    /// overwriting the factor U in A.
    /// If UPLO = 'L' or 'l' then the lower triangle of the result is stored,
    /// overwriting the factor L in A.
    ///
    /// This is the unblocked form of the algorithm, calling Level 2 BLAS.
    /// </summary>
    ///
    /// <param name="uplo">
    /// (input) CHARACTER*1
    /// Specifies whether the triangular factor stored in the array A
    /// is upper or lower triangular:
    /// = 'U':  Upper triangular
    /// = 'L':  Lower triangular
    /// </param>
    ///
    /// <param name="n">
    /// (input) INTEGER
    /// The order of the triangular factor U or L.  N &gt;= 0.
    /// </param>
    ///
    /// <param name="a">
    /// (input/output) COMPLEX*16 array, dimension (LDA,N)
    /// On entry, the triangular factor U or L.
    /// On exit, if UPLO = 'U', the upper triangle of A is
    /// overwritten with the upper triangle of the product U * U';
    /// if UPLO = 'L', the lower triangle of A is overwritten with
    /// the lower triangle of the product L' * L.
    /// </param>
    ///
    /// <param name="info">
    /// (output) INTEGER
    /// = 0: successful exit
    /// &lt; 0: if INFO = -k, the k-th argument had an illegal value
    /// </param>
    internal partial class LapackRoutines
    {
        public static void O(MatrixTriangle  uplo,
            int  n,
            Array2D<DoubleComplex>  a,
            out int  info)
        {
            info = 0;

            var s = CoreImplementations.LinearAlgebra;
            bool upper = false;
            int i = 0;
            double aii = 0.0;
            var lda = a.LeadingDimension;

            // Test the input parameters.
            info = 0;
            upper = (uplo == MatrixTriangle.Upper);
            if (!((uplo == MatrixTriangle.Upper)) && !((uplo == MatrixTriangle.Lower)))
            {
                info = -1;
            } else if ((n < 0))
            {
                info = -2;
            } else if (((lda < Math.Max(1, n))))
            {
                info = -4;
            }
            if ((info != 0))
            {
                s.XERBLA("ZLAUU2", -info);
                return;
            }

            // Quick return if possible
            if ((n == 0))
                return;

            if ((upper))
            {
                // Compute the product U * U'.
                {
                    i = 0;
                    while ((i < n))
                    {
                        // Only the real part of the diagonal is read: U has a real diagonal in
                        // this routine, and any imaginary part stored on entry is ignored and
                        // overwritten.
                        aii = a[i, i].Re;
                        if ((i + 1 < n))
                        {
                            // The new diagonal entry is |u(i,i)|^2 plus the squared norm of the
                            // rest of row i, so it is stored as a real value. For row (2, 1+i, 3)
                            // it becomes 4 + 2 + 9 = 15.
                            a[i, i] = new DoubleComplex(
                                aii * aii + s.ConjugateDotProduct(n - i - 1, a.RowFrom(i, i + 1), a.RowFrom(i, i + 1)).Re);
                            // Row i is conjugated in place so that the matrix-vector product below
                            // multiplies by U' rather than by the transpose. The second call
                            // restores it, so the two calls must stay paired around the product.
                            ZLACGV(n - i - 1, a.RowFrom(i, i + 1));
                            // Column i above the diagonal becomes aii times itself plus the
                            // strictly upper rows 0..i-1 applied to the conjugated tail of row i.
                            // Rows below i are not read yet, so their old values are still the
                            // factor U.
                            s.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, DoubleComplex.One, a.From(0, (i + 1)), a.RowFrom(i, i + 1), new DoubleComplex(aii), a.Column(i));
                            ZLACGV(n - i - 1, a.RowFrom(i, i + 1));
                        }
                        else
                        {
                            // The last column has no tail to the right, so only scaling by the
                            // real diagonal is left.
                            s.MultiplyInPlace(i + 1, aii, a.Column(i));
                        }
                        i += 1;
                    }
                }
            }
            else
            {
                // Compute the product L' * L.
                {
                    i = 0;
                    while ((i < n))
                    {
                        // As in the upper case, the diagonal of L is taken as real.
                        aii = a[i, i].Re;
                        if ((i + 1 < n))
                        {
                            a[i, i] = new DoubleComplex(
                                aii * aii + s.ConjugateDotProduct(n - i - 1, a.ColumnFrom(i + 1, i), a.ColumnFrom(i + 1, i)).Re);

                            // Row i left of the diagonal is conjugated before the
                            // conjugate-transpose product and conjugated back after it, so it ends
                            // with its proper value and the correct conjugation.
                            ZLACGV(i, a.Row(i));
                            // Row i to the left of the diagonal becomes aii times itself plus
                            // L(i+1:n,0:i)' applied to column i below the diagonal. Later rows are
                            // still the factor, because they are updated only on later passes.
                            s.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - i - 1, i, DoubleComplex.One, a.From(i + 1, 0), a.ColumnFrom(i + 1, i), new DoubleComplex(aii), a.Row(i));
                            ZLACGV(i, a.Row(i));
                        }
                        else
                        {
                            s.MultiplyInPlace(i + 1, aii, a.Row(i));
                        }
                        i += 1;
                    }
                }
            }
        }

        /// <summary>
        /// ZLAUUM computes the product U * U' or L' * L, where the triangular
        /// factor U or L is stored in the upper or lower triangular part of
        /// the array A.
        ///
        /// If UPLO = 'U' or 'u' then the upper triangle of the result is stored,
        /// overwriting the factor U in A.
        /// If UPLO = 'L' or 'l' then the lower triangle of the result is stored,
        /// overwriting the factor L in A.
        ///
        /// This is the blocked form of the algorithm, calling Level 3 BLAS.
        /// </summary>
        ///
        /// <param name="uplo">
        /// (input) CHARACTER*1
        /// Specifies whether the triangular factor stored in the array A
        /// is upper or lower triangular:
        /// = 'U':  Upper triangular
        /// = 'L':  Lower triangular
        /// </param>
        ///
        /// <param name="n">
        /// (input) INTEGER
        /// The order of the triangular factor U or L.  N &gt;= 0.
        /// </param>
        ///
        /// <param name="a">
        /// (input/output) COMPLEX*16 array, dimension (LDA,N)
        /// On entry, the triangular factor U or L.
        /// On exit, if UPLO = 'U', the upper triangle of A is
        /// overwritten with the upper triangle of the product U * U';
        /// if UPLO = 'L', the lower triangle of A is overwritten with
        /// the lower triangle of the product L' * L.
        /// </param>
        ///
        /// <param name="info">
        /// (output) INTEGER
        /// = 0: successful exit
        /// &lt; 0: if INFO = -k, the k-th argument had an illegal value
        /// </param>
        public static void ZLAUUM(MatrixTriangle  uplo,
            int  n,
            Array2D<DoubleComplex>  a,
            out int  info)
        {
            info = 0;

            var s = CoreImplementations.LinearAlgebra;
            bool upper = false;
            int i = 0;
            int ib = 0;
            int nb = 0;
            var lda = a.LeadingDimension;

            // Test the input parameters.
            info = 0;
            upper = (uplo == MatrixTriangle.Upper);
            if (!((uplo == MatrixTriangle.Upper)) && !((uplo == MatrixTriangle.Lower)))
            {
                info = -1;
            } else if ((n < 0))
            {
                info = -2;
            } else if ((lda < Math.Max(1,n)))
            {
                info = -4;
            }
            if ((info != 0))
            {
                s.XERBLA("ZLAUUM", -info);
                return;
            }

            // Quick return if possible
            if ((n == 0))
                return;

            // Determine the block size for this environment.
            nb = Ilaenv(1, "ZLAUUM", ManagedLapack.ToLapackChar(uplo).ToString(), n, -1, -1, -1);

            // Blocking gains nothing when the block is one column or covers the whole matrix, so
            // the Level 2 routine handles it.
            if ((nb <= 1) || (nb >= n))
            {
                // Use unblocked code
                O(uplo, n, a, out info);
            }
            else
            {
                // Use blocked code
                if ((upper))
                {
                    // Compute the product U * U'.
                    {
                        i = 0;
                        // The step nb is positive here, so in practice the loop runs i = 0, nb,
                        // 2nb, ... while i <= n-1.
                        while ((nb > 0 ? i <= n - 1 : i >= n - 1))
                        {
                            // The last block may be short. For n = 10 and nb = 4, the blocks have
                            // widths 4, 4 and 2.
                            ib = Math.Min(nb, n - i);
                            // The block columns above the diagonal block are multiplied on the
                            // right by U(i,i)' first, while that diagonal block still holds the
                            // factor. It must happen before O overwrites that block.
                            s.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, i, ib, DoubleComplex.One, a.From(i, i), a.From(0, i));
                            // The diagonal block is replaced by its own product U*U'. The terms
                            // from columns to the right are added below.
                            O(MatrixTriangle.Upper, ib, a.From(i, i), out info);
                            if ((i + ib < n))
                            {
                                // The off-diagonal block picks up the contribution U(0:i, i+ib:n)
                                // * U(i, i+ib:n)' from columns right of the block. Those entries
                                // are still unmodified factor values.
                                s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, i, ib, n - i - ib, DoubleComplex.One, a.From(0, (i + ib)), a.From(i, i + ib), DoubleComplex.One, a.From(0, i));
                                // The rank update adds the same trailing columns into the upper
                                // triangle of the diagonal block. Its real scalars keep the block
                                // Hermitian.
                                s.HermitianRankUpdate(MatrixTriangle.Upper, TransposeOperation.None, ib, n - i - ib, 1.0, a.From(i, i + ib), 1.0, a.From(i, i));
                            }
                            i += nb;
                        }
                    }
                }
                else
                {
                    // Compute the product L' * L.
                    {
                        i = 0;
                        while ((nb > 0 ? i <= n - 1 : i >= n - 1))
                        {
                            ib = Math.Min(nb, n - i);
                            // This mirrors the upper case: the rows left of the block are
                            // multiplied by L(i,i)' before the diagonal block is overwritten.
                            s.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, MatrixDiagonal.NonUnitDiagonal, ib, i, DoubleComplex.One, a.From(i, i), a.From(i, 0));
                            O(MatrixTriangle.Lower, ib, (a.From(i, i)), out info);
                            if ((i + ib < n))
                            {
                                // The rows below the block are still the factor L, so they supply
                                // the trailing term L21' * L(i+ib:n, 0:i).
                                s.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, ib, i, n - i - ib, DoubleComplex.One, a.From(i + ib, i), a.From(i + ib, 0), DoubleComplex.One, a.From(i, 0));
                                // The rank-k update adds L21' * L21 into the lower triangle of the
                                // diagonal block.
                                s.HermitianRankUpdate(MatrixTriangle.Lower, TransposeOperation.ConjugateTranspose, ib, n - i - ib, 1.0, a.From(i + ib, i), 1.0, a.From(i, i));
                            }
                            i += nb;
                        }
                    }
                }

            }
        }
    }

    internal partial class LapackRoutines
    {
        /// <summary>
        /// Computes a partial factorization of a complex Hermitian matrix A
        /// using the Bunch-Kaufman diagonal pivoting method. At most NB
        /// columns of A are factored; the matrix W that is returned is used
        /// by blocked code to update the remaining part of A.
        ///
        /// If UPLO = 'U', the trailing columns of A are factored, working
        /// backwards. If UPLO = 'L', the leading columns are factored,
        /// working forwards.
        /// </summary>
        ///
        /// <param name="uplo">
        /// (input) CHARACTER*1
        /// = 'U':  Upper triangle of A is stored;
        /// = 'L':  Lower triangle of A is stored.
        /// </param>
        ///
        /// <param name="n">
        /// (input) INTEGER
        /// The order of the matrix A.  n &gt;= 0.
        /// </param>
        ///
        /// <param name="nb">
        /// (input) INTEGER
        /// The maximum number of columns of A to factor.
        /// </param>
        ///
        /// <param name="kb">
        /// (output) INTEGER
        /// The number of columns of A that were actually factored.
        /// </param>
        ///
        /// <param name="a">
        /// (input/output) COMPLEX*16 array, dimension (lda,n)
        /// On entry, the Hermitian matrix A, stored in the triangle given by uplo.
        /// On exit, A contains details of the partial factorization.
        /// </param>
        ///
        /// <param name="ipiv">
        /// (output) INTEGER array, dimension (n)
        /// Details of the interchanges and the block structure of D.
        /// </param>
        ///
        /// <param name="w">
        /// (workspace) COMPLEX*16 array, dimension (ldw,nb)
        /// </param>
        ///
        /// <param name="info">
        /// (output) INTEGER
        /// = 0:  successful exit
        /// &gt; 0:  if INFO = k, D(k,k) is exactly zero.
        /// </param>
        public static void O(MatrixTriangle  uplo,
            int  n,
            int  nb,
            out int  kb,
            Array2D<DoubleComplex>  a,
            Array1D<int>  ipiv,
            Array2D<DoubleComplex>  w,
            out int  info)
        {
            kb = 0;
            info = 0;

            var s = CoreImplementations.LinearAlgebra;

            // Local variables
            int imax = 0;
            int j = 0;
            int jb = 0;
            int jj = 0;
            int jmax = 0;
            int jp = 0;
            int k = 0;
            int kk = 0;
            int kkw = 0;
            int kp = 0;
            int kstep = 0;
            int kw = 0;
            double absakk = 0.0;
            double alpha = 0.0;
            double colmax = 0.0;
            double r1 = 0.0;
            double rowmax = 0.0;
            double t = 0.0;
            DoubleComplex d11 = DoubleComplex.Zero;
            DoubleComplex d21 = DoubleComplex.Zero;
            DoubleComplex d22 = DoubleComplex.Zero;
            var lda = a.LeadingDimension;
            var ldw = w.LeadingDimension;
            // The cached absolute-value function is created lazily on first use and reused after
            // that.
            if (agw == null)
                agw = Cabs1;
            Func<DoubleComplex, double> cabs1 = agw;

            info = 0;

            // Initialize ALPHA for use in choosing pivot block size.
            alpha = (1.0 + Math.Sqrt(17.0)) / 8.0;

            if ((uplo == MatrixTriangle.Upper))
            {
                // Factorize the trailing columns of A using the upper triangle
                // of A and working backwards, and compute the matrix W = U12*D
                // for use in updating A11

                // K is the main loop index, decreasing from N in steps of 1 or 2
                //
                // KW is the column of W which corresponds to column K of A
                k = n - 1;
                while (true)
                {
                    // W holds only nb columns, with the last column of A mapped to the last column
                    // of W. For n = 10 and nb = 4, k = 9 maps to kw = 3.
                    kw = nb + k - n;

                    // The loop stops when nb columns are nearly used, so there is room for a
                    // 2-by-2 block in W, or when every column is done. This is the case only when
                    // nb < n. Otherwise the whole matrix is factored.
                    if ((k <= n - nb && nb < n) || ((k + 1 < 1)))
                    {
                        break;
                    }

                    // Copy column K of A to column KW of W and update it
                    s.Copy(k, a.Column(k), w.Column(kw));
                    // The diagonal of a Hermitian matrix is real, so only its real part is kept.
                    // After the update the imaginary rounding residue is dropped again.
                    w[k, kw] = new DoubleComplex(a[k, k].Re);
                    if ((k + 1 < n))
                    {
                        // Column k is brought up to date with the columns already factored: it
                        // subtracts A(:,k+1:n) times the conjugate row of W, which holds U12*D.
                        s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, -DoubleComplex.One, a.From(0, (k + 1)), w.RowFrom(k, kw + 1), DoubleComplex.One, w.Column(kw));
                        w[k, kw] = new DoubleComplex(w[k, kw].Re);
                    }

                    // Determine rows and columns to be interchanged and whether
                    // a 1-by-1 or 2-by-2 pivot block will be used.
                    kstep = 1;
                    absakk = Math.Abs(w[k, kw].Re);

                    // IMAX is the row-index of the largest off-diagonal element in
                    // column K, and COLMAX is its absolute value.
                    if ((k + 1 > 1))
                    {
                        // AbsoluteMaxIndex is assumed to return a 0-based index into rows 0..k-1.
                        // Those are the off-diagonal entries of column k in the upper triangle.
                        imax = s.AbsoluteMaxIndex(k, w.Column(kw));
                        colmax = cabs1(w[imax, kw]);
                    }
                    else
                    {
                        colmax = 0.0;
                    }

                    // A zero column cannot be pivoted. info records the first such column,
                    // 1-based, and the step goes on as a 1-by-1 block without scaling, so a later
                    // division by the zero diagonal can still occur.
                    if ((Math.Max(absakk, colmax) == 0.0))
                    {
                        // Column K is zero: set INFO and continue
                        if ((info == 0))
                            info = k + 1;
                        kp = k;
                        a[k, k] = new DoubleComplex(a[k, k].Re);
                    }
                    else
                    {
                        if ((absakk >= alpha * colmax))
                        {
                            // no interchange, use 1-by-1 pivot block
                            kp = k;
                        }
                        else
                        {
                            // Copy column IMAX to column KW-1 of W and update it
                            s.Copy(imax, a.Column(imax), w.Column((kw - 1)));
                            w[imax, kw - 1] = new DoubleComplex(a[imax, imax].Re);
                            // Row imax to the right of the diagonal is read from the stored upper
                            // triangle and then conjugated. This rebuilds the rest of column imax
                            // of the Hermitian matrix.
                            s.Copy(k - imax, a.RowFrom(imax, (imax + 1)), w.ColumnFrom((imax + 1), kw - 1));
                            ZLACGV(k - imax, w.ColumnFrom((imax + 1), kw - 1));

                            if ((k + 1 < n))
                            {
                                s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, -DoubleComplex.One, a.From(0, (k + 1)), w.RowFrom(imax, kw + 1), DoubleComplex.One, w.Column(kw - 1));
                                w[imax, kw - 1] = new DoubleComplex(w[imax, kw - 1].Re);
                            }

                            // JMAX is the column-index of the largest off-diagonal
                            // element in row IMAX, and ROWMAX is its absolute value
                            jmax = imax + s.AbsoluteMaxIndex(k - imax, w.ColumnFrom((imax + 1), kw - 1)) + 1;
                            rowmax = cabs1(w[jmax, kw - 1]);
                            if ((imax + 1 > 1))
                            {
                                jmax = s.AbsoluteMaxIndex(imax, w.Column(kw - 1));
                                rowmax = Math.Max(rowmax, cabs1(w[jmax, kw - 1]));
                            }

                            // Since rowmax >= colmax whenever this branch runs, the 1-by-1 pivot
                            // is kept when absakk*rowmax >= alpha*colmax^2.
                            if ((absakk >= alpha * colmax * (colmax / rowmax)))
                            {
                                // no interchange, use 1-by-1 pivot block
                                kp = k;
                            }
                            else if ((Math.Abs(w[imax, kw - 1].Re) >= alpha * rowmax))
                            {
                                // interchange rows and columns K and IMAX, use 1-by-1
                                // pivot block
                                kp = imax;

                                // copy column KW-1 of W to column KW
                                s.Copy(k + 1, w.Column(kw - 1), w.Column(kw));
                            }
                            else
                            {
                                // interchange rows and columns K-1 and IMAX, use 2-by-2
                                // pivot block
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        // KK is the column of A where pivoting step stopped
                        kk = k - kstep + 1;

                        // KKW is the column of W which corresponds to column KK of A
                        kkw = nb + kk - n;

                        // Interchange rows and columns KP and KK.
                        if ((kp != kk))
                        {
                            // The swap here is a symmetric swap inside a single stored triangle.
                            // The segment between kp and kk moves from a column to a row, so it is
                            // conjugated.
                            a[kp, kp] = new DoubleComplex(a[kk, kk].Re);
                            s.Copy(kk - kp - 1, a.ColumnFrom((kp + 1), kk), a.RowFrom(kp, (kp + 1)));
                            ZLACGV(kk - kp - 1, a.RowFrom(kp, (kp + 1)));
                            s.Copy(kp, a.Column(kk), a.Column(kp));

                            // Interchange rows KK and KP in last N-KK+1 columns of A
                            if ((kk + 1 < n))
                                s.Swap(n - kk - 1, a.RowFrom(kk, kk + 1), a.RowFrom(kp, kk + 1));

                            // Interchange rows KK and KP of W
                            s.Swap(n - kk, w.RowFrom(kk, kkw), w.RowFrom(kp, kkw));
                        }

                        if ((kstep == 1))
                        {
                            // Copy column KW of W to column K of A and scale it
                            s.Copy(k + 1, w.Column(kw), a.Column(k));
                            // The pivot is real, so a real reciprocal scales the column into the
                            // multipliers of U.
                            r1 = 1.0 / a[k, k].Re;
                            s.MultiplyInPlace(k, r1, a.Column(k));
                            // W must keep U12*D with the conjugated entries that the trailing
                            // update expects. Conjugating here gives the same result as the row
                            // access used later.
                            ZLACGV(k, w.Column(kw));
                        }
                        else
                        {
                            // Copy columns KW-1:KW of W into columns K-1:K of A, and scale them
                            if ((k + 1 > 2))
                            {
                                d21 = w[k - 1, kw];
                                d11 = Mathematics.Generic.DoubleComplexOperations.Divide(w[k, kw], DoubleComplex.Conjugate(d21));
                                d22 = Mathematics.Generic.DoubleComplexOperations.Divide(w[k - 1, kw - 1], d21);
                                // The 2-by-2 block [d11 d21'; d21 d22] is inverted through scaled
                                // entries: t = 1/(d11*d22 - 1) after dividing by the off-diagonal.
                                // This avoids forming the determinant directly.
                                t = 1.0 / (Mathematics.Generic.DoubleComplexOperations.Multiply(d11, d22).Re - 1.0);
                                d21 = Mathematics.Generic.DoubleComplexOperations.Divide(t, d21);

                                {
                                    j = 0;
                                    while (j <= k - 2)
                                    {
                                        a[j, k - 1] = Mathematics.Generic.DoubleComplexOperations.Multiply(d21, Mathematics.Generic.DoubleComplexOperations.Subtract(Mathematics.Generic.DoubleComplexOperations.Multiply(d11, w[j, kw - 1]), w[j, kw]));
                                        a[j, k] = Mathematics.Generic.DoubleComplexOperations.ConjugateMultiply(d21, Mathematics.Generic.DoubleComplexOperations.Subtract(Mathematics.Generic.DoubleComplexOperations.Multiply(d22, w[j, kw]), w[j, kw - 1]));
                                        j += 1;
                                    }
                                }
                            }

                            // Copy diagonal elements of W back into A, and all 
                            // off-diagonal elements of D
                            a[k - 1, k - 1] = w[k - 1, kw - 1];
                            a[k - 1, k] = w[k - 1, kw];
                            a[k, k] = w[k, kw];
                            ZLACGV(k, w.Column(kw));
                            ZLACGV(k - 1, w.Column(kw - 1));
                        }
                    }

                    // Store details of the interchanges in IPIV
                    if ((kstep == 1))
                    {
                        // The stored pivots are 1-based. A 2-by-2 block writes the same entry into
                        // both of its positions, and the unpivoting loops below rely on that.
                        ipiv[k] = kp + 1;
                    }
                    else
                    {
                        // A 2-by-2 block stores the negated 1-based pivot, -(kp + 1), as the
                        // solve and the restoring loops below read it.
                        ipiv[k] = -(kp + 1);
                        ipiv[k - 1] = -(kp + 1);
                    }

                    // Decrease K and return to the start of the main loop
                    k = k - kstep;
                }

                // Update the upper triangle of A11 (= A(1:k,1:k)) as
                // A11 := A11 - U12*D*U12' = A11 - U12*W'
                // computing blocks of NB columns at a time.
                j = k / nb * nb;
                // In the upper branch j goes down from the block containing k to 0. The test is
                // written for a general step sign, but since -nb is negative only j >= 0 applies.
                while ((-nb > 0 ? j <= 0 : j >= 0))
                {
                    jb = Math.Min(nb, k - j + 1);

                    // Update the upper triangle of the diagonal block
                    {
                        jj = j;
                        while ((jj < j + jb))
                        {
                            // The diagonal is kept real before and after each column update,
                            // because rounding in the complex product can leave a small imaginary
                            // part.
                            a[jj, jj] = new DoubleComplex(a[jj, jj].Re);
                            s.MultiplyAndAddInPlace(TransposeOperation.None, jj - j + 1, n - k - 1, -DoubleComplex.One, a.From(j, (k + 1)), w.RowFrom(jj, (kw + 1)), DoubleComplex.One, (a.ColumnFrom(j, jj)));
                            a[jj, jj] = new DoubleComplex(a[jj, jj].Re);
                            jj += 1;
                        }
                    }

                    // Update the rectangular superdiagonal block
                    s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, j, jb, n - k - 1, -DoubleComplex.One, a.From(0, (k + 1)), w.From(j, (kw + 1)), DoubleComplex.One, (a.From(0, j)));

                    j -= nb;
                }

                // Put U12 in standard form by partially undoing the interchanges
                // in columns k+1:N
                j = k + 1;
                // The interchanges applied to columns k+1..n during factoring are applied to U12
                // as well. A 2-by-2 block advances j one extra step so that its pair is handled
                // once.
                do
                {
                    jj = j;
                    jp = ipiv[j] - 1;
                    if (jp + 1 < 0)
                    {
                        jp = -(jp + 1) - 1;
                        j += 1;
                    }

                    j += 1;
                    if (jp != jj && j < n)
                        s.Swap(n - j, a.RowFrom(jp, j), a.RowFrom(jj, j));
                } while (j < n);

                // Set KB to the number of columns factorized
                kb = n - k - 1;
            }
            else
            {
                // Factorize the leading columns of A using the lower triangle
                // of A and working forwards, and compute the matrix W = L21*D
                // for use in updating A22

                // K is the main loop index, increasing from 0 in steps of 1 or 2
                k = 0;
                while (true)
                {
                    // The lower branch stops at nb-1 columns, not nb, which leaves a spare W
                    // column for a possible 2-by-2 pivot.
                    if ((k + 1 >= nb && nb < n) || ((k + 1 > n)))
                    {
                        break;
                    }

                    // Copy column K of A to column K of W and update it
                    w[k, k] = new DoubleComplex(a[k, k].Re);
                    if ((k + 1 < n))
                        s.Copy(n - k - 1, a.ColumnFrom((k + 1), k), w.ColumnFrom((k + 1), k));
                    // Column k from row k down is updated against the k columns already factored,
                    // using row k of W, which holds L21*D.
                    s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, -DoubleComplex.One, a.From(k, 0), w.Row(k), DoubleComplex.One, w.ColumnFrom(k, k));
                    w[k, k] = new DoubleComplex(w[k, k].Re);

                    // Determine rows and columns to be interchanged and whether
                    // a 1-by-1 or 2-by-2 pivot block will be used.
                    kstep = 1;
                    absakk = Math.Abs(w[k, k].Re);

                    // IMAX is the row-index of the largest off-diagonal element in
                    // column K, and COLMAX is its absolute value.
                    if ((k + 1 < n))
                    {
                        imax = k + s.AbsoluteMaxIndex(n - k - 1, w.ColumnFrom((k + 1), k)) + 1;
                        colmax = cabs1(w[imax, k]);
                    }
                    else
                    {
                        colmax = 0.0;
                    }

                    if ((Math.Max(absakk, colmax) == 0.0))
                    {
                        // Column K is zero: set INFO and continue
                        if ((info == 0))
                            info = k + 1;
                        kp = k;
                        a[k, k] = new DoubleComplex(a[k, k].Re);
                    }
                    else
                    {
                        if ((absakk >= alpha * colmax))
                        {
                            // no interchange, use 1-by-1 pivot block
                            kp = k;
                        }
                        else
                        {
                            // Copy column IMAX to column K+1 of W and update it
                            s.Copy(imax - k, a.RowFrom(imax, k), w.ColumnFrom(k, (k + 1)));
                            ZLACGV(imax - k, w.ColumnFrom(k, (k + 1)));
                            w[imax, k + 1] = new DoubleComplex(a[imax, imax].Re);

                            if ((imax + 1 < n))
                                s.Copy(n - imax - 1, a.ColumnFrom((imax + 1), imax), w.ColumnFrom((imax + 1), (k + 1)));
                            s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, -DoubleComplex.One, a.From(k, 0), w.Row(imax), DoubleComplex.One, w.ColumnFrom(k, (k + 1)));
                            w[imax, k + 1] = new DoubleComplex(w[imax, k + 1].Re);

                            // JMAX is the column-index of the largest off-diagonal
                            // element in row IMAX, and ROWMAX is its absolute value
                            jmax = k + s.AbsoluteMaxIndex(imax - k, w.ColumnFrom(k, (k + 1)));
                            rowmax = cabs1(w[jmax, k + 1]);
                            if ((imax + 1 < n))
                            {
                                jmax = imax + s.AbsoluteMaxIndex(n - imax - 1, w.ColumnFrom((imax + 1), (k + 1))) + 1;
                                rowmax = Math.Max(rowmax, cabs1(w[jmax, k + 1]));
                            }

                            if ((absakk >= alpha * colmax * (colmax / rowmax)))
                            {
                                // no interchange, use 1-by-1 pivot block
                                kp = k;
                            }
                            else if ((Math.Abs(w[imax, k + 1].Re) >= alpha * rowmax))
                            {
                                // interchange rows and columns K and IMAX, use 1-by-1
                                // pivot block
                                kp = imax;

                                // copy column K+1 of W to column K
                                s.Copy(n - k, w.ColumnFrom(k, (k + 1)), w.ColumnFrom(k, k));
                            }
                            else
                            {
                                // interchange rows and columns K+1 and IMAX, use 2-by-2
                                // pivot block
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        // KK is the column of A where pivoting step stopped
                        kk = k + kstep - 1;

                        // Interchange rows and columns KP and KK.
                        if ((kp != kk))
                        {
                            // This is the lower-triangle version of the symmetric swap. The
                            // crossing segment moves from a column to a row and is conjugated.
                            a[kp, kp] = new DoubleComplex(a[kk, kk].Re);
                            s.Copy(kp - kk - 1, a.ColumnFrom((kk + 1), kk), a.RowFrom(kp, (kk + 1)));
                            ZLACGV(kp - kk - 1, a.RowFrom(kp, (kk + 1)));
                            if ((kp + 1 < n))
                                s.Copy(n - kp - 1, a.ColumnFrom((kp + 1), kk), a.ColumnFrom((kp + 1), kp));

                            // Interchange rows KK and KP in first KK columns of A
                            s.Swap(kk, a.Row(kk), a.Row(kp));

                            // Interchange rows KK and KP of W
                            s.Swap(kk + 1, w.Row(kk), w.Row(kp));
                        }

                        if ((kstep == 1))
                        {
                            // Copy column K of W to column K of A and scale it
                            s.Copy(n - k, w.ColumnFrom(k, k), a.ColumnFrom(k, k));
                            if ((k + 1 < n))
                            {
                                r1 = 1.0 / a[k, k].Re;
                                s.MultiplyInPlace(n - k - 1, r1, a.ColumnFrom((k + 1), k));
                                // The conjugate is stored in W, as in the upper branch, to match
                                // how W is consumed in the A22 update.
                                ZLACGV(n - k - 1, w.ColumnFrom((k + 1), k));
                            }
                        }
                        else
                        {
                            // Copy columns K:K+1 of W into columns K:K+1 of A, and scale them
                            if ((k + 1 < n - 1))
                            {
                                d21 = w[k + 1, k];
                                d11 = Mathematics.Generic.DoubleComplexOperations.Divide(w[k + 1, k + 1], d21);
                                d22 = Mathematics.Generic.DoubleComplexOperations.Divide(w[k, k], DoubleComplex.Conjugate(d21));
                                t = 1.0 / (Mathematics.Generic.DoubleComplexOperations.Multiply(d11, d22).Re - 1.0);
                                d21 = Mathematics.Generic.DoubleComplexOperations.Divide(t, d21);

                                {
                                    j = k + 2;
                                    while (j < n)
                                    {
                                        a[j, k] = Mathematics.Generic.DoubleComplexOperations.ConjugateMultiply(d21, Mathematics.Generic.DoubleComplexOperations.Subtract(Mathematics.Generic.DoubleComplexOperations.Multiply(d11, w[j, k]), w[j, k + 1]));
                                        a[j, k + 1] = Mathematics.Generic.DoubleComplexOperations.Multiply(d21, Mathematics.Generic.DoubleComplexOperations.Subtract(Mathematics.Generic.DoubleComplexOperations.Multiply(d22, w[j, k + 1]), w[j, k]));
                                        j += 1;
                                    }
                                }
                            }

                            // Copy diagonal elements of W back into A, and all 
                            // off-diagonal elements of D
                            a[k, k] = w[k, k];
                            a[k + 1, k] = w[k + 1, k];
                            a[k + 1, k + 1] = w[k + 1, k + 1];
                            ZLACGV(n - k - 1, w.ColumnFrom((k + 1), k));
                            ZLACGV(n - k - 2, w.ColumnFrom((k + 2), (k + 1)));
                        }
                    }

                    // Store details of the interchanges in IPIV
                    if ((kstep == 1))
                    {
                        ipiv[k] = kp + 1;
                    }
                    else
                    {
                        ipiv[k] = -(kp + 1);
                        ipiv[k + 1] = -(kp + 1);
                    }

                    // Increase K and return to the start of the main loop
                    k = k + kstep;
                }

                // Update the lower triangle of A22 (= A(k+1:n,k+1:n)) as
                // A22 := A22 - L21*D*L21' = A22 - L21*W'
                // computing blocks of NB columns at a time.
                j = k;
                // j moves upward in steps of nb through the trailing columns and updates A22 one
                // block column at a time.
                while ((nb > 0 ? j <= n - 1 : j >= n - 1))
                {
                    jb = Math.Min(nb, n - j);

                    // Update the lower triangle of the diagonal block
                    {
                        jj = j;
                        while ((jj < j + jb))
                        {
                            a[jj, jj] = new DoubleComplex(a[jj, jj].Re);
                            // Each column of the diagonal block is updated only on and below its
                            // diagonal. The length is j+jb-jj.
                            s.MultiplyAndAddInPlace(TransposeOperation.None, (j + jb - jj), k, -DoubleComplex.One, (a.From(jj, 0)), (w.Row(jj)), DoubleComplex.One, (a.ColumnFrom(jj, jj)));
                            a[jj, jj] = new DoubleComplex(a[jj, jj].Re);
                            jj += 1;
                        }
                    }

                    // Update the rectangular subdiagonal block
                    if ((j + jb < n))
                        s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, (n - j - jb), jb, k, -DoubleComplex.One, (a.From((j + jb), 0)), (w.From(j, 0)), DoubleComplex.One, (a.From((j + jb), j)));

                    j += nb;
                }

                // Put L21 in standard form by partially undoing the interchanges
                // in columns 1:k-1
                j = k - 1;
                do
                {
                    jj = j;
                    jp = ipiv[j] - 1;
                    if (jp + 1 < 0)
                    {
                        jp = -(jp + 1) - 1;
                        j -= 1;
                    }

                    j -= 1;
                    // The swap covers columns 0..j, which are the columns to the left of the pivot
                    // pair.
                    if (jp != jj && j + 1 >= 1)
                        s.Swap((j + 1), a.Row(jp), a.Row(jj));
                } while (j + 1 >= 1);

                // Set KB to the number of columns factorized
                kb = k;
            }
        }
    }
}
