using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The real inverse from a Cholesky factor that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Potri
    /// (DPOTRI with DLAUUM and DLAUU2), in the form of LapackRoutines' double one.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DPOTRI computes the inverse of a symmetric positive definite matrix from the Cholesky
        /// factor that DPOTRF computed: the factor is inverted (DTRTRI), then multiplied by its
        /// transpose (DLAUUM). info &gt; 0 means a zero diagonal element of the factor.
        /// </summary>
        public static void Potri(MatrixTriangle uplo, int n, Array2D<A> a, out int info)
        {
            var ops = CoreImplementations<A>.Blas;
            info = 0;
            if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("DPOTRI", -info);
                return;
            }
            if (n == 0) return;
            GenericLapackRoutines<A>.Trtri(uplo, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
            if (info > 0) return;
            Lauum(uplo, n, a, out info);
        }

        /// <summary>
        /// DLAUUM computes U*U' or L'*L of the triangle of a, in place, blocked with the block
        /// size from the tuning query.
        /// </summary>
        public static void Lauum(MatrixTriangle uplo, int n, Array2D<A> a, out int info)
        {
            var ops = CoreImplementations<A>.Blas;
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
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "DLAUUM", upper ? "U" : "L", n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                Lauu2(uplo, n, a, out info);
                return;
            }
            for (int i = 0; i < n; i += nb)
            {
                int ib = Math.Min(nb, n - i);
                if (upper)
                {
                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, i, ib, Operations<A>.One, a.From(i, i), a.From(0, i));
                    Lauu2(MatrixTriangle.Upper, ib, a.From(i, i), out info);
                    if (i + ib < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, i, ib, n - i - ib, Operations<A>.One, a.From(0, i + ib), a.From(i, i + ib), Operations<A>.One, a.From(0, i));
                        ops.SymmetricRankUpdate(MatrixTriangle.Upper, TransposeOperation.None, ib, n - i - ib, Operations<A>.One, a.From(i, i + ib), Operations<A>.One, a.From(i, i));
                    }
                }
                else
                {
                    ops.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, ib, i, Operations<A>.One, a.From(i, i), a.From(i, 0));
                    Lauu2(MatrixTriangle.Lower, ib, a.From(i, i), out info);
                    if (i + ib < n)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, ib, i, n - i - ib, Operations<A>.One, a.From(i + ib, i), a.From(i + ib, 0), Operations<A>.One, a.From(i, 0));
                        ops.SymmetricRankUpdate(MatrixTriangle.Lower, TransposeOperation.Transpose, ib, n - i - ib, Operations<A>.One, a.From(i + ib, i), Operations<A>.One, a.From(i, i));
                    }
                }
            }
        }

        /// <summary>
        /// DLAUU2 is the unblocked form of DLAUUM.
        /// </summary>
        public static void Lauu2(MatrixTriangle uplo, int n, Array2D<A> a, out int info)
        {
            var ops = CoreImplementations<A>.Blas;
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
                A aii = a[i, i];
                if (upper)
                {
                    if (i < n - 1)
                    {
                        a[i, i] = ops.DotProduct(n - i, a.RowFrom(i, i), a.RowFrom(i, i));
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i - 1, Operations<A>.One, a.From(0, i + 1), a.RowFrom(i, i + 1), aii, a.ColumnFrom(0, i));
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
                        ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i - 1, i, Operations<A>.One, a.From(i + 1, 0), a.ColumnFrom(i + 1, i), aii, a.RowFrom(i, 0));
                    }
                    else
                    {
                        ops.MultiplyInPlace(i + 1, aii, a.RowFrom(i, 0));
                    }
                }
            }
        }
    }
}
