using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The unblocked step DSYTF2 and the panel step DLASYF of the symmetric indefinite
    /// factorization DSYTRF (GenericLapackRoutines.SymmetricIndefiniteDrivers), in the form of the double ones (LapackRoutines.SymmetricIndefinite).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DSYTF2: the Bunch-Kaufman factorization A = U D U' (uplo Upper) or A = L D L' of the
        /// symmetric matrix a, unblocked, with 1 by 1 and 2 by 2 pivot blocks; ipiv records the
        /// interchanges (one-based, negative for a 2 by 2 block). info &gt; 0: d(info, info) is
        /// exactly zero.
        /// </summary>
        public static void DSYTF2(MatrixTriangle uplo, int n, Array2D<A> a, Array1D<int> ipiv, out int info)
        {
            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            if (!upper && uplo != MatrixTriangle.Lower)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (a.LeadingDimension < Math.Max(1, n))
                info = -4;
            var ops = CoreImplementations<A>.Blas;
            if (info != 0)
            {
                ops.XERBLA("DSYTF2", -info);
                return;
            }
            Func<A, A, A> mul = Operations<A>.Multiply, div = Operations<A>.Divide, sub = Operations<A>.Subtract;
            Func<A, A, bool> ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One;
            // alpha = (1 + sqrt(17)) / 8 chooses the pivot block size.
            A alpha = div(Operations<A>.Add(one, Operations<A>.Sqrt(Operations<A>.FromInt32(17))), Operations<A>.FromInt32(8));
            A absakk, colmax, rowmax, t, r1, d11, d12, d21, d22, wk, wkm1, wkp1;
            int imax = 0, jmax, kp, kk, kstep;
            // Indices below are one-based: A(i, j) is a[i - 1, j - 1].
            if (upper)
            {
                // A = U D U': k runs from n down to 1 in steps of 1 or 2.
                int k = n;
                while (k >= 1)
                {
                    kstep = 1;
                    absakk = Operations<A>.Abs(a[k - 1, k - 1]);
                    // imax is the row of the largest off-diagonal entry of column k.
                    if (k > 1)
                    {
                        imax = ops.AbsoluteMaxIndex(k - 1, a.Column(k - 1)) + 1;
                        colmax = Operations<A>.Abs(a[imax - 1, k - 1]);
                    }
                    else
                        colmax = zero;

                    if (Operations<A>.IsZero(Operations<A>.Max(absakk, colmax)) || Operations<A>.IsNaN(absakk))
                    {
                        // Column k is zero or holds a NaN.
                        if (info == 0) info = k;
                        kp = k;
                    }
                    else
                    {
                        if (ge(absakk, mul(alpha, colmax)))
                            kp = k;
                        else
                        {
                            // rowmax is the largest off-diagonal entry of row imax.
                            jmax = imax + ops.AbsoluteMaxIndex(k - imax, a.RowFrom(imax - 1, imax)) + 1;
                            rowmax = Operations<A>.Abs(a[imax - 1, jmax - 1]);
                            if (imax > 1)
                            {
                                jmax = ops.AbsoluteMaxIndex(imax - 1, a.Column(imax - 1)) + 1;
                                rowmax = Operations<A>.Max(rowmax, Operations<A>.Abs(a[jmax - 1, imax - 1]));
                            }
                            if (ge(absakk, mul(mul(alpha, colmax), div(colmax, rowmax))))
                                kp = k;
                            else if (ge(Operations<A>.Abs(a[imax - 1, imax - 1]), mul(alpha, rowmax)))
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
                            r1 = div(one, a[k - 1, k - 1]);
                            ops.SymmetricRankUpdate(uplo, k - 1, Operations<A>.Negate(r1), a.Column(k - 1), a);
                            ops.MultiplyInPlace(k - 1, r1, a.Column(k - 1));
                        }
                        else if (k > 2)
                        {
                            // A 2 by 2 block: rank-two update of a(1:k-2, 1:k-2).
                            d12 = a[k - 2, k - 1];
                            d22 = div(a[k - 2, k - 2], d12);
                            d11 = div(a[k - 1, k - 1], d12);
                            t = div(one, sub(mul(d11, d22), one));
                            d12 = div(t, d12);
                            for (int j = k - 2; j >= 1; j--)
                            {
                                wkm1 = mul(d12, sub(mul(d11, a[j - 1, k - 2]), a[j - 1, k - 1]));
                                wk = mul(d12, sub(mul(d22, a[j - 1, k - 1]), a[j - 1, k - 2]));
                                for (int i = j; i >= 1; i--)
                                    a[i - 1, j - 1] = sub(sub(a[i - 1, j - 1], mul(a[i - 1, k - 1], wk)), mul(a[i - 1, k - 2], wkm1));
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
                    absakk = Operations<A>.Abs(a[k - 1, k - 1]);
                    if (k < n)
                    {
                        imax = k + ops.AbsoluteMaxIndex(n - k, a.ColumnFrom(k, k - 1)) + 1;
                        colmax = Operations<A>.Abs(a[imax - 1, k - 1]);
                    }
                    else
                        colmax = zero;

                    if (Operations<A>.IsZero(Operations<A>.Max(absakk, colmax)) || Operations<A>.IsNaN(absakk))
                    {
                        if (info == 0) info = k;
                        kp = k;
                    }
                    else
                    {
                        if (ge(absakk, mul(alpha, colmax)))
                            kp = k;
                        else
                        {
                            jmax = k - 1 + ops.AbsoluteMaxIndex(imax - k, a.RowFrom(imax - 1, k - 1)) + 1;
                            rowmax = Operations<A>.Abs(a[imax - 1, jmax - 1]);
                            if (imax < n)
                            {
                                jmax = imax + ops.AbsoluteMaxIndex(n - imax, a.ColumnFrom(imax, imax - 1)) + 1;
                                rowmax = Operations<A>.Max(rowmax, Operations<A>.Abs(a[jmax - 1, imax - 1]));
                            }
                            if (ge(absakk, mul(mul(alpha, colmax), div(colmax, rowmax))))
                                kp = k;
                            else if (ge(Operations<A>.Abs(a[imax - 1, imax - 1]), mul(alpha, rowmax)))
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
                                d11 = div(one, a[k - 1, k - 1]);
                                ops.SymmetricRankUpdate(uplo, n - k, Operations<A>.Negate(d11), a.ColumnFrom(k, k - 1), a.From(k, k));
                                ops.MultiplyInPlace(n - k, d11, a.ColumnFrom(k, k - 1));
                            }
                        }
                        else if (k < n - 1)
                        {
                            d21 = a[k, k - 1];
                            d11 = div(a[k, k], d21);
                            d22 = div(a[k - 1, k - 1], d21);
                            t = div(one, sub(mul(d11, d22), one));
                            d21 = div(t, d21);
                            for (int j = k + 2; j <= n; j++)
                            {
                                wk = mul(d21, sub(mul(d11, a[j - 1, k - 1]), a[j - 1, k]));
                                wkp1 = mul(d21, sub(mul(d22, a[j - 1, k]), a[j - 1, k - 1]));
                                for (int i = j; i <= n; i++)
                                    a[i - 1, j - 1] = sub(sub(a[i - 1, j - 1], mul(a[i - 1, k - 1], wk)), mul(a[i - 1, k], wkp1));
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
        /// DLASYF: the partial Bunch-Kaufman factorization of the symmetric matrix a: at most nb
        /// columns are factored (the trailing ones for uplo Upper, working backwards; the leading
        /// ones for Lower), kb returns how many, and the rest of a is updated with the panel
        /// W = U12 D (or L21 D) held in w (n by nb). info &gt; 0: d(info, info) is exactly zero.
        /// </summary>
        public static void DLASYF(MatrixTriangle uplo, int n, int nb, out int kb, Array2D<A> a, Array1D<int> ipiv, Array2D<A> w, out int info)
        {
            kb = 0;
            info = 0;
            var s = CoreImplementations<A>.Blas;
            Func<A, A, A> mul = Operations<A>.Multiply, div = Operations<A>.Divide, sub = Operations<A>.Subtract;
            Func<A, A, bool> ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, minusOne = Operations<A>.MinusOne;
            int imax = 0, j, jb, jj, jmax, jp, k, kk, kkw, kp, kstep, kw;
            A absakk, colmax, rowmax, r1, t, d11, d21, d22;
            // alpha = (1 + sqrt(17)) / 8 chooses the pivot block size.
            A alpha = div(Operations<A>.Add(one, Operations<A>.Sqrt(Operations<A>.FromInt32(17))), Operations<A>.FromInt32(8));

            if (uplo == MatrixTriangle.Upper)
            {
                // Factor the trailing columns of a, working backwards, and form W = U12 D for
                // the update of A11. kw is the column of w that holds column k of a.
                k = n - 1;
                while (true)
                {
                    kw = nb + k - n;
                    // Stop when nb - 1 columns are done (room stays for a 2 by 2 block) or all are.
                    if ((k <= n - nb && nb < n) || k + 1 < 1)
                        break;

                    // Copy column k of a to column kw of w and update it.
                    s.Copy(k + 1, a.Column(k), w.Column(kw));
                    if (k + 1 < n)
                        s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, minusOne, a.From(0, k + 1), w.RowFrom(k, kw + 1), one, w.Column(kw));

                    kstep = 1;
                    absakk = Operations<A>.Abs(w[k, kw]);
                    // imax is the row of the largest off-diagonal entry of column k.
                    if (k > 0)
                    {
                        imax = s.AbsoluteMaxIndex(k, w.Column(kw));
                        colmax = Operations<A>.Abs(w[imax, kw]);
                    }
                    else
                        colmax = zero;

                    if (Operations<A>.IsZero(Operations<A>.Max(absakk, colmax)))
                    {
                        // Column k is zero: set info and go on.
                        if (info == 0) info = k + 1;
                        kp = k;
                    }
                    else
                    {
                        if (ge(absakk, mul(alpha, colmax)))
                            kp = k;
                        else
                        {
                            // Copy column imax to column kw-1 of w and update it.
                            s.Copy(imax + 1, a.Column(imax), w.Column(kw - 1));
                            s.Copy(k - imax, a.RowFrom(imax, imax + 1), w.ColumnFrom(imax + 1, kw - 1));
                            if (k + 1 < n)
                                s.MultiplyAndAddInPlace(TransposeOperation.None, k + 1, n - k - 1, minusOne, a.From(0, k + 1), w.RowFrom(imax, kw + 1), one, w.Column(kw - 1));

                            // rowmax is the largest off-diagonal entry of row imax.
                            jmax = imax + s.AbsoluteMaxIndex(k - imax, w.ColumnFrom(imax + 1, kw - 1)) + 1;
                            rowmax = Operations<A>.Abs(w[jmax, kw - 1]);
                            if (imax > 0)
                            {
                                jmax = s.AbsoluteMaxIndex(imax, w.Column(kw - 1));
                                rowmax = Operations<A>.Max(rowmax, Operations<A>.Abs(w[jmax, kw - 1]));
                            }

                            if (ge(absakk, mul(mul(alpha, colmax), div(colmax, rowmax))))
                                kp = k;
                            else if (ge(Operations<A>.Abs(w[imax, kw - 1]), mul(alpha, rowmax)))
                            {
                                // Interchange k and imax, 1 by 1 block: column kw-1 of w to kw.
                                kp = imax;
                                s.Copy(k + 1, w.Column(kw - 1), w.Column(kw));
                            }
                            else
                            {
                                // Interchange k-1 and imax, 2 by 2 block.
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        // kk is the column of a where the pivot step stopped, kkw its column in w.
                        kk = k - kstep + 1;
                        kkw = nb + kk - n;

                        if (kp != kk)
                        {
                            // Interchange rows and columns kp and kk.
                            a[kp, kp] = a[kk, kk];
                            s.Copy(kk - kp - 1, a.ColumnFrom(kp + 1, kk), a.RowFrom(kp, kp + 1));
                            s.Copy(kp, a.Column(kk), a.Column(kp));
                            // Rows kk and kp in the last columns of a, and of w.
                            if (kk + 1 < n)
                                s.Swap(n - kk - 1, a.RowFrom(kk, kk + 1), a.RowFrom(kp, kk + 1));
                            s.Swap(n - kk, w.RowFrom(kk, kkw), w.RowFrom(kp, kkw));
                        }

                        if (kstep == 1)
                        {
                            // Copy column kw of w to column k of a and scale it.
                            s.Copy(k + 1, w.Column(kw), a.Column(k));
                            r1 = div(one, a[k, k]);
                            s.MultiplyInPlace(k, r1, a.Column(k));
                        }
                        else
                        {
                            // Copy columns kw-1:kw of w into columns k-1:k of a and scale them.
                            if (k + 1 > 2)
                            {
                                d21 = w[k - 1, kw];
                                d11 = div(w[k, kw], d21);
                                d22 = div(w[k - 1, kw - 1], d21);
                                t = div(one, sub(mul(d11, d22), one));
                                d21 = div(t, d21);
                                for (j = 0; j <= k - 2; j++)
                                {
                                    a[j, k - 1] = mul(d21, sub(mul(d11, w[j, kw - 1]), w[j, kw]));
                                    a[j, k] = mul(d21, sub(mul(d22, w[j, kw]), w[j, kw - 1]));
                                }
                            }
                            // The diagonal and off-diagonal entries of D.
                            a[k - 1, k - 1] = w[k - 1, kw - 1];
                            a[k - 1, k] = w[k - 1, kw];
                            a[k, k] = w[k, kw];
                        }
                    }

                    // ipiv is one-based; a 2 by 2 block stores -(kp + 1) in both of its entries.
                    if (kstep == 1)
                        ipiv[k] = kp + 1;
                    else
                    {
                        ipiv[k] = -(kp + 1);
                        ipiv[k - 1] = -(kp + 1);
                    }
                    k = k - kstep;
                }

                // Update the upper triangle of A11 = a(0:k, 0:k) as A11 - U12 W', nb columns at
                // a time.
                for (j = k / nb * nb; j >= 0; j -= nb)
                {
                    jb = Math.Min(nb, k - j + 1);
                    // The upper triangle of the diagonal block.
                    for (jj = j; jj < j + jb; jj++)
                        s.MultiplyAndAddInPlace(TransposeOperation.None, jj - j + 1, n - k - 1, minusOne, a.From(j, k + 1), w.RowFrom(jj, kw + 1), one, a.ColumnFrom(j, jj));
                    // The rectangular block above it.
                    s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, j, jb, n - k - 1, minusOne, a.From(0, k + 1), w.From(j, kw + 1), one, a.From(0, j));
                }

                // Put U12 in standard form by partly undoing the interchanges in columns k+1:n.
                j = k + 1;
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

                kb = n - k - 1;
            }
            else
            {
                // Factor the leading columns of a, working forwards, and form W = L21 D for the
                // update of A22.
                k = 0;
                while (true)
                {
                    // Stop when nb - 1 columns are done (room stays for a 2 by 2 block) or all are.
                    if ((k + 1 >= nb && nb < n) || k + 1 > n)
                        break;

                    // Copy column k of a to column k of w and update it.
                    s.Copy(n - k, a.ColumnFrom(k, k), w.ColumnFrom(k, k));
                    s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, minusOne, a.From(k, 0), w.Row(k), one, w.ColumnFrom(k, k));

                    kstep = 1;
                    absakk = Operations<A>.Abs(w[k, k]);
                    if (k + 1 < n)
                    {
                        imax = k + s.AbsoluteMaxIndex(n - k - 1, w.ColumnFrom(k + 1, k)) + 1;
                        colmax = Operations<A>.Abs(w[imax, k]);
                    }
                    else
                        colmax = zero;

                    if (Operations<A>.IsZero(Operations<A>.Max(absakk, colmax)))
                    {
                        if (info == 0) info = k + 1;
                        kp = k;
                    }
                    else
                    {
                        if (ge(absakk, mul(alpha, colmax)))
                            kp = k;
                        else
                        {
                            // Copy column imax to column k+1 of w and update it.
                            s.Copy(imax - k, a.RowFrom(imax, k), w.ColumnFrom(k, k + 1));
                            s.Copy(n - imax, a.ColumnFrom(imax, imax), w.ColumnFrom(imax, k + 1));
                            s.MultiplyAndAddInPlace(TransposeOperation.None, n - k, k, minusOne, a.From(k, 0), w.Row(imax), one, w.ColumnFrom(k, k + 1));

                            // rowmax is the largest off-diagonal entry of row imax.
                            jmax = k + s.AbsoluteMaxIndex(imax - k, w.ColumnFrom(k, k + 1));
                            rowmax = Operations<A>.Abs(w[jmax, k + 1]);
                            if (imax + 1 < n)
                            {
                                jmax = imax + s.AbsoluteMaxIndex(n - imax - 1, w.ColumnFrom(imax + 1, k + 1)) + 1;
                                rowmax = Operations<A>.Max(rowmax, Operations<A>.Abs(w[jmax, k + 1]));
                            }

                            if (ge(absakk, mul(mul(alpha, colmax), div(colmax, rowmax))))
                                kp = k;
                            else if (ge(Operations<A>.Abs(w[imax, k + 1]), mul(alpha, rowmax)))
                            {
                                // Interchange k and imax, 1 by 1 block: column k+1 of w to k.
                                kp = imax;
                                s.Copy(n - k, w.ColumnFrom(k, k + 1), w.ColumnFrom(k, k));
                            }
                            else
                            {
                                // Interchange k+1 and imax, 2 by 2 block.
                                kp = imax;
                                kstep = 2;
                            }
                        }

                        kk = k + kstep - 1;
                        if (kp != kk)
                        {
                            // Interchange rows and columns kp and kk.
                            a[kp, kp] = a[kk, kk];
                            s.Copy(kp - kk - 1, a.ColumnFrom(kk + 1, kk), a.RowFrom(kp, kk + 1));
                            if (kp + 1 < n)
                                s.Copy(n - kp - 1, a.ColumnFrom(kp + 1, kk), a.ColumnFrom(kp + 1, kp));
                            // Rows kk and kp in the first kk columns of a, and of w.
                            s.Swap(kk, a.Row(kk), a.Row(kp));
                            s.Swap(kk + 1, w.Row(kk), w.Row(kp));
                        }

                        if (kstep == 1)
                        {
                            // Copy column k of w to column k of a and scale it.
                            s.Copy(n - k, w.ColumnFrom(k, k), a.ColumnFrom(k, k));
                            if (k + 1 < n)
                            {
                                r1 = div(one, a[k, k]);
                                s.MultiplyInPlace(n - k - 1, r1, a.ColumnFrom(k + 1, k));
                            }
                        }
                        else
                        {
                            // Copy columns k:k+1 of w into columns k:k+1 of a and scale them.
                            if (k + 1 < n - 1)
                            {
                                d21 = w[k + 1, k];
                                d11 = div(w[k + 1, k + 1], d21);
                                d22 = div(w[k, k], d21);
                                t = div(one, sub(mul(d11, d22), one));
                                d21 = div(t, d21);
                                for (j = k + 2; j < n; j++)
                                {
                                    a[j, k] = mul(d21, sub(mul(d11, w[j, k]), w[j, k + 1]));
                                    a[j, k + 1] = mul(d21, sub(mul(d22, w[j, k + 1]), w[j, k]));
                                }
                            }
                            // The diagonal and off-diagonal entries of D.
                            a[k, k] = w[k, k];
                            a[k + 1, k] = w[k + 1, k];
                            a[k + 1, k + 1] = w[k + 1, k + 1];
                        }
                    }

                    if (kstep == 1)
                        ipiv[k] = kp + 1;
                    else
                    {
                        ipiv[k] = -(kp + 1);
                        ipiv[k + 1] = -(kp + 1);
                    }
                    k = k + kstep;
                }

                // Update the lower triangle of A22 = a(k:n, k:n) as A22 - L21 W', nb columns at a
                // time.
                for (j = k; j <= n - 1; j += nb)
                {
                    jb = Math.Min(nb, n - j);
                    // The lower triangle of the diagonal block.
                    for (jj = j; jj < j + jb; jj++)
                        s.MultiplyAndAddInPlace(TransposeOperation.None, j + jb - jj, k, minusOne, a.From(jj, 0), w.Row(jj), one, a.ColumnFrom(jj, jj));
                    // The rectangular block below it.
                    if (j + jb < n)
                        s.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, n - j - jb, jb, k, minusOne, a.From(j + jb, 0), w.From(j, 0), one, a.From(j + jb, j));
                }

                // Put L21 in standard form by partly undoing the interchanges in columns 0:k-1.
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
                    if (jp != jj && j + 1 >= 1)
                        s.Swap(j + 1, a.Row(jp), a.Row(jj));
                } while (j + 1 >= 1);

                kb = k;
            }
        }
    }
}
