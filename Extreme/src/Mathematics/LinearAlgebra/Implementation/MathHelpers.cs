using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Vector kernels on strided complex storage used by the managed level 3 operations.
    /// </summary>
    internal static class MathHelpers
    {
        /// <summary>
        /// Sets the first n elements of x to value.
        /// </summary>
        public static void Fill(int n, DoubleComplex value, ArraySlice<DoubleComplex> x)
        {
            for (int i = 0; i < n; i++)
                x[i] = value;
        }

        /// <summary>
        /// Multiplies the first n elements of x by alpha in place.
        /// </summary>
        public static void Multiply(int n, DoubleComplex alpha, ArraySlice<DoubleComplex> x)
        {
            for (int i = 0; i < n; i++)
                x[i] = alpha * x[i];
        }

        /// <summary>
        /// y := y + alpha * x over the first n elements; x is only read.
        /// </summary>
        public static void Add(int n, ArraySlice<DoubleComplex> y, DoubleComplex alpha, ArraySlice<DoubleComplex> x)
        {
            for (int i = 0; i < n; i++)
                y[i] += alpha * x[i];
        }

        /// <summary>
        /// Sum of x[i] * y[i] over the first n elements.
        /// </summary>
        public static DoubleComplex Multiply(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
        {
            DoubleComplex sum = DoubleComplex.Zero;
            for (int i = 0; i < n; i++)
                sum += x[i] * y[i];
            return sum;
        }

        /// <summary>
        /// Sum of conj(x[i]) * y[i] over the first n elements.
        /// </summary>
        public static DoubleComplex ConjugateMultiply(int n, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
        {
            DoubleComplex sum = DoubleComplex.Zero;
            for (int i = 0; i < n; i++)
                sum += DoubleComplex.ConjugateMultiply(x[i], y[i]);
            return sum;
        }
    }
}
