using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real triangular and Cholesky routines that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Trtrs,
    /// Tbtrs, Potrf, Potrs and Pbtrs (DTRTRS, DTBTRS, DPOTRF with DPOTF2, DPOTRS, DPBTRS), in the
    /// form of LapackRoutines' double ones.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DTRTRS: solves A*X = B or A'*X = B for triangular A. A zero on the diagonal of a
        /// non-unit triangle gives info = its one-based index, and B is left as given.
        /// </summary>
        public static void Trtrs(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, int n, int nrhs, Array2D<A> a, Array2D<A> b, out int info)
        {
            info = 0;
            if (n < 0) info = -4;
            else if (nrhs < 0) info = -5;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -7;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -9;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DTRTRS", -info);
                return;
            }
            if (n == 0) return;
            if (diag == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < n; i++)
                {
                    if (Operations<A>.IsZero(a[i, i]))
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, uplo, trans, diag, n, nrhs, Operations<A>.One, a, b);
        }

        /// <summary>
        /// DTBTRS: solves a triangular system with a band matrix of kd super- or subdiagonals
        /// stored in kd+1 rows (the diagonal in row kd for Upper, row 0 for Lower).
        /// </summary>
        public static void Tbtrs(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, int n, int kd, int nrhs, Array2D<A> ab, Array2D<A> b, out int info)
        {
            info = 0;
            if (n < 0) info = -4;
            else if (kd < 0) info = -5;
            else if (nrhs < 0) info = -6;
            else if (ab.LeadingDimension < kd + 1) info = -8;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -10;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DTBTRS", -info);
                return;
            }
            if (n == 0) return;
            if (diag == MatrixDiagonal.NonUnitDiagonal)
            {
                int diagonalRow = uplo == MatrixTriangle.Upper ? kd : 0;
                for (int i = 0; i < n; i++)
                {
                    if (Operations<A>.IsZero(ab[diagonalRow, i]))
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            for (int j = 0; j < nrhs; j++)
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(uplo, trans, diag, n, kd, ab, b.Column(j));
        }

        /// <summary>
        /// DPOTRF: the Cholesky factorization A = U'*U or L*L', in blocks of the size ILAENV gives.
        /// info > 0 is the order of the first leading minor that is not positive definite.
        /// </summary>
        public static void Potrf(MatrixTriangle uplo, int n, Array2D<A> a, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            A one = Operations<A>.One, minusOne = Operations<A>.MinusOne;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                blas.XERBLA("DPOTRF", -info);
                return;
            }
            if (n == 0) return;
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "DPOTRF", upper ? "U" : "L", n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                Potf2(uplo, n, a, out info);
                return;
            }
            for (int j = 0; j < n; j += nb)
            {
                int jb = Math.Min(nb, n - j);
                if (upper)
                {
                    blas.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, jb, j, minusOne, a.From(0, j), one, a.From(j, j));
                    Potf2(MatrixTriangle.Upper, jb, a.From(j, j), out info);
                    if (info != 0)
                    {
                        info += j;
                        return;
                    }
                    if (j + jb < n)
                    {
                        blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, jb, n - j - jb, j, minusOne, a.From(0, j), a.From(0, j + jb), one, a.From(j, j + jb));
                        blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, jb, n - j - jb, one, a.From(j, j), a.From(j, j + jb));
                    }
                }
                else
                {
                    blas.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, jb, j, minusOne, a.From(j, 0), one, a.From(j, j));
                    Potf2(MatrixTriangle.Lower, jb, a.From(j, j), out info);
                    if (info != 0)
                    {
                        info += j;
                        return;
                    }
                    if (j + jb < n)
                    {
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, n - j - jb, jb, j, minusOne, a.From(j + jb, 0), a.From(j, 0), one, a.From(j + jb, j));
                        blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n - j - jb, jb, one, a.From(j, j), a.From(j + jb, j));
                    }
                }
            }
        }

        /// <summary>
        /// DPOTF2: the unblocked Cholesky factorization. A non-positive (or NaN) pivot stops it
        /// with info = its one-based column.
        /// </summary>
        public static void Potf2(MatrixTriangle uplo, int n, Array2D<A> a, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            A one = Operations<A>.One, minusOne = Operations<A>.MinusOne;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                blas.XERBLA("DPOTF2", -info);
                return;
            }
            for (int j = 0; j < n; j++)
            {
                A ajj = upper
                    ? Operations<A>.Subtract(a[j, j], blas.DotProduct(j, a.ColumnFrom(0, j), a.ColumnFrom(0, j)))
                    : Operations<A>.Subtract(a[j, j], blas.DotProduct(j, a.RowFrom(j, 0), a.RowFrom(j, 0)));
                if (!Operations<A>.GreaterThan(ajj, Operations<A>.Zero))
                {
                    a[j, j] = ajj;
                    info = j + 1;
                    return;
                }
                ajj = Operations<A>.Sqrt(ajj);
                a[j, j] = ajj;
                if (j + 1 < n)
                {
                    if (upper)
                    {
                        blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, j, n - j - 1, minusOne, a.From(0, j + 1), a.ColumnFrom(0, j), one, a.RowFrom(j, j + 1));
                        blas.MultiplyInPlace(n - j - 1, Operations<A>.Divide(one, ajj), a.RowFrom(j, j + 1));
                    }
                    else
                    {
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, n - j - 1, j, minusOne, a.From(j + 1, 0), a.RowFrom(j, 0), one, a.ColumnFrom(j + 1, j));
                        blas.MultiplyInPlace(n - j - 1, Operations<A>.Divide(one, ajj), a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// DPOTRS: solves A*X = B with the Cholesky factor from Potrf.
        /// </summary>
        public static void Potrs(MatrixTriangle uplo, int n, int nrhs, Array2D<A> a, Array2D<A> b, out int info)
        {
            info = 0;
            if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -7;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DPOTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            // U'*U*X = B: U'*Y = B, then U*X = Y; L*L'*X = B: L*Y = B, then L'*X = Y.
            TransposeOperation first = uplo == MatrixTriangle.Upper ? TransposeOperation.Transpose : TransposeOperation.None;
            TransposeOperation second = uplo == MatrixTriangle.Upper ? TransposeOperation.None : TransposeOperation.Transpose;
            CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, uplo, first, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Operations<A>.One, a, b);
            CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, uplo, second, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Operations<A>.One, a, b);
        }

        /// <summary>
        /// DPBTRS: solves A*X = B for a symmetric positive definite band matrix with the Cholesky
        /// factor that DPBTRF computed, one right-hand side at a time.
        /// </summary>
        public static void Pbtrs(MatrixTriangle uplo, int n, int kd, int nrhs, Array2D<A> ab, Array2D<A> b, out int info)
        {
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (nrhs < 0) info = -4;
            else if (ab.LeadingDimension < kd + 1) info = -6;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DPBTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            TransposeOperation first = uplo == MatrixTriangle.Upper ? TransposeOperation.Transpose : TransposeOperation.None;
            TransposeOperation second = uplo == MatrixTriangle.Upper ? TransposeOperation.None : TransposeOperation.Transpose;
            for (int j = 0; j < nrhs; j++)
            {
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(uplo, first, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                CoreImplementations<A>.Blas.BandTriangularSolveInPlace(uplo, second, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
            }
        }
    }
}
