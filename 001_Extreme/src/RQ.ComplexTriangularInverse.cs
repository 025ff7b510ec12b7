using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// ZTRTRI: inverts the upper or lower triangular complex matrix a in place (column by
        /// column, as ZTRTI2). With a non-unit diagonal, info = i + 1 when a(i,i) is exactly zero
        /// and a is left unchanged; with a unit diagonal the stored diagonal is not read.
        /// </summary>
        public static void V(MatrixTriangle uplo, MatrixDiagonal diag, int n, Array2D<DoubleComplex> a, out int info)
        {
            info = 0;
            if (n == 0) return;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            if (!unit)
                for (int i = 0; i < n; i++)
                    if (a[i, i].IsZero)
                    {
                        info = i + 1;
                        return;
                    }
            Array1D<DoubleComplex> x = new Array1D<DoubleComplex>(n);
            if (uplo == MatrixTriangle.Upper)
            {
                for (int j = 0; j < n; j++)
                {
                    DoubleComplex ajj;
                    if (!unit)
                    {
                        a[j, j] = 1.0 / a[j, j];
                        ajj = -a[j, j];
                    }
                    else
                        ajj = -DoubleComplex.One;
                    // a(0:j-1, j) := ajj * T(0:j-1, 0:j-1) * a(0:j-1, j), T the inverse computed so far.
                    for (int i = 0; i < j; i++)
                    {
                        DoubleComplex sum = unit ? a[i, j] : a[i, i] * a[i, j];
                        for (int k = i + 1; k < j; k++)
                            sum += a[i, k] * a[k, j];
                        x[i] = sum;
                    }
                    for (int i = 0; i < j; i++)
                        a[i, j] = ajj * x[i];
                }
            }
            else
            {
                for (int j = n - 1; j >= 0; j--)
                {
                    DoubleComplex ajj;
                    if (!unit)
                    {
                        a[j, j] = 1.0 / a[j, j];
                        ajj = -a[j, j];
                    }
                    else
                        ajj = -DoubleComplex.One;
                    // a(j+1:n-1, j) := ajj * T(j+1:n-1, j+1:n-1) * a(j+1:n-1, j).
                    for (int i = j + 1; i < n; i++)
                    {
                        DoubleComplex sum = unit ? a[i, j] : a[i, i] * a[i, j];
                        for (int k = j + 1; k < i; k++)
                            sum += a[i, k] * a[k, j];
                        x[i] = sum;
                    }
                    for (int i = j + 1; i < n; i++)
                        a[i, j] = ajj * x[i];
                }
            }
        }
            /// <summary>
        /// ZLACGV: conjugates the first n entries of x in place.
        /// </summary>
        public static void ZLACGV(int n, ArraySlice<DoubleComplex> x)
        {
            for (int i = 0; i < n; i++)
                x[i] = new DoubleComplex(x[i].Re, -x[i].Im);
        }
    }
}
