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
