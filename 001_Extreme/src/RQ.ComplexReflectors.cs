using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Implementation;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// ZLARFT: forms the k by k triangular factor t of the complex block reflector
        /// H = I - V T V^H from the k reflectors stored in v (by columns for storev 'C', by rows
        /// for 'R') and their scalars tau; direct 'F' gives H = H(1)...H(k) with t upper
        /// triangular, 'B' gives H = H(k)...H(1) with t lower triangular.
        /// </summary>
        public static void O(char direct, char storev, int n, int k, Array2D<DoubleComplex> v, Array1D<DoubleComplex> tau, Array2D<DoubleComplex> t)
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
        /// from the left or the right (side) to the m by n matrix c, for reflectors stored
        /// forward (direct 'F') by columns (storev 'C') or by rows ('R'). work holds at least n
        /// (left) or m (right) rows of k columns.
        /// </summary>
        public static void O(MatrixOperationSide side, TransposeOperation trans, char direct, char storev, int m, int n, int k, Array2D<DoubleComplex> v, Array2D<DoubleComplex> t, Array2D<DoubleComplex> c, Array2D<DoubleComplex> work)
        {
            if (m <= 0 || n <= 0) return;
            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            TransposeOperation transt = trans == TransposeOperation.None ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            bool columnwise = storev == 'C';
            DoubleComplex one = DoubleComplex.One;
            // V1 is the leading k by k block of v: unit lower triangular when stored by columns,
            // unit upper triangular when stored by rows.
            MatrixTriangle v1Triangle = columnwise ? MatrixTriangle.Lower : MatrixTriangle.Upper;
            TransposeOperation v1Op = columnwise ? TransposeOperation.None : TransposeOperation.ConjugateTranspose;
            TransposeOperation v1OpH = columnwise ? TransposeOperation.ConjugateTranspose : TransposeOperation.None;
            if (side == MatrixOperationSide.Left)
            {
                // W := C^H * V (n by k), starting from the conjugated first k rows of c.
                for (int j = 0; j < k; j++)
                {
                    ops.Copy(n, c.Row(j), work.Column(j));
                    ZLACGV(n, work.Column(j));
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v1Triangle, v1Op, MatrixDiagonal.UnitDiagonal, n, k, one, v, work);
                if (m > k)
                {
                    if (columnwise)
                        ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.None, n, k, m - k, one, c.From(k, 0), v.From(k, 0), one, work);
                    else
                        ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.ConjugateTranspose, n, k, m - k, one, c.From(k, 0), v.From(0, k), one, work);
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, transt, MatrixDiagonal.NonUnitDiagonal, n, k, one, t, work);
                // C := C - V * W^H.
                if (m > k)
                {
                    if (columnwise)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, m - k, n, k, -one, v.From(k, 0), work, one, c.From(k, 0));
                    else
                        ops.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, TransposeOperation.ConjugateTranspose, m - k, n, k, -one, v.From(0, k), work, one, c.From(k, 0));
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v1Triangle, v1OpH, MatrixDiagonal.UnitDiagonal, n, k, one, v, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < n; i++)
                        c[j, i] = c[j, i] - DoubleComplex.Conjugate(work[i, j]);
            }
            else
            {
                // W := C * V (m by k), starting from the first k columns of c.
                for (int j = 0; j < k; j++)
                    ops.Copy(m, c.Column(j), work.Column(j));
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v1Triangle, v1Op, MatrixDiagonal.UnitDiagonal, m, k, one, v, work);
                if (n > k)
                {
                    if (columnwise)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m, k, n - k, one, c.From(0, k), v.From(k, 0), one, work);
                    else
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, m, k, n - k, one, c.From(0, k), v.From(0, k), one, work);
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, m, k, one, t, work);
                // C := C - W * V^H.
                if (n > k)
                {
                    if (columnwise)
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.ConjugateTranspose, m, n - k, k, -one, work, v.From(k, 0), one, c.From(0, k));
                    else
                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, m, n - k, k, -one, work, v.From(0, k), one, c.From(0, k));
                }
                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, v1Triangle, v1OpH, MatrixDiagonal.UnitDiagonal, m, k, one, v, work);
                for (int j = 0; j < k; j++)
                    for (int i = 0; i < m; i++)
                        c[i, j] = c[i, j] - work[i, j];
            }
        }
    }
}
