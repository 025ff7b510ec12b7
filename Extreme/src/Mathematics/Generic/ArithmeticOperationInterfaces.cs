using System;
using System.Collections.Generic;

namespace Extreme.Mathematics.Generic
{
    // The arithmetic of one element type, as implemented per type by DoubleOperations,
    // BigFloatOperations, ComplexOperations<T> and ComplexDoubleOperations. Operations<T>
    // dispatches to these through TypeAssociationRegistry.

    /// <summary>Addition, subtraction and ordering of values of type <typeparamref name="T"/>.</summary>
    public interface IGroupOperations<T> : IComparer<T>, IEqualityComparer<T>
    {
        T Zero { get; }
        T MaxValue { get; }
        T Add(T left, T right);
        T Subtract(T left, T right);
        T Negate(T value);
        T FromInt32(int n);
        int ToInt32(T value);
    }

    /// <summary>Multiplication by a scalar and the absolute value.</summary>
    public interface IVectorSpaceOperations<T, TScalar> : IGroupOperations<T>
    {
        T Multiply(T left, TScalar right);
        T Abs(T value);
    }

    /// <summary>Ring operations: the unit and multiplication.</summary>
    public interface IRingOperations<T> : IVectorSpaceOperations<T, T>
    {
        T One { get; }
        T ScaleByPowerOfTwo(T value, int exponent);
    }

    /// <summary>Division of a <typeparamref name="T"/> by a <typeparamref name="TDivisor"/>.</summary>
    public interface IDivisionOperations<T, TDivisor>
    {
        T Divide(T left, TDivisor right);
    }

    /// <summary>The reciprocal.</summary>
    public interface IFractionalOperations<T>
    {
        T Reciprocal(T value);
    }

    /// <summary>Field operations: a ring with division.</summary>
    public interface IFieldOperations<T> : IRingOperations<T>, IDivisionOperations<T, T>, IFractionalOperations<T>
    {
    }

    /// <summary>Special values and elementary functions of floating-point types.</summary>
    public interface IIeeeOperations<T>
    {
        T NaN { get; }
        T PositiveInfinity { get; }
        T NegativeInfinity { get; }
        T Epsilon { get; }
        T MinPositiveValue { get; }
        T Pi { get; }
        bool IsNaN(T value);
        bool IsFinite(T value);
        bool IsPositiveInfinity(T value);
        bool IsNegativeInfinity(T value);
        T FromDouble(double value);
        T Sqrt(T value);
        T Exp(T value);
        T Log(T value);
        T Sin(T value);
        T Cos(T value);
        T Sinh(T value);
        T Cosh(T value);
        T Atan2(T y, T x);
        T Pow(T value, T exponent);
    }

    /// <summary>Rounding.</summary>
    public interface IRealOperations<T>
    {
        T Floor(T value);
        T Ceiling(T value);
        T Round(T value, int digits, RoundingMode roundingMode);
    }

    /// <summary>The conjugate of a complex value.</summary>
    public interface IComplexOperations<T>
    {
        T Conjugate(T value);
    }

    /// <summary>Operations between a complex type and its real component type.</summary>
    public interface IComplexOperations<TComplex, TReal> : IComplexOperations<TComplex>
    {
        TReal Magnitude(TComplex value);
        TReal Phase(TComplex value);
        TComplex Add(TComplex left, TReal right);
        TComplex Subtract(TComplex left, TReal right);
        TComplex Subtract(TReal left, TComplex right);
    }

    /// <summary>Complex multiplication.</summary>
    public interface IComplexRingOperations<TComplex, TReal>
    {
        TComplex ConjugateMultiply(TComplex left, TComplex right);
        TComplex Multiply(TComplex left, TReal right);
    }

    /// <summary>Complex division by and of real values.</summary>
    public interface IComplexFieldOperations<TComplex, TReal> : IComplexRingOperations<TComplex, TReal>
    {
        TComplex Divide(TComplex left, TReal right);
        TComplex Divide(TReal left, TComplex right);
    }

    /// <summary>Complex special values (NaN, infinity) of a complex type over <typeparamref name="TReal"/>.</summary>
    public interface IComplexIeeeOperations<TComplex, TReal>
    {
    }

    /// <summary>Complex inverse trigonometric functions.</summary>
    public interface IComplexElementaryFunctions<TComplex, TReal>
    {
        TComplex Acos(TComplex value);
        TComplex Asin(TComplex value);
        TComplex Atan(TComplex value);
    }
}
