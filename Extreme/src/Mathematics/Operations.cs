using System;
using System.Reflection;
using Extreme.Mathematics.Generic;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Arithmetic on values of a generic type <typeparamref name="T"/>. Each member forwards to the
    /// implementation that <see cref="TypeAssociationRegistry"/> holds for <typeparamref name="T"/>
    /// (DoubleOperations, ComplexOperations&lt;T&gt;, ComplexDoubleOperations, BigFloatOperations).
    /// </summary>
    public static class Operations<T>
    {
        private static readonly object implementation = TypeAssociationRegistry.GetInstance(typeof(T), "Arithmetic");
        private static readonly IGroupOperations<T> group = (IGroupOperations<T>)implementation;
        private static readonly IRingOperations<T> ring = implementation as IRingOperations<T>;
        private static readonly IFieldOperations<T> field = implementation as IFieldOperations<T>;
        private static readonly IIeeeOperations<T> ieee = implementation as IIeeeOperations<T>;
        private static readonly IRealOperations<T> real = implementation as IRealOperations<T>;
        private static readonly IComplexOperations<T> complex = implementation as IComplexOperations<T>;

        /// <summary>The value zero.</summary>
        public static readonly T Zero = group.Zero;
        /// <summary>The value one.</summary>
        public static readonly T One = ring != null ? ring.One : default(T);
        /// <summary>The value minus one.</summary>
        public static readonly T MinusOne = ring != null ? group.Negate(ring.One) : default(T);

        public static readonly Func<T, T, T> Add = group.Add;
        public static readonly Func<T, T, T> Subtract = group.Subtract;
        public static readonly Func<T, T> Negate = group.Negate;
        public static readonly Func<int, T> FromInt32 = group.FromInt32;
        public static readonly Func<T, int> ToInt32 = group.ToInt32;
        public static readonly Func<T, T, T> Multiply = ring != null ? ring.Multiply : (Func<T, T, T>)null;
        public static readonly Func<T, T, T> Divide = field != null ? field.Divide : (Func<T, T, T>)null;
        public static readonly Func<double, T> FromDouble = ieee != null ? ieee.FromDouble : (Func<double, T>)null;
        /// <summary>Multiplies the conjugate of the first value by the second.</summary>
        public static readonly Func<T, T, T> ConjugateMultiply = complex != null
            ? (a, b) => Multiply(complex.Conjugate(a), b) : Multiply;

        // Ordering follows the type's comparer; double keeps the IEEE operators, so that every
        // comparison with NaN is false.
        public static readonly Func<T, T, bool> EqualTo = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a == b) : group.Equals;
        public static readonly Func<T, T, bool> NotEqualTo = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a != b) : (a, b) => !group.Equals(a, b);
        public static readonly Func<T, T, bool> LessThan = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a < b) : (a, b) => group.Compare(a, b) < 0;
        public static readonly Func<T, T, bool> LessThanOrEqual = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a <= b) : (a, b) => group.Compare(a, b) <= 0;
        public static readonly Func<T, T, bool> GreaterThan = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a > b) : (a, b) => group.Compare(a, b) > 0;
        public static readonly Func<T, T, bool> GreaterThanOrEqual = typeof(T) == typeof(double)
            ? (Func<T, T, bool>)(object)(Func<double, double, bool>)((a, b) => a >= b) : (a, b) => group.Compare(a, b) >= 0;

        // Functions outside the interfaces (inverse trigonometric and the like) are bound by name
        // to the implementation's method of the same name, where it has one.
        private static readonly Func<T, T> acos = Bind("Acos"), asin = Bind("Asin"), atan = Bind("Atan"),
            tan = Bind("Tan"), tanh = Bind("Tanh"), acosh = Bind("Acosh"), asinh = Bind("Asinh"),
            atanh = Bind("Atanh"), log1PlusX = Bind("Log1PlusX");

        private static Func<T, T> Bind(string name)
        {
            MethodInfo method = implementation.GetType().GetMethod(name, BindingFlags.Public | BindingFlags.Instance, null, new[] { typeof(T) }, null);
            if (method == null || method.ReturnType != typeof(T))
                return x => { throw new NotSupportedException(); };
            return (Func<T, T>)Delegate.CreateDelegate(typeof(Func<T, T>), implementation, method);
        }

        /// <summary>
        /// The transpose operations that mean something for <typeparamref name="T"/>: all of them for
        /// a complex type; for a real type conjugation changes nothing, so only Transpose is kept.
        /// </summary>
        public static readonly TransposeOperation TransposeMask = complex != null ? TransposeOperation.ConjugateTranspose : TransposeOperation.Transpose;

        /// <summary>Gets whether <typeparamref name="T"/> is a real (not complex) type.</summary>
        public static bool IsReal { get { return complex == null; } }
        /// <summary>Gets whether <typeparamref name="T"/> has IEEE special values (NaN, infinities).</summary>
        public static bool SupportsIeee { get { return ieee != null; } }

        public static T MaxValue { get { return group.MaxValue; } }
        public static T Epsilon { get { return Ieee.Epsilon; } }
        public static T MinPositiveValue { get { return Ieee.MinPositiveValue; } }
        public static T Pi { get { return Ieee.Pi; } }
        public static T NaN { get { return Ieee.NaN; } }
        public static T PositiveInfinity { get { return Ieee.PositiveInfinity; } }
        public static T NegativeInfinity { get { return Ieee.NegativeInfinity; } }

        private static IIeeeOperations<T> Ieee
        {
            get { if (ieee == null) throw new NotSupportedException(); return ieee; }
        }

        public static int Compare(T left, T right) { return group.Compare(left, right); }
        public static bool Equals(T left, T right) { return EqualTo(left, right); }
        public static bool IsZero(T value) { return EqualTo(value, Zero); }
        public static bool IsOne(T value) { return EqualTo(value, One); }
        /// <summary>Returns -1, 0 or 1 as the value is less than, equal to or greater than zero.</summary>
        public static int Sign(T value) { return Math.Sign(group.Compare(value, Zero)); }
        public static T Max(T left, T right) { return LessThan(left, right) ? right : left; }
        public static T Min(T left, T right) { return GreaterThan(left, right) ? right : left; }
        public static T Abs(T value) { return ring.Abs(value); }
        public static T Reciprocal(T value) { return field.Reciprocal(value); }
        public static T Conjugate(T value) { return complex != null ? complex.Conjugate(value) : value; }
        public static T ScaleByPowerOfTwo(T value, int exponent) { return ring.ScaleByPowerOfTwo(value, exponent); }

        /// <summary>Raises a value to an integer power by repeated squaring.</summary>
        public static T Pow(T value, int exponent)
        {
            bool invert = exponent < 0;
            long n = Math.Abs((long)exponent);
            T result = One;
            while (n > 0)
            {
                if ((n & 1) != 0) result = Multiply(result, value);
                n >>= 1;
                if (n > 0) value = Multiply(value, value);
            }
            return invert ? Reciprocal(result) : result;
        }
        public static T Pow(T value, T exponent) { return Ieee.Pow(value, exponent); }

        /// <summary>Returns sqrt(x² + y²) without overflow in the squares.</summary>
        public static T Hypot(T x, T y)
        {
            x = Abs(x);
            y = Abs(y);
            if (LessThan(x, y)) { T t = x; x = y; y = t; }
            if (IsZero(x)) return x;
            T q = Divide(y, x);
            return Multiply(x, Sqrt(Add(One, Multiply(q, q))));
        }

        public static bool IsNaN(T value) { return ieee != null && ieee.IsNaN(value); }
        public static bool IsFinite(T value) { return ieee == null || ieee.IsFinite(value); }
        public static bool IsPositiveInfinity(T value) { return ieee != null && ieee.IsPositiveInfinity(value); }
        public static bool IsNegativeInfinity(T value) { return ieee != null && ieee.IsNegativeInfinity(value); }
        public static T Sqrt(T value) { return Ieee.Sqrt(value); }
        public static T Exp(T value) { return Ieee.Exp(value); }
        public static T Log(T value) { return Ieee.Log(value); }
        public static T Sin(T value) { return Ieee.Sin(value); }
        public static T Cos(T value) { return Ieee.Cos(value); }
        public static T Sinh(T value) { return Ieee.Sinh(value); }
        public static T Cosh(T value) { return Ieee.Cosh(value); }
        public static T Atan2(T y, T x) { return Ieee.Atan2(y, x); }
        public static T Tan(T value) { return tan(value); }
        public static T Tanh(T value) { return tanh(value); }
        public static T Asin(T value) { return asin(value); }
        public static T Acos(T value) { return acos(value); }
        public static T Atan(T value) { return atan(value); }
        public static T Asinh(T value) { return asinh(value); }
        public static T Acosh(T value) { return acosh(value); }
        public static T Atanh(T value) { return atanh(value); }
        public static T Log1PlusX(T value) { return log1PlusX(value); }
        public static T Floor(T value) { return real.Floor(value); }
        public static T Ceiling(T value) { return real.Ceiling(value); }
        public static T Round(T value, int digits, RoundingMode roundingMode) { return real.Round(value, digits, roundingMode); }
    }
}
