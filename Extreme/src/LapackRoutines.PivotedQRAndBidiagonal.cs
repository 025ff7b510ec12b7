using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The panel steps that DGEQP3 and DGEBRD call: the pivoted QR steps DLAQP2 and DLAQPS and
    /// the bidiagonal panel reduction DLABRD.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// y := alpha op(A) x + beta y for the m by n block of a at (ai, aj) (zero-based), with x
        /// and y read along a column (or along a row when xRow, yRow) of the arrays given; as
        /// in DGEMV, nothing is done when m or n is zero.
        /// </summary>
        private static void PanelGemv(bool trans, int m, int n, double alpha, Array2D<double> a, int ai, int aj,
            Array2D<double> x, int xi, int xj, bool xRow, double beta, Array2D<double> y, int yi, int yj, bool yRow)
        {
            if (m == 0 || n == 0) return;
            int leny = trans ? n : m;
            int lenx = trans ? m : n;
            var xv = new double[lenx];
            for (int k = 0; k < lenx; k++)
                xv[k] = xRow ? x[xi, xj + k] : x[xi + k, xj];
            for (int k = 0; k < leny; k++)
            {
                double sum = 0.0;
                if (trans)
                    for (int r = 0; r < m; r++) sum += a[ai + r, aj + k] * xv[r];
                else
                    for (int c = 0; c < n; c++) sum += a[ai + k, aj + c] * xv[c];
                if (yRow)
                    y[yi, yj + k] = alpha * sum + (beta == 0.0 ? 0.0 : beta * y[yi, yj + k]);
                else
                    y[yi + k, yj] = alpha * sum + (beta == 0.0 ? 0.0 : beta * y[yi + k, yj]);
            }
        }

        /// <summary>
        /// DLAQP2: the QR factorization with column pivoting of rows offset+1..m of the m by n
        /// matrix a, one column at a time; jpvt records the permutation, vn1 and vn2 hold the
        /// partial and exact column norms, work n entries.
        /// </summary>
        public static void DLAQP2(int m, int n, int offset, Array2D<double> a, Array1D<int> jpvt, Array1D<double> tau,
            Array1D<double> vn1, Array1D<double> vn2, Array1D<double> work)
        {
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int mn = Math.Min(m - offset, n);
            double tol3z = Math.Sqrt(DLAMCH('E'));
            // Indices below are one-based: A(i, j) is a[i - 1, j - 1].
            for (int i = 1; i <= mn; i++)
            {
                int offpi = offset + i;

                // The pivot column, swapped in if necessary.
                int pvt = (i - 1) + ops.AbsoluteMaxIndex(n - i + 1, vn1.From(i - 1)) + 1;
                if (pvt != i)
                {
                    ops.Swap(m, a.Column(pvt - 1), a.Column(i - 1));
                    int itemp = jpvt[pvt - 1];
                    jpvt[pvt - 1] = jpvt[i - 1];
                    jpvt[i - 1] = itemp;
                    vn1[pvt - 1] = vn1[i - 1];
                    vn2[pvt - 1] = vn2[i - 1];
                }

                // The reflector H(i).
                double alpha = a[offpi - 1, i - 1];
                double taui;
                if (offpi < m)
                    O(m - offpi + 1, ref alpha, a.ColumnFrom(offpi, i - 1), out taui);
                else
                    O(1, ref alpha, a.ColumnFrom(m - 1, i - 1), out taui);
                a[offpi - 1, i - 1] = alpha;
                tau[i - 1] = taui;

                if (i < n)
                {
                    // Apply H(i)' to a(offset+i:m, i+1:n) from the left.
                    double aii = a[offpi - 1, i - 1];
                    a[offpi - 1, i - 1] = 1.0;
                    O(MatrixOperationSide.Left, m - offpi + 1, n - i, a.ColumnFrom(offpi - 1, i - 1), taui, a.From(offpi - 1, i), work);
                    a[offpi - 1, i - 1] = aii;
                }

                // Update the partial column norms (LAPACK Working Note 176).
                for (int j = i + 1; j <= n; j++)
                {
                    if (vn1[j - 1] != 0.0)
                    {
                        double temp = 1.0 - (Math.Abs(a[offpi - 1, j - 1]) / vn1[j - 1]) * (Math.Abs(a[offpi - 1, j - 1]) / vn1[j - 1]);
                        temp = Math.Max(temp, 0.0);
                        double temp2 = temp * (vn1[j - 1] / vn2[j - 1]) * (vn1[j - 1] / vn2[j - 1]);
                        if (temp2 <= tol3z)
                        {
                            if (offpi < m)
                            {
                                vn1[j - 1] = ops.TwoNorm(m - offpi, a.ColumnFrom(offpi, j - 1));
                                vn2[j - 1] = vn1[j - 1];
                            }
                            else
                            {
                                vn1[j - 1] = 0.0;
                                vn2[j - 1] = 0.0;
                            }
                        }
                        else
                            vn1[j - 1] = vn1[j - 1] * Math.Sqrt(temp);
                    }
                }
            }
        }

        /// <summary>
        /// DLAQPS: nb steps (kb returns how many were done) of the QR factorization with column
        /// pivoting of rows offset+1..m of a, in blocked form: the update of the rest waits for
        /// the block, with f (n by nb) holding what it needs; columns whose norm estimate became
        /// unreliable stop the block and have their norms recomputed.
        /// </summary>
        public static void DLAQPS(int m, int n, int offset, int nb, out int kb, Array2D<double> a, Array1D<int> jpvt,
            Array1D<double> tau, Array1D<double> vn1, Array1D<double> vn2, Array1D<double> auxv, Array2D<double> f)
        {
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int lastrk = Math.Min(m, n + offset);
            int lsticc = 0;
            int k = 0;
            double tol3z = Math.Sqrt(DLAMCH('E'));
            int rk;
            var aux = auxv.AsArray2DFrom(0, Math.Max(1, nb));

            // Indices below are one-based.
            while (k < nb && lsticc == 0)
            {
                k = k + 1;
                rk = offset + k;

                // The pivot column, swapped in if necessary.
                int pvt = (k - 1) + ops.AbsoluteMaxIndex(n - k + 1, vn1.From(k - 1)) + 1;
                if (pvt != k)
                {
                    ops.Swap(m, a.Column(pvt - 1), a.Column(k - 1));
                    ops.Swap(k - 1, f.Row(pvt - 1), f.Row(k - 1));
                    int itemp = jpvt[pvt - 1];
                    jpvt[pvt - 1] = jpvt[k - 1];
                    jpvt[k - 1] = itemp;
                    vn1[pvt - 1] = vn1[k - 1];
                    vn2[pvt - 1] = vn2[k - 1];
                }

                // Apply the previous reflectors to column k: a(rk:m, k) -= a(rk:m, 1:k-1) f(k, 1:k-1)'.
                if (k > 1)
                    PanelGemv(false, m - rk + 1, k - 1, -1.0, a, rk - 1, 0, f, k - 1, 0, true, 1.0, a, rk - 1, k - 1, false);

                // The reflector H(k).
                double alpha = a[rk - 1, k - 1];
                double tauk;
                if (rk < m)
                    O(m - rk + 1, ref alpha, a.ColumnFrom(rk, k - 1), out tauk);
                else
                    O(1, ref alpha, a.ColumnFrom(rk - 1, k - 1), out tauk);
                a[rk - 1, k - 1] = alpha;
                tau[k - 1] = tauk;

                double akk = a[rk - 1, k - 1];
                a[rk - 1, k - 1] = 1.0;

                // Column k of f: f(k+1:n, k) = tau(k) a(rk:m, k+1:n)' a(rk:m, k).
                if (k < n)
                    PanelGemv(true, m - rk + 1, n - k, tauk, a, rk - 1, k, a, rk - 1, k - 1, false, 0.0, f, k, k - 1, false);

                // Pad f(1:k, k) with zeros.
                for (int j = 1; j <= k; j++)
                    f[j - 1, k - 1] = 0.0;

                // Incremental update of f: f(1:n, k) -= tau(k) f(1:n, 1:k-1) a(rk:m, 1:k-1)' a(rk:m, k).
                if (k > 1)
                {
                    PanelGemv(true, m - rk + 1, k - 1, -tauk, a, rk - 1, 0, a, rk - 1, k - 1, false, 0.0, aux, 0, 0, false);
                    PanelGemv(false, n, k - 1, 1.0, f, 0, 0, aux, 0, 0, false, 1.0, f, 0, k - 1, false);
                }

                // Update the current row of a: a(rk, k+1:n) -= a(rk, 1:k) f(k+1:n, 1:k)'.
                if (k < n)
                    PanelGemv(false, n - k, k, -1.0, f, k, 0, a, rk - 1, 0, true, 1.0, a, rk - 1, k, true);

                // Update the partial column norms.
                if (rk < lastrk)
                {
                    for (int j = k + 1; j <= n; j++)
                    {
                        if (vn1[j - 1] != 0.0)
                        {
                            double temp = Math.Abs(a[rk - 1, j - 1]) / vn1[j - 1];
                            temp = Math.Max(0.0, (1.0 + temp) * (1.0 - temp));
                            double temp2 = temp * (vn1[j - 1] / vn2[j - 1]) * (vn1[j - 1] / vn2[j - 1]);
                            if (temp2 <= tol3z)
                            {
                                vn2[j - 1] = lsticc;
                                lsticc = j;
                            }
                            else
                                vn1[j - 1] = vn1[j - 1] * Math.Sqrt(temp);
                        }
                    }
                }
                a[rk - 1, k - 1] = akk;
            }
            kb = k;
            rk = offset + kb;

            // Apply the block reflector to the rest of the matrix:
            // a(rk+1:m, kb+1:n) -= a(rk+1:m, 1:kb) f(kb+1:n, 1:kb)'.
            if (kb < Math.Min(n, m - offset) && m - rk > 0 && n - kb > 0)
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.Transpose, m - rk, n - kb, kb, -1.0,
                    a.From(rk, 0), f.From(kb, 0), 1.0, a.From(rk, kb));

            // Recompute the norms of the difficult columns.
            while (lsticc > 0)
            {
                int itemp = (int)Math.Round(vn2[lsticc - 1]);
                vn1[lsticc - 1] = ops.TwoNorm(m - rk, a.ColumnFrom(rk, lsticc - 1));
                vn2[lsticc - 1] = vn1[lsticc - 1];
                lsticc = itemp;
            }
        }

        /// <summary>
        /// DLABRD: reduces the first nb rows and columns of the m by n matrix a to upper (m &gt;=
        /// n) or lower bidiagonal form by orthogonal transformations Q' A P, and returns the
        /// matrices x (m by nb) and y (n by nb) needed to update the rest as
        /// A := A - V Y' - X U'. d, e get the bidiagonal, tauq and taup the reflector scalars.
        /// </summary>
        public static void DLABRD(int m, int n, int nb, Array2D<double> a, Array1D<double> d, Array1D<double> e,
            Array1D<double> tauq, Array1D<double> taup, Array2D<double> x, Array2D<double> y)
        {
            if (m <= 0 || n <= 0) return;
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            double alpha, t;
            // Indices below are one-based; PanelGemv takes zero-based starts.
            if (m >= n)
            {
                // Reduce to upper bidiagonal form.
                for (int i = 1; i <= nb; i++)
                {
                    // Update a(i:m, i).
                    PanelGemv(false, m - i + 1, i - 1, -1.0, a, i - 1, 0, y, i - 1, 0, true, 1.0, a, i - 1, i - 1, false);
                    PanelGemv(false, m - i + 1, i - 1, -1.0, x, i - 1, 0, a, 0, i - 1, false, 1.0, a, i - 1, i - 1, false);

                    // The reflector Q(i) that annihilates a(i+1:m, i).
                    alpha = a[i - 1, i - 1];
                    O(m - i + 1, ref alpha, a.ColumnFrom(Math.Min(i + 1, m) - 1, i - 1), out t);
                    a[i - 1, i - 1] = alpha;
                    tauq[i - 1] = t;
                    d[i - 1] = a[i - 1, i - 1];
                    if (i < n)
                    {
                        a[i - 1, i - 1] = 1.0;

                        // y(i+1:n, i).
                        PanelGemv(true, m - i + 1, n - i, 1.0, a, i - 1, i, a, i - 1, i - 1, false, 0.0, y, i, i - 1, false);
                        PanelGemv(true, m - i + 1, i - 1, 1.0, a, i - 1, 0, a, i - 1, i - 1, false, 0.0, y, 0, i - 1, false);
                        PanelGemv(false, n - i, i - 1, -1.0, y, i, 0, y, 0, i - 1, false, 1.0, y, i, i - 1, false);
                        PanelGemv(true, m - i + 1, i - 1, 1.0, x, i - 1, 0, a, i - 1, i - 1, false, 0.0, y, 0, i - 1, false);
                        PanelGemv(true, i - 1, n - i, -1.0, a, 0, i, y, 0, i - 1, false, 1.0, y, i, i - 1, false);
                        ops.MultiplyInPlace(n - i, tauq[i - 1], y.ColumnFrom(i, i - 1));

                        // Update a(i, i+1:n).
                        PanelGemv(false, n - i, i, -1.0, y, i, 0, a, i - 1, 0, true, 1.0, a, i - 1, i, true);
                        PanelGemv(true, i - 1, n - i, -1.0, a, 0, i, x, i - 1, 0, true, 1.0, a, i - 1, i, true);

                        // The reflector P(i) that annihilates a(i, i+2:n).
                        alpha = a[i - 1, i];
                        O(n - i, ref alpha, a.RowFrom(i - 1, Math.Min(i + 2, n) - 1), out t);
                        a[i - 1, i] = alpha;
                        taup[i - 1] = t;
                        e[i - 1] = a[i - 1, i];
                        a[i - 1, i] = 1.0;

                        // x(i+1:m, i).
                        PanelGemv(false, m - i, n - i, 1.0, a, i, i, a, i - 1, i, true, 0.0, x, i, i - 1, false);
                        PanelGemv(true, n - i, i, 1.0, y, i, 0, a, i - 1, i, true, 0.0, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i, -1.0, a, i, 0, x, 0, i - 1, false, 1.0, x, i, i - 1, false);
                        PanelGemv(false, i - 1, n - i, 1.0, a, 0, i, a, i - 1, i, true, 0.0, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, -1.0, x, i, 0, x, 0, i - 1, false, 1.0, x, i, i - 1, false);
                        ops.MultiplyInPlace(m - i, taup[i - 1], x.ColumnFrom(i, i - 1));
                    }
                }
            }
            else
            {
                // Reduce to lower bidiagonal form.
                for (int i = 1; i <= nb; i++)
                {
                    // Update a(i, i:n).
                    PanelGemv(false, n - i + 1, i - 1, -1.0, y, i - 1, 0, a, i - 1, 0, true, 1.0, a, i - 1, i - 1, true);
                    PanelGemv(true, i - 1, n - i + 1, -1.0, a, 0, i - 1, x, i - 1, 0, true, 1.0, a, i - 1, i - 1, true);

                    // The reflector P(i) that annihilates a(i, i+1:n).
                    alpha = a[i - 1, i - 1];
                    O(n - i + 1, ref alpha, a.RowFrom(i - 1, Math.Min(i + 1, n) - 1), out t);
                    a[i - 1, i - 1] = alpha;
                    taup[i - 1] = t;
                    d[i - 1] = a[i - 1, i - 1];
                    if (i < m)
                    {
                        a[i - 1, i - 1] = 1.0;

                        // x(i+1:m, i).
                        PanelGemv(false, m - i, n - i + 1, 1.0, a, i, i - 1, a, i - 1, i - 1, true, 0.0, x, i, i - 1, false);
                        PanelGemv(true, n - i + 1, i - 1, 1.0, y, i - 1, 0, a, i - 1, i - 1, true, 0.0, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, -1.0, a, i, 0, x, 0, i - 1, false, 1.0, x, i, i - 1, false);
                        PanelGemv(false, i - 1, n - i + 1, 1.0, a, 0, i - 1, a, i - 1, i - 1, true, 0.0, x, 0, i - 1, false);
                        PanelGemv(false, m - i, i - 1, -1.0, x, i, 0, x, 0, i - 1, false, 1.0, x, i, i - 1, false);
                        ops.MultiplyInPlace(m - i, taup[i - 1], x.ColumnFrom(i, i - 1));

                        // Update a(i+1:m, i).
                        PanelGemv(false, m - i, i - 1, -1.0, a, i, 0, y, i - 1, 0, true, 1.0, a, i, i - 1, false);
                        PanelGemv(false, m - i, i, -1.0, x, i, 0, a, 0, i - 1, false, 1.0, a, i, i - 1, false);

                        // The reflector Q(i) that annihilates a(i+2:m, i).
                        alpha = a[i, i - 1];
                        O(m - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, m) - 1, i - 1), out t);
                        a[i, i - 1] = alpha;
                        tauq[i - 1] = t;
                        e[i - 1] = a[i, i - 1];
                        a[i, i - 1] = 1.0;

                        // y(i+1:n, i).
                        PanelGemv(true, m - i, n - i, 1.0, a, i, i, a, i, i - 1, false, 0.0, y, i, i - 1, false);
                        PanelGemv(true, m - i, i - 1, 1.0, a, i, 0, a, i, i - 1, false, 0.0, y, 0, i - 1, false);
                        PanelGemv(false, n - i, i - 1, -1.0, y, i, 0, y, 0, i - 1, false, 1.0, y, i, i - 1, false);
                        PanelGemv(true, m - i, i, 1.0, x, i, 0, a, i, i - 1, false, 0.0, y, 0, i - 1, false);
                        PanelGemv(true, i, n - i, -1.0, a, 0, i, y, 0, i - 1, false, 1.0, y, i, i - 1, false);
                        ops.MultiplyInPlace(n - i, tauq[i - 1], y.ColumnFrom(i, i - 1));
                    }
                }
            }
        }
    }
}
