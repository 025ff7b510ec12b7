namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Implementation;

    /// <summary>
    /// The triangular and Cholesky solvers for double that ManagedLapack calls by their LAPACK
    /// names (DTRTRS, DTRCON, DTBTRS, DPOTRF, DPOTRI, DPOTRS, DPOCON, DPBTRF, DPBTRS, DPBCON).
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DTRTRS solves a triangular system A*X = B or A'*X = B. A singular A (a zero on the
        /// diagonal of a non-unit triangle) gives info = the one-based index of that diagonal
        /// element, and B is left as given.
        /// </summary>
        public static void Dtrtrs(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag,
            int n, int nrhs, Array2D<double> a, Array2D<double> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (n < 0) info = -4;
            else if (nrhs < 0) info = -5;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -7;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -9;
            if (info != 0)
            {
                ops.XERBLA("DTRTRS", -info);
                return;
            }
            if (n == 0) return;
            if (diag == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < n; i++)
                {
                    if (a[i, i] == 0.0)
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            ops.TriangularSolveInPlace(MatrixOperationSide.Left, uplo, trans, diag, n, nrhs, 1.0, a, b);
        }

        /// <summary>
        /// DTBTRS solves a triangular system with a band matrix of kd super- or subdiagonals,
        /// stored in kd+1 rows (the diagonal in row kd for Upper, row 0 for Lower).
        /// </summary>
        public static void Dtbtrs(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag,
            int n, int kd, int nrhs, Array2D<double> ab, Array2D<double> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -4;
            else if (kd < 0) info = -5;
            else if (nrhs < 0) info = -6;
            else if (ab.LeadingDimension < kd + 1) info = -8;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -10;
            if (info != 0)
            {
                ops.XERBLA("DTBTRS", -info);
                return;
            }
            if (n == 0) return;
            if (diag == MatrixDiagonal.NonUnitDiagonal)
            {
                int diagonalRow = upper ? kd : 0;
                for (int i = 0; i < n; i++)
                {
                    if (ab[diagonalRow, i] == 0.0)
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            for (int j = 0; j < nrhs; j++)
                ops.BandTriangularSolveInPlace(uplo, trans, diag, n, kd, ab, b.Column(j));
        }

        /// <summary>
        /// DPOTRF computes the Cholesky factorization A = U'*U or A = L*L' of a symmetric
        /// positive definite matrix, blocked with the block size from the tuning query. info > 0
        /// is the order of the first leading minor that is not positive definite.
        /// </summary>
        public static void Dpotrf(MatrixTriangle uplo, int n, Array2D<double> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DPOTRF", -info);
                return;
            }
            if (n == 0) return;
            int nb = Ilaenv(1, "DPOTRF", upper ? "U" : "L", n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                Dpotf2(uplo, n, a, out info);
                return;
            }
            for (int j = 0; j < n; j += nb)
            {
                int jb = Math.Min(nb, n - j);
                if (upper)
                {
                    // Update and factor the diagonal block, then form the block row of U.
                    ops.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, jb, j, -1.0, a.From(0, j), 1.0, a.From(j, j));
                    Dpotf2(MatrixTriangle.Upper, jb, a.From(j, j), out info);
                    if (info != 0)
                    {
                        info += j;
                        return;
                    }
                    if (j + jb < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, jb, n - j - jb, j, -1.0, a.From(0, j), a.From(0, j + jb), 1.0, a.From(j, j + jb));
                        ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, jb, n - j - jb, 1.0, a.From(j, j), a.From(j, j + jb));
                    }
                }
                else
                {
                    // Update and factor the diagonal block, then form the block column of L.
                    ops.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, jb, j, -1.0, a.From(j, 0), 1.0, a.From(j, j));
                    Dpotf2(MatrixTriangle.Lower, jb, a.From(j, j), out info);
                    if (info != 0)
                    {
                        info += j;
                        return;
                    }
                    if (j + jb < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, n - j - jb, jb, j, -1.0, a.From(j + jb, 0), a.From(j, 0), 1.0, a.From(j + jb, j));
                        ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n - j - jb, jb, 1.0, a.From(j, j), a.From(j + jb, j));
                    }
                }
            }
        }

        /// <summary>
        /// DPOTF2 is the unblocked Cholesky factorization that DPOTRF uses for each diagonal
        /// block. A non-positive (or NaN) pivot stops it with info = its one-based column.
        /// </summary>
        public static void Dpotf2(MatrixTriangle uplo, int n, Array2D<double> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DPOTF2", -info);
                return;
            }
            for (int j = 0; j < n; j++)
            {
                double ajj;
                if (upper)
                    ajj = a[j, j] - ops.DotProduct(j, a.ColumnFrom(0, j), a.ColumnFrom(0, j));
                else
                    ajj = a[j, j] - ops.DotProduct(j, a.RowFrom(j, 0), a.RowFrom(j, 0));
                if (ajj <= 0.0 || double.IsNaN(ajj))
                {
                    a[j, j] = ajj;
                    info = j + 1;
                    return;
                }
                ajj = Math.Sqrt(ajj);
                a[j, j] = ajj;
                if (j + 1 < n)
                {
                    if (upper)
                    {
                        // Row j of U right of the diagonal.
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, j, n - j - 1, -1.0, a.From(0, j + 1), a.ColumnFrom(0, j), 1.0, a.RowFrom(j, j + 1));
                        ops.MultiplyInPlace(n - j - 1, 1.0 / ajj, a.RowFrom(j, j + 1));
                    }
                    else
                    {
                        // Column j of L below the diagonal.
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, n - j - 1, j, -1.0, a.From(j + 1, 0), a.RowFrom(j, 0), 1.0, a.ColumnFrom(j + 1, j));
                        ops.MultiplyInPlace(n - j - 1, 1.0 / ajj, a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// DPOTRI computes the inverse of a symmetric positive definite matrix from the Cholesky
        /// factor that DPOTRF computed: the factor is inverted (DTRTRI), then multiplied by its
        /// transpose (DLAUUM). info &gt; 0 means a zero diagonal element of the factor.
        /// </summary>
        public static void Dpotri(MatrixTriangle uplo, int n, Array2D<double> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DPOTRI", -info);
                return;
            }
            if (n == 0) return;
            Dtrtri(uplo, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
            if (info > 0) return;
            Dlauum(uplo, n, a, out info);
        }

        /// <summary>
        /// DLAUUM computes U*U' or L'*L of the triangle of a, in place, blocked with the block
        /// size from the tuning query.
        /// </summary>
        public static void Dlauum(MatrixTriangle uplo, int n, Array2D<double> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DLAUUM", -info);
                return;
            }
            if (n == 0) return;
            int nb = Ilaenv(1, "DLAUUM", upper ? "U" : "L", n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                Dlauu2(uplo, n, a, out info);
                return;
            }
            for (int i = 0; i < n; i += nb)
            {
                int ib = Math.Min(nb, n - i);
                if (upper)
                {
                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i, ib, 1.0, a.From(i, i), a.From(0, i));
                    Dlauu2(MatrixTriangle.Upper, ib, a.From(i, i), out info);
                    if (i + ib < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, i, ib, n - i - ib, 1.0, a.From(0, i + ib), a.From(i, i + ib), 1.0, a.From(0, i));
                        ops.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.None, ib, n - i - ib, 1.0, a.From(i, i + ib), 1.0, a.From(i, i));
                    }
                }
                else
                {
                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i, 1.0, a.From(i, i), a.From(i, 0));
                    Dlauu2(MatrixTriangle.Lower, ib, a.From(i, i), out info);
                    if (i + ib < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, ib, i, n - i - ib, 1.0, a.From(i + ib, i), a.From(i + ib, 0), 1.0, a.From(i, 0));
                        ops.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.Transpose, ib, n - i - ib, 1.0, a.From(i + ib, i), 1.0, a.From(i, i));
                    }
                }
            }
        }

        /// <summary>
        /// DLAUU2 is the unblocked form of DLAUUM.
        /// </summary>
        public static void Dlauu2(MatrixTriangle uplo, int n, Array2D<double> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DLAUU2", -info);
                return;
            }
            for (int i = 0; i < n; i++)
            {
                double aii = a[i, i];
                if (upper)
                {
                    if (i < n - 1)
                    {
                        a[i, i] = ops.DotProduct(n - i, a.RowFrom(i, i), a.RowFrom(i, i));
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, 1.0, a.From(0, i + 1), a.RowFrom(i, i + 1), aii, a.ColumnFrom(0, i));
                    }
                    else
                    {
                        ops.MultiplyInPlace(i + 1, aii, a.ColumnFrom(0, i));
                    }
                }
                else
                {
                    if (i < n - 1)
                    {
                        a[i, i] = ops.DotProduct(n - i, a.ColumnFrom(i, i), a.ColumnFrom(i, i));
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, 1.0, a.From(i + 1, 0), a.ColumnFrom(i + 1, i), aii, a.RowFrom(i, 0));
                    }
                    else
                    {
                        ops.MultiplyInPlace(i + 1, aii, a.RowFrom(i, 0));
                    }
                }
            }
        }

        /// <summary>
        /// DPOTRS solves A*X = B with the Cholesky factor that DPOTRF computed.
        /// </summary>
        public static void Dpotrs(MatrixTriangle uplo, int n, int nrhs, Array2D<double> a, Array2D<double> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -7;
            if (info != 0)
            {
                ops.XERBLA("DPOTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            if (uplo == MatrixTriangle.Upper)
            {
                // U'*U*X = B: solve U'*Y = B, then U*X = Y.
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, nrhs, 1.0, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, 1.0, a, b);
            }
            else
            {
                // L*L'*X = B: solve L*Y = B, then L'*X = Y.
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, 1.0, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, nrhs, 1.0, a, b);
            }
        }

        /// <summary>
        /// DPBTRS solves A*X = B for a symmetric positive definite band matrix with the Cholesky
        /// factor that DPBTRF computed, one right-hand side at a time.
        /// </summary>
        public static void Dpbtrs(MatrixTriangle uplo, int n, int kd, int nrhs, Array2D<double> ab, Array2D<double> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (nrhs < 0) info = -4;
            else if (ab.LeadingDimension < kd + 1) info = -6;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                ops.XERBLA("DPBTRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            for (int j = 0; j < nrhs; j++)
            {
                if (uplo == MatrixTriangle.Upper)
                {
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                }
                else
                {
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                    ops.BandTriangularSolveInPlace(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, kd, ab, b.Column(j));
                }
            }
        }
        /// <summary>
        /// DPBTRF computes the Cholesky factorization of a symmetric positive definite band
        /// matrix with kd super- or subdiagonals. Blocks of up to 32 columns are used when the
        /// block size is at most kd; otherwise DPBTF2 does the whole factorization.
        /// </summary>
        public static void Dpbtrf(MatrixTriangle uplo, int n, int kd, Array2D<double> ab, out int info)
        {
            const int nbmax = 32;
            const int ldwork = nbmax + 1;
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            int ldab = ab.LeadingDimension;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ldab < kd + 1) info = -5;
            if (info != 0)
            {
                ops.XERBLA("DPBTRF", -info);
                return;
            }
            if (n == 0) return;
            int nb = Math.Min(Ilaenv(1, "DPBTRF", upper ? "U" : "L", n, kd, -1, -1), nbmax);
            if (nb <= 1 || nb > kd)
            {
                Dpbtf2(uplo, n, kd, ab, out info);
                return;
            }
            // The band is addressed as a full matrix with leading dimension ldab - 1; the
            // triangle of the block that falls outside the band is copied to work.
            int kld = ldab - 1;
            Array2D<double> work = new Array2D<double>(new double[ldwork * nbmax], 0, ldwork);
            int blockInfo;
            for (int i = 0; i < n; i += nb)
            {
                int ib = Math.Min(nb, n - i);
                if (upper)
                {
                    Dpotf2(MatrixTriangle.Upper, ib, ab.From(kd, i, kld), out blockInfo);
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
                            ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i2, 1.0, ab.From(kd, i, kld), ab.From(kd - ib, i + ib, kld));
                            ops.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, i2, ib, -1.0, ab.From(kd - ib, i + ib, kld), 1.0, ab.From(kd, i + ib, kld));
                        }
                        if (i3 > 0)
                        {
                            for (int jj = 0; jj < i3; jj++)
                                for (int ii = jj; ii < ib; ii++)
                                    work[ii, jj] = ab[ii - jj, jj + i + kd];
                            ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i3, 1.0, ab.From(kd, i, kld), work);
                            if (i2 > 0)
                                ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, i2, i3, ib, -1.0, ab.From(kd - ib, i + ib, kld), work, 1.0, ab.From(ib, i + kd, kld));
                            ops.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.Transpose, i3, ib, -1.0, work, 1.0, ab.From(kd, i + kd, kld));
                            for (int jj = 0; jj < i3; jj++)
                                for (int ii = jj; ii < ib; ii++)
                                    ab[ii - jj, jj + i + kd] = work[ii, jj];
                        }
                    }
                }
                else
                {
                    Dpotf2(MatrixTriangle.Lower, ib, ab.From(0, i, kld), out blockInfo);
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
                            ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i2, ib, 1.0, ab.From(0, i, kld), ab.From(ib, i, kld));
                            ops.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, i2, ib, -1.0, ab.From(ib, i, kld), 1.0, ab.From(0, i + ib, kld));
                        }
                        if (i3 > 0)
                        {
                            for (int jj = 0; jj < ib; jj++)
                                for (int ii = 0; ii <= Math.Min(jj, i3 - 1); ii++)
                                    work[ii, jj] = ab[kd - jj + ii, jj + i];
                            ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i3, ib, 1.0, ab.From(0, i, kld), work);
                            if (i2 > 0)
                                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, i3, i2, ib, -1.0, work, ab.From(ib, i, kld), 1.0, ab.From(kd - ib, i + ib, kld));
                            ops.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.None, i3, ib, -1.0, work, 1.0, ab.From(0, i + kd, kld));
                            for (int jj = 0; jj < ib; jj++)
                                for (int ii = 0; ii <= Math.Min(jj, i3 - 1); ii++)
                                    ab[kd - jj + ii, jj + i] = work[ii, jj];
                        }
                    }
                }
            }
        }

        /// <summary>
        /// DPBTF2 is the unblocked band Cholesky factorization. A non-positive pivot stops it
        /// with info = its one-based column.
        /// </summary>
        public static void Dpbtf2(MatrixTriangle uplo, int n, int kd, Array2D<double> ab, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            int ldab = ab.LeadingDimension;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ldab < kd + 1) info = -5;
            if (info != 0)
            {
                ops.XERBLA("DPBTF2", -info);
                return;
            }
            int kld = Math.Max(1, ldab - 1);
            for (int j = 0; j < n; j++)
            {
                int diagonalRow = upper ? kd : 0;
                double ajj = ab[diagonalRow, j];
                if (ajj <= 0.0)
                {
                    info = j + 1;
                    return;
                }
                ajj = Math.Sqrt(ajj);
                ab[diagonalRow, j] = ajj;
                int kn = Math.Min(kd, n - j - 1);
                if (kn > 0)
                {
                    if (upper)
                    {
                        ops.MultiplyInPlace(kn, 1.0 / ajj, ab.VectorFrom(kd - 1, j + 1, kld));
                        ops.SymmetricRankUpdate(MatrixTriangle.Upper, kn, -1.0, ab.VectorFrom(kd - 1, j + 1, kld), ab.From(kd, j + 1, kld));
                    }
                    else
                    {
                        ops.MultiplyInPlace(kn, 1.0 / ajj, ab.VectorFrom(1, j, 1));
                        ops.SymmetricRankUpdate(MatrixTriangle.Lower, kn, -1.0, ab.VectorFrom(1, j, 1), ab.From(0, j + 1, kld));
                    }
                }
            }
        }

        /// <summary>
        /// DTRCON estimates the reciprocal condition number of a triangular matrix in the 1-norm
        /// or the infinity-norm. work needs 3*n elements, iwork n.
        /// </summary>
        public static void Dtrcon(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<double> a,
            out double rcond, Array1D<double> work, Array1D<int> iwork, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool onenrm = norm == MatrixNorm.OneNorm;
            rcond = 0.0;
            info = 0;
            if (!onenrm && norm != MatrixNorm.InfinityNorm) info = -1;
            else if (n < 0) info = -4;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -6;
            if (info != 0)
            {
                ops.XERBLA("DTRCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = 1.0;
                return;
            }
            double smlnum = DLAMCH('S') * Math.Max(1, n);
            double anorm = ops.TriangularMatrixNorm(norm, uplo, diag, n, n, a);
            if (anorm <= 0.0) return;
            double ainvnm = 0.0;
            double scale;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase1 = onenrm ? 1 : 2;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                // Reverse communication: kase 1 or 2 asks for work to be multiplied by inv(A) or
                // inv(A'); kase 0 means ainvnm holds the estimate.
                DLACN2(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (kase == kase1)
                    DLATRS(uplo, TransposeOperation.None, diag, normin, n, a, work, out scale, work.From(2 * n), out info);
                else
                    DLATRS(uplo, TransposeOperation.Transpose, diag, normin, n, a, work, out scale, work.From(2 * n), out info);
                if (scale != 1.0)
                {
                    // Dividing by scale would overflow, or scale is zero: rcond stays 0.
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (scale < Math.Abs(work[ix]) * smlnum || scale == 0.0) return;
                    DRSCL(n, scale, work);
                }
            }
            if (ainvnm != 0.0)
                rcond = (1.0 / anorm) / ainvnm;
        }

        /// <summary>
        /// DPOCON estimates the reciprocal condition number in the 1-norm of a symmetric positive
        /// definite matrix from its Cholesky factor and its norm anorm. work needs 3*n elements,
        /// iwork n.
        /// </summary>
        public static void Dpocon(MatrixTriangle uplo, int n, Array2D<double> a, double anorm,
            out double rcond, Array1D<double> work, Array1D<int> iwork, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            rcond = 0.0;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            else if (anorm < 0.0) info = -5;
            if (info != 0)
            {
                ops.XERBLA("DPOCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = 1.0;
                return;
            }
            if (anorm == 0.0) return;
            double smlnum = DLAMCH('S');
            double ainvnm = 0.0;
            double scalel, scaleu;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                DLACN2(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (uplo == MatrixTriangle.Upper)
                {
                    // inv(U') then inv(U).
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, work.From(2 * n), out info);
                    DLATRS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, work.From(2 * n), out info);
                }
                else
                {
                    // inv(L) then inv(L').
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scalel, work.From(2 * n), out info);
                    DLATRS(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, a, work, out scaleu, work.From(2 * n), out info);
                }
                double scale = scalel * scaleu;
                if (scale != 1.0)
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (scale < Math.Abs(work[ix]) * smlnum || scale == 0.0) return;
                    DRSCL(n, scale, work);
                }
            }
            if (ainvnm != 0.0)
                rcond = (1.0 / ainvnm) / anorm;
        }

        /// <summary>
        /// DPBCON is DPOCON for a band matrix with kd super- or subdiagonals, from the factor that
        /// DPBTRF computed.
        /// </summary>
        public static void Dpbcon(MatrixTriangle uplo, int n, int kd, Array2D<double> ab, double anorm,
            out double rcond, Array1D<double> work, Array1D<int> iwork, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            rcond = 0.0;
            info = 0;
            if (n < 0) info = -2;
            else if (kd < 0) info = -3;
            else if (ab.LeadingDimension < kd + 1) info = -5;
            else if (anorm < 0.0) info = -6;
            if (info != 0)
            {
                ops.XERBLA("DPBCON", -info);
                return;
            }
            if (n == 0)
            {
                rcond = 1.0;
                return;
            }
            if (anorm == 0.0) return;
            double smlnum = DLAMCH('S');
            double ainvnm = 0.0;
            double scalel, scaleu;
            MatrixNorm normin = MatrixNorm.OneNorm;
            int kase = 0;
            Array1D<int> isave = new Array1D<int>(3);
            while (true)
            {
                DLACN2(n, work.From(n), work, iwork, ref ainvnm, ref kase, isave);
                if (kase == 0) break;
                if (uplo == MatrixTriangle.Upper)
                {
                    DLATBS(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scalel, work.From(2 * n), out info);
                    DLATBS(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scaleu, work.From(2 * n), out info);
                }
                else
                {
                    DLATBS(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scalel, work.From(2 * n), out info);
                    DLATBS(MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, normin, n, kd, ab, work, out scaleu, work.From(2 * n), out info);
                }
                double scale = scalel * scaleu;
                if (scale != 1.0)
                {
                    int ix = ops.AbsoluteMaxIndex(n, work);
                    if (scale < Math.Abs(work[ix]) * smlnum || scale == 0.0) return;
                    DRSCL(n, scale, work);
                }
            }
            if (ainvnm != 0.0)
                rcond = (1.0 / ainvnm) / anorm;
        }
    }
}
