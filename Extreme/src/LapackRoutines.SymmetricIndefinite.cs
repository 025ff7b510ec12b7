using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// The symmetric indefinite factorization DSYTRF (GenericLapackRoutines' generic form for double) with its
    /// unblocked step DSYTF2 and its panel step DLASYF.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DSYTRF: the blocked symmetric indefinite (Bunch-Kaufman) factorization.
        /// </summary>
        public static void Dsytrf(MatrixTriangle triangle, int order, Array2D<double> matrix, Array1D<int> pivots, Array1D<double> work, int workLength,
            out int info)
        {
            info = 0;
            bool workQuery = default(bool);
            bool upper = default(bool);
            int stepInfo = 0;
            int requiredWork = 0;
            int j = 0;
            int index = 0;
            int blockSize = 0;
            int ldWork = 0;
            int optimalWork = 0;
            int panelSize = 0;
            int minPanelSize = 0;
            int leadingDimension = matrix.LeadingDimension;
            info = 0;
            upper = triangle == MatrixTriangle.Upper;
            workQuery = workLength == -1;
            if (!(upper || triangle == MatrixTriangle.Lower))
                info = -1;
            else if (!(order >= 0))
                info = -2;
            else if (!(leadingDimension >= Math.Max(1, order)))
                info = -4;
            else if (!(workLength >= 1 || workQuery))
                info = -7;
            if (info == 0)
            {
                // The blocking query returns the panel width; the optimal workspace is one panel
                // of order rows, e.g. order 1000 and panel 64 give 64000 elements.
                panelSize = Ilaenv(1, "DSYTRF", ManagedLapack.ToLapackChar(triangle).ToString(), order, -1, -1, -1);
                optimalWork = order * panelSize;
                work[0] = ((double)(optimalWork));
            }
            if (!(info == 0))
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DSYTRF", -info);
                return;
            }
            // A workspace query (workLength of -1) stops after reporting the optimal size in
            // work[0], without touching the matrix.
            if (!(!workQuery))
                return;
            minPanelSize = 2;
            ldWork = order;
            if (panelSize > 1 && panelSize < order)
            {
                requiredWork = ldWork * panelSize;
                if (workLength < requiredWork)
                {
                    // When the caller's workspace is short, the panel shrinks to as many full
                    // columns of ldWork rows as fit, and at least one.
                    panelSize = Math.Max(workLength / ldWork, 1);
                    // The second query gives the smallest panel worth blocking; it is never taken
                    // below 2, so a 2 by 2 pivot always fits in a panel.
                    minPanelSize = Math.Max(2, Ilaenv(2, "DSYTRF", ManagedLapack.ToLapackChar(triangle).ToString(), order, -1, -1, -1
                    ));
                }
            }
            else
                requiredWork = 1;
            // A panel below the minimum, or one that covers the whole matrix, means the unblocked
            // routine factors everything in one pass.
            if (panelSize < minPanelSize)
                panelSize = order;
            if (upper)
            {
                // The upper case works from the last column back toward the first, so index is the
                // last column not yet factored.
                index = order - 1;
                while (index + 1 >= 1)
                {
                    // While more columns than one panel remain, the blocked step factors a panel
                    // and reports how many columns it finished, which may be one less than
                    // panelSize so that a 2 by 2 pivot is never split.
                    if (!(index + 1 <= panelSize))
                    {
                        DLASYF(triangle, index + 1, panelSize, out blockSize, matrix, pivots, work.AsArray2DFrom(0, ldWork), out stepInfo);
                    }
                    else
                    {
                        // The remaining leading columns fit in one panel and are finished by the
                        // unblocked routine, which ends the loop.
                        DSYTF2(triangle, index + 1, matrix, pivots, out stepInfo);
                        blockSize = index + 1;
                    }
                    // Only the first singular diagonal is recorded; later zero pivots do not
                    // overwrite info. In the upper case the step works on the leading block, so
                    // its index is already global.
                    if (!(info != 0 || !(stepInfo > 0)))
                        info = stepInfo;
                    index -= blockSize;
                }
            }
            else
            {
                index = 0;
                while (index + 1 <= order)
                {
                    if (index < order - panelSize)
                    {
                        // The lower case factors the trailing submatrix starting at (index,
                        // index), so step results and pivots are relative to that offset.
                        DLASYF(triangle, order - index, panelSize, out blockSize, matrix.From(index, index), pivots.From(index), work.AsArray2DFrom(0, ldWork), out stepInfo
                        );
                    }
                    else
                    {
                        DSYTF2(triangle, order - index, matrix.From(index, index), pivots.From(index), out stepInfo);
                        blockSize = order - index;
                    }
                    if (!(info != 0 || !(stepInfo > 0)))
                        info = stepInfo + index;
                    // Pivot entries from the submatrix are 1-based and local; positive ones (1 by
                    // 1) are raised by index and negative ones (2 by 2) lowered, which keeps the
                    // sign as the block-type flag. For example local -3 at offset 10 becomes -13.
                    for (j = index; j < index + blockSize; j++)
                    {
                        if (!(pivots[j] <= 0))
                            pivots[j] += index;
                        else
                            pivots[j] -= index;
                    }
                    index += blockSize;
                }
            }
            // work[0] is written again because the factorization used the workspace and overwrote
            // the earlier value.
            work[0] = ((double)(optimalWork));
        }

        /// <summary>
        /// DSYTF2: the Bunch-Kaufman factorization A = U D U' (uplo Upper) or A = L D L' of the
        /// symmetric matrix a, unblocked, with 1 by 1 and 2 by 2 pivot blocks; ipiv records the
        /// interchanges (one-based, negative for a 2 by 2 block). info &gt; 0: d(info, info) is
        /// exactly zero.
        /// </summary>
        public static void DSYTF2(MatrixTriangle uplo, int n, Array2D<double> a, Array1D<int> ipiv, out int info)
        {
            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            if (!upper && uplo != MatrixTriangle.Lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -4;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DSYTF2", -info);
                return;
            }
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            // alpha chooses the pivot block size.
            double alpha = (1.0 + Math.Sqrt(17.0)) / 8.0;
            double absakk, colmax, rowmax, t, r1, d11, d12, d21, d22, wk, wkm1, wkp1;
            int imax = 0, jmax, kp, kk, kstep;
            // Indices below are one-based: A(i, j) is a[i - 1, j - 1].
            if (upper)
            {
                // A = U D U': k runs from n down to 1 in steps of 1 or 2.
                int k = n;
                while (k >= 1)
                {
                    kstep = 1;
                    absakk = Math.Abs(a[k - 1, k - 1]);
                    // imax is the row of the largest off-diagonal entry of column k.
                    if (k > 1)
                    {
                        imax = ops.AbsoluteMaxIndex(k - 1, a.Column(k - 1)) + 1;
                        colmax = Math.Abs(a[imax - 1, k - 1]);
                    }
                    else
                        colmax = 0.0;

                    if (Math.Max(absakk, colmax) == 0.0 || double.IsNaN(absakk))
                    {
                        // Column k is zero or holds a NaN.
                        if (info == 0) info = k;
                        kp = k;
                    }
                    else
                    {
                        if (absakk >= alpha * colmax)
                            kp = k;
                        else
                        {
                            // rowmax is the largest off-diagonal entry of row imax.
                            jmax = imax + ops.AbsoluteMaxIndex(k - imax, a.RowFrom(imax - 1, imax)) + 1;
                            rowmax = Math.Abs(a[imax - 1, jmax - 1]);
                            if (imax > 1)
                            {
                                jmax = ops.AbsoluteMaxIndex(imax - 1, a.Column(imax - 1)) + 1;
                                rowmax = Math.Max(rowmax, Math.Abs(a[jmax - 1, imax - 1]));
                            }
                            if (absakk >= alpha * colmax * (colmax / rowmax))
                                kp = k;
                            else if (Math.Abs(a[imax - 1, imax - 1]) >= alpha * rowmax)
                                kp = imax;
                            else
                            {
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        kk = k - kstep + 1;
                        if (kp != kk)
                        {
                            // Interchange rows and columns kk and kp of the leading submatrix.
                            ops.Swap(kp - 1, a.Column(kk - 1), a.Column(kp - 1));
                            ops.Swap(kk - kp - 1, a.ColumnFrom(kp, kk - 1), a.RowFrom(kp - 1, kp));
                            t = a[kk - 1, kk - 1];
                            a[kk - 1, kk - 1] = a[kp - 1, kp - 1];
                            a[kp - 1, kp - 1] = t;
                            if (kstep == 2)
                            {
                                t = a[k - 2, k - 1];
                                a[k - 2, k - 1] = a[kp - 1, k - 1];
                                a[kp - 1, k - 1] = t;
                            }
                        }

                        if (kstep == 1)
                        {
                            // A 1 by 1 block: rank-one update of a(1:k-1, 1:k-1), column k
                            // becomes U(k).
                            r1 = 1.0 / a[k - 1, k - 1];
                            ops.SymmetricRankUpdate(uplo, k - 1, -r1, a.Column(k - 1), a);
                            ops.MultiplyInPlace(k - 1, r1, a.Column(k - 1));
                        }
                        else if (k > 2)
                        {
                            // A 2 by 2 block: rank-two update of a(1:k-2, 1:k-2).
                            d12 = a[k - 2, k - 1];
                            d22 = a[k - 2, k - 2] / d12;
                            d11 = a[k - 1, k - 1] / d12;
                            t = 1.0 / (d11 * d22 - 1.0);
                            d12 = t / d12;
                            for (int j = k - 2; j >= 1; j--)
                            {
                                wkm1 = d12 * (d11 * a[j - 1, k - 2] - a[j - 1, k - 1]);
                                wk = d12 * (d22 * a[j - 1, k - 1] - a[j - 1, k - 2]);
                                for (int i = j; i >= 1; i--)
                                    a[i - 1, j - 1] = a[i - 1, j - 1] - a[i - 1, k - 1] * wk - a[i - 1, k - 2] * wkm1;
                                a[j - 1, k - 1] = wk;
                                a[j - 1, k - 2] = wkm1;
                            }
                        }
                    }

                    // Record the interchanges.
                    if (kstep == 1)
                        ipiv[k - 1] = kp;
                    else
                    {
                        ipiv[k - 1] = -kp;
                        ipiv[k - 2] = -kp;
                    }
                    k = k - kstep;
                }
            }
            else
            {
                // A = L D L': k runs from 1 up to n in steps of 1 or 2.
                int k = 1;
                while (k <= n)
                {
                    kstep = 1;
                    absakk = Math.Abs(a[k - 1, k - 1]);
                    if (k < n)
                    {
                        imax = k + ops.AbsoluteMaxIndex(n - k, a.ColumnFrom(k, k - 1)) + 1;
                        colmax = Math.Abs(a[imax - 1, k - 1]);
                    }
                    else
                        colmax = 0.0;

                    if (Math.Max(absakk, colmax) == 0.0 || double.IsNaN(absakk))
                    {
                        if (info == 0) info = k;
                        kp = k;
                    }
                    else
                    {
                        if (absakk >= alpha * colmax)
                            kp = k;
                        else
                        {
                            jmax = k - 1 + ops.AbsoluteMaxIndex(imax - k, a.RowFrom(imax - 1, k - 1)) + 1;
                            rowmax = Math.Abs(a[imax - 1, jmax - 1]);
                            if (imax < n)
                            {
                                jmax = imax + ops.AbsoluteMaxIndex(n - imax, a.ColumnFrom(imax, imax - 1)) + 1;
                                rowmax = Math.Max(rowmax, Math.Abs(a[jmax - 1, imax - 1]));
                            }
                            if (absakk >= alpha * colmax * (colmax / rowmax))
                                kp = k;
                            else if (Math.Abs(a[imax - 1, imax - 1]) >= alpha * rowmax)
                                kp = imax;
                            else
                            {
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        kk = k + kstep - 1;
                        if (kp != kk)
                        {
                            // Interchange rows and columns kk and kp of the trailing submatrix.
                            if (kp < n)
                                ops.Swap(n - kp, a.ColumnFrom(kp, kk - 1), a.ColumnFrom(kp, kp - 1));
                            ops.Swap(kp - kk - 1, a.ColumnFrom(kk, kk - 1), a.RowFrom(kp - 1, kk));
                            t = a[kk - 1, kk - 1];
                            a[kk - 1, kk - 1] = a[kp - 1, kp - 1];
                            a[kp - 1, kp - 1] = t;
                            if (kstep == 2)
                            {
                                t = a[k, k - 1];
                                a[k, k - 1] = a[kp - 1, k - 1];
                                a[kp - 1, k - 1] = t;
                            }
                        }

                        if (kstep == 1)
                        {
                            if (k < n)
                            {
                                d11 = 1.0 / a[k - 1, k - 1];
                                ops.SymmetricRankUpdate(uplo, n - k, -d11, a.ColumnFrom(k, k - 1), a.From(k, k));
                                ops.MultiplyInPlace(n - k, d11, a.ColumnFrom(k, k - 1));
                            }
                        }
                        else if (k < n - 1)
                        {
                            d21 = a[k, k - 1];
                            d11 = a[k, k] / d21;
                            d22 = a[k - 1, k - 1] / d21;
                            t = 1.0 / (d11 * d22 - 1.0);
                            d21 = t / d21;
                            for (int j = k + 2; j <= n; j++)
                            {
                                wk = d21 * (d11 * a[j - 1, k - 1] - a[j - 1, k]);
                                wkp1 = d21 * (d22 * a[j - 1, k] - a[j - 1, k - 1]);
                                for (int i = j; i <= n; i++)
                                    a[i - 1, j - 1] = a[i - 1, j - 1] - a[i - 1, k - 1] * wk - a[i - 1, k] * wkp1;
                                a[j - 1, k - 1] = wk;
                                a[j - 1, k] = wkp1;
                            }
                        }
                    }

                    if (kstep == 1)
                        ipiv[k - 1] = kp;
                    else
                    {
                        ipiv[k - 1] = -kp;
                        ipiv[k] = -kp;
                    }
                    k = k + kstep;
                }
            }
        }

        /// <summary>
        /// DLASYF: computes a partial factorization of a real symmetric matrix A
        /// using the Bunch-Kaufman diagonal pivoting method (ZLAHEF for real entries, where
        /// the conjugations fall away). At most NB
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
        public static void DLASYF(MatrixTriangle  uplo,
            int  n,
            int  nb,
            out int  kb,
            Array2D<double>  a,
            Array1D<int>  ipiv,
            Array2D<double>  w,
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
            double d11 = 0.0;
            double d21 = 0.0;
            double d22 = 0.0;
            var lda = a.LeadingDimension;
            var ldw = w.LeadingDimension;
            // The cached absolute-value function is created lazily on first use and reused after
            // that.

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
                    w[k, kw] = a[k, k];
                    if ((k + 1 < n))
                    {
                        // Column k is brought up to date with the columns already factored: it
                        // subtracts A(:,k+1:n) times the conjugate row of W, which holds U12*D.
                        s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, -1.0, a.From(0, (k + 1)), w.RowFrom(k, kw + 1), 1.0, w.Column(kw));
                        w[k, kw] = w[k, kw];
                    }

                    // Determine rows and columns to be interchanged and whether
                    // a 1-by-1 or 2-by-2 pivot block will be used.
                    kstep = 1;
                    absakk = Math.Abs(w[k, kw]);

                    // IMAX is the row-index of the largest off-diagonal element in
                    // column K, and COLMAX is its absolute value.
                    if ((k + 1 > 1))
                    {
                        // AbsoluteMaxIndex is assumed to return a 0-based index into rows 0..k-1.
                        // Those are the off-diagonal entries of column k in the upper triangle.
                        imax = s.AbsoluteMaxIndex(k, w.Column(kw));
                        colmax = Math.Abs(w[imax, kw]);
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
                        a[k, k] = a[k, k];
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
                            w[imax, kw - 1] = a[imax, imax];
                            // Row imax to the right of the diagonal is read from the stored upper
                            // triangle and then conjugated. This rebuilds the rest of column imax
                            // of the Hermitian matrix.
                            s.Copy(k - imax, a.RowFrom(imax, (imax + 1)), w.ColumnFrom((imax + 1), kw - 1));
                            if ((k + 1 < n))
                            {
                                s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, -1.0, a.From(0, (k + 1)), w.RowFrom(imax, kw + 1), 1.0, w.Column(kw - 1));
                                w[imax, kw - 1] = w[imax, kw - 1];
                            }

                            // JMAX is the column-index of the largest off-diagonal
                            // element in row IMAX, and ROWMAX is its absolute value
                            jmax = imax + s.AbsoluteMaxIndex(k - imax, w.ColumnFrom((imax + 1), kw - 1)) + 1;
                            rowmax = Math.Abs(w[jmax, kw - 1]);
                            if ((imax + 1 > 1))
                            {
                                jmax = s.AbsoluteMaxIndex(imax, w.Column(kw - 1));
                                rowmax = Math.Max(rowmax, Math.Abs(w[jmax, kw - 1]));
                            }

                            // Since rowmax >= colmax whenever this branch runs, the 1-by-1 pivot
                            // is kept when absakk*rowmax >= alpha*colmax^2.
                            if ((absakk >= alpha * colmax * (colmax / rowmax)))
                            {
                                // no interchange, use 1-by-1 pivot block
                                kp = k;
                            }
                            else if ((Math.Abs(w[imax, kw - 1]) >= alpha * rowmax))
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
                            a[kp, kp] = a[kk, kk];
                            s.Copy(kk - kp - 1, a.ColumnFrom((kp + 1), kk), a.RowFrom(kp, (kp + 1)));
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
                            r1 = 1.0 / a[k, k];
                            s.MultiplyInPlace(k, r1, a.Column(k));
                            // W must keep U12*D with the conjugated entries that the trailing
                            // update expects. Conjugating here gives the same result as the row
                            // access used later.
                        }
                        else
                        {
                            // Copy columns KW-1:KW of W into columns K-1:K of A, and scale them
                            if ((k + 1 > 2))
                            {
                                d21 = w[k - 1, kw];
                                d11 = (w[k, kw] / d21);
                                d22 = (w[k - 1, kw - 1] / d21);
                                // The 2-by-2 block [d11 d21'; d21 d22] is inverted through scaled
                                // entries: t = 1/(d11*d22 - 1) after dividing by the off-diagonal.
                                // This avoids forming the determinant directly.
                                t = 1.0 / (d11 * d22 - 1.0);
                                d21 = (t / d21);

                                {
                                    j = 0;
                                    while (j <= k - 2)
                                    {
                                        a[j, k - 1] = (d21 * ((d11 * w[j, kw - 1]) - w[j, kw]));
                                        a[j, k] = (d21 * ((d22 * w[j, kw]) - w[j, kw - 1]));
                                        j += 1;
                                    }
                                }
                            }

                            // Copy diagonal elements of W back into A, and all 
                            // off-diagonal elements of D
                            a[k - 1, k - 1] = w[k - 1, kw - 1];
                            a[k - 1, k] = w[k - 1, kw];
                            a[k, k] = w[k, kw];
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
                            a[jj, jj] = a[jj, jj];
                            s.MultiplyAndAddInPlace(TransposeOperation.None, jj - j + 1, n - k - 1, -1.0, a.From(j, (k + 1)), w.RowFrom(jj, (kw + 1)), 1.0, (a.ColumnFrom(j, jj)));
                            a[jj, jj] = a[jj, jj];
                            jj += 1;
                        }
                    }

                    // Update the rectangular superdiagonal block
                    s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, j, jb, n - k - 1, -1.0, a.From(0, (k + 1)), w.From(j, (kw + 1)), 1.0, (a.From(0, j)));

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
                    w[k, k] = a[k, k];
                    if ((k + 1 < n))
                        s.Copy(n - k - 1, a.ColumnFrom((k + 1), k), w.ColumnFrom((k + 1), k));
                    // Column k from row k down is updated against the k columns already factored,
                    // using row k of W, which holds L21*D.
                    s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, -1.0, a.From(k, 0), w.Row(k), 1.0, w.ColumnFrom(k, k));
                    w[k, k] = w[k, k];

                    // Determine rows and columns to be interchanged and whether
                    // a 1-by-1 or 2-by-2 pivot block will be used.
                    kstep = 1;
                    absakk = Math.Abs(w[k, k]);

                    // IMAX is the row-index of the largest off-diagonal element in
                    // column K, and COLMAX is its absolute value.
                    if ((k + 1 < n))
                    {
                        imax = k + s.AbsoluteMaxIndex(n - k - 1, w.ColumnFrom((k + 1), k)) + 1;
                        colmax = Math.Abs(w[imax, k]);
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
                        a[k, k] = a[k, k];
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
                            w[imax, k + 1] = a[imax, imax];

                            if ((imax + 1 < n))
                                s.Copy(n - imax - 1, a.ColumnFrom((imax + 1), imax), w.ColumnFrom((imax + 1), (k + 1)));
                            s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, -1.0, a.From(k, 0), w.Row(imax), 1.0, w.ColumnFrom(k, (k + 1)));
                            w[imax, k + 1] = w[imax, k + 1];

                            // JMAX is the column-index of the largest off-diagonal
                            // element in row IMAX, and ROWMAX is its absolute value
                            jmax = k + s.AbsoluteMaxIndex(imax - k, w.ColumnFrom(k, (k + 1)));
                            rowmax = Math.Abs(w[jmax, k + 1]);
                            if ((imax + 1 < n))
                            {
                                jmax = imax + s.AbsoluteMaxIndex(n - imax - 1, w.ColumnFrom((imax + 1), (k + 1))) + 1;
                                rowmax = Math.Max(rowmax, Math.Abs(w[jmax, k + 1]));
                            }

                            if ((absakk >= alpha * colmax * (colmax / rowmax)))
                            {
                                // no interchange, use 1-by-1 pivot block
                                kp = k;
                            }
                            else if ((Math.Abs(w[imax, k + 1]) >= alpha * rowmax))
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
                            a[kp, kp] = a[kk, kk];
                            s.Copy(kp - kk - 1, a.ColumnFrom((kk + 1), kk), a.RowFrom(kp, (kk + 1)));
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
                                r1 = 1.0 / a[k, k];
                                s.MultiplyInPlace(n - k - 1, r1, a.ColumnFrom((k + 1), k));
                                // The conjugate is stored in W, as in the upper branch, to match
                                // how W is consumed in the A22 update.
                            }
                        }
                        else
                        {
                            // Copy columns K:K+1 of W into columns K:K+1 of A, and scale them
                            if ((k + 1 < n - 1))
                            {
                                d21 = w[k + 1, k];
                                d11 = (w[k + 1, k + 1] / d21);
                                d22 = (w[k, k] / d21);
                                t = 1.0 / (d11 * d22 - 1.0);
                                d21 = (t / d21);

                                {
                                    j = k + 2;
                                    while (j < n)
                                    {
                                        a[j, k] = (d21 * ((d11 * w[j, k]) - w[j, k + 1]));
                                        a[j, k + 1] = (d21 * ((d22 * w[j, k + 1]) - w[j, k]));
                                        j += 1;
                                    }
                                }
                            }

                            // Copy diagonal elements of W back into A, and all 
                            // off-diagonal elements of D
                            a[k, k] = w[k, k];
                            a[k + 1, k] = w[k + 1, k];
                            a[k + 1, k + 1] = w[k + 1, k + 1];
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
                            a[jj, jj] = a[jj, jj];
                            // Each column of the diagonal block is updated only on and below its
                            // diagonal. The length is j+jb-jj.
                            s.MultiplyAndAddInPlace(TransposeOperation.None, (j + jb - jj), k, -1.0, (a.From(jj, 0)), (w.Row(jj)), 1.0, (a.ColumnFrom(jj, jj)));
                            a[jj, jj] = a[jj, jj];
                            jj += 1;
                        }
                    }

                    // Update the rectangular subdiagonal block
                    if ((j + jb < n))
                        s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, (n - j - jb), jb, k, -1.0, (a.From((j + jb), 0)), (w.From(j, 0)), 1.0, (a.From((j + jb), j)));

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
