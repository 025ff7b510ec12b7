using Extreme.Mathematics.LinearAlgebra.Implementation;
using System;
using Extreme.Mathematics;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// Applies the block reflector H = I - V T V' (or its transpose) to C in place: C := H C,
        /// H' C, C H or C H'. V holds k reflectors, stored by column ('C') or by row ('R'), with T
        /// the k×k triangular factor. Forward ('F') means upper-triangular T and V's unit triangle
        /// in its first k rows (or columns). Otherwise T is lower-triangular and the unit triangle
        /// sits in the last k. Work must hold at least lastC×k entries. Storage and direction
        /// values other than those compared below leave C unchanged.
        /// </summary>
        public static void V(Extreme.Mathematics.MatrixOperationSide side, Extreme.Mathematics.TransposeOperation trans, char direct, char storev, int m, int n, int k, Extreme.Collections.Array2D<double> v, Extreme.Collections.Array2D<double> t, Extreme.Collections.Array2D<double> c, Extreme.Collections.Array2D<double> work)
        {
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            var transT = TransposeOperation.None;
            var i = 0;
            var j = 0;
            var lastV = 0;
            var lastC = 0;
            ArraySlice<double> row;
            Array1D<double> workColumn, column;
            // An empty C is left as it is. With k == 0 the loops do nothing and C is unchanged.
            if (!(m > 0 && n > 0)) return;
            // From the left, W is built from C' rather than C, so T enters transposed relative to
            // the requested operation. From the right, trans is passed through unchanged.
            if (trans == Extreme.Mathematics.TransposeOperation.None) transT = TransposeOperation.Transpose; else transT = TransposeOperation.None;
            if (storev == 'C')
            {
                if (direct == 'F')
                {
                    if (side == Extreme.Mathematics.MatrixOperationSide.Left)
                    {
                        // lastV and lastC limit the work to the rows and columns the reflectors
                        // can reach. lastV is never below k because the unit triangle of V always
                        // occupies k rows.
                        lastV = Math.Max(k, O(m, k, v));
                        lastC = V(lastV, n, c);
                        // W := C1', where C1 is the first k rows of C. Each row of C1 becomes a
                        // column of work.
                        for (j = 0; j < k; j++) ops.Copy(lastC, c.Row(j), work.Column(j));
                        // W := W V1, using only the strict lower triangle of V1 and treating its
                        // diagonal as ones. Whatever is stored on or above that diagonal is
                        // ignored.
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                        // W += C2' V2 adds the part of V below the unit triangle. When lastV == k
                        // there is no such part.
                        if (lastV > k) ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, lastC, k, lastV - k, 1.0, c.From(k, 0), v.From(k, 0), 1, work);
                        // W := W T' for H C, or W T for H' C.
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, transT, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                        // C2 -= V2 W'. This must come before the next step, which overwrites W
                        // with W V1'.
                        if (lastV > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, lastV - k, lastC, k, -1, v.From(k, 0), work, 1, c.From(k, 0));
                        // W := W V1'. After this step, W' is the update for the first k rows.
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                        // C1 -= W'. This comes last because C1 was read into W at the start.
                        for (j = 0; j < k; j++)
                        {
                            row = c.Row(j);
                            workColumn = work.Column(j);
                            for (i = 0; i < lastC; i++)
                            {
                                row[i] -= workColumn[i];
                            }
                        }
                    }
                    else
                    {
                        if (side == Extreme.Mathematics.MatrixOperationSide.Right)
                        {
                            // Same scheme from the right. W starts as C1 = the first k columns of
                            // C, and T enters untransposed.
                            lastV = Math.Max(k, O(n, k, v));
                            lastC = O(m, lastV, c);
                            // W := C1, copied column by column over the first lastC rows.
                            for (j = 0; j < k; j++) ops.Copy(lastC, c.Column(j), work.Column(j));
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                            if (lastV > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, lastC, k, lastV - k, 1.0, c.From(0, k), v.From(k, 0), 1, work);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                            if (lastV > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, lastC, lastV - k, k, -1, work, v.From(k, 0), 1, c.From(0, k));
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                            for (j = 0; j < k; j++)
                            {
                                column = c.Column(j);
                                workColumn = work.Column(j);
                                for (i = 0; i < lastC; i++)
                                {
                                    column[i] -= workColumn[i];
                                }
                            }
                        }
                    }
                }
                else
                {
                    if (side == Extreme.Mathematics.MatrixOperationSide.Left)
                    {
                        // Backward, column-wise, left: the unit triangle of V is upper and sits in
                        // rows m-k..m-1, so those rows of C form C2. Rows 0..m-k-1 form C1.
                        lastC = V(m, n, c);
                        // W := C2', where C2 is the last k rows of C.
                        for (j = 0; j < k; j++) ops.Copy(lastC, c.Row((m - k) + j), work.Column(j));
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(m - k, 0), work);
                        // W += C1' V1, using the first m-k rows of V and C.
                        if (m > k)
                            ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.None, lastC, k, m - k, 1, c, v, 1, work);
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, transT, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                        // C1 -= V1 W'. This must use W after the T multiply and before the V2'
                        // multiply.
                        if (m > k)
                            ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, m - k, lastC, k, -1, v, work, 1, c);
                        ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(m - k, 0), work);
                        // C2 -= W'. Row (m-k)+j of C receives column j of W.
                        for (j = 0; j < k; j++)
                        {
                            workColumn = work.Column(j);
                            for (i = 0; i < lastC; i++)
                            {
                                c[(m - k) + j, i] -= workColumn[i];
                            }
                        }
                    }
                    else
                    {
                        if (side == Extreme.Mathematics.MatrixOperationSide.Right)
                        {
                            // Backward, column-wise, right: C2 is the last k columns of C,
                            // matching the unit upper triangle in rows n-k..n-1 of V.
                            lastC = O(m, n, c);
                            for (j = 0; j < k; j++) ops.Copy(lastC, c.Column((n - k) + j), work.Column(j));
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(n - k, 0), work);
                            if (n > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, lastC, k, n - k, 1.0, c, v, 1, work);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, trans, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                            if (n > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, lastC, n - k, k, -1, work, v, 1, c);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(n - k, 0), work);
                            for (j = 0; j < k; j++)
                            {
                                workColumn = work.Column(j);
                                for (i = 0; i < lastC; i++)
                                {
                                    c[i, (n - k) + j] -= workColumn[i];
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // Row-wise storage: V is k wide by m (or n) long. Each product uses V' where the
                // column-wise code used V, and the triangles swap accordingly.
                if (storev == 'R')
                {
                    if (direct == 'F')
                    {
                        if (side == Extreme.Mathematics.MatrixOperationSide.Left)
                        {
                            // The reflectors run along the rows of V, so V's extent is taken along
                            // its columns, up to m.
                            lastV = Math.Max(k, V(k, m, v));
                            lastC = V(lastV, n, c);
                            for (j = 0; j < k; j++) ops.Copy(lastC, c.Row(j), work.Column(j));
                            // W := W V1', where V1' is unit lower because V1 is unit upper when
                            // stored by rows.
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                            if (lastV > k)
                                ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.Transpose, lastC, k, lastV - k, 1.0, c.From(k, 0), v.From(0, k), 1, work);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, transT, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                            if (lastV > k)
                                ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.Transpose, lastV - k, lastC, k, -1, v.From(0, k), work, 1, c.From(k, 0));
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                            for (j = 0; j < k; j++)
                            {
                                row = c.Row(j);
                                workColumn = work.Column(j);
                                for (i = 0; i < lastC; i++)
                                {
                                    row[i] -= workColumn[i];
                                }
                            }
                        }
                        else
                        {
                            if (side == Extreme.Mathematics.MatrixOperationSide.Right)
                            {
                                // Row-wise, forward, right: V1 is the leading k×k block of V, and
                                // V2 starts at column k.
                                lastV = Math.Max(k, V(k, n, v));
                                lastC = O(m, lastV, c);
                                for (j = 0; j < k; j++) ops.Copy(lastC, c.Column(j), work.Column(j));
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                                if (lastV > k)
                                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, lastC, k, lastV - k, 1.0, c.From(0, k), v.From(0, k), 1, work);
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, trans, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                                if (lastV > k)
                                    ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, lastC, lastV - k, k, -1, work, v.From(0, k), 1, c.From(0, k));
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v, work);
                                for (j = 0; j < k; j++)
                                {
                                    column = c.Column(j);
                                    workColumn = work.Column(j);
                                    for (i = 0; i < lastC; i++)
                                    {
                                        column[i] -= workColumn[i];
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        if (side == Extreme.Mathematics.MatrixOperationSide.Left)
                        {
                            // Row-wise, backward, left: the unit lower triangle of V lies in
                            // columns m-k..m-1.
                            lastC = V(m, n, c);
                            for (j = 0; j < k; j++) ops.Copy(lastC, c.Row((m - k) + j), work.Column(j));
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(0, m - k), work);
                            if (m > k)
                                ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.Transpose, lastC, k, m - k, 1, c, v, 1, work);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, transT, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                            if (m > k)
                                ops.MultiplyAndAddInPlace(TransposeOperation.Transpose, TransposeOperation.Transpose, m - k, lastC, k, -1, v, work, 1, c);
                            ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(0, m - k), work);
                            for (j = 0; j < k; j++)
                            {
                                workColumn = work.Column(j);
                                for (i = 0; i < lastC; i++)
                                {
                                    c[(m - k) + j, i] -= workColumn[i];
                                }
                            }
                        }
                        else
                        {
                            if (side == Extreme.Mathematics.MatrixOperationSide.Right)
                            {
                                // Row-wise, backward, right: the unit lower triangle lies in
                                // columns n-k..n-1. C2 is the last k columns of C.
                                lastC = O(m, n, c);
                                for (j = 0; j < k; j++) ops.Copy(lastC, c.Column((n - k) + j), work.Column(j));
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(0, n - k), work);
                                if (n > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, lastC, k, n - k, 1.0, c, v, 1, work);
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, trans, MatrixDiagonal.NonUnitDiagonal, lastC, k, 1, t, work);
                                if (n > k) ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, lastC, n - k, k, -1, work, v, 1, c);
                                ops.TriangularMultiplyInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, lastC, k, 1, v.From(0, n - k), work);
                                for (j = 0; j < k; j++)
                                {
                                    workColumn = work.Column(j);
                                    for (i = 0; i < lastC; i++)
                                    {
                                        c[i, (n - k) + j] -= workColumn[i];
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Standardized real Schur factorization of [a b; c d]. The matrix is overwritten by the
        /// Schur form and (cs, sn) define the rotation, with [a b; c d] = [cs -sn; sn cs][a' b'; c'
        /// d'][cs sn; -sn cs]. On return, either c == 0 with real eigenvalues a and d, or a == d
        /// and c != 0, giving the complex pair a ± i·sqrt(|b|)·sqrt(|c|).
        /// </summary>
        public static void V(
    ref double a, ref double b, ref double c, ref double d,
    out double rt1r, out double rt1i, out double rt2r,
    out double rt2i, out double cs, out double sn)
        {
            rt1r = 0;
            rt1i = 0;
            rt2r = 0;
            rt2i = 0;
            cs = 0;
            sn = 0;
            double aa = 0;
            double bb = 0;
            double bcmax = 0;
            double bcmis = 0;
            double cc = 0;
            double cs1 = 0;
            double dd = 0;
            double eps = 0;
            double p = 0;
            double sab = 0;
            double sac = 0;
            double scale = 0;
            double sigma = 0;
            double sn1 = 0;
            double tau = 0;
            double temp = 0;
            double z = 0;
            eps = (DLAMCH('P'));
            // When c is already 0 the matrix is upper triangular, so the identity rotation is
            // used.
            if (!(c == 0))
            {
                // With b == 0 a quarter-turn swaps the diagonal and moves c above it. For example,
                // a=1, b=0, c=3, d=2 becomes a=2, b=-3, c=0, d=1 with cs=0, sn=1.
                if (b == 0)
                {
                    cs = (0.0);
                    sn = (1.0);
                    temp = d;
                    d = a;
                    a = temp;
                    b = (-c);
                    c = (0.0);
                }
                else if (a - d == 0 && ManagedLapack.CopySign(1.0, b) != ManagedLapack.CopySign(1.0, c))
                {
                    // Equal diagonal with differing CopySign results for b and c already satisfies the
                    // standard form, so no rotation is applied.
                    cs = (1.0);
                    sn = (0.0);
                }
                else
                {
                    temp = a - d;
                    p = 0.5 * temp;
                    bcmax = (Math.Max(Math.Abs(b), Math.Abs(c)));
                    // bcmis carries the CopySign factors of both b and c, so the product bcmax·bcmis
                    // equals b·c.
                    bcmis = (Math.Min(Math.Abs(b), Math.Abs(c)) * ManagedLapack.CopySign(1.0, b) * ManagedLapack.CopySign(1.0, c));
                    scale = (Math.Max(Math.Abs(p), bcmax));
                    // z is (p² + b·c)/scale. Dividing before multiplying keeps the terms near
                    // scale in size, so large entries do not overflow.
                    z = ((p) / scale * p + (bcmax) / scale * (bcmis));
                    // This branch gives real eigenvalues: the rotation moves the eigenvalue d + z
                    // into a and zeroes c.
                    if (z >= (4.0 * eps))
                    {
                        // sqrt(scale)·sqrt(z) restores sqrt(p² + b·c) without forming the unscaled
                        // product.
                        z = (p + ManagedLapack.CopySign((Math.Sqrt(scale)) * Math.Sqrt(z), p));
                        a = (d + z);
                        // d - b·c/z yields the second eigenvalue. Written as bcmax/z·bcmis, it
                        // avoids forming b·c directly.
                        d = (d - (bcmax) / z * bcmis);
                        tau = (V(c, z));
                        cs = (z / tau);
                        sn = (c / tau);
                        b = (b - c);
                        c = (0.0);
                    }
                    else
                    {
                        // Otherwise the eigenvalues are complex or nearly equal. A rotation is
                        // chosen that makes the two diagonal entries equal.
                        sigma = b + c;
                        tau = (V(sigma, temp));
                        cs = (Math.Sqrt(0.5 * (1.0 + Math.Abs(sigma) / tau)));
                        sn = (-p / (tau * cs) * ManagedLapack.CopySign(1, sigma));
                        // First compute M·R, then Rᵀ·(M·R). Each of the four products must read
                        // the values from before this step, which is why aa..dd are temporaries.
                        aa = (a * cs) + (b * sn);
                        bb = (-a * sn) + (b * cs);
                        cc = (c * cs) + (d * sn);
                        dd = (-c * sn) + (d * cs);
                        a = aa * cs + cc * sn;
                        b = bb * cs + dd * sn;
                        c = (-aa * sn) + (cc * cs);
                        d = (-bb * sn) + (dd * cs);
                        // The rotated diagonals agree up to rounding, so both are set to their
                        // mean to enforce a == d exactly.
                        temp = 0.5 * (a + d);
                        a = temp;
                        d = temp;
                        if (!(c == 0))
                        {
                            if (!(b == 0))
                            {
                                // Equal CopySign results for b and c mean the pair is real after all. A
                                // second rotation (cs1, sn1) splits it into temp ± p and zeroes c.
                                if (ManagedLapack.CopySign(1.0, b) == ManagedLapack.CopySign(1.0, c))
                                {
                                    sab = (Math.Sqrt((Math.Abs(b))));
                                    sac = (Math.Sqrt((Math.Abs(c))));
                                    p = (ManagedLapack.CopySign(sab * sac, c));
                                    tau = (1.0 / Math.Sqrt(Math.Abs(b + c)));
                                    a = temp + p;
                                    d = temp - p;
                                    b = (b - c);
                                    c = (0.0);
                                    cs1 = (sab * tau);
                                    sn1 = (sac * tau);
                                    // Compose the two rotations. cs is kept in temp until sn has
                                    // been computed from the old cs.
                                    temp = (cs * cs1) - (sn * sn1);
                                    sn = cs * sn1 + sn * cs1;
                                    cs = (temp);
                                }
                            }
                            else
                            {
                                // If b became 0, the quarter-turn from the b == 0 case is applied
                                // on top of the current rotation.
                                b = (-c);
                                c = (0.0);
                                temp = (cs);
                                cs = -sn;
                                sn = (temp);
                            }
                        }
                    }
                }
            }
            else
            {
                cs = (1.0);
                sn = (0.0);
            }
            rt1r = (a);
            rt2r = (d);
            if (!(c == 0))
            {
                // The square roots are taken separately so that |b·c| is never formed and cannot
                // overflow.
                rt1i = (Math.Sqrt((Math.Abs(b))) * Math.Sqrt((Math.Abs(c))));
                rt2i = (-rt1i);
            }
            else
            {
                rt1i = (0.0);
                rt2i = (0.0);
            }
        }
    }
}
