/*
 * Supplies arithmetic, elementary and inverse trigonometric functions, ordering, equality and IEEE
 * special-value queries for Complex<double>, so that code written against the generic operation
 * interfaces can run on complex doubles. Many operations appear twice: once as an explicit
 * interface member and once as a public static method with the same formula, and some explicit
 * members just forward to the static one. Higher functions are built from lower ones: Pow uses Exp
 * and Log, Reciprocal uses Divide(double, Complex), and Asinh, Atanh and Acosh rotate the argument
 * or result by i around Complex<double>'s Asin, Atan and Acos. Magnitude, Sqrt, Divide and Tan
 * divide by the larger component, or reorder products, so that squaring large or small parts does
 * not overflow or underflow.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Extreme.Mathematics.Generic
{
    #region ComplexDoubleOperations

    /// <summary>
    /// The struct has no instance fields, so a default instance is fully usable; constants come
    /// from static readonly fields or are built on each call.
    /// </summary>
    internal struct ComplexDoubleOperations : IComplexIeeeOperations<Complex<double>, double>, IComplexElementaryFunctions<Complex<double>, Double>, IComplexFieldOperations<Complex<double>, Double>, IComplexRingOperations<Complex<double>, Double>, IComplexOperations<Complex<double>, Double>, IComplexOperations<Complex<double>>, IRealOperations<Complex<double>>, IFractionalOperations<Complex<double>>, IIeeeOperations<Complex<double>>, IFieldOperations<Complex<double>>, IDivisionOperations<Complex<double>, Complex<double>>, IRingOperations<Complex<double>>, IVectorSpaceOperations<Complex<double>, Complex<double>>, IGroupOperations<Complex<double>>, IComparer<Complex<double>>, IEqualityComparer<Complex<double>>
    {
        /// <summary>
        /// True only for the bit pattern with just the sign bit set, which is -0.0; comparing with
        /// == cannot tell -0.0 from 0.0, and Sqrt needs that difference to choose a side of the
        /// branch cut.
        /// </summary>
        private static bool IsNegativeZero(double x)
        {
            return BitConverter.DoubleToInt64Bits(x) == Int64.MinValue;
        }

        /// <summary>
        /// Shared values returned by ImaginaryOne and the explicit One and Zero members, so those
        /// getters build nothing.
        /// </summary>
        private static readonly Complex<double> I = new Complex<double>(0, 1);
        private static readonly Complex<double> one = new Complex<double>(1, 0);
        private static readonly Complex<double> zero = new Complex<double>(0, 0);

        #region IIeeeOperations<Complex> Members

        /// <summary>
        /// Gets the machine precision of the type.
        /// </summary>
        public Complex<double> Epsilon
        {
            get
            {
                // The double machine epsilon, 2^-52, placed in the real part.
                return (Complex<double>)2.220446049250313e-16;
            }
        }

        /// <summary>
        /// Gets the smallest positive value of the type.
        /// </summary>
        public Complex<double> MinPositiveValue
        {
            get
            {
                // double.Epsilon is the smallest positive subnormal double, not a precision; the
                // precision is the Epsilon property above.
                return (Complex<double>)double.Epsilon;
            }
        }

        #endregion

        #region IElementaryFunctions<Complex> Members

        public Complex<double> Sqrt(Complex<double> a)
        {
            // Inputs on the real axis take a separate path so the sign of a zero imaginary part
            // picks the side of the cut: sqrt(-4 + 0i) = 2i, while sqrt(-4 - 0i) = -2i.
            if (a.Im == 0)
            {
                // Only a strictly positive real part goes here; a zero real part falls through and
                // gives r = 0.
                if (a.Re > 0)
                    return new Complex<double>(Math.Sqrt(a.Re));

                double r = Math.Sqrt(-a.Re);
                if (IsNegativeZero(a.Im))
                    return new Complex<double>(0, -r);

                return new Complex<double>(0, r);
            }

            // Off the axis, x = sqrt((|a| + |Re|)/2) is computed after dividing by the larger
            // component, so neither component is squared directly.
            double absRe = Math.Abs(a.Re);
            double absImag = Math.Abs(a.Im);
            double x;

            // Example 3+4i: absRe 3 < absImag 4, so ratio = 0.75 and x = sqrt(0.5·4·(0.75 + 1.25))
            // = 2.
            if (absRe >= absImag)
            {
                double ratio = absImag / absRe;
                x = Math.Sqrt(0.5 * absRe * (1 + Math.Sqrt(1 + ratio * ratio)));
            }
            else
            {
                double ratio = absRe / absImag;
                x = Math.Sqrt(0.5 * absImag * (ratio + Math.Sqrt(1 + ratio * ratio)));
            }

            // With a nonnegative real part, x is the real part and the imaginary part follows from
            // 2·x·y = Im; 3+4i gives 2+i.
            if (a.Re >= 0)
                return new Complex<double>(x, a.Im / (2 * x));

            // With a negative real part, x becomes the imaginary part, signed like a.Im, so the
            // real part stays nonnegative: -3+4i gives 1+2i and -3-4i gives 1-2i.
            if (a.Im < 0) x = -x;
            return new Complex<double>(a.Im / (2 * x), x);
        }

        public Complex<double> Exp(Complex<double> a)
        {
            // e^(x+iy) = e^x·(cos y + i sin y), with e^x computed once.
            var p = Math.Exp(a.Re);
            return new Complex<double>(p * Math.Cos(a.Im), p * Math.Sin(a.Im));
        }

        public Complex<double> Log(Complex<double> a)
        {
            // Natural log of the magnitude plus the phase, both read from the value's own
            // Magnitude and Phase properties.
            return new Complex<double>(Math.Log(a.Magnitude), a.Phase);
        }

        #endregion

        #region ITrigonometric<Complex> Members

        public Complex<double> Sin(Complex<double> a)
        {
            // Real inputs skip cosh and sinh and return an exactly zero imaginary part.
            if (a.IsReal)
                return new Complex<double>(Math.Sin(a.Re));

            // sin(x+iy) = sin x cosh y + i cos x sinh y.
            return new Complex<double>(Math.Sin(a.Re) * Math.Cosh(a.Im), Math.Cos(a.Re) * Math.Sinh(a.Im));
        }

        public Complex<double> Cos(Complex<double> a)
        {
            if (a.IsReal)
                return new Complex<double>(Math.Cos(a.Re));
            
            // cos(x+iy) = cos x cosh y - i sin x sinh y.
            return new Complex<double>(
                Math.Cos(a.Re) * Math.Cosh(a.Im),
                -Math.Sin(a.Re) * Math.Sinh(a.Im));
        }

        public Complex<double> Atan2(Complex<double> y, Complex<double> x)
        {
            // Complex arguments are not supported here; callers get NotSupportedException.
            throw new NotSupportedException();
        }

        public Complex<double> Sinh(Complex<double> a)
        {
            if (a.IsReal)
                return new Complex<double>(Math.Sinh(a.Re));

            // sinh(x+iy) = sinh x cos y + i cosh x sin y.
            return new Complex<double>(Math.Sinh(a.Re) * Math.Cos(a.Im), Math.Cosh(a.Re) * Math.Sin(a.Im));
        }

        public Complex<double> Cosh(Complex<double> a)
        {
            if (a.IsReal)
                return new Complex<double>(Math.Cosh(a.Re));

            // cosh(x+iy) = cosh x cos y + i sinh x sin y.
            return new Complex<double>(Math.Cosh(a.Re) * Math.Cos(a.Im), Math.Sinh(a.Re) * Math.Sin(a.Im));
        }

        #endregion

        #region IRealOperations<Complex> Members

        public Complex<double> Pow(Complex<double> a, Complex<double> b)
        {
            // Computes e^(b·log a) through this struct's Exp and Log; the product uses
            // Complex<double>'s multiplication operator.
            return this.Exp(this.Log(a) * b);
        }

        /// <summary>
        /// Gets the constant π (Pi).
        /// </summary>
        public Complex<double> Pi
        {
            get
            {
                return new Complex<double>(Math.PI, 0);
            }
        }

        /// <summary>
        /// Converts from a double.
        /// </summary>
        /// <param name="x">The value to convert.</param>
        /// <returns>The converted value.</returns>
        public Complex<double> FromDouble(double x)
        {
            // Uses the explicit conversion, which puts x in the real part.
            return (Complex<double>)x;
        }

        #endregion

        #region IFractionalOperations<Complex> Members

        /// <summary>
        /// Computes the highest integral value less than or equal to a value.
        /// </summary>
        /// <param name="a">The value whose floor to find.</param>
        /// <returns>The floor of <c>a</c>.</returns>
        public Complex<double> Floor(Complex<double> a)
        {
            // Each component is floored separately, so Floor(1.5 - 0.5i) = 1 - i.
            return new Complex<double>(Math.Floor(a.Re), Math.Floor(a.Im));
        }

        /// <summary>
        /// Computes the lowest integral value greater than or equal to a value.
        /// </summary>
        /// <param name="a">The value whose ceiling to find.</param>
        /// <value>The ceiling of <c>a</c>.</value>
        public Complex<double> Ceiling(Complex<double> a)
        {
            // Each component is rounded up separately, so Ceiling(1.2 + 2.7i) = 2 + 3i.
            return new Complex<double>(Math.Ceiling(a.Re), Math.Ceiling(a.Im));
        }

        /// <summary>
        /// Rounds the components of a value to the specified number of digits.
        /// </summary>
        /// <param name="digits">The number of digits after the decimal point to retain.</param>
        /// <param name="roundingMode">The rounding mode.</param>
        /// <returns>The rounded value.</returns>
        public Complex<double> Round(Complex<double> a, int digits, RoundingMode roundingMode)
        {
            // Each component goes through Math.Round(value, digits), which sends midpoints to the
            // even digit (2.5 at zero digits gives 2) and throws ArgumentOutOfRangeException for
            // digits outside 0 to 15.
            return new Complex<double>(Math.Round(a.Re, digits), Math.Round(a.Im, digits));
        }

        #endregion

        #region IDivisionOperations<Complex> Members

        /// <summary>
        /// Forwards to the static Divide(Complex, Complex) below.
        /// </summary>
        Complex<double> IDivisionOperations<Complex<double>, Complex<double>>.Divide(Complex<double> a, Complex<double> b)
        {
            return Divide(a, b);
        }

        /// <summary>
        /// Computes the quotient of two complex floating-point numbers.
        /// </summary>
        /// <param name="a">A complex floating point number.</param>
        /// <param name="b">Another complex floating point number.</param>
        /// <returns>The quotient of <c>a</c> and <c>b</c>.</returns>
        public static Complex<double> Divide(Complex<double> a, Complex<double> b)
        {
            // A real divisor is handled by dividing by b.Re through Complex<double>'s division
            // operator with a double.
            if (b.Im == 0)
                return a / b.Re;

            // True when the imaginary part has the larger magnitude; then the roles of the parts
            // swap below and the imaginary result is negated at the end, so one code path serves
            // both cases.
            bool realDominates = Math.Abs(b.Im) >= Math.Abs(b.Re);

            double ai, ar;
            
            double c, d, tr, ti;
            // After this step c is the divisor component of larger magnitude and d the smaller
            // one, so |d/c| ≤ 1.
            if (realDominates)
            {
                ai = a.Im;
                ar = a.Re;
                c = b.Im;
                d = b.Re;
            }
            else
            {
                ai = a.Re;
                ar = a.Im;
                c = b.Re;
                d = b.Im;
            }
            // den = 1/(c + d²/c) = c/|b|², formed without squaring c or d.
            double r = 1.0 / c;
            double den = 1.0 / (c + d * (d * r));
            // The product r·d is unchanged by the swap; the swap only makes d the
            // smaller-magnitude factor, so the branches below can multiply ar by whichever factor
            // keeps the intermediate result in range.
            if (Math.Abs(d) > Math.Abs(r))
            {
                double tmp = d;
                d = r;
                r = tmp;
            }
            // tr ends as den·(ai + ar·d/c) = (ai·c + ar·d)/|b|², the real part of a/b in both
            // cases. Example a = 1+2i, b = 3+4i: c = 4, d = 3, r = 0.25, den = 0.16; after the
            // swap d = 0.25 and r = 3, so tr = 0.16·(2 + 1·0.75) = 0.44.
            if (Math.Abs(ar) >= Math.Abs(r))
                tr = r * (ar * d);
            else if (Math.Abs(ar) >= Math.Abs(d))
                tr = ar * (r * d);
            else
                tr = d * (r * ar);
            tr = den * (ai + tr);
            // The same ordering is used for ai; ti = den·(ar - ai·d/c), which is 0.16·(1 - 1.5) =
            // -0.08 in the example.
            if (Math.Abs(ai) >= Math.Abs(r))
                ti = r * (ai * d);
            else if (Math.Abs(ai) >= Math.Abs(d))
                ti = ai * (r * d);
            else
                ti = d * (r * ai);
            ti = den * (ar - ti);
            // When the imaginary part dominated, ti comes out as the negated imaginary part;
            // flipping it gives 0.08, and (1+2i)/(3+4i) = 0.44 + 0.08i.
            if (realDominates)
                ti = -ti;

            return new Complex<double>(tr, ti);
        }

        public Complex<double> Reciprocal(Complex<double> a)
        {
            // Resolves to Divide(double, Complex) below, so a zero argument gives
            // Complex<double>.Infinity.
            return Divide(1.0, a);
        }

        #endregion

        #region IIntegerOperations<Complex> Members

        public Complex<double> FromInt32(int n)
        {
            return new Complex<double>(n, 0);
        }

        public int ToInt32(Complex<double> value)
        {
            // Truncates the real part toward zero and drops the imaginary part: 2.9 + 5i gives 2.
            return (int)value.Re;
        }

        #endregion

        #region IRingOperations<Complex> Members

        Complex<double> IRingOperations<Complex<double>>.One
        {
            get { return one; }
        }

        /// <summary>
        /// Multiplies by 2^exponent in chunks of 2^32, so no single factor falls outside the double
        /// range.
        /// </summary>
        private static double ScaleByPowerOfTwo(double value, int exponent)
        {
            const double pow32 = 4294967296.0;
            const double inv_pow32 = 1 / pow32;

            // Example exponent 70: two steps by 2^32 leave 6, then the final step multiplies by
            // 64.
            while (exponent >= 32)
            {
                value *= pow32;
                exponent -= 32;
            }
            // Each step by 2^-32 adds 32 until the exponent is nonnegative; -3 becomes 29 after
            // one step, for a net factor of 2^-32·2^29 = 2^-3.
            while (exponent < 0)
            {
                value *= inv_pow32;
                exponent += 32;
            }
            // The exponent is now in [0, 31]; the uint cast turns 1<<31, a negative int, into
            // 2^31.
            value *= (uint)(1 << exponent);

            return value;
        }

        /// <summary>
        /// Multiplies a value by 2^n.
        /// </summary>
        /// <param name="value">The value to scale by a multiple of 2.</param>
        /// <param name="exponent">The power of 2 by which to multiply.</param>
        /// <returns>The result of the operation.</returns>
        /// <remarks>This method is faster than multiplying by Math.Pow(2, n), and 
        /// provides the greatest accuracy possible (IEEE-754 standard).</remarks>
        public Complex<double> ScaleByPowerOfTwo(Complex<double> value, int exponent)
        {
            // Scales the real and imaginary parts independently with the same exponent.
            return new Complex<double>(ScaleByPowerOfTwo(value.Re, exponent), ScaleByPowerOfTwo(value.Im, exponent));
        }

        #endregion

        #region IVectorSpaceOperations<Complex> Members

        Complex<double> IVectorSpaceOperations<Complex<double>, Complex<double>>.Multiply(Complex<double> a, Complex<double> b)
        {
            // (a + bi)(c + di) = (ac - bd) + (ad + bc)i, the same formula as the static Multiply.
            return new Complex<double>(a.Re * b.Re - a.Im * b.Im, a.Re * b.Im + a.Im * b.Re);
        }

		/// <summary>
        /// Multiplies two complex numbers.
        /// </summary>
        /// <param name="a">The left operand.</param>
        /// <param name="b">The right operand</param>
        /// <returns>The product of <c>a</c> and <c>b</c>.</returns>
        public static Complex<double> Multiply(Complex<double> a, Complex<double> b)
        {
            return new Complex<double>(a.Re * b.Re - a.Im * b.Im, a.Re * b.Im + a.Im * b.Re);
        }

        #endregion

        #region IArithmeticOperations<Complex> Members

        /// <summary>
        /// Gets the minimum value of the type. Not supported for complex numbers.
        /// </summary>
        public Complex<double> MinValue
        {
            // Complex numbers have no order, so neither bound exists and both getters throw.
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Gets the maximum value of the type. Not supported for complex numbers.
        /// </summary>
        public Complex<double> MaxValue
        {
            get { throw new NotSupportedException(); }
        }

        public Complex<double> Abs(Complex<double> a)
        {
            // Returns the magnitude as a complex value with zero imaginary part: Abs(3+4i) = 5.
            return new Complex<double>(this.Magnitude(a), 0);
        }

        #endregion

        #region IAdditiveArithmetic<Complex> Members

        Complex<double> IGroupOperations<Complex<double>>.Add(Complex<double> a, Complex<double> b)
        {
            // Componentwise sum, the same as the static Add.
            return new Complex<double>(a.Re + b.Re, a.Im + b.Im);
        }

        /// <summary>
        /// Adds two complex numbers.
        /// </summary>
        /// <param name="a">A complex number.</param>
        /// <param name="b">Another complex number.</param>
        /// <returns>The sum of <paramref name="a"/> and <paramref name="b"/>.</returns>
        public static Complex<double> Add(Complex<double> a, Complex<double> b)
        {
            return new Complex<double>(a.Re + b.Re, a.Im + b.Im);
        }

        Complex<double> IGroupOperations<Complex<double>>.Subtract(Complex<double> a, Complex<double> b)
        {
            return new Complex<double>(a.Re - b.Re, a.Im - b.Im);
        }

        /// <summary>
        /// Subtracts <c>b</c> from <c>a</c>.
        /// </summary>
        /// <param name="a">A complex number.</param>
        /// <param name="b">Another complex number.</param>
        /// <returns>The difference between <c>a</c> and <c>b</c>.</returns>
        public static Complex<double> Subtract(Complex<double> a, Complex<double> b)
        {
            return new Complex<double>(a.Re - b.Re, a.Im - b.Im);
        }

        /// <summary>
        /// Negates a complex number.
        /// </summary>
        /// <param name="a">The complex number to negate.</param>
        /// <returns>The negated complex number.</returns>
        public Complex<double> Negate(Complex<double> a)
        {
            return new Complex<double>(-a.Re, -a.Im);
        }

        Complex<double> IGroupOperations<Complex<double>>.Zero
        {
            get { return zero; }
        }
        
        #endregion

        #region IComparer<Complex> Members

        /// <summary>
        /// Orders by real part first and compares imaginary parts only on a tie, reading the real
        /// and imaginary fields directly. double.CompareTo places NaN below every number and equal
        /// to itself, so this gives a total order that sorting can use.
        /// </summary>
        public int Compare(Complex<double> x, Complex<double> y)
        {
            int compare = x.real.CompareTo(y.real);
            if (compare == 0)
                compare = x.imaginary.CompareTo(y.imaginary);
            return compare;
        }

        #endregion

        #region IEqualityComparer<Complex> Members

        /// <summary>
        /// double.Equals treats NaN as equal to NaN, unlike ==, and 0.0 as equal to -0.0.
        /// </summary>
        public bool Equals(Complex<double> x, Complex<double> y)
        {
            if (!x.Re.Equals(y.Re)) return false;
            return x.Im.Equals(y.Im);
        }

        public int GetHashCode(Complex<double> obj)
        {
            // Shifting the imaginary hash keeps swapped pairs such as 1+2i and 2+i from colliding
            // just because XOR is symmetric.
            return obj.Re.GetHashCode() ^ (obj.Im.GetHashCode() << 3);
        }

        #endregion

        #region IComplexOperations<Complex,Double> Members

        Complex<double> IComplexFieldOperations<Complex<double>, Double>.Divide(Complex<double> left, Double right)
        {
            // Divides each part by the real divisor; a zero divisor gives IEEE infinities or NaN
            // part by part.
            return new Complex<double>(left.Re / right, left.Im / right);
        }

        public static Complex<double> Divide(Complex<double> left, double right)
        {
            return new Complex<double>(left.Re / right, left.Im / right);
        }

        Complex<double> IComplexFieldOperations<Complex<double>, Double>.Divide(Double left, Complex<double> right)
        {
            // Forwards to the static Divide(double, Complex).
            return Divide(left, right);
        }

        public static Complex<double> Divide(double left, Complex<double> right)
        {
            // left/right = left·conj(right)/|right|².
            double m = right.MagnitudeSquared;
            // For a zero divisor, 0/0 gives NaN and any other numerator gives
            // Complex<double>.Infinity, whatever its sign.
            if (m == 0.0)
            {
                if (left == 0.0) return Complex<double>.NaN;
                return Complex<double>.Infinity;
            }
            // Example 2/(1+i): m = 2 and s = 1, so the result is 1 - i.
            double s = left / m;

            return new Complex<double>(s * right.Re, -s * right.Im);
        }

        Complex<double> IComplexRingOperations<Complex<double>, Double>.ConjugateMultiply(Complex<double> left, Complex<double> right)
        {
            // Computes conj(left)·right: left = i, right = 1 gives (0·1 + 1·0, 0·0 - 1·1) = -i.
            return new Complex<double>(
                left.Re * right.Re + left.Im * right.Im,
                left.Re * right.Im - left.Im * right.Re);
        }

        public static Complex<double> ConjugateMultiply(Complex<double> left, Complex<double> right)
        {
            return new Complex<double>(
                left.Re * right.Re + left.Im * right.Im,
                left.Re * right.Im - left.Im * right.Re);
        }

        Complex<double> IComplexRingOperations<Complex<double>, Double>.Multiply(Complex<double> left, Double right)
        {
            // Scales both parts by the real factor.
            return new Complex<double>(left.Re * right, left.Im * right);
        }

        public static Complex<double> Multiply(Complex<double> left, double right)
        {
            return new Complex<double>(left.Re * right, left.Im * right);
        }

        /// <summary>
        /// Computes the complex conjugate of a complex number.
        /// </summary>
        /// <param name="operand">The complex number whose conjugate to compute.</param>
        /// <returns>The complex conjugate of <paramref name="operand"/>.</returns>
        public Complex<double> Conjugate(Complex<double> operand)
        {
            // Keeps the real part and negates the imaginary part.
            return new Complex<double>(operand.Re, -operand.Im);
        }

        /// <summary>
        /// Computes a complex number from its modulus and phase.
        /// </summary>
        /// <param name="modulus">The modulus.</param>
        /// <param name="phase">The phase in radians.</param>
        /// <returns>The complex number.</returns>
        public Complex<double> FromPolar(double modulus, double phase)
        {
            // Example modulus 2, phase π/2 gives about 0 + 2i, since cos(π/2) is not exactly zero
            // in double.
            return new Complex<double>(modulus * Math.Cos(phase), modulus * Math.Sin(phase));
        }

        /// <summary>
        /// Computes the magnitude of a complex number.
        /// </summary>
        /// <param name="operand">The complex number whose magnitude to compute.</param>
        /// <returns>The magnitude of <paramref name="operand"/>.</returns>
        public double Magnitude(Complex<double> operand)
        {
            double magnitude;
            double absX = Math.Abs(operand.Re);
            double absY = Math.Abs(operand.Im);
            // Divides by the larger component before squaring, so 3e200 + 4e200i gives
            // 4e200·sqrt(1 + 0.5625) = 5e200 instead of overflowing.
            if (absX > absY)
            {
                double ratio = absY / absX;
                magnitude = absX * Math.Sqrt(1 + ratio * ratio);
            }
            else
            {
                // Both parts zero are handled apart to avoid 0/0.
                if (absY == 0)
                {
                    magnitude = 0;
                }
                else
                {
                    double ratio = absX / absY;
                    magnitude = absY * Math.Sqrt(1 + ratio * ratio);
                }
            }

            return magnitude;
        }

        /// <summary>
        /// Computes the phase of a complex in the counter-clockwise direction, in radians.
        /// </summary>
        /// <param name="operand">The complex number whose phase to compute.</param>
        /// <returns>The phase of <paramref name="operand"/>.</returns>
        public double Phase(Complex<double> operand)
        {
            // Math.Atan2 returns a value in [-π, π], and the sign of a zero imaginary part chooses
            // between π and -π on the negative real axis.
            return Math.Atan2(operand.Im, operand.Re);
        }

        /// <summary>
        /// Computes the one norm of a complex number.
        /// </summary>
        /// <param name="operand">The complex number to compute the norm.</param>
        /// <returns>The one (1, induced) norm of <paramref name="operand"/>.</returns>
        /// <remarks>The one-norm of a complex number is the sum of the norms of its components.</remarks>
        public double OneNorm(Complex<double> operand)
        {
            // |Re| + |Im|, cheaper than Magnitude; 3 - 4i gives 7.
            return Math.Abs(operand.Re) + Math.Abs(operand.Im);
        }

        /// <summary>
        /// Gets the imaginary unit, i, the square root of -1.
        /// </summary>
        public Complex<double> ImaginaryOne
        {
            get { return I; }
        }

        Complex<double> IComplexOperations<Complex<double>, Double>.Add(Complex<double> left, Double right)
        {
            // A real addend changes only the real part.
            return new Complex<double>(left.Re + right, left.Im);
        }

        public static Complex<double> Add(Complex<double> left, double right)
        {
            return new Complex<double>(left.Re + right, left.Im);
        }

        Complex<double> IComplexOperations<Complex<double>, Double>.Subtract(Complex<double> left, Double right)
        {
            // A real subtrahend changes only the real part.
            return new Complex<double>(left.Re - right, left.Im);
        }

        public static Complex<double> Subtract(Complex<double> left, double right)
        {
            return new Complex<double>(left.Re - right, left.Im);
        }

        Complex<double> IComplexOperations<Complex<double>, Double>.Subtract(Double left, Complex<double> right)
        {
            // left - (x + iy) = (left - x) - iy, so the imaginary part is negated.
            return new Complex<double>(left - right.Re, -right.Im);
        }

        public static Complex<double> Subtract(double left, Complex<double> right)
        {
            return new Complex<double>(left - right.Re, -right.Im);
        }

        /// <summary>
        /// Computes the square root of a <c>Double</c> value, allowing negative values.
        /// </summary>
        /// <param name="a">The value whose square root to compute.</param>
        /// <returns>The square root of <paramref name="a"/>.</returns>
        public Complex<double> Sqrt(double a)
        {
            // A negative input gives a pure imaginary result: Sqrt(-9) = 3i.
            if (a < 0) return new Complex<double>(0, Math.Sqrt(-a));
            else return new Complex<double>(Math.Sqrt(a), 0);
        }

        public Complex<double> Acos(Complex<double> z)
        {
            // This routine is based on the algorithms in Hart et al. 
            if (z.Im == 0.0)
            {
                // Real arguments go to Acos(double), which also covers |x| > 1.
                return Acos(z.Re);
            }
            // Compute "a" as per Hart et al., equation 9:
            double absX = Math.Abs(z.Re);
            double absY = Math.Abs(z.Im);
            // cp and cm are the distances from (|x|, |y|) to -1 and +1; a = (cp + cm)/2 is at
            // least 1, and the real part is acos(|x|/a). The work is done with |x| and |y|, and
            // the signs are restored at the end.
            double cp = Elementary.Hypot(absX + 1, absY);
            double cm = Elementary.Hypot(absX - 1, absY);
            double a = 0.5 * (cp + cm);
            double ratio = absX / a;

            double y2 = absY * absY;

            double w;
            // Below this threshold acos(ratio) is used directly; above it the angle comes from
            // atan, with s built from sums that avoid subtracting nearly equal numbers.
            if (ratio <= 0.6417)
            {
                w = Math.Acos(ratio);
            }
            else
            {
                double s;
                if (absX <= 1)
                {
                    s = 0.5 * (a + absX) * ((y2 / (cp + absX + 1) + (cm + (1 - absX))));
                    w = Math.Atan(Math.Sqrt(s) / absX);
                }
                else
                {
                    double am1 = a + absX;
                    s = 0.5 * (am1 / (cp + absX + 1) + am1 / (cm + (absX - 1)));
                    w = Math.Atan((absY * Math.Sqrt(s)) / absX);
                }
            }
            // Compute v. We use Numerical Recipes' recommendation 
            // to use an approximation if a > 1.5:
            double v;
            // For a > 1.5, v = acosh(a) = ln(a + sqrt(a² - 1)) directly; nearer 1 it becomes log1p
            // of a small b equal to a - 1, built from sums without cancellation.
            if (a > 1.5)
            {
                v = Math.Log(a + Math.Sqrt(a * a - 1));
            }
            else
            {
                double b;
                if (absX < 1)
                {
                    b = 0.5 * (y2 / (cp + (absX + 1)) + y2 / (cm + (1 - absX)));
                }
                else
                {
                    b = 0.5 * (y2 / (cp + (absX + 1)) + (cm + (absX - 1)));
                }
                v = Elementary.Log1PlusX(b + Math.Sqrt(b * (a + 1)));
            }
            // A negative real part reflects the angle to π - w, and the imaginary part takes the
            // opposite sign of z.Im. Example z = i: cp = cm = √2, a ≈ 1.414 and ratio 0, so w =
            // π/2; b = 1/(√2 + 1) ≈ 0.414 and v = log1p(0.414 + 1) ≈ 0.881, giving π/2 - 0.881i.
            return new Complex<double>(z.Re >= 0 ? w : Math.PI - w, z.Im >= 0.0 ? -v : v);
        }

        public Complex<double> Acos(Double a)
        {
            // Inside [-1, 1] the result is real; outside, the imaginary part is acosh of the
            // magnitude: Acos(2) = 1.317i and Acos(-2) = π - 1.317i.
            if (Math.Abs(a) <= 1)
                return new Complex<double>(Math.Acos(a));
            if (a < 0)
                return new Complex<double>(Math.PI, -Elementary.Acosh(-a));
            return new Complex<double>(0, Elementary.Acosh(a));

        }

        public Complex<double> Asin(Complex<double> z)
        {
            // This routine is based on the algorithms in Hart et al. 
            if (z.Im == 0.0)
            {
                // Real arguments inside [-1, 1] use Math.Asin; outside they go to Asin(double).
                if (Math.Abs(z.Re) <= 1.0) return new Complex<double>(Math.Asin(z.Re));
                else return Asin(z.Re);
            }
            // Compute "a" as per Hart et al., equation 9:
            double absX = Math.Abs(z.Re);
            double absY = Math.Abs(z.Im);
            double cp = Elementary.Hypot(absX + 1, absY);
            double cm = Elementary.Hypot(absX - 1, absY);
            double a = 0.5 * (cp + cm);
            // Uses the same cp, cm and a as Acos; the real part is asin(|x|/a), taken through an
            // atan form above the threshold.
            double ratio = absX / a;

            double y2 = absY * absY;
            double w;
            if (ratio <= 0.6417)
            {
                w = Math.Asin(ratio);
            }
            else
            {
                double s;
                if (absX <= 1)
                {
                    s = 0.5 * (a + absX) * (y2 / (cp + absX + 1) + (cm + (1 - absX)));
                    w = Math.Atan(absX / Math.Sqrt(s));
                }
                else
                {
                    double am1 = a + absX;
                    s = 0.5 * (am1 / (cp + absX + 1) + am1 / (cm + (absX - 1)));
                    w = Math.Atan(absX / (absY * Math.Sqrt(s)));
                }
            }
            // Compute v. We use Numerical Recipes' recommendation 
            // to use an approximation if a > 1.5:
            double v;
            // v is computed exactly as in Acos: a direct acosh for a > 1.5, otherwise log1p of a
            // small b.
            if (a > 1.5)
            {
                v = Math.Log(a + Math.Sqrt(a * a - 1));
            }
            else
            {
                double b;
                if (absX < 1)
                {
                    b = 0.5 * (y2 / (cp + (absX + 1)) + y2 / (cm + (1 - absX)));
                }
                else
                {
                    b = 0.5 * (y2 / (cp + (absX + 1)) + (cm + (absX - 1)));
                }
                v = Elementary.Log1PlusX(b + Math.Sqrt(b * (a + 1)));
            }
            // The result's real part takes the sign of z.Re and its imaginary part the sign of
            // z.Im.
            return new Complex<double>(z.Re >= 0 ? w : -w, z.Im >= 0.0 ? v : -v);
        }

        public Complex<double> Asin(Double a)
        {
            if (Math.Abs(a) <= 1)
                return new Complex<double>(Math.Asin(a));
            // Asin(2) = π/2 - 1.317i and Asin(-2) = -π/2 + 1.317i.
            if (a > 0)
                return new Complex<double>(Math.PI / 2, -Elementary.Acosh(a));
            return new Complex<double>(-Math.PI / 2, Elementary.Acosh(-a));
        }

        public Complex<double> Atan(Complex<double> z)
        {
            // A zero input returns Math.Atan(z.Re) through the double-to-complex conversion.
            if (z.IsZero) return Math.Atan(z.Re);
            double a = this.Magnitude(z);
            // ratio = 2y/(1 + |z|²), and the imaginary part is v = ¼·ln((1 + ratio)/(1 - ratio)),
            // which equals ½·ln(|z + i|/|z - i|).
            double ratio = 2 * z.Im / (1 + a * a);
            double v;
            // A small ratio uses log1p on both terms to keep precision; otherwise v comes from the
            // distances to -i and +i. Example z = 2i: ratio = 0.8, lp = 3 and lm = 1, so v = ½ ln
            // 3 ≈ 0.549.
            if (Math.Abs(ratio) < 0.1)
            {
                v = 0.25 * (Elementary.Log1PlusX(ratio) - Elementary.Log1PlusX(-ratio));
            }
            else
            {
                double lp = Elementary.Hypot(z.Re, z.Im + 1);
                double lm = Elementary.Hypot(z.Re, z.Im - 1);
                v = 0.5 * Math.Log(lp / lm);
            }
            // Compute w, handling a zero real part separately:
            if (z.Re == 0.0)
            {
                // On the imaginary axis beyond ±i, the real part is ±π/2 by the sign of Im, so 2i
                // gives π/2 + 0.549i; inside that range the real part is zero.
                if (Math.Abs(z.Im) > 1.0)
                {
                    if (z.Im < 0) return new Complex<double>(-Math.PI / 2, v);
                    return new Complex<double>(Math.PI / 2, v);
                }
                else return new Complex<double>(0, v);
            }
            // In the general case the real part is ½·atan2(2x, 1 - |z|²), with (1 + a)(1 - a)
            // standing for 1 - a².
            return new Complex<double>(
                0.5 * Math.Atan2(2 * z.Re, (1 + a) * (1 - a)),
                v);
        }

        public Complex<double> Asinh(Complex<double> z)
        {
            // asinh(z) = -i·asin(i·z): (-Im, Re) is i·z, and (asin.Im, -asin.Re) multiplies the
            // result by -i.
            Complex<double> i = new Complex<double>(-z.Im, z.Re);
            Complex<double> asin = Complex<double>.Asin(i);
            return new Complex<double>(asin.Im, -asin.Re);
        }

        public Complex<double> Acosh(Complex<double> z)
        {
            // acosh(z) is ±i·acos(z); the sign is chosen so the real part is |c.Im|, which is
            // never negative.
            Complex<double> c = Complex<double>.Acos(z);
            if (c.Im > 0)
                return new Complex<double>(c.Im, -c.Re);
            return new Complex<double>(-c.Im, c.Re);
        }

        public Complex<double> Log(Complex<double> z, Complex<double> newBase)
        {
            // log_base(z) = log z / log base; since log z is fixed only up to multiples of 2πi,
            // the quotient is fixed only up to multiples of t = 2πi / log base.
            Complex<double> baseLog = this.Log(newBase);
            Complex<double> result = this.Log(z) / baseLog;

            Complex<double> two_pi_i = new Complex<double>(0, 2 * Math.PI) / baseLog;

            // n is the nearest whole number of t steps in result's projection onto t,
            // Re(result·conj t)/|t|²; subtracting n·t leaves that projection within half a step of
            // zero.
            double n = Math.Round((result.Re * two_pi_i.Re + result.Im * two_pi_i.Im)
                / two_pi_i.MagnitudeSquared);

            return result - n * two_pi_i;
        }

        public Complex<double> ComplexNaN
        {
            // Both parts are NaN.
            get { return new Complex<double>(double.NaN, double.NaN); }
        }

        public Complex<double> ComplexInfinity
        {
            // Both parts are positive infinity, unlike PositiveInfinity, which keeps a zero
            // imaginary part.
            get { return new Complex<double>(double.PositiveInfinity, double.PositiveInfinity); }
        }

        public bool IsNaN(Complex<double> value)
        {
            // True if either part is NaN.
            return Elementary.IsNaN(value.Re) || Elementary.IsNaN(value.Im);
        }

        public bool IsComplexInfinity(Complex<double> value)
        {
            // True if either part is infinite, whatever its sign.
            return Elementary.IsInfinite(value.Re) || Elementary.IsInfinite(value.Im);
        }

        public Complex<double> Tan(Complex<double> z)
        {
            // Real inputs use Math.Tan through the double-to-complex conversion.
            if (z.IsReal) return Math.Tan(z.Re);
            double a = System.Math.Cos(z.Re);
            // For |y| < 1, tan z = (sin 2x + i sinh 2y)/(2(cos²x + sinh²y)).
            if (Math.Abs(z.Im) < 1)
            {
                double cosx = a;
                double sinhy = Math.Sinh(z.Im);
                double denom = cosx * cosx + sinhy * sinhy;
                return new Complex<double>(Math.Sin(2 * z.Re) / (2 * denom),
                    Math.Sinh(2 * z.Im) / (2 * denom));
            }
            // For |y| ≥ 1, etemp = 2e^-y/(1 - e^-2y) = 1/sinh y, so the real part reduces to sin x
            // cos x/(cos²x + sinh²y) and the imaginary part to coth y·sinh²y/(sinh²y + cos²x);
            // this avoids sinh(2y), which overflows for large |y|.
            double sinx = Math.Sin(z.Re);
            double e2 = System.Math.Exp(-z.Im);
            double etemp = 2 * e2 / (1 - e2 * e2);
            double eta2 = etemp * etemp;
            double secb = 1 + a * a * eta2;
            double seco = eta2;
            double etamx = 1 / Math.Tanh(z.Im);
            return new Complex<double>(sinx * a * seco / secb, etamx / secb);
        }

        public Complex<double> Atanh(Complex<double> z)
        {
            // atanh(z) = -i·atan(i·z), using the same rotation as Asinh.
            Complex<double> i = new Complex<double>(-z.Im, z.Re);
            Complex<double> atan = Complex<double>.Atan(i);
            return new Complex<double>(atan.Im, -atan.Re);
        }

        #endregion

        #region Additional Functions (not in the IComplexOperations<Complex,double> interface)

        /// <summary>
        /// Returns the real part of conj(z1)·z2 and passes the imaginary part out, without building
        /// a Complex.
        /// </summary>
        internal static double ConjugateMultiply(Complex<double> z1, Complex<double> z2, out double im)
        {
            im = z1.Re * z2.Im - z1.Im * z2.Re;
            return z1.Re * z2.Re + z1.Im * z2.Im;
        }

        /// <summary>
        /// Same as above, with z2 given as separate real and imaginary parts.
        /// </summary>
        internal static double ConjugateMultiply(Complex<double> z1, double z2re, double z2im, out double im)
        {
            im = z1.Re * z2im - z1.Im * z2re;
            return z1.Re * z2re + z1.Im * z2im;
        }

        /// <summary>
        /// Returns the real part of z1·z2 and passes the imaginary part out through i.
        /// </summary>
        internal static double Multiply(Complex<double> z1, Complex<double> z2, out double i)
        {
            i = z1.Re * z2.Im + z1.Im * z2.Re;
            return z1.Re * z2.Re - z1.Im * z2.Im;
        }

        #endregion

        #region IIeeOperations<Complex> Members

        public Complex<double> NaN
        {
            // The same value as ComplexNaN.
            get { return new Complex<double>(Double.NaN, Double.NaN); }
        }

        public Complex<double> PositiveInfinity
        {
            // Real positive infinity with a zero imaginary part; IsPositiveInfinity matches values
            // of exactly this form.
            get { return new Complex<double>(Double.PositiveInfinity, 0); }
        }

        public Complex<double> NegativeInfinity
        {
            get { return new Complex<double>(Double.NegativeInfinity, 0); }
        }

        public bool IsFinite(Complex<double> a)
        {
            // True only when both parts are finite.
            return Elementary.IsFinite(a.Re) && Elementary.IsFinite(a.Im);
        }

        public bool IsPositiveInfinity(Complex<double> a)
        {
            // Only (∞, 0) matches: ∞ + 1i fails here even though IsComplexInfinity is true for it.
            return Double.IsPositiveInfinity(a.Re) && a.Im == 0;
        }

        public bool IsNegativeInfinity(Complex<double> a)
        {
            return Double.IsNegativeInfinity(a.Re) && a.Im == 0;
        }

        #endregion
    }
    #endregion
}
