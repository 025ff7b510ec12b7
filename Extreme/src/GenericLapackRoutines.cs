using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using System;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A> {
        private static readonly Func<char, A> abc;
        private static Func<Complex<A>, A> abd;
        private static Func<Complex<A>, A> abe;
        private static Func<Complex<A>, A> abf;
        private static Func<Complex<A>, A> abg;
        private static Func<Complex<A>, A> abh;
        private static Func<Complex<A>, A> abi;
        private static Func<Complex<A>, A> abj;
        private static Func<Complex<A>, A> abk;
        private static Func<Complex<A>, A> abl;
        private static Func<Complex<A>, A> abm;
        private static Func<Complex<A>, A> abn;
        private static Func<Complex<A>, A> abo;
        private static Func<Complex<A>, A> abp;
        private static Func<Complex<A>, A> abq;
        private static Func<Complex<A>, A> abr;
        private static Func<Complex<A>, A> abs;
        private static Func<Complex<A>, A> abt;
        private static Func<Complex<A>, A> abu;
        private static Func<Complex<A>, A> abv;
        private static Func<Complex<A>, A> abw;
        private static Func<Complex<A>, A> abx;
        private static Func<Complex<A>, A> aby;
        private static Func<Complex<A>, A> abz;
        private static Func<Complex<A>, A> aca;
        private static Func<Complex<A>, A> acb;
        private static Func<Complex<A>, A> acc;

        static GenericLapackRoutines() { GenericLapackRoutines<A>.abc = GenericLapackRoutines<A>.O(); }

        /// <summary>
        /// Multiplies values by 1/divisor without forming 1/divisor directly, which could overflow
        /// or underflow. Each pass applies a factor that is safe to apply. Nothing is done when
        /// count &lt;= 0.
        /// </summary>
        public static void O(int count, A divisor, ArraySlice<Complex<A>> values) {
            if (count <= 0) {
                return;
            }
            bool done = false;
            A smallNumber = Operations<A>.Zero;
            A bigNumber = Operations<A>.Zero;
            A denominator = Operations<A>.Zero;
            A numerator = Operations<A>.Zero;
            A scaledDenominator = Operations<A>.Zero;
            A scaledNumerator = Operations<A>.Zero;
            A multiplier = Operations<A>.Zero;
            smallNumber = GenericLapackRoutines<A>.DLAMCH('S');
            bigNumber = Operations<A>.Divide.Invoke(Operations<A>.One, smallNumber);
            // Z may adjust both limits together, so bigNumber is not necessarily exactly
            // 1/smallNumber afterwards.
            GenericLapackRoutines<A>.Ignore(ref smallNumber, ref bigNumber);
            denominator = divisor;
            numerator = Operations<A>.One;
            do {
                scaledDenominator = Operations<A>.Multiply.Invoke(denominator, smallNumber);
                scaledNumerator = Operations<A>.Divide.Invoke(numerator, bigNumber);
                // When divisor * smallNumber still exceeds the remaining numerator, the pass
                // scales by smallNumber only and shrinks the denominator; the numerator != 0 check
                // stops this from repeating forever.
                if (Operations<A>.GreaterThan.Invoke(Operations<A>.Abs(scaledDenominator), Operations<A>.Abs(numerator)) &&
                    (Operations<A>.NotEqualTo.Invoke(numerator, Operations<A>.Zero))) {
                    multiplier = smallNumber;
                    done = false;
                    denominator = scaledDenominator;
                } else if (Operations<A>.GreaterThan.Invoke(Operations<A>.Abs(scaledNumerator), Operations<A>.Abs(denominator))) {
                    multiplier = bigNumber;
                    done = false;
                    numerator = scaledNumerator;
                } else {
                    // The final factor is numerator/denominator, which is now representable, so
                    // the loop ends after this pass.
                    multiplier = Operations<A>.Divide.Invoke(numerator, denominator);
                    done = true;
                }
                CoreImplementations<A>.Blas.MultiplyInPlace(count, multiplier, values);
            }
            while (!done);
        }

        /// <summary>
        /// Reverse-communication 1-norm estimator: each return with request 1 or 2 asks the caller
        /// to overwrite work with a matrix product (request 1 and request 2 being two different
        /// products) and call again. request 0 on entry starts over; request 0 on return means
        /// estimate is final. saved holds the state, the 1-based index and an iteration count
        /// between calls.
        /// </summary>
        public static void O(int count, Array1D<Complex<A>> result, Array1D<Complex<A>> work, ref A estimate, ref Int32 request, Array1D<Int32> saved) {
            var index = 0;
            var lastIndex = 0;
            A magnitude = Operations<A>.Zero;
            A sign = Operations<A>.Zero;
            A oldEstimate = Operations<A>.Zero;
            A safeMinimum = Operations<A>.Zero;
            A candidate = Operations<A>.Zero;
            safeMinimum = GenericLapackRoutines<A>.DLAMCH('S');
            // First call: work becomes the uniform vector with every entry 1/count, so for count 4
            // each entry is 0.25.
            if (request == 0) {
                ArrayKernels.O<Complex<A>>(count, new Complex<A>(Operations<A>.Divide.Invoke(Operations<A>.One, Operations<A>.FromInt32.Invoke(count))), work);
                request = 1;
                saved[0] = 1;
                return;
            }
            bool setUnitVector = false;
            switch (saved[0]) {
                case 2:
                    // saved[1] is a 1-based index returned by dny, so it is decremented before
                    // indexing work. saved[2] counts the unit-vector passes.
                    saved[1] = GenericLapackRoutines<A>.dny(count, (ArraySlice<Complex<A>>)work);
                    saved[2] = 2;
                    setUnitVector = true;
                    break;
                case 3:
                    CoreImplementations<A>.Blas.Copy(count, (ArraySlice<Complex<A>>)work, (ArraySlice<Complex<A>>)result);
                    oldEstimate = estimate;
                    estimate = GenericLapackRoutines<A>.dnz(count, (ArraySlice<Complex<A>>)result);
                    // If the new estimate did not grow, the iteration has converged and the
                    // alternating test vector is used next instead.
                    if (Operations<A>.LessThanOrEqual.Invoke(estimate, oldEstimate)) {
                        break;
                    }
                    index = 0;
                    while (index < count) {
                        magnitude = Complex<A>.Abs(work[index]);
                        // Entries whose magnitude is at or below the safe minimum become 1 rather
                        // than being divided, which avoids a division by a tiny or zero value.
                        if (Operations<A>.GreaterThan.Invoke(magnitude, safeMinimum)) {
                            work[index] = new Complex<A>(Operations<A>.Divide.Invoke(work[index].Re, magnitude), Operations<A>.Divide.Invoke(work[index].Im, magnitude));
                        } else {
                            work[index] = Complex<A>.One;
                        }
                        ++index;
                    }
                    request = 2;
                    saved[0] = 4;
                    return;
                case 4:
                    lastIndex = saved[1] - 1;
                    saved[1] = GenericLapackRoutines<A>.dny(count, (ArraySlice<Complex<A>>)work);
                    // Another unit-vector pass happens only while the entry magnitude keeps
                    // changing, and saved[2] below 5 caps the extra passes at three.
                    if (Operations<A>.NotEqualTo.Invoke(Complex<A>.Abs(work[lastIndex]), Complex<A>.Abs(work[saved[1] - 1])) && (saved[2] < 5)) {
                        ++saved[2];
                        setUnitVector = true;
                    }
                    break;
                case 5:
                    // The candidate is 2 * norm(work) / (3 * count), and it replaces the estimate
                    // only if it is larger. For count 3 this is norm(work) * 2/9.
                    candidate = Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), Operations<A>.Divide.Invoke(GenericLapackRoutines<A>.dnz(count, (ArraySlice<Complex<A>>)work), Operations<A>.FromInt32.Invoke(3 * count)));
                    if (Operations<A>.GreaterThan.Invoke(candidate, estimate)) {
                        CoreImplementations<A>.Blas.Copy(count, (ArraySlice<Complex<A>>)work, (ArraySlice<Complex<A>>)result);
                        estimate = candidate;
                    }
                    request = 0;
                    return;
                default:
                    // A single element is handled exactly: the estimate is just the magnitude of
                    // the one product entry.
                    if (count == 1) {
                        result[0] = work[0];
                        estimate = Complex<A>.Abs(result[0]);
                        request = 0;
                        return;
                    }
                    estimate = GenericLapackRoutines<A>.dnz(count, (ArraySlice<Complex<A>>)work);
                    index = 0;
                    while (index < count) {
                        magnitude = Complex<A>.Abs(work[index]);
                        if (Operations<A>.GreaterThan.Invoke(magnitude, safeMinimum)) {
                            work[index] = new Complex<A>(Operations<A>.Divide.Invoke(work[index].Re, magnitude), Operations<A>.Divide.Invoke(work[index].Im, magnitude));
                        } else {
                            work[index] = Complex<A>.One;
                        }
                        ++index;
                    }
                    request = 2;
                    saved[0] = 2;
                    return;
            }
            if (setUnitVector) {
                ArrayKernels.O<Complex<A>>(count, Complex<A>.Zero, work);
                work[saved[1] - 1] = Complex<A>.One;
                request = 1;
                saved[0] = 3;
                return;
            }
            sign = Operations<A>.One;
            index = 0;
            while (index < count) {
                // Alternating test vector with entries sign * (1 + i/(count-1)). For count 3 this
                // gives 1, -1.5, 2. count 1 never reaches this point, so count-1 is not zero here.
                work[index] = new Complex<A>(Operations<A>.Multiply.Invoke(sign, Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Divide.Invoke(Operations<A>.FromInt32.Invoke(index), Operations<A>.FromInt32.Invoke(count - 1)))));
                sign = Operations<A>.Negate.Invoke(sign);
                ++index;
            }
            request = 1;
            saved[0] = 5;
        }

        /// <summary>
        /// Complex division delegated to DLADIV on the real and imaginary parts; the scaling that avoids
        /// intermediate overflow is in DLADIV.
        /// </summary>
        public static Complex<A> O(Complex<A> dividend, Complex<A> divisor) {
            var result = Complex<A>.Zero;
            A imaginary = Operations<A>.Zero;
            A real = Operations<A>.Zero;
            GenericLapackRoutines<A>.DLADIV(dividend.Re, dividend.Im, divisor.Re, divisor.Im, out real, out imaginary);
            result = new Complex<A>(real, imaginary);
            return result;
        }
    }
}
