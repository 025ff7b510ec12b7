using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics
{
    public abstract partial class Vector
    {
        /// <summary>A new vector with the products of the corresponding elements of two vectors.</summary>
        public static Vector ElementwiseMultiply(Vector first, Vector second)
        {
            if (ReferenceEquals(first, null))
                throw new ArgumentNullException("first");
            return first.ToDenseVector().ElementwiseMultiplyInPlace(second);
        }
    }
}
