using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class DenseVector<T>
    {
        /// <summary>
        /// The elements as one contiguous array for a routine that works on it in place; a
        /// strided vector first gets storage of its own. Hand the array back with
        /// <see cref="SetRawStorage"/>.
        /// </summary>
        internal Array1D<T> GetRawStorage()
        {
            if (storage.Stride != 1)
                CloneData();
            return new Array1D<T>(storage.Values, storage.Offset);
        }

        /// <summary>
        /// Makes <paramref name="values"/> the contiguous storage of the vector.
        /// </summary>
        internal void SetRawStorage(Array1D<T> values)
        {
            storage = new ArraySlice<T>(values.Values, values.Offset, 1);
        }
    }
}
