using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// Provides operations on <see cref="Double"/> for generic code (see Operations&lt;T&gt;).
    /// </summary>
    internal struct DoubleOperations : IIeeeOperations<double>, IRealOperations<double>, IFractionalOperations<double>,
        IFieldOperations<double>, IDivisionOperations<double, double>, IRingOperations<double>,
        IVectorSpaceOperations<double, double>, IGroupOperations<double>, IComparer<double>, IEqualityComparer<double>
    {
        public double Zero { get { return 0.0; } }
        public double One { get { return 1.0; } }
        public double MaxValue { get { return double.MaxValue; } }
        public double NaN { get { return double.NaN; } }
        public double PositiveInfinity { get { return double.PositiveInfinity; } }
        public double NegativeInfinity { get { return double.NegativeInfinity; } }
        // 2^-52, the gap between 1.0 and the next larger double.
        public double Epsilon { get { return 2.220446049250313e-16; } }
        public double MinPositiveValue { get { return double.Epsilon; } }
        public double Pi { get { return Math.PI; } }

        public double Add(double left, double right) { return left + right; }
        public double Subtract(double left, double right) { return left - right; }
        public double Negate(double value) { return -value; }
        public double Multiply(double left, double right) { return left * right; }
        public double Divide(double left, double right) { return left / right; }
        public double Reciprocal(double value) { return 1.0 / value; }
        public double Abs(double value) { return Math.Abs(value); }
        public double ScaleByPowerOfTwo(double value, int exponent)
        {
            // Scaled in steps, so that a factor beyond the double range does not overflow or vanish
            // when the result itself is representable.
            while (exponent > 1000) { value *= Math.Pow(2.0, 1000); exponent -= 1000; }
            while (exponent < -1000) { value *= Math.Pow(2.0, -1000); exponent += 1000; }
            return value * Math.Pow(2.0, exponent);
        }
        public double FromInt32(int n) { return n; }
        public int ToInt32(double value) { return (int)value; }
        public double FromDouble(double value) { return value; }

        public int Compare(double x, double y) { return x.CompareTo(y); }
        public bool Equals(double x, double y) { return x.Equals(y); }
        public int GetHashCode(double obj) { return obj.GetHashCode(); }

        public bool IsNaN(double value) { return double.IsNaN(value); }
        public bool IsFinite(double value) { return !double.IsNaN(value) && !double.IsInfinity(value); }
        public bool IsPositiveInfinity(double value) { return double.IsPositiveInfinity(value); }
        public bool IsNegativeInfinity(double value) { return double.IsNegativeInfinity(value); }

        public double Sqrt(double value) { return Math.Sqrt(value); }
        public double Exp(double value) { return Math.Exp(value); }
        public double Log(double value) { return Math.Log(value); }
        public double Sin(double value) { return Math.Sin(value); }
        public double Cos(double value) { return Math.Cos(value); }
        public double Tan(double value) { return Math.Tan(value); }
        public double Sinh(double value) { return Math.Sinh(value); }
        public double Cosh(double value) { return Math.Cosh(value); }
        public double Tanh(double value) { return Math.Tanh(value); }
        public double Asin(double value) { return Math.Asin(value); }
        public double Acos(double value) { return Math.Acos(value); }
        public double Atan(double value) { return Math.Atan(value); }
        public double Atan2(double y, double x) { return Math.Atan2(y, x); }
        public double Asinh(double value) { return Elementary.Asinh(value); }
        public double Acosh(double value) { return Elementary.Acosh(value); }
        public double Atanh(double value) { return Elementary.Atanh(value); }
        public double Log1PlusX(double value) { return Elementary.Log1PlusX(value); }
        public double Pow(double value, double exponent) { return Math.Pow(value, exponent); }

        public double Floor(double value) { return Math.Floor(value); }
        public double Ceiling(double value) { return Math.Ceiling(value); }
        public double Round(double value, int digits, RoundingMode roundingMode) { return Math.Round(value, digits); }
    }
}
