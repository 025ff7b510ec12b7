namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Implementation;
    using Extreme.Mathematics.LinearAlgebra.Implementation;

    /// <summary>
    /// ZTRTI2 and ZTRTRI: inversion of a complex triangular matrix, under the overloads that
    /// ZGETRI, ZPOTRI and ManagedLapack.TriangularInvert call.
    /// </summary>
    internal partial class RQ
    {
        /// <summary>
        /// ZTRTI2: inverts the uplo triangle of a in place, unblocked.
        /// </summary>
        public static void O(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<DoubleComplex> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                ops.XERBLA("ZTRTI2", -info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j++)
                {
                    DoubleComplex ajj;
                    if (nounit)
                    {
                        a[j, j] = DoubleComplex.One / a[j, j];
                        ajj = -a[j, j];
                    }
                    else
                    {
                        ajj = -DoubleComplex.One;
                    }
                    // Column j above the diagonal becomes -a(j,j) times the inverse so far
                    // applied to it.
                    ops.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, diag, j, a, a.Column(j));
                    ops.MultiplyInPlace(j, ajj, a.Column(j));
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    DoubleComplex ajj;
                    if (nounit)
                    {
                        a[j, j] = DoubleComplex.One / a[j, j];
                        ajj = -a[j, j];
                    }
                    else
                    {
                        ajj = -DoubleComplex.One;
                    }
                    if (j < n - 1)
                    {
                        ops.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - 1, a.From(j + 1, j + 1), a.ColumnFrom(j + 1, j));
                        ops.MultiplyInPlace(n - j - 1, ajj, a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// ZTRTRI: inverts the uplo triangle of a in place. info &gt; 0 is the one-based index of
        /// a zero diagonal entry, in which case a is left unchanged.
        /// </summary>
        public static void V(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<DoubleComplex> a, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                ops.XERBLA("ZTRTRI", -info);
                return;
            }
            if (n == 0) return;
            if (nounit)
            {
                for (int i = 0; i < n; i++)
                {
                    if (a[i, i] == DoubleComplex.Zero)
                    {
                        info = i + 1;
                        return;
                    }
                }
            }
            string options = ManagedLapack.ToLapackChar(uplo).ToString() + ManagedLapack.ToLapackChar(diag).ToString();
            int nb = Z(1, "ZTRTRI", options, n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                O(uplo, diag, n, a, out info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j += nb)
                {
                    int jb = Math.Min(nb, n - j);
                    // Rows 0..j-1 of the block column: multiply by the inverse of the leading
                    // triangle, then solve with the diagonal block.
                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, DoubleComplex.One, a, a.From(0, j));
                    ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, -DoubleComplex.One, a.From(j, j), a.From(0, j));
                    O(MatrixTriangle.Upper, diag, jb, a.From(j, j), out info);
                }
            }
            else
            {
                int nn = ((n - 1) / nb) * nb;
                for (int j = nn; j >= 0; j -= nb)
                {
                    int jb = Math.Min(nb, n - j);
                    if (j + jb < n)
                    {
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, DoubleComplex.One, a.From(j + jb, j + jb), a.From(j + jb, j));
                        ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, -DoubleComplex.One, a.From(j, j), a.From(j + jb, j));
                    }
                    O(MatrixTriangle.Lower, diag, jb, a.From(j, j), out info);
                }
            }
        }
    }
}
