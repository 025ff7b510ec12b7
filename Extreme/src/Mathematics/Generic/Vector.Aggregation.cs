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

        /// <summary>
        /// Copies this vector into <paramref name="result"/> (a new vector when it is null) and
        /// replaces each missing element there with <paramref name="value"/>.
        /// </summary>
        public Vector<T> FillMissingValuesInto(T value, Vector<T> result)
        {
            if (result == null)
            {
                result = Clone();
            }
            else
            {
                result.EnsureWritable();
                CopyTo(result);
            }
            if (!Attributes.CheckForMissingValues)
                return result;
            for (int i = 0; i < Length; i++)
            {
                if (IsMissing(i))
                    result.SetValue(value, i);
            }
            return result;
        }

        /// <summary>
        /// Copies this vector into <paramref name="result"/> (a new vector when it is null) and
        /// replaces each missing element there with the nearest value that is not missing before
        /// it (<see cref="Extreme.Collections.Direction.Forward"/>) or after it (<see cref="Extreme.Collections.Direction.Backward"/>).
        /// At most <paramref name="limit"/> elements are replaced; an element with no such value
        /// stays missing.
        /// </summary>
        public Vector<T> FillMissingValuesInto(Extreme.Collections.Direction direction, Vector<T> result, int limit)
        {
            if (result == null)
            {
                result = Clone();
            }
            else
            {
                result.EnsureWritable();
                CopyTo(result);
            }
            if (!Attributes.CheckForMissingValues)
                return result;
            bool forward = direction == Extreme.Collections.Direction.Forward;
            int step = forward ? 1 : -1;
            bool haveValue = false;
            T last = default(T);
            int count = 0;
            for (int i = forward ? 0 : Length - 1; i >= 0 && i < Length && count < limit; i += step)
            {
                if (!IsMissing(i))
                {
                    last = GetValue(i);
                    haveValue = true;
                }
                else if (haveValue)
                {
                    result.SetValue(last, i);
                    count++;
                }
            }
            return result;
        }
    }
}
