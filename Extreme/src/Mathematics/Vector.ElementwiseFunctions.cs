using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics
{
    public abstract partial class Vector
    {
        /// <summary>A new vector with the square root of each element.</summary>
        public static Vector Sqrt(Vector vector)
        {
            return Apply(Math.Sqrt, vector);
        }

        /// <summary>A new vector with the larger of <paramref name="value"/> and each element.</summary>
        public static Vector Max(double value, Vector vector)
        {
            return Apply(x => Math.Max(value, x), vector);
        }

        /// <summary>The dot product of two vectors.</summary>
        public static double DotProduct(Vector left, Vector right)
        {
            if (ReferenceEquals(left, null))
                throw new ArgumentNullException("left");
            return left.DotProduct(right);
        }

        /// <summary>A new vector with the reciprocal of each element.</summary>
        public static Vector Reciprocal(Vector vector)
        {
            return Apply(x => 1.0 / x, vector);
        }

        /// <summary>A new vector with the natural logarithm of each element.</summary>
        public static Vector Log(Vector vector)
        {
            return Apply(Math.Log, vector);
        }

        /// <summary>A new vector with the exponential of each element.</summary>
        public static Vector Exp(Vector vector)
        {
            return Apply(Math.Exp, vector);
        }

        /// <summary>A new vector with each element raised to <paramref name="exponent"/>.</summary>
        public static Vector Pow(Vector vector, double exponent)
        {
            return Apply(x => Math.Pow(x, exponent), vector);
        }

        /// <summary>A new vector with each element subtracted from <paramref name="value"/>.</summary>
        public static DenseVector operator -(double value, Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return Create(vector.Length, i => value - vector.GetValue(i));
        }

        /// <summary>A new vector with each element divided by <paramref name="divisor"/>.</summary>
        public static DenseVector operator /(Vector vector, double divisor)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return Create(vector.Length, i => vector.GetValue(i) / divisor);
        }

        /// <summary>Subtracts <paramref name="value"/> from each element, in place.</summary>
        public Vector SubtractInPlace(double value)
        {
            return AddInPlace(-value);
        }

        /// <summary>A new vector with each element negated.</summary>
        public static DenseVector operator -(Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return Create(vector.Length, i => -vector.GetValue(i));
        }

        /// <summary>A new vector with <paramref name="value"/> subtracted from each element.</summary>
        public static DenseVector operator -(Vector vector, double value)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return Create(vector.Length, i => vector.GetValue(i) - value);
        }

        /// <summary>
        /// The two-norm of the vector with each element multiplied by its weight:
        /// sqrt(sum (w[i] x[i])^2).
        /// </summary>
        public double WeightedNorm(Vector weights)
        {
            if (ReferenceEquals(weights, null))
                throw new ArgumentNullException("weights");
            if (weights.Length != Length)
                throw new DimensionMismatchException(DimensionType.Length, "weights", DimensionType.Length);
            double sum = 0.0;
            for (int i = 0; i < Length; i++)
            {
                double x = weights.GetValue(i) * GetValue(i);
                sum += x * x;
            }
            return Math.Sqrt(sum);
        }
    }
}
