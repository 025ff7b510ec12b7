using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLARFT: forms the k by k triangular factor t of the complex block reflector
        /// H = I - V T V^H from the k reflectors stored in v (by columns for storev 'C', by rows
        /// for 'R') and their scalars tau; direct 'F' gives H = H(1)...H(k) with t upper
        /// triangular, 'B' gives H = H(k)...H(1) with t lower triangular.
        /// </summary>
        public static void ZLARFT(char direct, char storev, int n, int k, Array2D<DoubleComplex> v, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> t)
        {
            if (n == 0) return;
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool columnwise = storev == 'C';
            if (direct == 'F')
            {
                for (int i = 0; i < k; i++)
                {
                    if (tau[i] == DoubleComplex.Zero)
                    {
                        for (int j = 0; j <= i; j++)
                            t[j, i] = DoubleComplex.Zero;
                        continue;
                    }
                    DoubleComplex vii = v[i, i];
                    v[i, i] = DoubleComplex.One;
                    if (columnwise)
                    {
                        ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - i, i, -tau[i], v.From(i, 0), v.ColumnFrom(i, i), DoubleComplex.Zero, t.Column(i));
                    }
                    else
                    {
                        if (i < n - 1) ZLACGV(n - i - 1, v.RowFrom(i, i + 1));
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, i, n - i, -tau[i], v.From(0, i), v.RowFrom(i, i), DoubleComplex.Zero, t.Column(i));
                        if (i < n - 1) ZLACGV(n - i - 1, v.RowFrom(i, i + 1));
                    }
                    v[i, i] = vii;
                    ops.TriangularMultiplyInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, i, t, t.Column(i));
                    t[i, i] = tau[i];
                }
            }
            else
            {
                for (int i = k - 1; i >= 0; i--)
                {
                    if (tau[i] == DoubleComplex.Zero)
                    {
                        for (int j = i; j < k; j++)
                            t[j, i] = DoubleComplex.Zero;
                        continue;
                    }
                    if (i < k - 1)
                    {
                        if (columnwise)
                        {
                            DoubleComplex vii = v[n - k + i, i];
                            v[n - k + i, i] = DoubleComplex.One;
                            ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, n - k + i + 1, k - i - 1, -tau[i], v.From(0, i + 1), v.Column(i), DoubleComplex.Zero, t.ColumnFrom(i + 1, i));
                            v[n - k + i, i] = vii;
                        }
                        else
                        {
                            DoubleComplex vii = v[i, n - k + i];
                            v[i, n - k + i] = DoubleComplex.One;
                            ZLACGV(n - k + i, v.Row(i));
                            ops.MultiplyAndAddInPlace(TransposeOperation.None, k - i - 1, n - k + i + 1, -tau[i], v.From(i + 1, 0), v.Row(i), DoubleComplex.Zero, t.ColumnFrom(i + 1, i));
                            ZLACGV(n - k + i, v.Row(i));
                            v[i, n - k + i] = vii;
                        }
                        ops.TriangularMultiplyInPlace(MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, k - i - 1, t.From(i + 1, i + 1), t.ColumnFrom(i + 1, i));
                    }
                    t[i, i] = tau[i];
                }
            }
        }

        /// <summary>
        /// ZLARFB: applies the block reflector H = I - V T V^H or its conjugate transpose (trans)
        /// from the left or the right (side) to the m by n matrix c, for reflectors applied
        /// forward (direct 'F', T upper triangular) or backward ('B', T lower triangular) and
        /// stored by columns (storev 'C') or by rows ('R'). work holds at least n (left) or m
        /// (right) rows of k columns.
        /// </summary>
        public static void ZLARFB(MatrixOperationSide side, TransposeOperation trans, char direct, char storev, int m, int n, int k, Array2D<DoubleComplex> v, Array2D<DoubleComplex> t, Array2D<DoubleComplex> c, Array2D<DoubleComplex> work)
        {
            if (m <= 0 || n <= 0) return;
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            TransposeOperation transt = trans == TransposeOperation.None ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            bool columnwise = storev == 'C';
            bool forward = direct == 'F';
            bool left = side == MatrixOperationSide.Left;
            DoubleComplex one = DoubleComplex.One;
            // order is the order of H; the k rows (left) or columns (right) of c that meet the
            // unit triangular block V2 of v come first when forward and last when backward.
            int order = left ? m : n;
            int rest = order - k;
            int blockStart = forward ? 0 : rest;
            int restStart = forward ? k : 0;
            int width = left ? n : m;
            // V2 is unit lower triangular (columns, forward; rows, backward) or unit upper
            // triangular (columns, backward; rows, forward).
            MatrixTriangle v2Triangle = columnwise == forward ? MatrixTriangle.Lower : MatrixTriangle.Upper;
            Array2D<DoubleComplex> v2 = columnwise ? v.From(blockStart, 0) : v.From(0, blockStart);
            Array2D<DoubleComplex> v1 = columnwise ? v.From(restStart, 0) : v.From(0, restStart);
            TransposeOperation vOp = columnwise ? TransposeOperation.None : TransposeOperation.ConjugateTranspose;
            TransposeOperation vOpH = columnwise ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            MatrixTriangle tTriangle = forward ? MatrixTriangle.Upper : MatrixTriangle.Lower;
            if (left)
            {
                // W := C^H * V (n by k).
                for (int j = 0; j < k; j++)
                {
                    ops.Copy(n, c.Row(blockStart + j), work.Column(j));
                    ZLACGV(n, work.Column(j));
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOp, MatrixDiagonal.UnitDiagonal, n, k, one, v2, work);
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, vOp, n, k, rest, one, c.From(restStart, 0), v1, one, work);
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, tTriangle, transt, MatrixDiagonal.NonUnitDiagonal, n, k, one, t, work);
                // C := C - V * W^H.
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(vOp, TransposeOperation.ConjugateTranspose, rest, n, k, -one, v1, work, one, c.From(restStart, 0));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOpH, MatrixDiagonal.UnitDiagonal, n, k, one, v2, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < width; i++)
                        c[blockStart + j, i] = c[blockStart + j, i] - DoubleComplex.Conjugate(work[i, j]);
            }
            else
            {
                // W := C * V (m by k).
                for (int j = 0; j < k; j++)
                    ops.Copy(m, c.Column(blockStart + j), work.Column(j));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOp, MatrixDiagonal.UnitDiagonal, m, k, one, v2, work);
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, vOp, m, k, rest, one, c.From(0, restStart), v1, one, work);
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, tTriangle, trans, MatrixDiagonal.NonUnitDiagonal, m, k, one, t, work);
                // C := C - W * V^H.
                if (rest > 0)
                    ops.MultiplyAndAddInPlace(TransposeOperation.None, vOpH, m, rest, k, -one, work, v1, one, c.From(0, restStart));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v2Triangle, vOpH, MatrixDiagonal.UnitDiagonal, m, k, one, v2, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < width; i++)
                        c[i, blockStart + j] = c[i, blockStart + j] - work[i, j];
            }
        }
        /// <summary>
        /// ZGEQR2: QR factorization A = Q * R of the complex m by n matrix a, unblocked. R is left
        /// in the upper triangle; Q is the product of the reflectors stored below the diagonal
        /// with scalars tau. work needs n entries.
        /// </summary>
        public static void ZGEQR2(int m, int n, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array1D<DoubleComplex> work, out int info)
        {
            info = 0;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEQR2", -info);
                return;
            }
            int k = Math.Min(m, n);
            for (int i = 0; i < k; i++)
            {
                // Generate H(i) to annihilate a(i+1:m, i).
                DoubleComplex beta = a[i, i];
                DoubleComplex t;
                ZLARFG(m - i, ref beta, a.ColumnFrom(Math.Min(i + 1, m - 1), i), out t);
                tau[i] = t;
                a[i, i] = beta;
                if (i < n - 1)
                {
                    // Apply H(i)^H to a(i:m, i+1:n) from the left.
                    DoubleComplex alpha = a[i, i];
                    a[i, i] = DoubleComplex.One;
                    ZLARF(MatrixOperationSide.Left, m - i, n - i - 1, a.ColumnFrom(i, i), DoubleComplex.Conjugate(tau[i]), a.From(i, i + 1), work);
                    a[i, i] = alpha;
                }
            }
        }

        /// <summary>
        /// ZGEQRF: QR factorization A = Q * R of the complex m by n matrix a, blocked. work needs
        /// lwork &gt;= n entries (n * block size for the blocked form); lwork = -1 only returns the
        /// optimal size in work[0].
        /// </summary>
        public static void ZGEQRF(int m, int n, Array2D<DoubleComplex> a, Array1D<DoubleComplex> tau, Array1D<DoubleComplex> work, int lwork, out int info)
        {
            info = 0;
            int nb = Ilaenv(1, "ZGEQRF", " ", m, n, -1, -1);
            work[0] = new DoubleComplex(n * nb, 0.0);
            bool query = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (a.LeadingDimension < Math.Max(1, m)) info = -4;
            else if (lwork < Math.Max(1, n) && !query) info = -7;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("ZGEQRF", -info);
                return;
            }
            if (query) return;
            int k = Math.Min(m, n);
            if (k == 0)
            {
                work[0] = DoubleComplex.One;
                return;
            }
            int nbmin = 2;
            int nx = 0;
            int iws = n;
            int ldwork = n;
            if (nb > 1 && nb < k)
            {
                nx = Math.Max(0, Ilaenv(3, "ZGEQRF", " ", m, n, -1, -1));
                if (nx < k)
                {
                    iws = ldwork * nb;
                    if (lwork < iws)
                    {
                        nb = lwork / ldwork;
                        nbmin = Math.Max(2, Ilaenv(2, "ZGEQRF", " ", m, n, -1, -1));
                    }
                }
            }
            int i = 0;
            int iinfo;
            if (nb >= nbmin && nb < k && nx < k)
            {
                for (i = 0; i < k - nx; i += nb)
                {
                    int ib = Math.Min(k - i, nb);
                    ZGEQR2(m - i, ib, a.From(i, i), tau.From(i), work, out iinfo);
                    if (i + ib < n)
                    {
                        // Form the triangular factor of the block reflector and apply its
                        // conjugate transpose to the trailing columns.
                        ZLARFT('F', 'C', m - i, ib, a.From(i, i), tau.From(i), work.AsArray2DFrom(0, ldwork));
                        ZLARFB(MatrixOperationSide.Left, TransposeOperation.ConjugateTranspose, 'F', 'C', m - i, n - i - ib, ib, a.From(i, i), work.AsArray2DFrom(0, ldwork), a.From(i, i + ib), work.AsArray2DFrom(ib, ldwork));
                    }
                }
            }
            if (i < k)
                ZGEQR2(m - i, n - i, a.From(i, i), tau.From(i), work, out iinfo);
            work[0] = new DoubleComplex(iws, 0.0);
        }
    }
}
