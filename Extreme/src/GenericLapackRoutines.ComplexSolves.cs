using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The complex triangular and band solves that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Trtrs,
    /// Pbtrs and Gbtrs (ZTRTRS, ZPBTRS, ZGBTRS), in the form of the double complex ones (LapackRoutines).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// ZTRTRS: solves op(A)*X = B for triangular A. A zero on the diagonal of a non-unit
        /// triangle gives info = its one-based index, and B is left as given.
        /// </summary>
        public static void Trtrs(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, int n, int nrhs, Array2D<Complex<A>> a, Array2D<Complex<A>> b, out int info)
        {
            info = 0;
            if (n < 0) info = -4;
            else if (nrhs < 0) info = -5;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -7;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -9;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZTRTRS", -info);
                return;
            }
            if (n == 0) return;
            if (diag == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < n; i++)
                {
                    if (a[i, i] == Complex<A>.Zero)
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, uplo, trans, diag, n, nrhs, Complex<A>.One, a, b);
        }

        /// <summary>
        /// ZPBTRS: solves A*X = B for a Hermitian positive definite band matrix with the Cholesky
        /// factor (U^H*U or L*L^H), one right-hand side at a time.
        /// </summary>
        public static void Pbtrs(MatrixTriangle uplo, int n, int kd, int nrhs, Array2D<Complex<A>> ab, Array2D<Complex<A>> b, out int info)
        {
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (nrhs < 0) info = -4;
            else if (ab.LeadingDimension < kd + 1) info = -6;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("ZPBTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            TransposeOperation first = uplo == MatrixTriangle.Upper ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            TransposeOperation second = uplo == MatrixTriangle.Upper ? TransposeOperation.None : TransposeOperation.ConjugateTranspose;
            for (int j = 0; j < nrhs; j++)
            {
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(uplo, first, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(uplo, second, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
            }
        }

        /// <summary>
        /// ZGBTRS: solves A*X = B, A.'*X = B or A^H*X = B with the band factorization from ZGBTRF
        /// (kl sub- and ku super-diagonals); b is overwritten by X.
        /// </summary>
        public static void Gbtrs(TransposeOperation trans, int n, int kl, int ku, int nrhs, Array2D<Complex<A>> ab, Array1D<int> ipiv, Array2D<Complex<A>> b, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            bool notran = trans == TransposeOperation.None;
            info = 0;
            if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (kl < 0) info = -3;
            else if (ku < 0) info = -4;
            else if (nrhs < 0) info = -5;
            else if (ab.LeadingDimension < 2 * kl + ku + 1) info = -7;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -10;
            if (info != 0)
            {
                blas.XERBLA("ZGBTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            int kd = ku + kl;
            bool lnoti = kl > 0;
            if (notran)
            {
                // L*X = B, with the interchanges applied as they happened.
                if (lnoti)
                {
                    for (int j = 0; j < n - 1; j++)
                    {
                        int lm = Math.Min(kl, n - j - 1);
                        int l = ipiv[j] - 1;
                        if (l != j) blas.Swap(nrhs, b.Row(l), b.Row(j));
                        blas.RankUpdate(lm, nrhs, -Complex<A>.One, ab.ColumnFrom(kd + 1, j), b.Row(j), b.From(j + 1, 0));
                    }
                }
                for (int i = 0; i < nrhs; i++)
                    blas.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, b.Column(i));
            }
            else
            {
                for (int i = 0; i < nrhs; i++)
                    blas.BandTriangularSolveInPlace(MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, n, kl + ku, ab, b.Column(i));
                if (lnoti)
                {
                    for (int j = n - 2; j >= 0; j--)
                    {
                        int lm = Math.Min(kl, n - j - 1);
                        if (trans == TransposeOperation.ConjugateTranspose)
                        {
                            GenericLapackRoutines<A>.O(nrhs, b.Row(j));
                            blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, lm, nrhs, -Complex<A>.One, b.From(j + 1, 0), ab.ColumnFrom(kd + 1, j), Complex<A>.One, b.Row(j));
                            GenericLapackRoutines<A>.O(nrhs, b.Row(j));
                        }
                        else
                            blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, lm, nrhs, -Complex<A>.One, b.From(j + 1, 0), ab.ColumnFrom(kd + 1, j), Complex<A>.One, b.Row(j));
                        int l = ipiv[j] - 1;
                        if (l != j) blas.Swap(nrhs, b.Row(l), b.Row(j));
                    }
                }
            }
        }
    }
}
