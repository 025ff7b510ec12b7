using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    /// <summary>
    /// Real triangular inversion and block reflector routines that the GenericLapackRoutines and LapackRoutines parts call
    /// under these overloads (the complex ones are in GenericLapackRoutines.ComplexDivideAndConquerAndTriangularInverse and GenericLapackRoutines.BlockReflector).
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DTRTI2: inverts the uplo triangle of a in place, unblocked.
        /// </summary>
        public static void DTRTI2(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<A> a, out int info)
        {
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DTRTI2", -info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j++)
                {
                    A ajj;
                    if (nounit)
                    {
                        a[j, j] = Operations<A>.Divide(Operations<A>.One, a[j, j]);
                        ajj = Operations<A>.Negate(a[j, j]);
                    }
                    else
                    {
                        ajj = Operations<A>.MinusOne;
                    }
                    // Column j above the diagonal becomes -a(j,j) times the inverse so far
                    // applied to it.
                    blas.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, diag, j, a, a.Column(j));
                    blas.MultiplyInPlace(j, ajj, a.Column(j));
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    A ajj;
                    if (nounit)
                    {
                        a[j, j] = Operations<A>.Divide(Operations<A>.One, a[j, j]);
                        ajj = Operations<A>.Negate(a[j, j]);
                    }
                    else
                    {
                        ajj = Operations<A>.MinusOne;
                    }
                    if (j < n - 1)
                    {
                        blas.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - 1, a.From(j + 1, j + 1), a.ColumnFrom(j + 1, j));
                        blas.MultiplyInPlace(n - j - 1, ajj, a.ColumnFrom(j + 1, j));
                    }
                }
            }
        }

        /// <summary>
        /// DTRTRI: inverts the uplo triangle of a in place. info &gt; 0 is the one-based index of
        /// a zero diagonal entry, in which case a is left unchanged.
        /// </summary>
        public static void Trtri(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<A> a, out int info)
        {
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            bool upper = uplo == MatrixTriangle.Upper;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            info = 0;
            if (!upper && uplo != MatrixTriangle.Lower) info = -1;
            else if (!nounit && diag != MatrixDiagonal.UnitDiagonal) info = -2;
            else if (n < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            if (info != 0)
            {
                blas.XERBLA("DTRTRI", -info);
                return;
            }
            if (n == 0) return;
            if (nounit)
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
            string options = ManagedLapack.ToLapackChar(uplo).ToString() + ManagedLapack.ToLapackChar(diag).ToString();
            int nb = Ilaenv(1, "DTRTRI", options, n, -1, -1, -1);
            if (nb <= 1 || nb >= n)
            {
                DTRTI2(uplo, diag, n, a, out info);
                return;
            }
            if (upper)
            {
                for (int j = 0; j < n; j += nb)
                {
                    int jb = Math.Min(nb, n - j);
                    // Rows 0..j-1 of the block column: multiply by the inverse of the leading
                    // triangle, then solve with the diagonal block.
                    blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, Operations<A>.One, a, a.From(0, j));
                    blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, diag, j, jb, Operations<A>.MinusOne, a.From(j, j), a.From(0, j));
                    DTRTI2(MatrixTriangle.Upper, diag, jb, a.From(j, j), out info);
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
                        blas.TriangularMultiplyInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, Operations<A>.One, a.From(j + jb, j + jb), a.From(j + jb, j));
                        blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, diag, n - j - jb, jb, Operations<A>.MinusOne, a.From(j, j), a.From(j + jb, j));
                    }
                    DTRTI2(MatrixTriangle.Lower, diag, jb, a.From(j, j), out info);
                }
            }
        }

        /// <summary>
        /// DLARFT: forms the k by k triangular factor t of the block reflector H = I - V T V'
        /// from the k reflectors stored in v (by columns for storev 'C', by rows for 'R') and
        /// their scalars tau; direct 'F' gives H = H(1)...H(k) with t upper triangular, 'B' gives
        /// H = H(k)...H(1) with t lower triangular.
        /// </summary>
        public static void DLARFT(char direct, char storev, int n, int k, Array2D<A> v, Array1D<A> tau, Array2D<A> t)
        {
            if (n == 0) return;
            var blas = Mathematics.Generic.CoreImplementations<A>.Blas;
            bool columnwise = storev == 'C';
            if (direct == 'F')
            {
                for (int i = 0; i < k; i++)
                {
                    if (Operations<A>.IsZero(tau[i]))
                    {
                        for (int j = 0; j <= i; j++)
                            t[j, i] = Operations<A>.Zero;
                        continue;
                    }
                    A vii = v[i, i];
                    v[i, i] = Operations<A>.One;
                    A minusTau = Operations<A>.Negate(tau[i]);
                    if (columnwise)
                        blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - i, i, minusTau, v.From(i, 0), v.ColumnFrom(i, i), Operations<A>.Zero, t.Column(i));
                    else
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i, minusTau, v.From(0, i), v.RowFrom(i, i), Operations<A>.Zero, t.Column(i));
                    v[i, i] = vii;
                    blas.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(i));
                    t[i, i] = tau[i];
                }
            }
            else
            {
                for (int i = k - 1; i >= 0; i--)
                {
                    if (Operations<A>.IsZero(tau[i]))
                    {
                        for (int j = i; j < k; j++)
                            t[j, i] = Operations<A>.Zero;
                        continue;
                    }
                    if (i < k - 1)
                    {
                        A minusTau = Operations<A>.Negate(tau[i]);
                        if (columnwise)
                        {
                            A vii = v[n - k + i, i];
                            v[n - k + i, i] = Operations<A>.One;
                            blas.MultiplyAndAddInPlace(TransposeOperation.Transpose, n - k + i + 1, k - i - 1, minusTau, v.From(0, i + 1), v.Column(i), Operations<A>.Zero, t.ColumnFrom(i + 1, i));
                            v[n - k + i, i] = vii;
                        }
                        else
                        {
                            A vii = v[i, n - k + i];
                            v[i, n - k + i] = Operations<A>.One;
                            blas.MultiplyAndAddInPlace(TransposeOperation.None, k - i - 1, n - k + i + 1, minusTau, v.From(i + 1, 0), v.Row(i), Operations<A>.Zero, t.ColumnFrom(i + 1, i));
                            v[i, n - k + i] = vii;
                        }
                        blas.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, k - i - 1, t.From(i + 1, i + 1), t.ColumnFrom(i + 1, i));
                    }
                    t[i, i] = tau[i];
                }
            }
        }
    }
}
