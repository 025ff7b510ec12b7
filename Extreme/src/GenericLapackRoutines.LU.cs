using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The LU routines that GenericLapack calls as GenericLapackRoutines&lt;T&gt;.Getrf, Getrs and Getri (DGETF2,
    /// DGETRF, DGETRS, DGETRI; complex: ZGETF2, ZGETRF, ZGETRS), in the form of LapackRoutines' double ones.
    /// Pivots are 1-based.
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DGETF2: A = P*L*U by partial pivoting, one column at a time. info = j > 0 when U[j-1,j-1]
        /// is exactly zero (the factorization still completes).
        /// </summary>
        public static void Getf2(int m, int n, Array2D<A> a, Array1D<int> ipiv, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGETF2", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            A safeMinimum = GenericLapackRoutines<A>.DLAMCH('S');
            for (int j = 0; j < Math.Min(m, n); j++)
            {
                int pivot = j + CoreImplementations<A>.Blas.AbsoluteMaxIndex(m - j, a.ColumnFrom(j, j));
                ipiv[j] = pivot + 1;
                if (Operations<A>.NotEqualTo(a[pivot, j], Operations<A>.Zero))
                {
                    if (pivot != j) CoreImplementations<A>.Blas.Swap(n, a.Row(j), a.Row(pivot));
                    if (j + 1 < m)
                    {
                        // Below the safe minimum 1/pivot may overflow, so each entry is divided.
                        if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(a[j, j]), safeMinimum))
                            CoreImplementations<A>.Blas.MultiplyInPlace(m - j - 1, Operations<A>.Divide(Operations<A>.One, a[j, j]), a.ColumnFrom(j + 1, j));
                        else
                            for (int i = j + 1; i < m; i++) a[i, j] = Operations<A>.Divide(a[i, j], a[j, j]);
                    }
                }
                else if (info == 0)
                    info = j + 1;
                if (j + 1 < Math.Min(m, n))
                    CoreImplementations<A>.Blas.RankUpdate(m - j - 1, n - j - 1, Operations<A>.MinusOne, a.ColumnFrom(j + 1, j), a.RowFrom(j, j + 1), a.From(j + 1, j + 1));
            }
        }

        /// <summary>
        /// DGETRF: A = P*L*U by partial pivoting, in blocks of the size ILAENV gives for DGETRF.
        /// </summary>
        public static void Getrf(int m, int n, Array2D<A> a, Array1D<int> ipiv, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGETRF", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "DGETRF", " ", m, n, -1, -1);
            int mn = Math.Min(m, n);
            if (nb <= 1 || nb >= mn)
            {
                Getf2(m, n, a, ipiv, out info);
                return;
            }
            for (int j = 0; j < mn; j += nb)
            {
                int jb = Math.Min(mn - j, nb);
                int blockInfo;
                Getf2(m - j, jb, a.From(j, j), ipiv.From(j), out blockInfo);
                if (info == 0 && blockInfo > 0) info = blockInfo + j;
                for (int i = j; i < Math.Min(m, j + jb); i++) ipiv[i] = j + ipiv[i];
                // The panel's interchanges go to the columns on its left, then to those on its right.
                GenericLapackRoutines<A>.O(j, a, j + 1, j + jb, ipiv, 1);
                if (j + jb < n)
                {
                    GenericLapackRoutines<A>.O(n - j - jb, a.From(0, j + jb), j + 1, j + jb, ipiv, 1);
                    CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, n - j - jb, Operations<A>.One, a.From(j, j), a.From(j, j + jb));
                    if (j + jb < m)
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - j - jb, n - j - jb, jb, Operations<A>.MinusOne, a.From(j + jb, j), a.From(j, j + jb), Operations<A>.One, a.From(j + jb, j + jb));
                }
            }
        }

        /// <summary>
        /// DGETRS: solves A*X = B or A'*X = B in place in b with the factors from Getrf.
        /// </summary>
        public static void Getrs(TransposeOperation trans, int n, int nrhs, Array2D<A> a, Array1D<int> ipiv, Array2D<A> b, out int info)
        {
            info = 0;
            bool notrans = trans == TransposeOperation.None;
            if (!notrans && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DGETRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            if (notrans)
            {
                GenericLapackRoutines<A>.O(nrhs, b, 1, n, ipiv, 1);
                CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, nrhs, Operations<A>.One, a, b);
                CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Operations<A>.One, a, b);
            }
            else
            {
                CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Operations<A>.One, a, b);
                CoreImplementations<A>.Blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, n, nrhs, Operations<A>.One, a, b);
                GenericLapackRoutines<A>.O(nrhs, b, 1, n, ipiv, -1);
            }
        }

        /// <summary>
        /// DGETRI: the inverse of A from the factors of Getrf: inv(U) by DTRTRI, then inv(A)*L =
        /// inv(U) is solved for inv(A), and the column interchanges undo P. lwork = -1 asks for
        /// the optimal size in work[0].
        /// </summary>
        public static void Getri(int n, Array2D<A> a, Array1D<int> ipiv, Array1D<A> work, int lwork, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            info = 0;
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "DGETRI", " ", n, -1, -1, -1);
            work[0] = Operations<A>.FromInt32(n * nb);
            bool query = lwork == -1;
            if (n < 0) info = -1;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -3;
            else if (lwork < Math.Max(1, n) && !query) info = -6;
            if (info != 0)
            {
                blas.XERBLA("DGETRI", -info);
                return;
            }
            if (query || n == 0) return;
            GenericLapackRoutines<A>.Trtri(MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, n, a, out info);
            if (info > 0) return;
            int nbmin = 2, ldwork = n, iws;
            if (nb > 1 && nb < n)
            {
                iws = Math.Max(ldwork * nb, 1);
                if (lwork < iws)
                {
                    nb = lwork / ldwork;
                    nbmin = Math.Max(2, GenericLapackRoutines<A>.Ilaenv(2, "DGETRI", " ", n, -1, -1, -1));
                }
            }
            else
                iws = n;
            if (nb < nbmin || nb >= n)
            {
                // Unblocked: one column of L at a time.
                for (int j = n - 2; j >= 0; j--)
                {
                    for (int i = j + 1; i < n; i++)
                    {
                        work[i] = a[i, j];
                        a[i, j] = Operations<A>.Zero;
                    }
                    blas.MultiplyAndAddInPlace(TransposeOperation.None, n, n - j - 1, Operations<A>.MinusOne, a.From(0, j + 1), work.From(j + 1), Operations<A>.One, a.Column(j));
                }
            }
            else
            {
                int nn = (n - 1) / nb * nb;
                for (int j = nn; j >= 0; j -= nb)
                {
                    int jb = Math.Min(nb, n - j);
                    for (int jj = j; jj < j + jb; jj++)
                    {
                        for (int i = jj + 1; i < n; i++)
                        {
                            work[i + (jj - j) * ldwork] = a[i, jj];
                            a[i, jj] = Operations<A>.Zero;
                        }
                    }
                    if (j + jb < n)
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n, jb, n - j - jb, Operations<A>.MinusOne, a.From(0, j + jb), work.AsArray2DFrom(j + jb, ldwork), Operations<A>.One, a.From(0, j));
                    blas.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, jb, Operations<A>.One, work.AsArray2DFrom(j, ldwork), a.From(0, j));
                }
            }
            for (int j = n - 2; j >= 0; j--)
            {
                int jp = ipiv[j] - 1;
                if (jp != j) blas.Swap(n, a.Column(j), a.Column(jp));
            }
            work[0] = Operations<A>.FromInt32(iws);
        }

        /// <summary>
        /// ZGETF2: the complex A = P*L*U by partial pivoting, one column at a time.
        /// </summary>
        public static void Getf2(int m, int n, Array2D<Complex<A>> a, Array1D<int> ipiv, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                blas.XERBLA("ZGETF2", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            A sfmin = GenericLapackRoutines<A>.DLAMCH('S');
            for (int j = 0; j < Math.Min(m, n); j++)
            {
                int jp = j + blas.AbsoluteMaxIndex(m - j, a.ColumnFrom(j, j));
                ipiv[j] = jp + 1;
                if (a[jp, j] != Complex<A>.Zero)
                {
                    if (jp != j) blas.Swap(n, a.Row(j), a.Row(jp));
                    if (j < m - 1)
                    {
                        if (Operations<A>.GreaterThanOrEqual(Complex<A>.Abs(a[j, j]), sfmin))
                            blas.MultiplyInPlace(m - j - 1, Complex<A>.One / a[j, j], a.ColumnFrom(j + 1, j));
                        else
                            for (int i = j + 1; i < m; i++) a[i, j] = a[i, j] / a[j, j];
                    }
                }
                else if (info == 0)
                    info = j + 1;
                if (j < Math.Min(m, n) - 1)
                    blas.RankUpdate(m - j - 1, n - j - 1, -Complex<A>.One, a.ColumnFrom(j + 1, j), a.RowFrom(j, j + 1), a.From(j + 1, j + 1));
            }
        }

        /// <summary>
        /// ZGETRF: the complex A = P*L*U, in blocks of the size ILAENV gives for ZGETRF.
        /// </summary>
        public static void Getrf(int m, int n, Array2D<Complex<A>> a, Array1D<int> ipiv, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                blas.XERBLA("ZGETRF", -info);
                return;
            }
            if (m == 0 || n == 0) return;
            int nb = GenericLapackRoutines<A>.Ilaenv(1, "ZGETRF", " ", m, n, -1, -1);
            int mn = Math.Min(m, n);
            if (nb <= 1 || nb >= mn)
            {
                Getf2(m, n, a, ipiv, out info);
                return;
            }
            for (int j = 0; j < mn; j += nb)
            {
                int jb = Math.Min(mn - j, nb);
                int iinfo;
                Getf2(m - j, jb, a.From(j, j), ipiv.From(j), out iinfo);
                if (info == 0 && iinfo > 0) info = iinfo + j;
                for (int i = j; i < Math.Min(m, j + jb); i++) ipiv[i] = j + ipiv[i];
                GenericLapackRoutines<A>.O(j, a, j + 1, j + jb, ipiv, 1);
                if (j + jb < n)
                {
                    GenericLapackRoutines<A>.O(n - j - jb, a.From(0, j + jb), j + 1, j + jb, ipiv, 1);
                    blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, jb, n - j - jb, Complex<A>.One, a.From(j, j), a.From(j, j + jb));
                    if (j + jb < m)
                        blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m - j - jb, n - j - jb, jb, -Complex<A>.One, a.From(j + jb, j), a.From(j, j + jb), Complex<A>.One, a.From(j + jb, j + jb));
                }
            }
        }

        /// <summary>
        /// ZGETRS: solves A*X = B, A.'*X = B or A^H*X = B in place in b with the factors from
        /// Getrf.
        /// </summary>
        public static void Getrs(TransposeOperation trans, int n, int nrhs, Array2D<Complex<A>> a, Array1D<int> ipiv, Array2D<Complex<A>> b, out int info)
        {
            var blas = CoreImplementations<A>.Blas;
            bool notran = trans == TransposeOperation.None;
            info = 0;
            if (!notran && trans != TransposeOperation.Transpose && trans != TransposeOperation.ConjugateTranspose) info = -1;
            else if (n < 0) info = -2;
            else if (nrhs < 0) info = -3;
            else if (a.LeadingDimension < Math.Max(1, n)) info = -5;
            else if (b.LeadingDimension < Math.Max(1, n)) info = -8;
            if (info != 0)
            {
                blas.XERBLA("ZGETRS", -info);
                return;
            }
            if (n == 0 || nrhs == 0) return;
            if (notran)
            {
                GenericLapackRoutines<A>.O(nrhs, b, 1, n, ipiv, 1);
                blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, n, nrhs, Complex<A>.One, a, b);
                blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Complex<A>.One, a, b);
            }
            else
            {
                blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, n, nrhs, Complex<A>.One, a, b);
                blas.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, trans, MatrixDiagonal.UnitDiagonal, n, nrhs, Complex<A>.One, a, b);
                GenericLapackRoutines<A>.O(nrhs, b, 1, n, ipiv, -1);
            }
        }
    }
}
