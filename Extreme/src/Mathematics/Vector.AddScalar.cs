using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics
{
    public abstract partial class Vector
    {
        /// <summary>A new vector with <paramref name="value"/> added to each element.</summary>
        public static DenseVector operator +(double value, Vector vector)
        {
            if (ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");
            return Create(vector.Length, i => value + vector.GetValue(i));
        }
    }
}
