namespace Extreme.Mathematics;

using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics.LinearAlgebra;

public static class ArrayMath
{
    /// <summary>
    /// Computes the sum of a sequence of values that are obtained by invoking
    /// a transform function on each element of the input sequence.
    /// </summary>
    /// <typeparam name="T">The type of the elements of source.</typeparam>
    /// <typeparam name="U">Return type of function.</typeparam>
    /// <param name="source">
    /// A sequence of values that are used to calculate a sum.
    /// </param>
    /// <param name="selector">
    /// A transform function to apply to each element.
    /// </param>
    /// <returns>
    /// The sum of the projected values.
    /// </returns>
    /// <remarks>Implements an optimized version for <see cref="double"/>,
    /// <see cref="float"/>, and <see cref="int"/>.</remarks>
    public static U Sum<T, U>(this IEnumerable<T> source, Func<T, U> selector) {
        // double, float and int are routed to the LINQ Sum overloads. The double cast through
        // object succeeds only because U is exactly that type.
        switch (Type.GetTypeCode(typeof(U))) {
            case TypeCode.Double:
                return (U)(object)source.Sum((Func<T, double>)(object)selector);
            case TypeCode.Single:
                return (U)(object)source.Sum((Func<T, float>)(object)selector);
            case TypeCode.Int32:
                // The LINQ int Sum runs in a checked context, so an overflow throws rather than
                // wrapping.
                return (U)(object)source.Sum((Func<T, int>)(object)selector);
        }
        // Other types fall back to the generic zero and addition, so an empty source gives
        // Operations<U>.Zero.
        U sum = Operations<U>.Zero;
        foreach (T item in source) {
            sum = Operations<U>.Add(sum, selector(item));
        }
        return sum;
    }

    /// <summary>
    /// Computes the sum of a sequence of values.
    /// </summary>
    /// <param name="source">
    /// A sequence of values that are sum.
    /// </param>
    /// <returns>
    /// The sum of values.
    /// </returns>
    /// <remarks>Implements an optimized version for <see cref="double"/>,
    /// <see cref="float"/>, and <see cref="int"/>.</remarks>
    public static T Sum<T>(this IEnumerable<T> source) {
        switch (Type.GetTypeCode(typeof(T))) {
            case TypeCode.Double:
                return (T)(object)source.Cast<double>().Sum();
            case TypeCode.Single:
                return (T)(object)source.Cast<float>().Sum();
            case TypeCode.Int32:
                return (T)(object)source.Cast<int>().Sum();
        }

        T sum = Operations<T>.Zero;
        foreach (T item in source)
            sum = Operations<T>.Add(sum, item);
        return sum;
    }

    #region Internal methods

    internal static void SetTo<A>(this A[] values, A value)
    where A : IComparable<A> {
        // A value equal to the default is written through Array.Clear instead of the element loop.
        if (value.CompareTo(default(A)) == 0)
            Array.Clear(values, 0, values.Length);
        else {
            for (int i = 0; i < values.Length; i++) {
                values[i] = value;
            }
        }
    }

    internal static void SetTo<A>(this A[] values, Func<int, A> func) {
        for (int i = 0; i < values.Length; i++) values[i] = func(i);
    }

    internal static int GetHashCode(this int value, int newValue) {
        // Multiplies by 17 through a shift plus an add, then XORs in the new value; overflow wraps
        // silently. For example, 1 and 2 give 17 ^ 2 = 19.
        return ((value << 4) + value) ^ newValue;
    }

    public static double Sum(this double[] array) {
        double result = 0.0;
        foreach (double d in array)
            result += d;
        return result;
    }

    public static int Sum(this int[] array) {
        int result = 0;
        foreach (int i in array)
            result += i;
        return result;
    }

    public static double Sum(this double[] array, int startIndex, int Length) {
        if (ReferenceEquals(array, null))
            throw new ArgumentNullException("array");
        // Checks that startIndex and Length fit in the array before the loop reads from it.
        Range.Check("array", array.Length, startIndex, Length);
        double result = 0.0;
        for (int i = startIndex; i < startIndex + Length; i++) result += array[i];
        return result;
    }

    /// <summary>
    /// Computes the sum of a sequence of values that satisfy a predicate.
    /// </summary>
    /// <param name="array">
    /// The array of values to sum.
    /// </param>
    /// <param name="predicate">
    /// A function to test each element for a condition.
    /// </param>
    /// <returns>
    /// A double that contains the sum of the values.
    /// </returns>
    /// <remarks>
    /// If the predicate is not satisfied for any values in the sequence, this method
    /// returns 0.
    /// </remarks>
    public static double SumIf(this double[] array, Func<double, bool> predicate) {
        double sum = 0.0;
        for (int i = 0; i < array.Length; i++) {
            double x = array[i];
            if (predicate(x)) sum += x;
        }
        return sum;
    }

    /// <summary>
    /// Computes the sum of a sequence of values that satisfy a predicate.
    /// </summary>
    /// <param name="array">
    /// The array of values to sum.
    /// </param>
    /// <param name="predicate">
    /// A function to test each element for a condition.
    /// </param>
    /// <returns>
    /// A double that contains the sum of the values.
    /// </returns>
    /// <remarks>
    /// If the predicate is not satisfied for any values in the sequence, this method
    /// returns 0.
    /// </remarks>
    public static double SumIf(this double[] array, Func<double, int, bool> predicate) {
        double sum = 0.0;
        for (int i = 0; i < array.Length; i++) {
            double x = array[i];
            if (predicate(x, i)) sum += x;
        }
        return sum;
    }

    public static double Max(this double[] array) {
        // Relies on an implicit conversion from double[] to DenseVector; every extremum helper
        // here delegates to the vector.
        DenseVector v = array;
        return v.Max();
    }

    public static double Min(this double[] array) {
        DenseVector v = array;
        return v.Min();
    }

    public static double AbsoluteMax(this double[] array) {
        DenseVector v = array;
        return v.AbsoluteMax();
    }

    public static double AbsoluteMin(this double[] array) {
        DenseVector v = array;
        return v.AbsoluteMin();
    }

    public static int MaxIndex(this double[] array) {
        DenseVector v = array;
        return v.MaxIndex();
    }

    public static int MinIndex(this double[] array) {
        DenseVector v = array;
        return v.MinIndex();
    }

    public static int AbsoluteMaxIndex(this double[] array) {
        DenseVector v = array;
        return v.AbsoluteMaxIndex();
    }

    public static int AbsoluteMinIndex(this double[] array) {
        DenseVector v = array;
        return v.AbsoluteMinIndex();
    }
    #endregion
}
