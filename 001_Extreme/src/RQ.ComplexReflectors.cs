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
        /// from the left or the right (side) to the m by n matrix c, for reflectors applied
        /// forward (direct 'F', T upper triangular) or backward ('B', T lower triangular) and
        /// stored by columns (storev 'C') or by rows ('R'). work holds at least n (left) or m
        /// (right) rows of k columns.
        /// </summary>
        public static void O(MatrixOperationSide side, TransposeOperation trans, char direct, char storev, int m, int n, int k, Array2D<DoubleComplex> v, Array2D<DoubleComplex> t, Array2D<DoubleComplex> c, Array2D<DoubleComplex> work)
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
    }
}
