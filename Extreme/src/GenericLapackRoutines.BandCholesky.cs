using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real band Cholesky factorization that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Pbtrf (DPBTRF
    /// with DPBTF2), in the form of LapackRoutines' double one.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DPBTRF (Pbtrf) computes the Cholesky factorization of a symmetric positive definite band
        /// matrix with kd super- or subdiagonals. Blocks of up to 32 columns are used when the
        /// block size is at most kd; otherwise DPBTF2 does the whole factorization.
        /// </summary>
        public static void Pbtrf(MatrixTriangle uplo, int n, int kd, Array2D<A> ab, out int info)
        {
            const int nbmax = 32;
            const int ldwork = nbmax + 1;
            var blas = CoreImplementations<A>.Blas;
            A one = Operations<A>.One, minusOne = Operations<A>.MinusOne;
            bool upper = uplo == MatrixTriangle.Upper;
            int ldab = ab.LeadingDimension;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ldab < kd + 1) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DPBTRF", -info);
                return;
            }
            if (n == 0) return;
            int nb = Math.Min(Ilaenv(1, "DPBTRF", upper ? "U" : "L", n, kd, -1, -1), nbmax);
            if (nb <= 1 || nb > kd)
            {
                Pbtf2(uplo, n, kd, ab, out info);
                return;
            }
            // The band is addressed as a full matrix with leading dimension ldab - 1; the
            // triangle of the block that falls outside the band is copied to work.
            int kld = ldab - 1;
            Array2D<A> work = new Array2D<A>(new A[ldwork * nbmax], 0, ldwork);
            int blockInfo;
            for (int i = 0; i < n; i += nb)
            {
                int ib = Math.Min(nb, n - i);
                if (upper)
                {
                    Potf2(MatrixTriangle.Upper, ib, ab.From(kd, i, kld), out blockInfo);
                    if (blockInfo != 0)
                    {
                        info = i + blockInfo;
                        return;
                    }
                    if (i + ib < n)
                    {
                        int i2 = Math.Min(kd - ib, n - i - ib);
                        int i3 = Math.Min(ib, n - i - kd);
                        if (i2 > 0)
                        {
                            blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i2, one, ab.From(kd, i, kld), ab.From(kd - ib, i + ib, kld));
                            blas.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, i2, ib, minusOne, ab.From(kd - ib, i + ib, kld), one, ab.From(kd, i + ib, kld));
                        }
                        if (i3 > 0)
                        {
                            for (int jj = 0; jj < i3; jj++)
                                for (int ii = jj; ii < ib; ii++)
                                    work[ii, jj] = ab[ii - jj, jj + i + kd];
                            blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i3, one, ab.From(kd, i, kld), work);
                            if (i2 > 0)
                                blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, i2, i3, ib, minusOne, ab.From(kd - ib, i + ib, kld), work, one, ab.From(ib, i + kd, kld));
                            blas.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, i3, ib, minusOne, work, one, ab.From(kd, i + kd, kld));
                            for (int jj = 0; jj < i3; jj++)
                                for (int ii = jj; ii < ib; ii++)
                                    ab[ii - jj, jj + i + kd] = work[ii, jj];
                        }
                    }
                }
                else
                {
                    Potf2(MatrixTriangle.Lower, ib, ab.From(0, i, kld), out blockInfo);
                    if (blockInfo != 0)
                    {
                        info = i + blockInfo;
                        return;
                    }
                    if (i + ib < n)
                    {
                        int i2 = Math.Min(kd - ib, n - i - ib);
                        int i3 = Math.Min(ib, n - i - kd);
                        if (i2 > 0)
                        {
                            blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i2, ib, one, ab.From(0, i, kld), ab.From(ib, i, kld));
                            blas.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, i2, ib, minusOne, ab.From(ib, i, kld), one, ab.From(0, i + ib, kld));
                        }
                        if (i3 > 0)
                        {
                            for (int jj = 0; jj < ib; jj++)
                                for (int ii = 0; ii <= Math.Min(jj, i3 - 1); ii++)
                                    work[ii, jj] = ab[kd - jj + ii, jj + i];
                            blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i3, ib, one, ab.From(0, i, kld), work);
                            if (i2 > 0)
                                blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, i3, i2, ib, minusOne, work, ab.From(ib, i, kld), one, ab.From(kd - ib, i + ib, kld));
                            blas.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, i3, ib, minusOne, work, one, ab.From(0, i + kd, kld));
                            for (int jj = 0; jj < ib; jj++)
                                for (int ii = 0; ii <= Math.Min(jj, i3 - 1); ii++)
                                    ab[kd - jj + ii, jj + i] = work[ii, jj];
                        }
                    }
                }
            }
        }

        /// <summary>
        /// DPBTF2 (Pbtf2) is the unblocked band Cholesky factorization. A non-positive pivot stops it
        /// with info = its one-based column.
        /// </summary>
        public static void Pbtf2(MatrixTriangle uplo, int n, int kd, Array2D<A> ab, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            A one = Operations<A>.One, minusOne = Operations<A>.MinusOne;
            bool upper = uplo == MatrixTriangle.Upper;
            int ldab = ab.LeadingDimension;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ldab < kd + 1) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DPBTF2", -info);
                return;
            }
            int kld = Math.Max(1, ldab - 1);
            for (int j = 0; j < n; j++)
            {
                int diagonalRow = upper ? kd : 0;
                A ajj = ab[diagonalRow, j];
                if (!Operations<A>.GreaterThan(ajj, Operations<A>.Zero))
                {
                    info = j + 1;
                    return;
                }
                ajj = Operations<A>.Sqrt(ajj);
                ab[diagonalRow, j] = ajj;
                int kn = Math.Min(kd, n - j - 1);
                if (kn > 0)
                {
                    if (upper)
                    {
                        blas.MultiplyInPlace(kn, Operations<A>.Divide(one, ajj), ab.VectorFrom(kd - 1, j + 1, kld));
                        blas.SymmetricRankUpdate(MatrixTriangle.Upper, kn, minusOne, ab.VectorFrom(kd - 1, j + 1, kld), ab.From(kd, j + 1, kld));
                    }
                    else
                    {
                        blas.MultiplyInPlace(kn, Operations<A>.Divide(one, ajj), ab.VectorFrom(1, j, 1));
                        blas.SymmetricRankUpdate(MatrixTriangle.Lower, kn, minusOne, ab.VectorFrom(1, j, 1), ab.From(0, j + 1, kld));
                    }
                }
            }
        }
    }
}
