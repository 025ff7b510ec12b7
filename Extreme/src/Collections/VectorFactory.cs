namespace Extreme.Collections
{
    using System;
    using System.Collections.Generic;
    using Extreme.Mathematics.Generic;

    /// <summary>
    /// Makes vectors of one element type from values whose static type is not known.
    /// </summary>
    internal abstract class VectorFactory
    {
        /// <summary>Returns the factory for vectors with elements of the specified type.</summary>
        public static VectorFactory ForElementType(Type elementType)
        {
            ArgumentCheck.NotNull(elementType, "elementType");
            return (VectorFactory)Activator.CreateInstance(typeof(VectorFactory<>).MakeGenericType(elementType));
        }

        /// <summary>
        /// Returns a vector of the values, which must be a sequence of the element type, labelled
        /// by <paramref name="index"/>.
        /// </summary>
        public abstract IVector FromArray(object values, IIndex index);
    }

    internal sealed class VectorFactory<T> : VectorFactory
    {
        public override IVector FromArray(object values, IIndex index)
        {
            var sequence = values as IEnumerable<T>;
            if (sequence == null)
                throw new InvalidCastException();
            var vector = Vector<T>.Create(sequence);
            vector.Index = index;
            return vector;
        }
    }
}
