using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// ZGETF2: LU factorization A = P * L * U of the complex m by n matrix a with partial
        /// pivoting, unblocked. ipiv holds one-based pivot rows; info &gt; 0 is the one-based index
        /// of the first exactly zero pivot, after which the factorization is still completed.
        /// </summary>
        public static void ZGETF2(int m, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("ZGETF2", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            double sfmin = DLAMCH('S');
            for (int j = 0; j < Math.Min(m, n); j++)
            {
                int jp = j + ops.AbsoluteMaxIndex(m - j, a.ColumnFrom(j, j));
                ipiv[j] = jp + 1;
                if (a[jp, j] != DoubleComplex.Zero)
                {
                    if (jp != j) ops.Swap(n, a.Row(j), a.Row(jp));
                    if (j < m - 1)
                    {
                        if (DoubleComplex.Abs(a[j, j]) >= sfmin)
                        {
                            ops.MultiplyInPlace(m - j - 1, DoubleComplex.One / a[j, j], a.ColumnFrom(j + 1, j));
                        }
                        else
                        {
                            for (int i = j + 1; i < m; i++)
                                a[i, j] = a[i, j] / a[j, j];
                        }
                    }
                }
                else if (info == 0)
                {
                    info = j + 1;
                }
                if (j < Math.Min(m, n) - 1)
                    ops.RankUpdate(m - j - 1, n - j - 1, -DoubleComplex.One, a.ColumnFrom(j + 1, j), a.RowFrom(j, j + 1), a.From(j + 1, j + 1));
            }
        }

        /// <summary>
        /// ZGETRF: LU factorization A = P * L * U of the complex m by n matrix a with partial
        /// pivoting, blocked.
        /// </summary>
        public static void ZGETRF(int m, int n, Array2D<DoubleComplex> a, Array1D<int> ipiv, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                ops.XERBLA("ZGETRF", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            int nb = Z(1, "ZGETRF", " ", m, n, -1, -1);
            int mn = Math.Min(m, n);
            if (nb <= 1 || nb >= mn)
            {
                ZGETF2(m, n, a, ipiv, out info);
                return;
            }
            for (int j = 0; j < mn; j += nb)
            {
                int jb = Math.Min(mn - j, nb);
                int iinfo;
                ZGETF2(m - j, jb, a.From(j, j), ipiv.From(j), out iinfo);
                if (info == 0 && iinfo > 0) info = iinfo + j;
                for (int i = j; i < Math.Min(m, j + jb); i++)
                    ipiv[i] = j + ipiv[i];
                BO<DoubleComplex>.O(j, a, j + 1, j + jb, ipiv, 1);
                if (j + jb < n)
                {
                    BO<DoubleComplex>.O(n - j - jb, a.From(0, j + jb), j + 1, j + jb, ipiv, 1);
                    ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, n - j - jb, DoubleComplex.One, a.From(j, j), a.From(j, j + jb));
                    if (j + jb < m)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - j - jb, n - j - jb, jb, -DoubleComplex.One, a.From(j + jb, j), a.From(j, j + jb), DoubleComplex.One, a.From(j + jb, j + jb));
                }
            }
        }

        /// <summary>
        /// ZGETRS: solves A * X = B, A' * X = B or A^H * X = B with the factorization from ZGETRF;
        /// b is overwritten by X.
        /// </summary>
        public static void ZGETRS(TransposeOperation trans, int n, int nrhs, Array2D<DoubleComplex> a, Array1D<int> ipiv, Array2D<DoubleComplex> b, out int info)
        {
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool notran = trans == TransposeOperation.None;
            info = 0;
            if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                ops.XERBLA("ZGETRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            if (notran)
            {
                BO<DoubleComplex>.O(nrhs, b, 1, n, ipiv, 1);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
            }
            else
            {
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, trans, MatrixDiagonal.UnitDiagonal, n, nrhs, DoubleComplex.One, a, b);
                BO<DoubleComplex>.O(nrhs, b, 1, n, ipiv, -1);
            }
        }
    }
}
