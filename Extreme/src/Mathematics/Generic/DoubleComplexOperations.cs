using System;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Arithmetic on <see cref="DoubleComplex"/> values, done by the static members of
    /// ComplexDoubleOperations.
    /// </summary>
    public static class DoubleComplexOperations
    {
        private static Complex<double> C(DoubleComplex z) { return DoubleComplex.ToComplex(z); }
        private static DoubleComplex D(Complex<double> z) { return DoubleComplex.FromComplex(z); }

        public static DoubleComplex Add(DoubleComplex left, DoubleComplex right) { return D(ComplexDoubleOperations.Add(C(left), C(right))); }
        public static DoubleComplex Subtract(DoubleComplex left, DoubleComplex right) { return D(ComplexDoubleOperations.Subtract(C(left), C(right))); }
        public static DoubleComplex Multiply(DoubleComplex left, DoubleComplex right) { return D(ComplexDoubleOperations.Multiply(C(left), C(right))); }
        public static DoubleComplex Divide(DoubleComplex left, DoubleComplex right) { return D(ComplexDoubleOperations.Divide(C(left), C(right))); }
        /// <summary>Multiplies the conjugate of <paramref name="left"/> by <paramref name="right"/>.</summary>
        public static DoubleComplex ConjugateMultiply(DoubleComplex left, DoubleComplex right) { return D(ComplexDoubleOperations.ConjugateMultiply(C(left), C(right))); }

        /// <summary>Returns the real part of the product; the imaginary part goes to <paramref name="imaginary"/>.</summary>
        public static double Multiply(DoubleComplex left, DoubleComplex right, out double imaginary)
        {
            return ComplexDoubleOperations.Multiply(C(left), C(right), out imaginary);
        }

        /// <summary>Returns the real part of conj(left)*right; the imaginary part goes to <paramref name="imaginary"/>.</summary>
        public static double ConjugateMultiply(DoubleComplex left, DoubleComplex right, out double imaginary)
        {
            return ComplexDoubleOperations.ConjugateMultiply(C(left), C(right), out imaginary);
        }
    }
}
