using System;
using System.Collections.Generic;
using Extreme.Mathematics.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Provides operations on BigFloat.
    /// </summary>
    internal struct BigFloatOperations : IIeeeOperations<BigFloat>, IRealOperations<BigFloat>, IFractionalOperations<BigFloat>,
        IFieldOperations<BigFloat>, IDivisionOperations<BigFloat, BigFloat>, IRingOperations<BigFloat>,
        IVectorSpaceOperations<BigFloat, BigFloat>, IGroupOperations<BigFloat>, IComparer<BigFloat>, IEqualityComparer<BigFloat>
    {
        #region IIeeeOperations<BigFloat> Members

        /// <summary>
        /// Gets a BigFloat value that represents "not a number".
        /// </summary>
        /// <value><see cref="BigFloat.NaN"/></value>
        public BigFloat NaN
        {
            // Each member of this adapter forwards to the matching static member of BigFloat, so
            // generic numeric code gets the same results it would get by calling BigFloat
            // directly.
            get { return BigFloat.NaN; }
        }

        /// <summary>
        /// Gets a BigFloat value that represents a positive infinity.
        /// </summary>
        /// <value><see cref="BigFloat.PositiveInfinity"/></value>
        public BigFloat PositiveInfinity
        {
            get { return BigFloat.PositiveInfinity; }
        }

        /// <summary>
        /// Gets a BigFloat value that represents a negative infinity.
        /// </summary>
        /// <value><see cref="BigFloat.NegativeInfinity"/></value>
        public BigFloat NegativeInfinity
        {
            get { return BigFloat.NegativeInfinity; }
        }

        /// <summary>
        /// Determines whether the specified value is NaN (not a number).
        /// </summary>
        /// <param name="value">The <strong>BigFloat</strong> value to check.</param>
        /// <returns><strong>true</strong> if the value represents "not a number",
        /// <strong>false</strong> otherwise.</returns>
        public bool IsNaN(BigFloat value)
        {
            return BigFloat.IsNaN(value);
        }

        /// <summary>
        /// Determines whether the specified value is a finite number (i.e. neither
        /// positive not negative infinity, nor NaN).
        /// </summary>
        /// <param name="a">The <strong>BigFloat</strong> to check.</param>
        /// <returns><strong>true</strong> if the value is finite, <strong>false</strong>
        /// otherwise.</returns>
        public bool IsFinite(BigFloat a)
        {
            // A value is finite only when it is neither infinite nor NaN; both checks are needed
            // because NaN is not an infinity.
            return (!BigFloat.IsInfinity(a) && !BigFloat.IsNaN(a));
        }

        /// <summary>
        /// Determines whether the specified value represents a positive infinity.
        /// </summary>
        /// <param name="a">The <strong>BigFloat</strong> to check.</param>
        /// <returns><strong>true</strong> if positive infinity, <strong>false</strong> otherwise.</returns>
        public bool IsPositiveInfinity(BigFloat a)
        {
            return BigFloat.IsPositiveInfinity(a);
        }

        /// <summary>
        /// Determines whether the specified value represents a negative infinity.
        /// </summary>
        /// <param name="a">The <strong>BigFloat</strong> to check.</param>
        /// <returns><strong>true</strong> if negative infinity, <strong>false</strong> otherwise.</returns>
        public bool IsNegativeInfinity(BigFloat a)
        {
            return BigFloat.IsNegativeInfinity(a);
        }

        /// <summary>
        /// Gets the relative precision of BigFloat values at the default accuracy goal.
        /// </summary>
        /// <value>The value 2^(-p), where p is the binary precision of the default accuracy goal.</value>
        public BigFloat Epsilon { get { var acc = BigFloat.DefaultAccuracyGoal; if (acc.InheritFromOperands) acc = BigFloat.InitialAccuracyGoal; return BigFloat.ScaleByPowerOfTwo(BigFloat.One, -acc.BinaryPrecision); } }

        /// <summary>
        /// Computes the square root of a <b>BigFloat</b> value.
        /// </summary>
        /// <param name="value">A <b>BigFloat</b> value.</param>
        /// <returns>The square root.</returns>
        public BigFloat Sqrt(BigFloat value)
        {
            // Precision and the handling of negative input are decided by BigFloat.Sqrt; this
            // member adds no checks of its own.
            return BigFloat.Sqrt(value);
        }

        /// <summary>
        /// Raises the number <em>e</em> to a specified power.
        /// </summary>
        /// <param name="value">A <strong>BigFloat</strong> number.</param>
        /// <returns>The exponential of <paramref name="value"/>.</returns>
        public BigFloat Exp(BigFloat value)
        {
            return BigFloat.Exp(value);
        }

        /// <summary>
        /// Computes the natural logarithm of a BigFloat value.
        /// </summary>
        /// <param name="value">A BigFloat value.</param>
        /// <returns>The logarithm of the specified number.</returns>
        public BigFloat Log(BigFloat value)
        {
            // Zero and negative arguments are passed through unchanged, so their result is
            // whatever BigFloat.Log returns for them.
            return BigFloat.Log(value);
        }

        /// <summary>
        /// Computes the sine of a BigFloat value.
        /// </summary>
        /// <param name="value">The value for which to compute the sine.</param>
        /// <returns>The sine of <em>x</em>.</returns>
        public BigFloat Sin(BigFloat value)
        {
            return BigFloat.Sin(value);
        }

        /// <summary>
        /// Computes the cosine of a BigFloat value.
        /// </summary>
        /// <param name="value">The value for which to compute the cosine.</param>
        /// <returns>The cosine of <em>x</em>.</returns>
        public BigFloat Cos(BigFloat value)
        {
            return BigFloat.Cos(value);
        }

        /// <summary>
        /// Returns the angle whose tangent is the quotient of two specified numbers.
        /// </summary>
        /// <param name="y">The numerator of the quotient, representing the y-coordinate.</param>
        /// <param name="x">The denominator of the quotient, representing the x-coordinate.</param>
        /// <returns>
        /// A <strong>BigFloat</strong> instance representing the angle whose tangent is the quotient
        /// of the two specified numbers
        /// </returns>
        public BigFloat Atan2(BigFloat y, BigFloat x)
        {
            // The argument order is y first, then x, matching the usual two-argument arctangent;
            // swapping them gives the complementary angle.
            return BigFloat.Atan2(y, x);
        }

        /// <summary>
        /// Computes the hyperbolic sine of a BigFloat value.
        /// </summary>
        /// <param name="value">The value for which to compute the hyperbolic sine.</param>
        /// <returns>The hyperbolic sine of <em>x</em>.</returns>
        public BigFloat Sinh(BigFloat value)
        {
            return BigFloat.Sinh(value);
        }

        /// <summary>
        /// Computes the hyperbolic cosine of a BigFloat value.
        /// </summary>
        /// <param name="value">The value for which to compute the hyperbolic cosine.</param>
        /// <returns>The hyperbolic cosine of <em>x</em>.</returns>
        public BigFloat Cosh(BigFloat value)
        {
            return BigFloat.Cosh(value);
        }

        /// <summary>
        /// Raises a BigFloat value <em>x</em> to a specified power <em>y</em>.
        /// </summary>
        /// <param name="value">The base <em>x</em>.</param>
        /// <param name="exponent">The exponent <em>y</em>.</param>
        /// <returns>The value <em>x</em>^<em>y</em>.</returns>
        public BigFloat Pow(BigFloat value, BigFloat exponent)
        {
            // Both base and exponent are BigFloat values, so fractional exponents are allowed; the
            // overload below takes an integer exponent instead.
            return BigFloat.Pow(value, exponent);
        }

        /// <summary>
        /// Raises a BigFloat value <em>x</em> to an <see cref="System.Int32">Int32</see> power <em>n</em> (<em>x</em>^<em>n</em>).
        /// </summary>
        /// <param name="value">A <strong>BigFloat</strong> value.</param>
        /// <param name="exponent">An 32-bit integer value.</param>
        /// <returns>The n-th power of x.</returns>
        public BigFloat Pow(BigFloat value, int exponent)
        {
            // This overload keeps the exponent as a 32-bit integer rather than converting it, so
            // calls with integer powers resolve here.
            return BigFloat.Pow(value, exponent);
        }

        /// <summary>
        /// Gets the BigFloat value closest to π.
        /// </summary>
        /// <value>π to the default accuracy goal.</value>
        public BigFloat Pi
        {
            // Pi is computed on every read at the current default accuracy goal, so changing that
            // goal changes the value returned by later reads.
            get { return BigFloat.GetPi(BigFloat.DefaultAccuracyGoal); }
        }

        /// <summary>
        /// Converts a <strong>double</strong> value to a <strong>BigFloat</strong> value.
        /// </summary>
        /// <param name="value">The <strong>double</strong> value to convert.</param>
        /// <returns>The converted value.</returns>
        public BigFloat FromDouble(Double value)
        {
            // The double is converted exactly as BigFloat stores it; decimal literals such as 0.1
            // carry the binary rounding error of the double.
            return new BigFloat(value);
        }

        #endregion // IIeeeOperations<BigFloat> Members

        #region IRealOperations<BigFloat> Members

        #region IDivisionOperations<BigFloat,BigFloat> Members

        /// <summary>
        /// Divides one number by another.
        /// </summary>
        /// <param name="left">The dividend.</param>
        /// <param name="right">The divisor.</param>
        /// <returns>The quotient.</returns>
        public BigFloat Divide(BigFloat left, BigFloat right)
        {
            // Division by zero is not checked here; the result is whatever the BigFloat division
            // operator yields.
            return left / right;
        }

        #endregion

        #region IFractionalOperations<BigFloat> Members

        /// <summary>
        /// Calculates the reciprocal (1/<em>x</em>).
        /// </summary>
        /// <param name="value">A BigFloat value <em>x</em>.</param>
        /// <returns>The reciprocal of <em>x</em>.</returns>
        public BigFloat Reciprocal(BigFloat value)
        {
            // The reciprocal goes through BigFloat.Inverse rather than One / value, so its
            // precision follows Inverse.
            return BigFloat.Inverse(value);
        }

        #endregion // IFractionalOperations<BigFloat> Members

        #region IFieldOperations<BigFloat> Members

        /// <summary>
        /// Multiplies two <strong>BigFloat</strong> numbers and returns their product.
        /// </summary>
        /// <param name="left">The first multiplicand.</param>
        /// <param name="right">The second multiplicand.</param>
        /// <returns>The product of the two BigFloat numbers.</returns>
        public BigFloat Multiply(BigFloat left, BigFloat right)
        {
            return left * right;
        }

        #endregion // IFieldOperations<BigFloat> Members

        #region IRingOperations<BigFloat> Members

        /// <summary>
        /// Gets the BigFloat 1.
        /// </summary>
        /// <value><see cref="BigFloat.One"/></value>
        public BigFloat One
        {
            get { return BigFloat.One; }
        }

        /// <summary>
        /// Returns a floating-point number that is equal to a specified number multiplied
        /// by a power of two.
        /// </summary>
        /// <param name="value">A BigFloat value to scale.</param>
        /// <param name="exponent">The exponent of the scaling power of two.</param>
        /// <returns>
        /// The value <strong>value*2^exponent</strong>.
        /// </returns>
        /// <seealso cref="BigFloat.ScaleByPowerOfTwo"/>
        public BigFloat ScaleByPowerOfTwo(BigFloat value, int exponent)
        {
            // Only the binary exponent changes here; for example, scaling 3 by 4 gives 48.
            return BigFloat.ScaleByPowerOfTwo(value, exponent);
        }

        #endregion // IRingOperations<BigFloat> Members

        #region IVectorSpaceOperations<BigFloat,BigFloat> Members

        /// <summary>
        /// Determines the absolute value of a <strong>BigFloat</strong> value.
        /// </summary>
        /// <param name="left">A BigFloat number.</param>
        /// <returns>The absolute value of <em>x</em>.</returns>
        public BigFloat Abs(BigFloat left)
        {
            return BigFloat.Abs(left);
        }

        #endregion

        #region IGroupOperations<BigFloat> Members

        /// <summary>
        /// Adds two <strong>BigFloat</strong> values.
        /// </summary>
        /// <param name="left">The first summand.</param>
        /// <param name="right">The second summand.</param>
        /// <returns>The sum of the two arguments.</returns>
        public BigFloat Add(BigFloat left, BigFloat right)
        {
            return left + right;
        }

        /// <summary>
        /// Subtracts one <strong>BigFloat</strong> value from another and returns the difference.
        /// </summary>
        /// <param name="left">The <strong>BigFloat</strong> value to subtract from (the minuend).</param>
        /// <param name="right">The <strong>BigFloat</strong> value to subtract (the subtrahend).</param>
        /// <returns>The value <em>left</em> - <em>right</em>.</returns>
        public BigFloat Subtract(BigFloat left, BigFloat right)
        {
            return left - right;
        }

        /// <summary>
        /// Reverses the sign of a <strong>BigFloat</strong> value.
        /// </summary>
        /// <param name="value">The value to negate.</param>
        /// <returns>The value -<em>x</em>.</returns>
        public BigFloat Negate(BigFloat value)
        {
            return -value;
        }

        /// <summary>
        /// Gets the <strong>BigFloat</strong> 0.
        /// </summary>
        /// <value><b>BigFloat</b> 0.</value>
        public BigFloat Zero
        {
            get { return BigFloat.Zero; }
        }

        /// <summary>
        /// Converts a 32-bit integer to a BigFloat value.
        /// </summary>
        /// <param name="n">A 32-bit integer.</param>
        /// <returns>The converted value.</returns>
        public BigFloat FromInt32(Int32 n)
        {
            return new BigFloat(n);
        }

        /// <summary>
        /// Converts a BigFloat value to a 32-bit integer.
        /// </summary>
        /// <param name="value">A BigFloat value.</param>
        /// <returns>The converted value.</returns>
        public Int32 ToInt32(BigFloat value)
        {
            // The explicit cast decides how fractions are truncated and what happens when the
            // value is outside the Int32 range.
            return (Int32)value;
        }

        #endregion

        #region IEqualityComparer<BigFloat> Members

        /// <summary>
        /// Indicates whether two values are equal.
        /// </summary>
        /// <param name="x">The first value.</param>
        /// <param name="y">The second value.</param>
        /// <returns>
        /// true if <paramref name="x"/> is equal to the <paramref name="y"/> parameter; otherwise, false.
        /// </returns>
        public Boolean Equals(BigFloat x, BigFloat y)
        {
            // Equality uses the == operator, so NaN handling follows that operator rather than
            // CompareTo.
            return x == y;
        }

        /// <summary>
        /// Returns a hash code for the specified value.
        /// </summary>
        /// <param name="obj">The value for which to calculate the hash code</param>
        /// <returns>
        /// A 32-bit signed integer hash code.
        /// </returns>
        public Int32 GetHashCode(BigFloat obj)
        {
            // The hash code comes from BigFloat.GetHashCode and has to agree with the == operator
            // used in Equals for dictionary lookups to work.
            return obj.GetHashCode();
        }

        #endregion

        #region IComparer<BigFloat> Members

        /// <summary>
        /// Compares two objects and returns a value indicating whether one is less than,
        /// equal to, or greater than the other.
        /// </summary>
        /// <param name="x">The first <strong>BigFloat</strong> value.</param>
        /// <param name="y">The second <strong>BigFloat</strong> value.</param>
        /// <returns>Value Condition Less than zero <em>x</em> is less than <em>y</em>. Zero
        /// <em>x</em> equals <em>y</em>. Greater than zero <em>x</em> is greater than <em>y</em>.</returns>
        public Int32 Compare(BigFloat x, BigFloat y)
        {
            // Ordering uses CompareTo, which may treat NaN differently from the == operator used
            // in Equals.
            return x.CompareTo(y);
        }

        #endregion

        /// <summary>
        /// Computes the floor of a <strong>BigFloat</strong> value.
        /// </summary>
        /// <param name="value">A BigFloat number.</param>
        /// <returns>The floor of <em>x</em>; that is, the greatest integer not greater than
        /// <em>x</em>.</returns>
        public BigFloat Floor(BigFloat value)
        {
            return BigFloat.Floor(value);
        }

        /// <summary>
        /// Computes the ceiling of a <strong>BigFloat</strong> value.
        /// </summary>
        /// <param name="value">A BigFloat number.</param>
        /// <returns>The ceiling of <em>x</em>; that is, the smallest integer not smaller than
        /// <em>x</em>.</returns>
        public BigFloat Ceiling(BigFloat value)
        {
            return BigFloat.Ceiling(value);
        }

        /// <summary>
        /// Rounds a BigFloat value to a specified number of digits.
        /// </summary>
        /// <param name="value">A BigFloat value.</param>
        /// <param name="digits">A number of digits.</param>
        /// <param name="roundingMode">A value of the enumeration <strong>RoundingMode</strong> that
        /// specifies how to round.</param>
        /// <returns>
        /// The rounded value.
        /// </returns>
        public BigFloat Round(BigFloat value, Int32 digits, RoundingMode roundingMode)
        {
            // The meaning of digits and the tie-breaking rule are both left to BigFloat.Round.
            return BigFloat.Round(value, digits, roundingMode);
        }

        #endregion // IRealOperations<BigFloat> Members

        #region IFloatingPoint<BigFloat> Members

        /// <summary>
        /// Gets the smallest positive BigFloat value.
        /// </summary>
        /// <value>2<sup>Int32.MinValue + p</sup>, where p is the binary precision of the default accuracy goal.</value>
        public BigFloat MinPositiveValue
        {
            // An inherit-from-operands goal has no precision of its own, so the initial goal is
            // used instead. The exponent starts at Int32.MinValue and adds the precision; for
            // example, with p = 64 the exponent is Int32.MinValue + 64, which keeps it inside the
            // Int32 range.
            get { var acc = BigFloat.DefaultAccuracyGoal; if (acc.InheritFromOperands) acc = BigFloat.InitialAccuracyGoal; return BigFloat.ScaleByPowerOfTwo(BigFloat.One, Int32.MinValue + acc.BinaryPrecision); }
        }

        #endregion

        #region INumericOperations<BigFloat> Members

        /// <summary>
        /// Gets the smallest BigFloat value.
        /// </summary>
        /// <value><see cref="BigFloat.MinValue"/></value>
        public BigFloat MinValue
        {
            get { return BigFloat.MinValue; }
        }

        /// <summary>
        /// Gets the largest BigFloat value.
        /// </summary>
        /// <value><see cref="BigFloat.MaxValue"/></value>
        public BigFloat MaxValue
        {
            get { return BigFloat.MaxValue; }
        }

        #endregion
    }
}
