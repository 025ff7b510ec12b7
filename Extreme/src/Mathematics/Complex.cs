using System;
using System.Globalization;
using Extreme.Mathematics.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// A complex number whose real and imaginary parts are of type <typeparamref name="T"/>.
    /// Arithmetic forwards to Operations&lt;T&gt; for the parts and to Operations&lt;Complex&lt;T&gt;&gt;
    /// (ComplexOperations&lt;T&gt;, or ComplexDoubleOperations for double) for the rest.
    /// </summary>
    [Serializable]
    public struct Complex<T> : IEquatable<Complex<T>>
    {
        internal T real;
        internal T imaginary;

        public Complex(T real) : this(real, Operations<T>.Zero) { }

        public Complex(T real, T imaginary)
        {
            this.real = real;
            this.imaginary = imaginary;
        }

        public static readonly Complex<T> Zero = new Complex<T>(Operations<T>.Zero, Operations<T>.Zero);
        public static readonly Complex<T> One = new Complex<T>(Operations<T>.One, Operations<T>.Zero);
        public static Complex<T> NaN { get { return new Complex<T>(Operations<T>.NaN, Operations<T>.NaN); } }
        public static Complex<T> Infinity { get { return new Complex<T>(Operations<T>.PositiveInfinity, Operations<T>.PositiveInfinity); } }

        public T Re { get { return real; } }
        public T Im { get { return imaginary; } }
        public bool IsReal { get { return Operations<T>.IsZero(imaginary); } }
        public bool IsZero { get { return Operations<T>.IsZero(real) && Operations<T>.IsZero(imaginary); } }
        public T Magnitude { get { return Ops.Complex.Magnitude(this); } }
        public T Phase { get { return Ops.Complex.Phase(this); } }
        public T MagnitudeSquared { get { return Operations<T>.Add(Operations<T>.Multiply(real, real), Operations<T>.Multiply(imaginary, imaginary)); } }

        // The implementation for Complex<T>, fetched on first use.
        private static class Ops
        {
            internal static readonly object Instance = TypeAssociationRegistry.GetInstance(typeof(Complex<T>), "Arithmetic");
            internal static readonly IComplexOperations<Complex<T>, T> Complex = (IComplexOperations<Complex<T>, T>)Instance;
            internal static readonly IComplexElementaryFunctions<Complex<T>, T> Elementary = (IComplexElementaryFunctions<Complex<T>, T>)Instance;
        }

        public static Complex<T> Conjugate(Complex<T> value) { return new Complex<T>(value.real, Operations<T>.Negate(value.imaginary)); }
        /// <summary>Returns the magnitude (modulus) of a complex number.</summary>
        public static T Abs(Complex<T> value) { return value.Magnitude; }
        public static Complex<T> Add(Complex<T> left, Complex<T> right) { return left + right; }
        public static Complex<T> Subtract(Complex<T> left, Complex<T> right) { return left - right; }
        public static Complex<T> Multiply(Complex<T> left, Complex<T> right) { return left * right; }
        public static Complex<T> Divide(Complex<T> left, Complex<T> right) { return left / right; }
        public static Complex<T> Negate(Complex<T> value) { return -value; }
        /// <summary>Multiplies the conjugate of <paramref name="left"/> by <paramref name="right"/>.</summary>
        public static Complex<T> ConjugateMultiply(Complex<T> left, Complex<T> right) { return Conjugate(left) * right; }
        public static Complex<T> Sqrt(Complex<T> value) { return Operations<Complex<T>>.Sqrt(value); }
        public static Complex<T> Asin(Complex<T> value) { return Ops.Elementary.Asin(value); }
        public static Complex<T> Acos(Complex<T> value) { return Ops.Elementary.Acos(value); }
        public static Complex<T> Atan(Complex<T> value) { return Ops.Elementary.Atan(value); }

        public static implicit operator Complex<T>(T value) { return new Complex<T>(value); }

        public static Complex<T> operator -(Complex<T> value)
        {
            return new Complex<T>(Operations<T>.Negate(value.real), Operations<T>.Negate(value.imaginary));
        }
        public static Complex<T> operator +(Complex<T> left, Complex<T> right)
        {
            return new Complex<T>(Operations<T>.Add(left.real, right.real), Operations<T>.Add(left.imaginary, right.imaginary));
        }
        public static Complex<T> operator +(Complex<T> left, T right) { return new Complex<T>(Operations<T>.Add(left.real, right), left.imaginary); }
        public static Complex<T> operator +(T left, Complex<T> right) { return new Complex<T>(Operations<T>.Add(left, right.real), right.imaginary); }
        public static Complex<T> operator -(Complex<T> left, Complex<T> right)
        {
            return new Complex<T>(Operations<T>.Subtract(left.real, right.real), Operations<T>.Subtract(left.imaginary, right.imaginary));
        }
        public static Complex<T> operator -(Complex<T> left, T right) { return new Complex<T>(Operations<T>.Subtract(left.real, right), left.imaginary); }
        public static Complex<T> operator -(T left, Complex<T> right)
        {
            return new Complex<T>(Operations<T>.Subtract(left, right.real), Operations<T>.Negate(right.imaginary));
        }
        public static Complex<T> operator *(Complex<T> left, Complex<T> right)
        {
            return new Complex<T>(
                Operations<T>.Subtract(Operations<T>.Multiply(left.real, right.real), Operations<T>.Multiply(left.imaginary, right.imaginary)),
                Operations<T>.Add(Operations<T>.Multiply(left.real, right.imaginary), Operations<T>.Multiply(left.imaginary, right.real)));
        }
        public static Complex<T> operator *(Complex<T> left, T right)
        {
            return new Complex<T>(Operations<T>.Multiply(left.real, right), Operations<T>.Multiply(left.imaginary, right));
        }
        public static Complex<T> operator *(T left, Complex<T> right) { return right * left; }
        public static Complex<T> operator /(Complex<T> left, Complex<T> right) { return Operations<Complex<T>>.Divide(left, right); }
        public static Complex<T> operator /(Complex<T> left, T right)
        {
            return new Complex<T>(Operations<T>.Divide(left.real, right), Operations<T>.Divide(left.imaginary, right));
        }
        public static Complex<T> operator /(T left, Complex<T> right) { return Operations<Complex<T>>.Divide(new Complex<T>(left), right); }

        public static bool operator ==(Complex<T> left, Complex<T> right)
        {
            return Operations<T>.EqualTo(left.real, right.real) && Operations<T>.EqualTo(left.imaginary, right.imaginary);
        }
        public static bool operator !=(Complex<T> left, Complex<T> right) { return !(left == right); }

        public bool Equals(Complex<T> other) { return real.Equals(other.real) && imaginary.Equals(other.imaginary); }
        public override bool Equals(object obj) { return obj is Complex<T> && Equals((Complex<T>)obj); }
        public override int GetHashCode() { return real.GetHashCode() ^ (imaginary.GetHashCode() << 3); }

        public override string ToString()
        {
            return string.Format(CultureInfo.CurrentCulture, "({0}, {1})", real, imaginary);
        }
    }
}
