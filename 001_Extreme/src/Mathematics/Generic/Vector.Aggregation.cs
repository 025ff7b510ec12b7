namespace Extreme.Mathematics.Generic
{
    /// <summary>
    /// The members of a vector that the aggregators use.
    /// </summary>
    public abstract partial class Vector<T>
    {
        /// <summary>
        /// Gets a new vector with the elements at the specified positions, in the order listed.
        /// </summary>
        public Vector<T> this[int[] indexes]
        {
            get
            {
                ArgumentCheck.NotNull(indexes, "indexes");
                var values = new T[indexes.Length];
                for (int i = 0; i < values.Length; i++)
                    values[i] = GetValue(indexes[i]);
                return Create(values, true);
            }
        }

        /// <summary>
        /// Gets the value that stands for a missing element.
        /// </summary>
        public T MissingValue
        {
            get { return ElementType<T>.MissingValue; }
        }
    }
}
