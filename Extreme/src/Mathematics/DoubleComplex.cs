using System;
using System.Globalization;
using Extreme.Mathematics.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// A complex number with double precision parts. Division, square root and magnitude use the
    /// algorithms of ComplexDoubleOperations.
    /// </summary>
    [Serializable]
    public struct DoubleComplex : IEquatable<DoubleComplex>
    {
        private readonly double re;
        private readonly double im;

        public DoubleComplex(double real) : this(real, 0.0) { }

        public DoubleComplex(double real, double imaginary)
        {
            re = real;
            im = imaginary;
        }

        public static readonly DoubleComplex Zero = new DoubleComplex(0.0, 0.0);
        public static readonly DoubleComplex One = new DoubleComplex(1.0, 0.0);

        public double Re { get { return re; } }
        public double Im { get { return im; } }
        public bool IsReal { get { return im == 0.0; } }
        public bool IsZero { get { return re == 0.0 && im == 0.0; } }
        public double Magnitude { get { return default(ComplexDoubleOperations).Magnitude(ToComplex(this)); } }
        public double MagnitudeSquared { get { return re * re + im * im; } }

        internal static Complex<double> ToComplex(DoubleComplex value) { return new Complex<double>(value.re, value.im); }
        internal static DoubleComplex FromComplex(Complex<double> value) { return new DoubleComplex(value.Re, value.Im); }

        public static DoubleComplex Conjugate(DoubleComplex value) { return new DoubleComplex(value.re, -value.im); }
        /// <summary>Returns the complex conjugate of this number.</summary>
        public DoubleComplex Conjugate() { return new DoubleComplex(re, -im); }
        /// <summary>Multiplies the conjugate of <paramref name="left"/> by <paramref name="right"/>.</summary>
        public static DoubleComplex ConjugateMultiply(DoubleComplex left, DoubleComplex right)
        {
            return new DoubleComplex(left.re * right.re + left.im * right.im, left.re * right.im - left.im * right.re);
        }
        /// <summary>Returns the magnitude (modulus) of a complex number.</summary>
        public static double Abs(DoubleComplex value) { return value.Magnitude; }
        public static DoubleComplex Sqrt(DoubleComplex value) { return FromComplex(default(ComplexDoubleOperations).Sqrt(ToComplex(value))); }
        public static DoubleComplex FromPolar(double modulus, double phase)
        {
            return new DoubleComplex(modulus * Math.Cos(phase), modulus * Math.Sin(phase));
        }

        public static implicit operator DoubleComplex(double value) { return new DoubleComplex(value, 0.0); }
        /// <summary>Returns the real part.</summary>
        public static explicit operator double(DoubleComplex value) { return value.re; }

        public static DoubleComplex operator -(DoubleComplex value) { return new DoubleComplex(-value.re, -value.im); }
        public static DoubleComplex operator +(DoubleComplex left, DoubleComplex right) { return new DoubleComplex(left.re + right.re, left.im + right.im); }
        public static DoubleComplex operator +(DoubleComplex left, double right) { return new DoubleComplex(left.re + right, left.im); }
        public static DoubleComplex operator +(double left, DoubleComplex right) { return new DoubleComplex(left + right.re, right.im); }
        public static DoubleComplex operator -(DoubleComplex left, DoubleComplex right) { return new DoubleComplex(left.re - right.re, left.im - right.im); }
        public static DoubleComplex operator -(DoubleComplex left, double right) { return new DoubleComplex(left.re - right, left.im); }
        public static DoubleComplex operator -(double left, DoubleComplex right) { return new DoubleComplex(left - right.re, -right.im); }
        public static DoubleComplex operator *(DoubleComplex left, DoubleComplex right)
        {
            return new DoubleComplex(left.re * right.re - left.im * right.im, left.re * right.im + left.im * right.re);
        }
        public static DoubleComplex operator *(DoubleComplex left, double right) { return new DoubleComplex(left.re * right, left.im * right); }
        public static DoubleComplex operator *(double left, DoubleComplex right) { return new DoubleComplex(left * right.re, left * right.im); }
        public static DoubleComplex operator /(DoubleComplex left, DoubleComplex right)
        {
            return FromComplex(ComplexDoubleOperations.Divide(ToComplex(left), ToComplex(right)));
        }
        public static DoubleComplex operator /(DoubleComplex left, double right) { return new DoubleComplex(left.re / right, left.im / right); }
        public static DoubleComplex operator /(double left, DoubleComplex right)
        {
            return FromComplex(ComplexDoubleOperations.Divide(left, ToComplex(right)));
        }

        public static bool operator ==(DoubleComplex left, DoubleComplex right) { return left.re == right.re && left.im == right.im; }
        public static bool operator !=(DoubleComplex left, DoubleComplex right) { return !(left == right); }

        public bool Equals(DoubleComplex other) { return re.Equals(other.re) && im.Equals(other.im); }
        public override bool Equals(object obj) { return obj is DoubleComplex && Equals((DoubleComplex)obj); }
        public override int GetHashCode() { return re.GetHashCode() ^ (im.GetHashCode() << 3); }

        public override string ToString()
        {
            return string.Format(CultureInfo.CurrentCulture, "({0}, {1})", re, im);
        }

        /// <summary>
        /// The number as (re, im), each part formatted with the format string.
        /// </summary>
        public string ToString(string format, IFormatProvider provider)
        {
            return string.Format(provider, "({0}, {1})", re.ToString(format, provider), im.ToString(format, provider));
        }
    }
}
