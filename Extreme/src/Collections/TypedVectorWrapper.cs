/*
 * Reads and writes vector elements by key, turning each key into a position through the vector's
 * index.
 */
namespace Extreme.Collections
{
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Generic;

    public struct TypedVectorWrapper<K, T>
    {
        private readonly Vector<T> m_vector;
        private readonly Index<K> m_index;

        internal TypedVectorWrapper(Vector<T> vector)
        {
            m_vector = vector;
            // This is null when the vector's index is not an Index<K>.
            m_index = vector.Index as Index<K>;
        }

        public T this[K key]
        {
            get
            {
                // Each access does a fresh lookup, and the position it returns is passed straight
                // to the vector.
                var offset = m_index.Lookup(key);
                return m_vector[offset];
            }
            set
            {
                var offset = m_index.Lookup(key);
                m_vector[offset] = value;
            }
        }
    }
}
