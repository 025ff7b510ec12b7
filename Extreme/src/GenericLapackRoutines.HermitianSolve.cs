using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The complex Hermitian indefinite solve that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Hetrs and
    /// the condition estimate ZHECON (GenericLapackRoutines.HermitianInverseConditionAndTridiagonal) calls for each step (ZHETRS), in the form of the double
    /// complex one (LapackRoutines.HermitianIndefinite).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZHETRS: solves A*X = B with the factorization A = U*D*U^H or L*D*L^H and the pivots
        /// from ZHETRF. B is overwritten with X.
        /// </summary>
        public static void Hetrs(MatrixTriangle uplo, int n, int nrhs, Array2D<Complex<A>> a, Array1D<int> ipiv, Array2D<Complex<A>> b, out int info)
        {
            info = 0;
            var blas = CoreImplementations<A>.Blas;
            Complex<A> one = Complex<A>.One, minusOne = -Complex<A>.One;
            bool upper = uplo == MatrixTriangle.Upper;
            if (!(upper || uplo == MatrixTriangle.Lower)) info = -1;
            else if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                blas.XERBLA("ZHETRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            int k, kp;
            if (upper)
            {
                // Solve with U and D, from the last row upward.
                k = n - 1;
                while (k >= 0)
                {
                    if (ipiv[k] > 0)
                    {
                        kp = ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        blas.RankUpdate(k, nrhs, minusOne, a.Column(k), b.Row(k), b.From(0, 0));
                        blas.MultiplyInPlace(nrhs, Operations<A>.Divide(Operations<A>.One, a[k, k].Re), b.Row(k));
                        k--;
                    }
                    else
                    {
                        // A 2 by 2 block: the interchange was made with row k-1.
                        kp = -ipiv[k] - 1;
                        if (kp != k - 1) blas.Swap(nrhs, b.Row(k - 1), b.Row(kp));
                        blas.RankUpdate(k - 1, nrhs, minusOne, a.Column(k), b.Row(k), b.From(0, 0));
                        blas.RankUpdate(k - 1, nrhs, minusOne, a.Column(k - 1), b.Row(k - 1), b.From(0, 0));
                        Complex<A> akm1k = a[k - 1, k];
                        Complex<A> akm1 = a[k - 1, k - 1] / akm1k;
                        Complex<A> ak = a[k, k] / Complex<A>.Conjugate(akm1k);
                        Complex<A> denom = akm1 * ak - one;
                        for (int j = 0; j < nrhs; j++)
                        {
                            Complex<A> bkm1 = b[k - 1, j] / akm1k;
                            Complex<A> bk = b[k, j] / Complex<A>.Conjugate(akm1k);
                            b[k - 1, j] = (ak * bkm1 - bk) / denom;
                            b[k, j] = (akm1 * bk - bkm1) / denom;
                        }
                        k -= 2;
                    }
                }
                // Solve with U^H, from the top down, undoing the interchanges.
                k = 0;
                while (k < n)
                {
                    if (ipiv[k] > 0)
                    {
                        if (k > 0)
                        {
                            O(nrhs, b.Row(k));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, k, nrhs, minusOne, b, a.Column(k), one, b.Row(k));
                            O(nrhs, b.Row(k));
                        }
                        kp = ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        k++;
                    }
                    else
                    {
                        if (k > 0)
                        {
                            O(nrhs, b.Row(k));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, k, nrhs, minusOne, b, a.Column(k), one, b.Row(k));
                            O(nrhs, b.Row(k));
                            O(nrhs, b.Row(k + 1));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, k, nrhs, minusOne, b, a.Column(k + 1), one, b.Row(k + 1));
                            O(nrhs, b.Row(k + 1));
                        }
                        kp = -ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        k += 2;
                    }
                }
            }
            else
            {
                // Solve with L and D, from the first row downward.
                k = 0;
                while (k < n)
                {
                    if (ipiv[k] > 0)
                    {
                        kp = ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        if (k < n - 1)
                            blas.RankUpdate(n - k - 1, nrhs, minusOne, a.ColumnFrom(k + 1, k), b.Row(k), b.From(k + 1, 0));
                        blas.MultiplyInPlace(nrhs, Operations<A>.Divide(Operations<A>.One, a[k, k].Re), b.Row(k));
                        k++;
                    }
                    else
                    {
                        // A 2 by 2 block: the interchange was made with row k+1.
                        kp = -ipiv[k] - 1;
                        if (kp != k + 1) blas.Swap(nrhs, b.Row(k + 1), b.Row(kp));
                        if (k < n - 2)
                        {
                            blas.RankUpdate(n - k - 2, nrhs, minusOne, a.ColumnFrom(k + 2, k), b.Row(k), b.From(k + 2, 0));
                            blas.RankUpdate(n - k - 2, nrhs, minusOne, a.ColumnFrom(k + 2, k + 1), b.Row(k + 1), b.From(k + 2, 0));
                        }
                        Complex<A> akm1k = a[k + 1, k];
                        Complex<A> akm1 = a[k, k] / Complex<A>.Conjugate(akm1k);
                        Complex<A> ak = a[k + 1, k + 1] / akm1k;
                        Complex<A> denom = akm1 * ak - one;
                        for (int j = 0; j < nrhs; j++)
                        {
                            Complex<A> bkm1 = b[k, j] / Complex<A>.Conjugate(akm1k);
                            Complex<A> bk = b[k + 1, j] / akm1k;
                            b[k, j] = (ak * bkm1 - bk) / denom;
                            b[k + 1, j] = (akm1 * bk - bkm1) / denom;
                        }
                        k += 2;
                    }
                }
                // Solve with L^H, from the last row upward, undoing the interchanges.
                k = n - 1;
                while (k >= 0)
                {
                    if (ipiv[k] > 0)
                    {
                        if (k < n - 1)
                        {
                            O(nrhs, b.Row(k));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, minusOne, b.From(k + 1, 0), a.ColumnFrom(k + 1, k), one, b.Row(k));
                            O(nrhs, b.Row(k));
                        }
                        kp = ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        k--;
                    }
                    else
                    {
                        if (k < n - 1)
                        {
                            O(nrhs, b.Row(k));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, minusOne, b.From(k + 1, 0), a.ColumnFrom(k + 1, k), one, b.Row(k));
                            O(nrhs, b.Row(k));
                            O(nrhs, b.Row(k - 1));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - k - 1, nrhs, minusOne, b.From(k + 1, 0), a.ColumnFrom(k + 1, k - 1), one, b.Row(k - 1));
                            O(nrhs, b.Row(k - 1));
                        }
                        kp = -ipiv[k] - 1;
                        if (kp != k) blas.Swap(nrhs, b.Row(k), b.Row(kp));
                        k -= 2;
                    }
                }
            }
        }
    }
}
