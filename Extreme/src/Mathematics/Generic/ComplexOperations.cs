/*
 * Implements complex arithmetic and elementary functions over a generic part type T, handing each
 * real-valued step to Operations<T>. The struct holds no instance state: every field is static,
 * caching Operations<T> delegates and constants, so any instance can serve as the operations
 * object for Complex<T> behind each of the interfaces it implements. Addition, subtraction and
 * multiplication work part by part on the real and imaginary fields, while division, square root
 * and magnitude first scale by the larger part. The inverse functions reuse one another: Atan2 and
 * Atanh go through Atan, Asinh and Acosh go through Complex<T>.Asin and Complex<T>.Acos, and Log
 * with a base goes through Log.
 */
using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Provides operations on complex numbers.
    /// </summary>
    /// <typeparam name="T">Type of the real and imaginary part of the complex numbers.</typeparam>
    internal struct ComplexOperations<T> :
        IComplexIeeeOperations<Complex<T>, T>,
        IComplexElementaryFunctions<Complex<T>, T>,
        IComplexFieldOperations<Complex<T>, T>,
        IComplexRingOperations<Complex<T>, T>,
        IComplexOperations<Complex<T>, T>,
        IComplexOperations<Complex<T>>,
        IRealOperations<Complex<T>>,
        IFractionalOperations<Complex<T>>,
        IIeeeOperations<Complex<T>>,
        IFieldOperations<Complex<T>>,
        IDivisionOperations<Complex<T>, Complex<T>>,
        IRingOperations<Complex<T>>,
        IVectorSpaceOperations<Complex<T>, Complex<T>>,
        IGroupOperations<Complex<T>>,
        IComparer<Complex<T>>,
        IEqualityComparer<Complex<T>>
    {
        /// <summary>
        /// Real-part operations are taken once from Operations&lt;T&gt; and cached as delegates, so
        /// every complex method below builds its result from these and never reads T directly.
        /// </summary>
        private static readonly Func<T, T, T> realAdd = Operations<T>.Add;
        private static readonly Func<T, T, T> realSub = Operations<T>.Subtract;
        private static readonly Func<T, T, T> realMul = Operations<T>.Multiply;
        private static readonly Func<T, T, T> realDiv = Operations<T>.Divide;
        private static readonly Func<T, T> realNeg = Operations<T>.Negate;

        /// <summary>
        /// These must stay declared above I, one and zero further down. Static initializers run in
        /// textual order, and those values are built from realZero and realOne.
        /// </summary>
        private static readonly T realZero = Operations<T>.Zero;
        private static readonly T realOne = Operations<T>.One;

        #region IComplexIeeeOperations<Complex<T>,T> Members

        /// <summary>
        /// These constants come from the real type and are cast to Complex&lt;T&gt; through its
        /// explicit conversion.
        /// </summary>
        public Complex<T> Epsilon
        {
            get { return (Complex<T>)Operations<T>.Epsilon; }
        }

        public Complex<T> MinPositiveValue
        {
            get { return (Complex<T>) Operations<T>.MinPositiveValue; }
        }

        public Complex<T> Sqrt(Complex<T> a)
        {
            // A value on the real axis is handled directly. A positive real part gives a real
            // root. Zero or a negative real part gives a purely imaginary root, so -4 yields (0,
            // 2).
            if (Operations<T>.IsZero(a.imaginary))
            {
                if (Operations<T>.GreaterThan(a.real, realZero))
                    return new Complex<T>(Operations<T>.Sqrt(a.real));
                else
                {
                    T b = Operations<T>.Sqrt(realNeg(a.real));
                    return new Complex<T>(realZero, b);
                }
            }
            // The root's larger part is computed from the ratio c of the smaller to the larger
            // absolute part, which keeps c at 1 or below before squaring. For (3, 4): c = 0.75,
            // sqrt(1 + c*c) = 1.25, and aReal = sqrt(4) * sqrt((0.75 + 1.25) / 2) = 2.
            T absoluterealval = Operations<T>.Abs(a.real);
            T absoluteimagval = Operations<T>.Abs(a.imaginary);
            T aReal;
            if (Operations<T>.GreaterThanOrEqual(absoluterealval, absoluteimagval))
            {
                T c = realDiv(absoluteimagval, absoluterealval);
                aReal = realMul(Operations<T>.Sqrt(absoluterealval),
                    Operations<T>.Sqrt(
                    realDiv(
                    realAdd(realOne,
                        Operations<T>.Sqrt(
                        realAdd(realOne, realMul(c, c)))),
                    Operations<T>.FromInt32(2))
                    )
                    );
            }
            else
            {
                T c = realDiv(absoluterealval, absoluteimagval);
                aReal = realMul(Operations<T>.Sqrt(absoluteimagval),
                    Operations<T>.Sqrt(
                    realDiv(
                    realAdd(
                    c,
                    Operations<T>.Sqrt(
                    realAdd(realOne, realMul(c, c)))),
                    Operations<T>.FromInt32(2))
                    )
                    );
            }
            // The other part is the imaginary part over 2*aReal. With a non-negative real part the
            // real result is aReal, so (3, 4) gives (2, 4 / 4) = (2, 1).
            if (Operations<T>.GreaterThanOrEqual(a.real, realZero))
            {
                return new Complex<T>(aReal, realDiv(a.imaginary, realMul(Operations<T>.FromInt32(2), aReal)));
            }
            else
            {
                // With a negative real part, aReal becomes the imaginary result, taking the sign
                // of the input's imaginary part. For (-3, 4): val = 2, and the result is (4 / 4,
                // 2) = (1, 2).
                T val = (!Operations<T>.LessThan(a.imaginary, realZero) ? aReal : realNeg(aReal));
                return new Complex<T>(realDiv(a.imaginary, realMul(Operations<T>.FromInt32(2), val)), val);
            }
        }

        /// <summary>
        /// Computes e^re times (cos im, sin im), calling Exp on the real part only once.
        /// </summary>
        public Complex<T> Exp(Complex<T> a)
        {
            T expReal = Operations<T>.Exp(a.real);
            return new Complex<T>(realMul(expReal, Operations<T>.Cos(a.imaginary)),
                        realMul(expReal, Operations<T>.Sin(a.imaginary)));
        }

        /// <summary>
        /// The real part is the log of a.Magnitude and the imaginary part is a.Phase, so the branch
        /// follows whatever range Phase returns.
        /// </summary>
        public Complex<T> Log(Complex<T> a)
        {
            return new Complex<T>(Operations<T>.Log(a.Magnitude), a.Phase);
        }

        /// <summary>
        /// A real argument skips the hyperbolic terms. Otherwise sin(x+iy) = sin x cosh y + i cos x
        /// sinh y.
        /// </summary>
        public Complex<T> Sin(Complex<T> a)
        {
            if (a.IsReal)
                return new Complex<T>(Operations<T>.Sin(a.real));
            else
                return new Complex<T>(realMul(Operations<T>.Sin(a.real), Operations<T>.Cosh(a.imaginary)),
                    realMul(Operations<T>.Cos(a.real), Operations<T>.Sinh(a.imaginary)));
        }

        /// <summary>
        /// Otherwise cos(x+iy) = cos x cosh y - i sin x sinh y.
        /// </summary>
        public Complex<T> Cos(Complex<T> a)
        {
            if (a.IsReal)
                return new Complex<T>(Operations<T>.Cos(a.real));
            else
                return new Complex<T>(realMul(Operations<T>.Cos(a.real), Operations<T>.Cosh(a.imaginary)),
                    realNeg(realMul(Operations<T>.Sin(a.real), Operations<T>.Sinh(a.imaginary))));
        }

        /// <summary>
        /// Uses the real-type Atan2 convention on complex arguments. The result comes from
        /// Atan(y/x), with the quadrant fixed from the real parts of x and y.
        /// </summary>
        public Complex<T> Atan2(Complex<T> y, Complex<T> x)
        {
            T dc_PI = Operations<T>.Pi;
            // A zero x gives NaN when y is also zero. Otherwise it gives plus or minus pi/2,
            // chosen by the sign of y's real part.
            if (x.IsZero)
            {
                if (y.IsZero)
                {
                    return ComplexNaN;
                }
                else
                {
                    T val = Operations<T>.ScaleByPowerOfTwo(dc_PI, -1);
                    return
                      (Operations<T>.GreaterThanOrEqual(y.Re, realZero)
                        ? (Complex<T>)val
                        : (Complex<T>)Operations<T>.Negate(val));
                }
            }
            else
            {
                // When x's real part is negative, pi is added to the real part. If that pushes it
                // past pi, 2*pi is taken off to bring it back into range.
                Complex<T> cTmp = Atan(y / x);
                if (Operations<T>.LessThan(x.Re, Operations<T>.Zero))
                    cTmp = cTmp + dc_PI;
                if (Operations<T>.GreaterThan(cTmp.Re, dc_PI))
                    cTmp = cTmp - dc_PI - dc_PI;
                return cTmp;
            }
        }

        /// <summary>
        /// Identities: sinh(x+iy) = sinh x cos y + i cosh x sin y, and cosh(x+iy) = cosh x cos y +
        /// i sinh x sin y.
        /// </summary>
        public Complex<T> Sinh(Complex<T> a)
        {
            if (a.IsReal)
                return new Complex<T>(Operations<T>.Sinh(a.real));
            else
                return new Complex<T>(realMul(Operations<T>.Sinh(a.real), Operations<T>.Cos(a.imaginary)),
                    realMul(Operations<T>.Cosh(a.real), Operations<T>.Sin(a.imaginary)));
        }

        public Complex<T> Cosh(Complex<T> a)
        {
            if (a.IsReal)
                return new Complex<T>(Operations<T>.Cosh(a.real));
            else
                return new Complex<T>(realMul(Operations<T>.Cosh(a.real), Operations<T>.Cos(a.imaginary)),
                    realMul(Operations<T>.Sinh(a.real), Operations<T>.Sin(a.imaginary)));
        }

        /// <summary>
        /// Computed as Exp(Log(a) * b), so the result lies on the branch fixed by Log.
        /// </summary>
        public Complex<T> Pow(Complex<T> a, Complex<T> b)
        {
            return Exp(Log(a) * b);
        }
        public Complex<T> Pi
        {
            get { return (Complex<T>)Operations<T>.Pi; }
        }

        public Complex<T> FromDouble(double x)
        {
            return (Complex<T>)Operations<T>.FromDouble(x);
        }

        /// <summary>
        /// Floor, Ceiling and Round each act on the real and imaginary parts separately, with the
        /// same digits and mode for both in Round.
        /// </summary>
        public Complex<T> Floor(Complex<T> a)
        {
            return new Complex<T>(Operations<T>.Floor(a.real), Operations<T>.Floor(a.imaginary));
        }
        public Complex<T> Ceiling(Complex<T> a)
        {
            return new Complex<T>(Operations<T>.Ceiling(a.real), Operations<T>.Ceiling(a.imaginary));
        }
        public Complex<T> Round(Complex<T> a, int digits, RoundingMode roundingMode)
        {
            return new Complex<T>(Operations<T>.Round(a.real, digits, roundingMode),
                Operations<T>.Round(a.imaginary, digits, roundingMode));
        }
        #endregion

        #region IComplexFieldOperations<Complex<T>,T> Members

        /// <summary>
        /// A zero divisor gives NaN for 0/0 and Infinity otherwise, but only when the real type
        /// supports IEEE values. Otherwise it throws DivideByZeroException.
        /// </summary>
        public Complex<T> Divide(Complex<T> a, Complex<T> b)
        {
            if (b.IsZero)
            {
                if (Operations<T>.SupportsIeee)
                {
                    return a.IsZero ? Complex<T>.NaN : Complex<T>.Infinity;
                }
                else
                    throw new DivideByZeroException();
            }
            // Divides by the larger of b's parts, so no square of b's parts is ever formed. For
            // (1,2)/(3,4): tmp = 0.75, tmp2 = 4 + 3*0.75 = 6.25, real = (0.75 + 2)/6.25 = 0.44,
            // imag = (1.5 - 1)/6.25 = 0.08.
            if (Operations<T>.LessThan(Operations<T>.Abs(b.real), Operations<T>.Abs(b.imaginary)))
            {
                // Use algorithm that avoids overflow
                T tmp = realDiv(b.real, b.imaginary);
                T tmp2 = realAdd(b.imaginary, realMul(b.real, tmp));
                return new Complex<T>(realDiv(realAdd(realMul(a.real, tmp), a.imaginary), tmp2),
                    realDiv(realSub(realMul(a.imaginary, tmp), a.real), tmp2));
            }
            else
            {
                // Use algorithm that avoids overflow
                T tmp = realDiv(b.imaginary, b.real);
                T tmp2 = realAdd(b.real, realMul(b.imaginary, tmp));
                return new Complex<T>(realDiv(realAdd(a.real, realMul(a.imaginary, tmp)), tmp2),
                    realDiv(realSub(a.imaginary, realMul(a.real, tmp)), tmp2));
            }
        }

        /// <summary>
        /// The numerator is a T, so this resolves to the Divide(T, Complex&lt;T&gt;) overload,
        /// which has the same zero handling.
        /// </summary>
        public Complex<T> Reciprocal(Complex<T> a)
        {
            return Divide(Operations<T>.One, a);
        }

        #endregion

        #region IComplexRingOperations<Complex<T>,T> Members

        public Complex<T> FromInt32(int n)
        {
            return new Complex<T>(Operations<T>.FromInt32(n));
        }

        /// <summary>
        /// Only the real part is converted. The imaginary part is dropped without a check.
        /// </summary>
        public int ToInt32(Complex<T> z)
        {
            return Operations<T>.ToInt32(z.Re);
        }

        /// <summary>
        /// Builds the real factor 2^exponent and uses the scalar Multiply overload, so both parts
        /// are scaled by the same amount.
        /// </summary>
        public Complex<T> ScaleByPowerOfTwo(Complex<T> value, int exponent)
        {
            return Multiply(value, Operations<T>.ScaleByPowerOfTwo(realOne, exponent));
        }

        /// <summary>
        /// Product (a+bi)(c+di) = (ac - bd) + (ad + bc)i.
        /// </summary>
        public Complex<T> Multiply(Complex<T> a, Complex<T> b)
        {
            return new Complex<T>(
                realSub(realMul(a.real, b.real), realMul(a.imaginary, b.imaginary)),
                realAdd(realMul(a.real, b.imaginary), realMul(a.imaginary, b.real)));
        }

        #endregion

        #region IComplexOperations<Complex<T>,T> Members

        /// <summary>
        /// Shared constants returned by ImaginaryOne, One and Zero. They rely on realZero and
        /// realOne already being set.
        /// </summary>
        static readonly Complex<T> I = new Complex<T>(realZero, realOne);
        static readonly Complex<T> one = new Complex<T>(realOne, realZero);
        static readonly Complex<T> zero = new Complex<T>(realZero, realZero);

        public Complex<T> Zero
        {
            get { return zero; }
        }

        public Complex<T> One
        {
            get { return one; }
        }

        /// <summary>
        /// Complex values have no ordering that would give a least or greatest element, so both
        /// bounds throw NotSupportedException.
        /// </summary>
        public Complex<T> MinValue
        {
            get { throw new NotSupportedException(); }
        }

        public Complex<T> MaxValue
        {
            get { throw new NotSupportedException(); }
        }

        /// <summary>
        /// Returns the magnitude as a complex value with a zero imaginary part.
        /// </summary>
        public Complex<T> Abs(Complex<T> a)
        {
            return new Complex<T>(Magnitude(a), realZero);
        }

        public Complex<T> Add(Complex<T> a, Complex<T> b)
        {
            return new Complex<T>(realAdd(a.real, b.real), realAdd(a.imaginary, b.imaginary));
        }

        public Complex<T> Subtract(Complex<T> a, Complex<T> b)
        {
            return new Complex<T>(realSub(a.real, b.real), realSub(a.imaginary, b.imaginary));
        }

        public Complex<T> Negate(Complex<T> a)
        {
            return new Complex<T>(realNeg(a.real), realNeg(a.imaginary));
        }

        /// <summary>
        /// Returns 0 when the operands are equal by ==. Otherwise only the real parts are compared,
        /// so the imaginary part counts only in that equality check.
        /// </summary>
        public int Compare(Complex<T> x, Complex<T> y)
        {
            if (x == y)
                return 0;
            return Operations<T>.Compare(x.Re, y.Re);
        }

        public bool Equals(Complex<T> x, Complex<T> y)
        {
            if (!Operations<T>.EqualTo(x.real, y.real))
                return false;
            return Operations<T>.EqualTo(x.imaginary, y.imaginary);
        }

        /// <summary>
        /// The imaginary hash is shifted left by 3 before the XOR, so swapping the two parts
        /// usually changes the hash.
        /// </summary>
        public int GetHashCode(Complex<T> obj)
        {
            return obj.real.GetHashCode() ^ (obj.imaginary.GetHashCode() << 3);
        }
        #endregion
        /// <summary>
        /// Divides each part by the real scalar. This overload has no zero-divisor branch.
        /// </summary>
        public Complex<T> Divide(Complex<T> left, T right)
        {
            return new Complex<T>(realDiv(left.real, right), realDiv(left.imaginary, right));
        }

        /// <summary>
        /// Same scaled division as the complex case, with a zero imaginary numerator. For 1/(0+2i):
        /// tmp = 0, tmp2 = 2, so the result is (0, -0.5).
        /// </summary>
        public Complex<T> Divide(T left, Complex<T> right)
        {
            if (right.IsZero)
            {
                if (Operations<T>.SupportsIeee)
                {
                    return Operations<T>.IsZero(left) ? Complex<T>.NaN : Complex<T>.Infinity;
                }
                else
                    throw new DivideByZeroException();
            }
            if (Operations<T>.LessThan(Operations<T>.Abs(right.real), Operations<T>.Abs(right.imaginary)))
            {
                // Use algorithm that avoids overflow
                T tmp = realDiv(right.real, right.imaginary);
                T tmp2 = realAdd(right.imaginary, realMul(right.real, tmp));
                return new Complex<T>(realDiv(realMul(left, tmp), tmp2),
                    realDiv(realNeg(left), tmp2));
            }
            else
            {
                // Use algorithm that avoids overflow
                T tmp = realDiv(right.imaginary, right.real);
                T tmp2 = realAdd(right.real, realMul(right.imaginary, tmp));
                return new Complex<T>(realDiv(left, tmp2),
                    realDiv(realNeg(realMul(left, tmp)), tmp2));
            }
        }

        /// <summary>
        /// Computes conj(left) * right. For left (1,2) and right (3,4): real = 3 + 8 = 11, imag = 4
        /// - 6 = -2.
        /// </summary>
        public Complex<T> ConjugateMultiply(Complex<T> left, Complex<T> right)
        {
            return new Complex<T>(
              realAdd(realMul(left.real, right.real), realMul(left.imaginary, right.imaginary)),
              realSub(realMul(left.real, right.imaginary), realMul(left.imaginary, right.real)));
        }

        public Complex<T> Multiply(Complex<T> left, T right)
        {
            return new Complex<T>(realMul(left.real, right), realMul(left.imaginary, right));
        }

        #region IComplexOperations<Complex<T>> Members


        public Complex<T> Conjugate(Complex<T> operand)
        {
            return new Complex<T>(operand.real, realNeg(operand.imaginary));
        }
        /// <summary>
        /// Rectangular form modulus*(cos phase, sin phase). A negative modulus is not rejected.
        /// </summary>
        public Complex<T> FromPolar(T modulus, T phase)
        {
            return new Complex<T>(realMul(modulus, Operations<T>.Cos(phase)), realMul(modulus, Operations<T>.Sin(phase)));
        }


        /// <summary>
        /// The larger absolute part is factored out before squaring. For (3,4): q = 0.75, giving 4
        /// * sqrt(1.5625) = 5. When both parts are zero, the early return avoids 0/0.
        /// </summary>
        public T Magnitude(Complex<T> operand)
        {
            T x = Operations<T>.Abs(operand.real), y = Operations<T>.Abs(operand.imaginary), q;
            if (Operations<T>.GreaterThan(x, y))
            {
                q = realDiv(y, x);
                return realMul(x, Operations<T>.Sqrt(realAdd(realOne, realMul(q, q))));
            }
            else
            {
                if (Operations<T>.IsZero(y))
                    return realZero;
                q = realDiv(x, y);
                return realMul(y, Operations<T>.Sqrt(realAdd(realOne, realMul(q, q))));
            }
        }
        /// <summary>
        /// The imaginary part goes first, matching the (y, x) argument order of Atan2.
        /// </summary>
        public T Phase(Complex<T> operand)
        {
            return Operations<T>.Atan2(operand.imaginary, operand.real);
        }

        /// <summary>
        /// The sum of the absolute parts, used where a cheaper norm than Magnitude is enough.
        /// </summary>
        public T OneNorm(Complex<T> operand)
        {
            return realAdd(Operations<T>.Abs(operand.real), Operations<T>.Abs(operand.imaginary));
        }

        public Complex<T> ImaginaryOne
        {
            get { return I; }
        }

        #endregion

        /// <summary>
        /// Adding or subtracting a real scalar changes only the real part. Subtracting a complex
        /// value from a scalar also negates its imaginary part.
        /// </summary>
        public Complex<T> Add(Complex<T> left, T right)
        {
            return new Complex<T>(realAdd(left.real, right), left.imaginary);
        }

        public Complex<T> Subtract(Complex<T> left, T right)
        {
            return new Complex<T>(realSub(left.real, right), left.imaginary);
        }

        public Complex<T> Subtract(T left, Complex<T> right)
        {
            return new Complex<T>(realSub(left, right.real), realNeg(right.imaginary));
        }

        /// <summary>
        /// Through an IComparer reference, the call goes to the public Compare above.
        /// </summary>
        int IComparer<Complex<T>>.Compare(Complex<T> x, Complex<T> y)
        {
            return Compare(x, y);
        }

        /// <summary>
        /// Through an IEqualityComparer reference, these explicit members are used rather than the
        /// public Equals and GetHashCode. They defer to Complex&lt;T&gt;'s own Equals and
        /// GetHashCode.
        /// </summary>
        bool IEqualityComparer<Complex<T>>.Equals(Complex<T> x, Complex<T> y)
        {
            return x.Equals(y);
        }

        int IEqualityComparer<Complex<T>>.GetHashCode(Complex<T> obj)
        {
            return obj.GetHashCode();
        }

        #region IRealOperations<Complex<T>> Members


        /// <summary>
        /// A negative real argument gives a purely imaginary root. For -9 the result is (0, 3).
        /// </summary>
        public Complex<T> Sqrt(T a)
        {
            if (Operations<T>.LessThan(a, realZero))
                return new Complex<T>(realZero, Operations<T>.Sqrt(realNeg(a)));
            else
                return new Complex<T>(Operations<T>.Sqrt(a), realZero);
        }

        public Complex<T> Acos(Complex<T> z)
        {
            // A real argument goes to Acos(T), which handles values beyond [-1, 1].
            if (Operations<T>.IsZero(z.imaginary))
            {
                return Acos(z.real);
            }
            // The work is done on |x| and |y|, with signs restored at the end. r and s come from
            // Hypot with |x|+1 and |x|-1 against y. Their mean a, and A = x/a, feed both parts.
            T x = Operations<T>.Abs(z.real), y = Operations<T>.Abs(z.imaginary);
            T r = Operations<T>.Hypot(realAdd(x, realOne), y);
            T s = Operations<T>.Hypot(realSub(x, realOne), y);
            T a = realDiv(realAdd(r, s), Operations<T>.FromInt32(2));

            T A = realDiv(x, a);
            T B = realMul(y, y);

            T t1, w;
            // For A up to 0.6417, Acos(A) is used directly. Above that, the real part comes from
            // an Atan expression, avoiding Acos of values near 1.
            if (Operations<T>.LessThanOrEqual(A, Operations<T>.FromDouble(0.6417)))
                t1 = Operations<T>.Acos(A);
            else
            {
                T q = realAdd(a, x),
                    t = realAdd(r, realAdd(x, realOne));

                // The Atan argument is built two ways, depending on whether |x| is at most 1. Each
                // way forms its terms from sums rather than the differences s - (1 - x) or s - (x
                // - 1).
                if (Operations<T>.LessThanOrEqual(x, realOne))
                {
                    T t2 = Operations<T>.ScaleByPowerOfTwo(realMul(q,
                        realAdd(realDiv(B, t), realAdd(s, realSub(realOne, x)))), -1);
                    t1 = Operations<T>.Atan(realDiv(Operations<T>.Sqrt(t2), x));
                }
                else
                {
                    T t2 = Operations<T>.ScaleByPowerOfTwo(realAdd(realDiv(q, t), realDiv(q,
                        realAdd(s, realSub(x, realOne)))), -1);

                    t1 = Operations<T>.Atan(realDiv(
                        realMul(y, Operations<T>.Sqrt(t2)), x));
                }
            }

            // For a above 1.5 the imaginary part is Log(a + sqrt(a*a - 1)). Below that, a - 1 is
            // assembled from t3 and s without subtraction, then passed to Log1PlusX.
            if (Operations<T>.GreaterThan(a, Operations<T>.FromDouble(1.5)))
                w = Operations<T>.Log(realAdd(a, Operations<T>.Sqrt(realSub(
                    realMul(a, a), realOne))));
            else
            {
                T t3 = realDiv(B, realAdd(r, realAdd(x, realOne)));

                T t4;
                if (Operations<T>.LessThan(x, realOne))
                    t4 = Operations<T>.ScaleByPowerOfTwo(
                      realAdd(t3, realDiv(B, realAdd(s, realSub(realOne, x)))), -1);
                else
                    t4 = Operations<T>.ScaleByPowerOfTwo(
                      realAdd(t3, realAdd(s, realSub(x, realOne))), -1);

                w = Operations<T>.Log1PlusX(realAdd(t4, Operations<T>.Sqrt(
                    realMul(t4, realAdd(a, realOne)))));
            }

            // Restores signs. A negative real part maps t1 to pi - t1, and the imaginary part is
            // -w when z's imaginary part is zero or positive.
            return new Complex<T>(Operations<T>.GreaterThanOrEqual(z.real, realZero) ? t1 : realSub(Operations<T>.Pi, t1),
                Operations<T>.GreaterThanOrEqual(z.imaginary, realZero) ? realNeg(w) : w);
        }


        /// <summary>
        /// For |a| &lt;= 1 the result is real. Beyond that: a &gt; 1 gives (0, Acosh(a)), so 2
        /// gives (0, Acosh 2), and a &lt; -1 gives (pi, -Acosh(-a)).
        /// </summary>
        public Complex<T> Acos(T a)
        {
            if (Operations<T>.LessThanOrEqual(Operations<T>.Abs(a), realOne))
                return new Complex<T>(Operations<T>.Acos(a));
            else if (Operations<T>.LessThan(a, realZero))
                return new Complex<T>(Operations<T>.Pi, realNeg(Operations<T>.Acosh(realNeg(a))));
            else
                return new Complex<T>(realZero, Operations<T>.Acosh(a));
        }

        public Complex<T> Asin(Complex<T> z)
        {
            // A real argument inside [-1, 1] gives a real result. Outside it, the call goes to
            // Asin(T).
            if (Operations<T>.IsZero(z.imaginary))
            {
                if (Operations<T>.LessThanOrEqual(Operations<T>.Abs(z.real), realOne))
                    return new Complex<T>(Operations<T>.Asin(z.real));
                else
                    return Asin(z.real);
            }
            // Same r, s, a and A as in Acos. Here A <= 0.6417 uses Asin(A), and larger A uses an
            // Atan form.
            T x = Operations<T>.Abs(z.real), y = Operations<T>.Abs(z.imaginary);
            T r = Operations<T>.Hypot(realAdd(x, realOne), y);
            T s = Operations<T>.Hypot(realSub(x, realOne), y);
            T a = Operations<T>.ScaleByPowerOfTwo(realAdd(r, s), -1);

            T A = realDiv(x, a),
              B = realMul(y, y);

            T t1;
            if (Operations<T>.LessThanOrEqual(A, Operations<T>.FromDouble(0.6417)))
                t1 = Operations<T>.Asin(A);
            else
            {
                T q = realAdd(a, x),
                    t = realAdd(realAdd(r, x), realOne);
                T t2, t3;

                if (Operations<T>.LessThanOrEqual(x, realOne))
                {
                    t2 = realMul(Operations<T>.ScaleByPowerOfTwo(q, -1), realAdd(realDiv(B, t), realAdd(s, realSub(realOne, x))));
                    t1 = Operations<T>.Atan(realDiv(x, Operations<T>.Sqrt(t2)));
                }
                else
                {
                    t3 = Operations<T>.ScaleByPowerOfTwo(
                        realAdd(realDiv(q, t), realDiv(q, realAdd(s, realSub(x, realOne)))), -1);

                    t1 = Operations<T>.Atan(realDiv(x, realMul(y, Operations<T>.Sqrt(t3))));
                }
            }

            T w;
            // The imaginary part w is computed exactly as in Acos, from a above 1.5 or from the
            // Log1PlusX form.
            if (Operations<T>.GreaterThan(a, Operations<T>.FromDouble(1.5)))
                w = Operations<T>.Log(realAdd(a, Operations<T>.Sqrt(realSub(realMul(a, a), realOne))));
            else
            {
                T t4 = realDiv(B, realAdd(r, realAdd(x, realOne)));
                T t5;
                if (Operations<T>.LessThan(x, realOne))
                    t5 = Operations<T>.ScaleByPowerOfTwo(
                        realAdd(t4, realDiv(B, realAdd(s, realSub(realOne, x)))), -1);
                else
                    t5 = Operations<T>.ScaleByPowerOfTwo(
                        realAdd(t4, realAdd(s, realSub(x, realOne))), -1);

                w = Operations<T>.Log1PlusX(
                    realAdd(t5, Operations<T>.Sqrt(realMul(t5, realAdd(a, realOne)))));
            }

            // Both parts take the sign of the matching part of z, since only |x| and |y| were used
            // above.
            return new Complex<T>(
                Operations<T>.GreaterThanOrEqual(z.real, realZero) ? t1 : realNeg(t1),
                Operations<T>.GreaterThanOrEqual(z.imaginary, realZero) ? w : realNeg(w));
        }

        /// <summary>
        /// Outside [-1, 1] the real part is plus or minus pi/2. The imaginary part is -Acosh(a) for
        /// a &gt; 1, and Acosh(-a) for a &lt; -1.
        /// </summary>
        public Complex<T> Asin(T a)
        {
            if (Operations<T>.LessThanOrEqual(Operations<T>.Abs(a), realOne))
                return (Complex<T>)Operations<T>.Asin(a);
            else if (Operations<T>.GreaterThan(a, realZero))
                return new Complex<T>(Operations<T>.ScaleByPowerOfTwo(Operations<T>.Pi, -1), realNeg(Operations<T>.Acosh(a)));
            else
                return new Complex<T>(realNeg(Operations<T>.ScaleByPowerOfTwo(Operations<T>.Pi, -1)), Operations<T>.Acosh(realNeg(a)));
        }

        public Complex<T> Atan(Complex<T> z)
        {
            // Zero goes to the real Atan of the real part.
            if (z.IsZero)
                return (Complex<T>)Operations<T>.Atan(z.real);
            T r = Magnitude(z);
            // rp = 2*Im / (1 + |z|^2). When |rp| is below 0.1, the imaginary part eta is
            // (Log1PlusX(rp) - Log1PlusX(-rp)) / 4.
            T rp = Operations<T>.ScaleByPowerOfTwo(realDiv(z.imaginary, realAdd(realOne, realMul(r, r))), 1);

            T eta;
            if (Operations<T>.LessThan(Operations<T>.Abs(rp), Operations<T>.FromDouble(0.1)))
                eta = Operations<T>.ScaleByPowerOfTwo(realSub(Operations<T>.Log1PlusX(rp), Operations<T>.Log1PlusX(realNeg(rp))), -2);
            else
            {
                // Otherwise eta is half the log of the ratio of distances from z to -i and to +i,
                // each computed with Hypot.
                T tm1 = Operations<T>.Hypot(z.real, realAdd(z.imaginary, realOne));
                T tm2 = Operations<T>.Hypot(z.real, realSub(z.imaginary, realOne));
                eta = Operations<T>.ScaleByPowerOfTwo(Operations<T>.Log(realDiv(tm1, tm2)), -1);
            }

            // On the imaginary axis the real part is 0 while |Im| <= 1. Beyond that it is -pi/2 or
            // pi/2, following the sign of Im. Off the axis it is half of Atan2(2*re, (1 + r)(1 -
            // r)).
            if (Operations<T>.IsZero(z.real))
            {
                if (Operations<T>.GreaterThan(Operations<T>.Abs(z.imaginary), realOne))
                    return new Complex<T>(Operations<T>.LessThan(z.imaginary, realZero)
                      ? realDiv(Operations<T>.Pi, Operations<T>.FromInt32(-2))
                      : realDiv(Operations<T>.Pi, Operations<T>.FromInt32(2)), eta);
                else
                    return new Complex<T>(realZero, eta);
            }
            else
                return new Complex<T>(
                  Operations<T>.ScaleByPowerOfTwo(
                    Operations<T>.Atan2(Operations<T>.ScaleByPowerOfTwo(z.real, 1),
                    realMul(realAdd(realOne, r), realSub(realOne, r))), -1), eta);
        }

        /// <summary>
        /// Rotates z to i*z = (-im, re), takes Complex&lt;T&gt;.Asin, and rotates back by -i, so
        /// asinh(z) = -i asin(iz).
        /// </summary>
        public Complex<T> Asinh(Complex<T> z)
        {
            Complex<T> w = Complex<T>.Asin(new Complex<T>(realNeg(z.imaginary), z.real));
            return new Complex<T>(w.imaginary, realNeg(w.real));
        }

        /// <summary>
        /// Of the two rotations of Complex&lt;T&gt;.Acos(z), the one chosen always has a
        /// non-negative real part.
        /// </summary>
        public Complex<T> Acosh(Complex<T> z)
        {
            Complex<T> w = Complex<T>.Acos(z);
            return Operations<T>.GreaterThan(w.imaginary, realZero) ? new Complex<T>(w.imaginary, realNeg(w.real))
              : new Complex<T>(realNeg(w.imaginary), w.real);
        }

        /// <summary>
        /// Log(z)/Log(base) is defined only up to multiples of th = 2*pi*i / Log(base). spinum
        /// rounds the projection of result onto th, divided by th.MagnitudeSquared, to the nearest
        /// integer, and that many th are subtracted.
        /// </summary>
        public Complex<T> Log(Complex<T> z, Complex<T> newBase)
        {
            Complex<T> lnb = Log(newBase);
            Complex<T> result = Log(z) / lnb;
            Complex<T> th = new Complex<T>(realZero, realMul(Operations<T>.FromInt32(2), Operations<T>.Pi)) / lnb;
            T spinum = Operations<T>.Round(realDiv(realAdd(realMul(result.real, th.real), realMul(result.imaginary, th.imaginary)), th.MagnitudeSquared), 0, RoundingMode.TowardsNearest);
            return result - spinum * th;
        }
        #endregion

        #region IComplexIeeeOperations<Complex<T>,T> Members

        /// <summary>
        /// ComplexNaN has both parts NaN, and ComplexInfinity has both parts positive infinity.
        /// </summary>
        public Complex<T> ComplexNaN
        {
            get { return new Complex<T>(Operations<T>.NaN, Operations<T>.NaN); }
        }
        public Complex<T> ComplexInfinity
        {
            get { return new Complex<T>(Operations<T>.PositiveInfinity, Operations<T>.PositiveInfinity); }
        }

        public bool IsNaN(Complex<T> value)
        {
            return Operations<T>.IsNaN(value.real) || Operations<T>.IsNaN(value.imaginary);
        }
        /// <summary>
        /// True when either part is positive or negative infinity, compared through object.Equals
        /// on the boxed values.
        /// </summary>
        public bool IsComplexInfinity(Complex<T> value)
        {
            return
                object.Equals(value.real, Operations<T>.PositiveInfinity) ||
                object.Equals(value.imaginary, Operations<T>.PositiveInfinity) ||
                object.Equals(value.real, Operations<T>.NegativeInfinity) ||
                object.Equals(value.imaginary, Operations<T>.NegativeInfinity);
        }
        /// <summary>
        /// A real argument gives sin/cos. Otherwise the formula depends on whether |Im| is below 1.
        /// </summary>
        public Complex<T> Tan(Complex<T> z)
        {
            T cos = Operations<T>.Cos(z.real);
            if (z.IsReal)
            {
                T sin = Operations<T>.Sin(z.real);
                return new Complex<T>(realDiv(sin, cos));
            }
            else if (Operations<T>.LessThan(Operations<T>.Abs(z.imaginary),
              Operations<T>.One))
            {
                // Uses tan(x+iy) = (sin 2x + i sinh 2y) / (2(cos^2 x + sinh^2 y)), where c is that
                // denominator without the 2.
                T a = cos, b = Operations<T>.Sinh(z.imaginary),
                    c = realAdd(realMul(a, a), realMul(b, b));
                return new Complex<T>(
                  realDiv(
                    Operations<T>.Sin(realMul(Operations<T>.FromInt32(2), z.real)),
                    realMul(Operations<T>.FromInt32(2), c)),
                  realDiv(
                    Operations<T>.Sinh(realMul(Operations<T>.FromInt32(2), z.imaginary)),
                    realMul(Operations<T>.FromInt32(2), c)));
            }
            else
            {
                // u = 2t/(1 - t^2) with t = e^-y, which is 1/sinh y. Multiplying through by v =
                // u^2 gives real = sin cos v / w and imag = coth y / w, with w = 1 + cos^2 v.
                T sin = Operations<T>.Sin(z.real);
                T t = Operations<T>.Exp(realNeg(z.imaginary));
                T u = realDiv(realMul(Operations<T>.FromInt32(2), t),
                  realSub(realOne, realMul(t, t)));
                T v = realMul(u, u);
                T a = cos, w = realAdd(realOne, realMul(realMul(a, a), v)), x = v,
                    y = realDiv(Operations<T>.Cosh(z.imaginary),
                      Operations<T>.Sinh(z.imaginary));

                return new Complex<T>(realMul(realMul(sin, cos), realDiv
                  (x, w)), realDiv(y, w));
            }
        }
        /// <summary>
        /// Rotates to i*z, applies Atan, and rotates back by -i, so atanh(z) = -i atan(iz).
        /// </summary>
        public Complex<T> Atanh(Complex<T> z)
        {
            Complex<T> w = Atan(new Complex<T>(realNeg(z.imaginary), z.real));
            return new Complex<T>(w.imaginary, realNeg(w.real));
        }

        public Complex<T> NaN
        {
            get { return ComplexNaN; }
        }

        /// <summary>
        /// PositiveInfinity and NegativeInfinity lie on the real axis with a zero imaginary part,
        /// unlike ComplexInfinity.
        /// </summary>
        public Complex<T> PositiveInfinity
        {
            get { return new Complex<T>(Operations<T>.PositiveInfinity, realZero); }
        }

        public Complex<T> NegativeInfinity
        {
            get { return new Complex<T>(Operations<T>.NegativeInfinity, realZero); }
        }

        /// <summary>
        /// Finite only when both parts are finite.
        /// </summary>
        public bool IsFinite(Complex<T> a)
        {
            return Operations<T>.IsFinite(a.Re) && Operations<T>.IsFinite(a.Im);
        }

        /// <summary>
        /// Requires a zero imaginary part, so ComplexInfinity is not counted as positive infinity.
        /// </summary>
        public bool IsPositiveInfinity(Complex<T> a)
        {
            return Operations<T>.IsPositiveInfinity(a.Re) && Operations<T>.IsZero(a.Im);
        }

        public bool IsNegativeInfinity(Complex<T> a)
        {
            return Operations<T>.IsNegativeInfinity(a.Re) && Operations<T>.IsZero(a.Im);
        }

        #endregion
    }
}
