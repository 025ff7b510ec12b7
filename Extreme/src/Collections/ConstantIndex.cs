using System;
using System.Collections.Generic;
using Extreme.Mathematics;

namespace Extreme.Collections
{
    partial class ConstantIndex<T> : Index<T>
    {
        private readonly T constantValue;

        /// <summary>
        /// Always holds exactly one key, at position 0.
        /// </summary>
        public ConstantIndex(T key) : base(1)
        {
            this.constantValue = key;
        }

        protected override int GetUniqueCount()
        {
            return 1;
        }

        /// <summary>
        /// Gets a subset of indexes in them same order as listed.
        /// </summary>
        /// <param name="indexes">An enumerable list of indexes.</param>
        /// <returns>An index with a subset of the indices.</returns>
        public override Index<T> this[IList<Int32> indexes]
        {
            get
            {
                ArgumentCheck.NotNull(indexes, "indexes");

                // Only position 0 exists, so any other requested index is rejected.
                for (Int32 i = 0; i < indexes.Count; ++i)
                    if (indexes[i] != 0)
                        throw new ArgumentException();

                // A single 0 returns this instance. Otherwise a new index repeats the constant
                // once per request, including when the list is empty.
                if (indexes.Count == 1)
                    return this;
                else
                    // Create a standard index.
                    return new SmallIndex<T>(
                        CollectionOperations.Create(indexes.Count, ValueFunction),
                        false, false /* don't copy */);
            }
        }

        /// <summary>
        /// Gets the value at a specified position in the array.
        /// </summary>
        public override T GetValue(Int32 index)
        {
            if (index != 0)
                throw new ArgumentOutOfRangeException("index");

            return constantValue;
        }

        public override Boolean TryLookup(T key, out Int32 index)
        {
            // Uses Object.Equals, not the comparer that ExactIndex uses.
            if (Object.Equals(key, constantValue))
                index = 0;
            else
                index = -1;

            return index == 0;
        }

        public override bool TryLookupNearest(T key, Direction direction, out int index)
        {
            bool greaterOK = false;
            // Forward succeeds when key is at most the constant, Backward when it is at least the
            // constant. Any other direction leaves greaterOK false and fails.
            switch (direction)
            {
                case Direction.Forward:
                    greaterOK = Operations<T>.LessThanOrEqual(key, constantValue);
                    break;
                case Direction.Backward:
                    greaterOK = Operations<T>.GreaterThanOrEqual(key, constantValue);
                    break;
            }

            if (greaterOK)
                index = 0;
            else
                index = -1;
            return greaterOK;
        }

        /// <summary>
        /// Appends a value to the index, such that it can later be looked up.
        /// </summary>
        public override Index<T> Append(T value)
        {
            // Returns a new two-key index. This instance is unchanged.
            return new SmallIndex<T>(new T[] { constantValue, value }, false, false);
        }

        /// <summary>
        /// Appends all values of another index (or 
        /// sequence) to this one and returns a new
        /// index.
        /// </summary>
        public override Index<T> Append(Index<T> other, Boolean verify)
        {
            T[] arr = new T[other.Length + 1];
            arr[0] = this.constantValue;
            // The constant comes first, so the keys of other start at position 1.
            other.CopyTo(arr, 1);
            return new SmallIndex<T>(arr, false, false);
        }


        /// <summary>
        /// Returns an enumerator that iterates through a collection.
        /// </summary>
        public override IEnumerator<T> GetEnumerator()
        {
            yield return constantValue;
            yield break;
        }

        T ValueFunction(Int32 i) => constantValue; 
    }
}
