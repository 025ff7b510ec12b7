using Extreme.Collections;

namespace Extreme
{
    /// <summary>
    /// Managed matrix-vector kernels for general real matrices stored by columns: y := alpha*A*x +
    /// beta*y and y := alpha*A'*x + beta*y, where A is m by n. A beta of zero sets y to zero first,
    /// so whatever y held is not read.
    /// </summary>
    internal static class GeneralMatrixVectorKernels
    {
        public static void MultiplyAndAddInPlace(int m, int n, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
        {
            MultiplyAndAddInPlace(m, n, 1.0, a, x, beta, y);
        }

        public static void MultiplyAndAddInPlace(int m, int n, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
        {
            BlasKernels<double>.Scale(m, beta, y);
            for (int j = 0; j < n; j++)
            {
                double temp = alpha * x[j];
                if (temp != 0.0)
                    BlasKernels<double>.AddScaled(m, y, temp, a.Column(j));
            }
        }

        public static void TransposeMultiplyAndAddInPlace(int m, int n, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
        {
            TransposeMultiplyAndAddInPlace(m, n, 1.0, a, x, beta, y);
        }

        public static void TransposeMultiplyAndAddInPlace(int m, int n, double alpha, Array2D<double> a, ArraySlice<double> x, double beta, ArraySlice<double> y)
        {
            BlasKernels<double>.Scale(n, beta, y);
            for (int j = 0; j < n; j++)
                y[j] += alpha * BlasKernels<double>.Dot(m, a.Column(j), x);
        }
    }
}
