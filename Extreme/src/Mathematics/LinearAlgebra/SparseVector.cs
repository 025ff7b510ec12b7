using System;
using System.Collections.Generic;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra
{
    // We don't want users to be reminded of the separation of
    // Vector into SparseVector and DenseVector.
    /// <summary>
    /// Represents a vector whose elements are stored in a compressed format. 
    /// </summary>
    /// <remarks>
    /// <para>SparseVector instances are typically one of two types. The first type are
    /// vectors with a relatively small number of non-zero elements (for example
    /// a diagonal or tri-diagonal vector). Such a vector is typically
    /// initialized with a maximum number of capacity of relatively
    /// small, say 3-10. The capacity grows automatically as needed to accomodate
    /// more non-zero elements.
    /// </para>
    /// <para>The second type is a vector with a relatively small amount of zero
    /// elements (less than 50% or so). Typically, these vectors are created by
    /// a constructor that takes an indexer function as an argument, or by
    /// another vector method that takes a delegate that returns zero for most of
    /// its inputs.</para>
    /// </remarks>
    [System.Diagnostics.DebuggerTypeProxy(typeof(SparseVector.SparseVectorDebugView))]
    public sealed class SparseVector : Vector, IDenseArrayOperations<double>, ISparseVector<double>
    {
        /// <summary>
        /// Parallel arrays: data[j] is the value stored at position indexes[j]. Only the first
        /// nonZeroCount entries are meaningful, and indexes in that prefix are kept in strictly
        /// ascending order so binary search works.
        /// </summary>
        double[] data;
        int[] indexes;
        /// <summary>
        /// Number of live entries, always at most indexes.Length and data.Length; entries past it
        /// are spare capacity and may hold leftover values.
        /// </summary>
        int nonZeroCount;
        /// <summary>
        /// When true, SetValue keeps a stored entry when it is assigned zero instead of removing
        /// it, so a position's slot survives in the structure.
        /// </summary>
        bool explicitZeroes;

        /// <summary>
        /// Takes ownership of the given arrays without copying or sorting. Callers must pass arrays
        /// of equal length with ascending, distinct indexes, because every entry is counted as
        /// live.
        /// </summary>
        internal SparseVector(int length, double[] data, int[] indexes)
            : base(length)
        {
            this.data = data;
            this.indexes = indexes;
            nonZeroCount = data.Length;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SparseVector"/> class
        /// with the specified <paramref name="length"/>.
        /// </summary>
        /// <param name="length">The number of elements of the new <see cref="SparseVector"/>.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// The <paramref name="length"/> is negative.
        /// </exception>
        public SparseVector(int length)
            : this(length, Math.Min(4, length))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SparseVector"/> class
        /// with the specified <paramref name="length"/> and <paramref name="capacity"/>.
        /// </summary>
        /// <param name="length">The number of elements of the new <see cref="SparseVector"/>.</param>
        /// <param name="capacity">The number of non-zero elements that the new <see cref="SparseVector"/> 
        /// can initially store.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="capacity"/> is negative, or is greater than <paramref name="length"/>.
        /// </exception>
        public SparseVector(int length, int capacity)
            : base(length)
        {
            // Capacity can never exceed the length, because no vector needs more stored entries
            // than it has positions.
            if (capacity < 0 || capacity > length)
                throw new ArgumentOutOfRangeException("capacity");

            this.data = new double[capacity];
            this.indexes = new int[capacity];
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="SparseVector"/> class
        /// with the specified <paramref name="length"/> and <paramref name="fillFactor"/>.
        /// </summary>
        /// <param name="length">The number of elements of the new <see cref="SparseVector"/>.</param>
        /// <param name="fillFactor">
        /// The fraction of non-zero elements expected in this <see cref="SparseVector"/>.
        /// </param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="length"/> is less than 1.
        /// <para>- or -</para>
        /// <para><paramref name="fillFactor"/> is less than or equal to zero, or 
        /// greater than 1.</para>
        /// </exception>
        public SparseVector(int length, double fillFactor)
            : base(length)
        {
            if (fillFactor <= 0 || fillFactor > 1)
                throw new ArgumentOutOfRangeException("fillFactor");

            // Math.Min caps the initial capacity at one entry, whatever the fill factor; the
            // arrays then grow on demand through Resize.
            int capacity = Math.Min(1, (int)(fillFactor * length));

            this.data = new double[capacity];
            this.indexes = new int[capacity];
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="SparseVector"/> class
        /// from the specified <paramref name="length"/>, <paramref name="indexes"/>
        /// and <paramref name="values"/>.
        /// </summary>
        /// <param name="length">The number of elements of the new <see cref="SparseVector"/>.</param>
        /// <param name="indexes">An array with indexes of the new <see cref="SparseVector"/>.</param>
        /// <param name="values">An array with element values of the new <see cref="SparseVector"/>.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="length"/> is negative.
        /// </exception>
        public SparseVector(int length, int[] indexes, double[] values)
            : base(length)
        {
            if (indexes == null)
                throw new ArgumentNullException("indexes");
            if (values == null)
                throw new ArgumentNullException("values");
            if (indexes.Length != values.Length)
                ThrowHelper.ThrowDimensionMismatch("indexes", "values");

            // Check if there are any indexes out of range
            for (int j = 0; j < indexes.Length; j++)
                if (indexes[j] < 0 || indexes[j] >= length)
                    throw new ArgumentException();

            // Since we alter the arrays, we copy them
            this.indexes = (int[])indexes.Clone();
            this.data = (double[])values.Clone();
            // Duplicates have not been merged yet, so this count starts as the raw number of pairs
            // and is decremented for each duplicate below.
            nonZeroCount = this.indexes.Length;

            // With zero or one pair there is nothing to sort or merge.
            if (nonZeroCount <= 1)
                return;

            // Sort according to index
            ArrayHelpers.SortByKeys(this.indexes, this.data, 0, this.indexes.Length);

            // Check for duplicate indexes:
            int lastIndex = this.indexes[0];
            // k is the write position of the compacted prefix. Duplicates are summed into data[k],
            // so indexes (1, 1, 3) with values (2, 5, 4) become indexes (1, 3) with values (7, 4)
            // and a count of 2.
            int k = 0;
            for (int j = 1; j < this.indexes.Length; j++)
                if (this.indexes[j] == lastIndex)
                {
                    // If this index is the same as the last one, add it
                    this.data[k] += this.data[j];
                    // The array keeps its length; only the live count shrinks, and the slots past
                    // it are left as spare capacity.
                    this.nonZeroCount--;
                }
                else
                {
                    // A new index starts the next slot. Moving it down closes any gap left by
                    // earlier duplicates.
                    k++;
                    lastIndex = this.indexes[j];
                    this.indexes[k] = lastIndex;
                    this.data[k] = this.data[j];
                }
        }

        internal bool ExplicitZeroes
        {
            get { return explicitZeroes; }
            set
            {
                explicitZeroes = value;
                // Turning explicit zeroes off triggers Compact; it does not remove zero entries
                // that are already stored.
                if (!value)
                    Compact();
            }
        }

        /// <summary>
        /// Looks up a given index in the array of indexes.
        /// </summary>
        bool LookupIndex(int index, out int position)
        {
            // Only the live prefix is searched. When the index is absent, position receives the
            // slot where it would be inserted to keep the order.
            return ArrayHelpers.BinarySearch(indexes, 0, nonZeroCount, index, out position);
        }

        /// <summary>
        /// Searches only from startPosition onward, which is valid when the caller knows the index
        /// cannot lie before that slot.
        /// </summary>
        bool LookupIndex(int index, int startPosition, out int position)
        {
            return ArrayHelpers.BinarySearch(indexes,
                startPosition, nonZeroCount - startPosition, index, out position);
        }

        /// <summary>
        /// Only ever grows the arrays and never shrinks them; the live prefix is copied and the
        /// rest is zero.
        /// </summary>
        internal void Resize(int capacity)
        {
            int dataCapacity = data.Length;
            if (dataCapacity < capacity)
            {
                // Growth starts from at least 4 and adds half the current size each round until it
                // fits. For example, requesting 10 slots from 2 grows 4, 6, 9, 13 and gives 13.
                dataCapacity = Math.Max(4, dataCapacity);
                while (dataCapacity < capacity)
                    dataCapacity += dataCapacity / 2;

                double[] newData = new double[dataCapacity];
                Array.Copy(data, 0, newData, 0, nonZeroCount);
                this.data = newData;

                int[] newIndexes = new int[dataCapacity];
                Array.Copy(indexes, 0, newIndexes, 0, nonZeroCount);
                this.indexes = newIndexes;
            }
        }

        int GetExpansionSize()
        {
            // Doubles the live count but never goes past Dimension, since no more entries than
            // positions can be stored. The minimum of 2 lets an empty vector grow.
            return Math.Min(Dimension, Math.Max(2, 2 * nonZeroCount));
        }

        int GetDefaultInitialCapacity()
        {
            // Used by Append: about one and a half times the live count, and at least 2.
            return Math.Max(2, (3 * nonZeroCount) / 2);
        }

        /// <summary>
        /// Appends a (index, value) pair at the end of the vector.
        /// </summary>
        internal void AppendEntry(double value, int index)
        {
            // The new entry always goes at the end. The caller must supply an index greater than
            // every stored one, or call Sort afterwards, to keep the order.
            int newCount = nonZeroCount;
            if (newCount == indexes.Length)
                Resize(GetExpansionSize());

            indexes[newCount] = index;
            data[newCount] = value;
            nonZeroCount++;
        }

        /// <summary>
        /// Copies the source's stored entries to the end as they are, with no merging or
        /// reordering, so the caller is responsible for the order afterwards.
        /// </summary>
        internal void AppendRange(ISparseVector<double> source)
        {
            SparseArray<double> storage = source.GetStoredEntries();
            int newCount = nonZeroCount + storage.Size;
            if (newCount > indexes.Length)
                Resize(Math.Max(2 * indexes.Length, newCount));

            // Data is copied starting from IndexOffset too, so the source's index and data arrays
            // must share the same offset.
            Array.Copy(storage.Indexes, storage.Beg, indexes, nonZeroCount, storage.Size);
            Array.Copy(storage.Values, storage.Beg, data, nonZeroCount, storage.Size);
            nonZeroCount += storage.Size;
        }

        /// <summary>
        /// Restores the ascending order after unordered appends. Duplicate indexes are not merged.
        /// </summary>
        internal void Sort()
        {
            ArrayHelpers.SortByKeys(indexes, data, 0, nonZeroCount);
        }

        /// <summary>
        /// current must be the insertion slot from a lookup, so the order is preserved. Zero values
        /// are skipped so no zero entry is ever created here.
        /// </summary>
        private void InsertBefore(double value, int index, int current)
        {
            if (value == 0.0)
                return;

            // Growing must happen before the shift, because the shift writes one slot past the
            // current count.
            if (nonZeroCount == data.Length)
                // No more room - grow
                Resize(GetExpansionSize());

            // Shift everything that follows one position forward to make room:
            Array.Copy(data, current, data, current + 1, nonZeroCount - current);
            Array.Copy(indexes, current, indexes, current + 1, nonZeroCount - current);

            // Assign value
            data[current] = value;
            indexes[current] = index;
            nonZeroCount++;
        }

        /// <summary>
        /// Closes the gap by shifting the tail down one slot. The count is decremented first, so it
        /// gives the number of elements to move.
        /// </summary>
        private void RemoveAt(int position)
        {
            nonZeroCount--;
            Array.Copy(data, position + 1, data, position, nonZeroCount - position);
            Array.Copy(indexes, position + 1, indexes, position, nonZeroCount - position);
        }

        /// <summary>
        /// Shrinks the allocated storage to fit the actual number of non-zero
        /// elements of this <see cref="SparseVector"/>.
        /// </summary>
        public void Compact()
        {
            // Returns early only when every position is stored; a partly filled vector is
            // reallocated even if its arrays already fit exactly.
            if (nonZeroCount == length)
                return;

            // Shrink to the correct sizes
            double[] newData = new double[nonZeroCount];
            Array.Copy(data, 0, newData, 0, nonZeroCount);
            this.data = newData;

            int[] newIndexes = new int[nonZeroCount];
            Array.Copy(indexes, 0, newIndexes, 0, nonZeroCount);
            this.indexes = newIndexes;
        }

        /// <summary>
        /// Gets the element at the specified <paramref name="index"/>.
        /// </summary>
        /// <param name="index">
        /// The (zero-based) index of the element.
        /// </param>
        /// <returns>The element at the specified <paramref name="index"/>.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="index"/> is greater than or equal to <see cref="Vector.Dimension"/>.
        /// </exception>
        public override double GetValue(int index)
        {
            int position;
            if (LookupIndex(index, out position))
                return data[position];
            else
                return 0.0;
        }

        /// <summary>
        /// i is a cursor into the stored entries for increasing-index scans. It moves forward only
        /// when a later match is found, so successive calls with growing indexes avoid searching
        /// from the start.
        /// </summary>
        internal double GetValueAndStartIndex(int index, ref int i)
        {
            // Gets a new value, as well as the next start index that can be used
            // to find the next value.
            if (i == nonZeroCount)
                return 0d;

            int ind = indexes[i];
            // The requested index is before the next stored one, so it holds an implicit zero and
            // the cursor stays where it is.
            if (index < ind)
                return 0d;

            if (ind == index)
                return data[i];

            // The search resumes after the cursor. On a miss, i still receives the insertion slot,
            // which is a valid starting point for the next larger index.
            if (LookupIndex(index, i + 1, out i))
                return data[i];

            return 0d;
        }

        /// <summary>
        /// Sets the element at the specified <paramref name="index"/> to the given
        /// <paramref name="value"/>.
        /// </summary>
        /// <param name="value">
        /// The value to store in the vector.
        /// </param>
        /// <param name="index">
        /// The (zero-based) index of the element to set.
        /// </param>
        public override void SetValue(double value, int index)
        {
            int position;
            if (LookupIndex(index, out position))
            {
                // Assigning zero deletes the stored entry unless explicit zeroes are kept, so the
                // live count drops.
                if (value == 0 && !explicitZeroes)
                    RemoveAt(position);
                else
                    data[position] = value;
            }
            else if (value != 0)
                InsertBefore(value, index, position);
        }

        // Called by constructors and matrices.
        internal void SetValueOrderedUpdate(double value, int index, ref int searchStartPosition)
        {
            // searchStartPosition is a hint for updates made in increasing index order. Each path
            // leaves it at the slot where this index is, or where it would go.
            int position;
            if (searchStartPosition == 0)
            {
                // Have we reached the beginning?
                if (nonZeroCount == 0 || index < indexes[0])
                {
                    if (value != 0.0)
                        InsertBefore(value, index, 0);

                    return;
                }
                // When the index is after the first stored one, the search can skip slot 0.
                if (index > indexes[0])
                    searchStartPosition = 1;
            }
            else
            {
                // Are we at the end of the vector?
                if (searchStartPosition >= nonZeroCount)
                {
                    // The index lies past the last stored entry, so it is appended at the end
                    // without searching.
                    if (indexes[searchStartPosition - 1] < index)
                    {
                        if (value != 0.0)
                            InsertBefore(value, index, searchStartPosition);

                        return;
                    }
                    // The hint is past the end but the index is not, so the search restarts from
                    // the beginning.
                    searchStartPosition = 0;
                }
                else
                {
                    // Take a quick peek at the next index:
                    position = indexes[searchStartPosition];

                    // Same position? Then it's easy:
                    if (position == index)
                    {
                        // Unlike SetValue, this path always removes an entry set to zero, even
                        // when explicit zeroes are kept.
                        if (value != 0)
                            data[searchStartPosition] = value;
                        else
                            RemoveAt(searchStartPosition);

                        return;
                    }
                    else if (position < index)
                    {
                        // The index lies beyond the hinted slot, so the binary search starts one
                        // slot further on.
                        searchStartPosition = searchStartPosition + 1;
                    }
                    else if (indexes[searchStartPosition - 1] < index)
                    {
                        if (value != 0.0)
                            InsertBefore(value, index, searchStartPosition);

                        return;
                    }
                    else
                    {
                        // The hint is already past the index, so it gives no bound and the search
                        // starts over from the first slot.
                        searchStartPosition = 0;
                    }
                }
            }

            // Do a binary search and update
            if (LookupIndex(index, searchStartPosition, out searchStartPosition))
            {
                if (value != 0)
                    data[searchStartPosition] = value;
                else
                    RemoveAt(searchStartPosition);
            }
            else
            {
                if (value != 0.0)
                    InsertBefore(value, index, searchStartPosition);
            }
        }

        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="index"/> is negative.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// The sum of <paramref name="index"/> and the <see cref="Dimension"/> of this
        /// vector exceeds the <paramref name="vector"/> length.
        /// </exception>
        public override Vector CopyTo(Vector vector, int index)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (index < 0)
                throw new ArgumentOutOfRangeException("index");
            if (index + this.Dimension > vector.Dimension)
                throw Vector.CreateTooShortException("vector");

            // Zeroes the target range first, because only stored entries are written below, and
            // any position without one must become zero.
            if (index == 0 && vector.Dimension == this.Dimension)
                vector.SetToZero();
            else
                vector.GetSubvector(index, index + this.Dimension - 1).SetToZero();

            for (int j = 0; j < nonZeroCount; j++)
                vector.SetValue(data[j], indexes[j] + index);

            return vector;
        }

        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="vector"/> has a different length.
        /// </exception>
        public override Vector ElementwiseDivideInPlace(Vector vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (this.Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Only stored entries are divided. Implicit zeroes stay zero even where the divisor is
            // zero, whereas a dense division would give NaN there.
            for (int j = 0; j < nonZeroCount; j++)
                data[j] /= vector.GetValue(indexes[j]);

            return this;
        }

        /// <exception cref="ArgumentNullException">
        /// <paramref name="vector"/> is <see langword="null"/>.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <paramref name="vector"/> has a different length.
        /// </exception>
        public override Vector ElementwiseMultiplyInPlace(Vector vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (this.Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Counts entries dropped because the other vector is zero there. Survivors are moved
            // down by that count so the order stays compact, with no new array.
            int trailingZeroCount = 0;

            for (int j = 0; j < nonZeroCount; j++)
            {
                double newValue = vector.GetValue(indexes[j]);
                if (newValue == 0)
                    trailingZeroCount++;
                else
                {
                    data[j - trailingZeroCount] = data[j] * newValue;
                    indexes[j - trailingZeroCount] = indexes[j];
                }
            }

            nonZeroCount -= trailingZeroCount;

            return this;
        }

        /// <summary>
        /// Adds <paramref name="value"/> to the element at the given <paramref name="index"/>.
        /// </summary>
        /// <remarks>
        /// This method is a highly efficient incremental update procedure. You
        /// can use this method to build sparse vectors from scratch.
        /// </remarks>
        public void AddAt(int index, double value)
        {
            int position;
            // Adding zero changes nothing, so the call returns without searching.
            if (value == 0)
                return;
            // A stored value that sums to zero is kept as an explicit zero entry rather than
            // removed.
            if (LookupIndex(index, out position))
                data[position] += value;
            else
                InsertBefore(value, index, position);
        }

        /// <summary>
        /// Subtracts <paramref name="value"/> to the element at the given <paramref name="index"/>.
        /// </summary>
        /// <remarks>
        /// This method is a highly efficient incremental update procedure. You
        /// can use this method to build sparse vectors from scratch.
        /// </remarks>
        public void SubtractAt(int index, double value)
        {
            int position;
            if (value == 0)
                return;
            if (LookupIndex(index, out position))
                data[position] -= value;
            else
                InsertBefore(-value, index, position);
        }

        /// <summary>
        /// Multiplies the element at the given <paramref name="index"/> with
        /// the given <paramref name="value"/>.
        /// </summary>
        public void MultiplyAt(int index, double value)
        {
            int position;
            // An absent entry is an implicit zero. Zero times infinity or NaN is NaN, so a NaN
            // entry is inserted, while any finite factor leaves it at zero.
            if (LookupIndex(index, out position))
                data[position] *= value;
            else if (!Elementary.IsFinite(value))
                InsertBefore(Double.NaN, index, position);
        }

        /// <summary>
        /// Divides the element at the given <paramref name="index"/> by the given
        /// <paramref name="value"/>.
        /// </summary>
        public void DivideAt(int index, double value)
        {
            int position;
            // An absent entry is 0, and 0/0 is NaN, so NaN is stored. Any nonzero divisor leaves
            // the implicit zero alone.
            if (LookupIndex(index, out position))
                data[position] /= value;
            else if (value == 0)
                InsertBefore(Double.NaN, index, position);
        }

        /// <summary>
        /// Returns the sum of the elements of this <see cref="Vector"/>.
        /// </summary>
        /// <returns>The sum of the elements of this <see cref="Vector"/>.</returns>
        public override double Sum()
        {
            double sum = 0;
            for (int i = 0; i < nonZeroCount; i++)
                sum += data[i];

            return sum;
        }

        /// <summary>
        /// Converts this <see cref="SparseVector"/> to an array.
        /// </summary>
        /// <returns>An array that represents the same vector as this <see cref="SparseVector"/>.</returns>
        public override double[] ToArray()
        {
            // The dense array starts at zero, so only stored entries need to be written.
            double[] result = new double[length];
            for (int i = 0; i < nonZeroCount; i++)
                result[indexes[i]] = data[i];

            return result;
        }

        public override bool IsSparse
        {
            get { return true; }
        }

        public override int NonzeroCount
        {
            get { return nonZeroCount; }
        }

        public override SparseVector ToSparseVector()
        {
            // Copies only the live prefix, so the new vector does not share arrays with this one.
            int[] newIndexes = new int[NonzeroCount];
            Array.Copy(indexes, newIndexes, newIndexes.Length);

            double[] newValues = new double[NonzeroCount];
            Array.Copy(data, newValues, newValues.Length);

            return Vector.CreateSparse(length, newIndexes, newValues);
        }

        /// <summary>
        /// Determines whether the specified element can be changed.
        /// </summary>
        /// <returns>Always returns <see langword="true"/>.</returns>
        public override bool IsElementWritable(int index)
        {
            return true;
        }

        /// <summary>
        /// Sets the elements of this vector to the specified value.
        /// </summary>
        /// <param name="value">The value to be assigned to the elements of the vector.</param>
        public override Vector SetValue(double value)
        {
            if (value == 0)
            {
                // Only the count is reset; the arrays keep their capacity for reuse.
                nonZeroCount = 0;
            }
            else
            {
                // Storing a nonzero value fills every position, so the arrays must hold length
                // entries. Larger existing arrays are filled only up to length.
                if (data.Length < length)
                {
                    data = new double[length];
                    indexes = new int[length];
                }
                for (int i = 0; i < length; i++)
                {
                    data[i] = value;
                    indexes[i] = i;
                }

                nonZeroCount = length;
            }
            return this;
        }

        /// <summary>
        /// Permutes the indices of this vector according to the specified permutation.
        /// </summary>
        /// <param name="permutation">The permutation to apply.</param>
        /// <param name="inverse">Specifies whether the inverse permutation is to be applied.</param>
        public override void Permute(Permutation permutation, bool inverse)
        {
            if (permutation == null)
                return;

            // Relabelling each stored index can break the ascending order, so the entries are
            // sorted again afterwards.
            if (inverse)
            {
                for (int j = 0; j < nonZeroCount; j++)
                    indexes[j] = permutation.Inverse(indexes[j]);
            }
            else
            {
                for (int j = 0; j < nonZeroCount; j++)
                    indexes[j] = permutation[indexes[j]];
            }

            // No guarantee that values are in the right order.
            ArrayHelpers.SortByKeys(indexes, data, 0, nonZeroCount);
        }

        /// <summary>
        /// Removes entries whose absolute value is below threshold, shifting the rest down in one
        /// pass. A NaN value fails the comparison and is kept.
        /// </summary>
        internal SparseVector DropEntries(double threshold)
        {
            int trailingZeroCount = 0;
            for (int j = 0; j < nonZeroCount; j++)
            {
                double value = data[j];
                if (Math.Abs(value) < threshold)
                    trailingZeroCount++;
                else if (trailingZeroCount > 0)
                {
                    // Shifting is needed only after at least one entry was dropped; before that
                    // every entry is already in place.
                    data[j - trailingZeroCount] = value;
                    indexes[j - trailingZeroCount] = indexes[j];
                }
            }

            nonZeroCount -= trailingZeroCount;

            return this;
        }

        /// <summary>
        /// Drops elements in a sparse vector if the elements satisfy the
        /// given <paramref name="condition"/>.
        /// </summary>
        /// <remarks>
        /// <para>This method is useful to prune small but non-zero elements.
        /// By removing them, subsequent operations are faster
        /// and memory usage is lower, while accuracy typically is less
        /// effected.</para>
        /// <para>You can use drop tolerances to handle potential
        /// <see cref="Double.NaN"/> or infinite values.</para>
        /// </remarks>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="condition"/> is <see langword="null"/>.
        /// </exception>
        public void DropEntries(Func <double, bool> condition)
        {
            if (condition == null)
                throw new ArgumentNullException("condition");

            int trailingZeroCount = 0;
            for (int j = 0; j < nonZeroCount; j++)
            {
                double value = data[j];
                if (condition(value))
                {
                    trailingZeroCount++;
                }
                else if (trailingZeroCount > 0)
                {
                    data[j - trailingZeroCount] = value;
                    indexes[j - trailingZeroCount] = indexes[j];
                }
            }

            // Capacity is left as it is; call Compact to release it.
            nonZeroCount -= trailingZeroCount;
        }

        /// <summary>
        /// Returns the result of adding a multiple of another vector to this one.
        /// </summary>
        public override Vector AddScaledInPlace(double factor, Vector vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Special cases
            if (factor == 0)
                return this;

            // For a dense operand, this vector is first expanded to store every position, so the
            // dense kernel can add into data one element per position.
            DenseVector dense = vector as DenseVector;
            if (dense != null)
            {
                EnsureWritable();
                CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                    length, factor, dense.Storage, new ArraySlice<double>(data));

                return this;
            }

            // For a sparse operand, only its stored entries are added, each one through AddAt,
            // which keeps this vector's order.
            SparseVector sparse = vector as SparseVector;
            if (sparse != null)
            {
                for (int j = 0; j < sparse.nonZeroCount; j++)
                    AddAt(sparse.indexes[j], factor * sparse.data[j]);

                return this;
            }

            return base.AddScaledInPlace(factor, vector);
        }

        #region IHasDenseArray Members

        /// <summary>
        /// denseArray must be at least the vector length; each stored entry adds value times its
        /// element at its index.
        /// </summary>
        internal void AddScaledTo(double[] denseArray, double value)
        {
            if (value == 0)
                return;

            // The fields are copied into locals so the loop works on fixed references.
            int[] arrayIndexes = indexes;
            double[] arrayValues = data;
            int arrayCount = nonZeroCount;
            for (int j = 0; j < arrayCount; j++)
                denseArray[arrayIndexes[j]] += value * arrayValues[j];
        }

        void IDenseArrayOperations<double>.AddScaledToArray(double[] denseArray, double value)
        {
            AddScaledTo(denseArray, value);
        }

        /// <summary>
        /// Only stored positions contribute, so the cost depends on the number of stored entries
        /// and not on the length.
        /// </summary>
        internal double DotProduct(double[] denseArray)
        {
            // Dot product. 
            int[] arrayIndexes = indexes;
            double[] arrayValues = data;
            double sum = 0;
            for (int n = nonZeroCount, j = 0; j < n; j++)
                sum += denseArray[arrayIndexes[j]] * arrayValues[j];

            return sum;
        }

        double IDenseArrayOperations<double>.DotWithArray(double[] denseArray)
        {
            return DotProduct(denseArray);
        }

        #endregion
        /// <summary>
        /// Multiplies this vector by the given <paramref name="factor"/>,
        /// and stores the result in this vector.
        /// </summary>
        public override Vector MultiplyInPlace(double factor)
        {
            // Only the stored entries are scaled; implicit zeroes stay zero even for an infinite
            // or NaN factor.
            if (Length > 0)
                CoreImplementations.LinearAlgebra.MultiplyInPlace(nonZeroCount, factor, new ArraySlice<double>(data));

            return this;
        }

        /// <summary>
        /// Calculates the dot product of this vector and the given <paramref name="vector"/>
        /// and returns the result.
        /// </summary>
        public override double DotProduct(Vector vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Take special cases into account
            // The compiler will convert this into a jump table
            switch (nonZeroCount)
            {
                // Small stored counts are handled directly with GetValue, which avoids the type
                // checks that follow.
                case 0 :
                    return 0;
                case 1 :
                    return data[0] * vector.GetValue(indexes[0]);
                case 2 :
                    return data[0] * vector.GetValue(indexes[0]) +
                        data[1] * vector.GetValue(indexes[1]);
            }

            // Check the type of the vector.
            ISparseVector<double> qv = vector as ISparseVector<double>;
            if (qv != null)
            {
                // When the other operand has sparse storage of its own, it is asked for it, and
                // its count can shortcut the result.
                SparseArray<double> qv_storage = qv.GetStoredEntries();
                switch (qv_storage.Size)
                {
                    case 0:
                        return 0;
                    case 1:
                        // Its single stored entry is looked up in this vector; when there is no
                        // match the product is zero.
                        int p = qv_storage.Beg;
                        int index = qv_storage.Indexes[p];
                        int i;
                        if (LookupIndex(index, out i))
                            return data[i] * qv_storage.Values[p];
                        else
                            return 0;
                }
                // Mixed: qv is not sparse and also does not have fast element access
                return SparseArrayOperations.DotProduct(this, qv);
            }

            double[] vectorData = this.data;
            int[] vectorIndexes = this.indexes;
            double result = 0;
            for (int j = 0; j < nonZeroCount; j++)
                result += vectorData[j] * vector.GetValue(vectorIndexes[j]);

            return result;
        }

        public override double DotProduct(DenseVector vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Take special cases into account
            // The compiler will convert this into a jump table
            switch (nonZeroCount)
            {
                case 0 :
                    return 0;
                case 1 :
                    return data[0] * vector.GetValue(indexes[0]);
                case 2 :
                    return data[0] * vector.GetValue(indexes[0]) +
                        data[1] * vector.GetValue(indexes[1]);
            }
            // General case
            double[] v1 = this.data;
            double[] v2 = vector.StorageArray;
            int[] vectorIndexes = this.indexes;

            double result = 0;

            // Contiguous storage starting at 0 is addressed directly; otherwise each index is
            // mapped through offset plus stride times the index.
            if (vector.Storage.Offset == 0 && vector.Storage.Stride == 1)
            {
                // No range checks needed
                for (int j = 0; j < nonZeroCount; j++)
                    result += v1[j] * v2[vectorIndexes[j]];
            }
            else
            {
                int v2offset = vector.Storage.Offset;
                int v2stride = vector.Storage.Stride;
                for (int j = 0; j < nonZeroCount; j++)
                    result += v1[j] * v2[v2offset + v2stride * vectorIndexes[j]];
            }

            return result;
        }

        protected override double NormInternal(int order)
        {
            // An empty vector has norm 0 for every order.
            if (nonZeroCount == 0)
                return 0.0;
            switch (order)
            {
                case 1 :
                    return CoreImplementations.LinearAlgebra.OneNorm(nonZeroCount, new ArraySlice<double>(data));
                case 2 :
                    return CoreImplementations.LinearAlgebra.TwoNorm(nonZeroCount, new ArraySlice<double>(data));
            }

            double sum = 0;
            // Implicit zeroes add nothing to the sum, so only stored entries count. For example,
            // order 3 with entries (1, 2) gives the cube root of 9.
            for (int j = 0, i = 0; j < nonZeroCount; j++, i++)
                sum += Elementary.Pow(Math.Abs(data[i]), order);

            return Math.Pow(sum, 1.0 / order);
        }

        protected override double NormInternal(double order)
        {
            double sum = 0;
            for (int j = 0; j < nonZeroCount; j++)
                sum += Math.Pow(Math.Abs(data[j]), order);

            return Math.Pow(sum, 1.0 / order);
        }

        public override int MaxIndex()
        {
            if (this.Length == 0)
                return -1;

            // With nothing stored, every element is zero, so the first position is a maximum.
            if (NonzeroCount == 0)
                return 0;

            int maxIndex = -1;
            // When some positions are implicit zeroes, 0 is a candidate for the maximum, so only
            // positive stored values can win. When every position is stored, NaN as the start
            // makes the first non-NaN value win.
            double maxValue = nonZeroCount < this.Length ? 0.0 : Double.NaN;

            for (int j = 0; j < nonZeroCount; j++)
            {
                double value = data[j];
                // The negated comparison also accepts a value when maxValue is NaN, while NaN
                // values themselves are never chosen.
                if (!(value <= maxValue) && !Elementary.IsNaN(value))
                {
                    maxValue = value;
                    maxIndex = indexes[j];
                }
            }

            // No stored value beat zero, so the maximum is 0 and the first zero position is
            // returned: either a gap in the indexes or a stored zero.
            if (maxIndex < 0)
            {
                // Return position of first 0 entry
                for (int i = 0; i < nonZeroCount; i++)
                    if (indexes[i] > i || data[i] == 0)
                        return i;

                return (nonZeroCount < length) ? nonZeroCount : -1;
            }

            return maxIndex;
        }

        public override int AbsoluteMaxIndex()
        {
            // With nothing stored, all elements are zero and any position, here the first, has the
            // largest absolute value.
            if (NonzeroCount == 0)
                return 0;

            // The kernel returns a storage slot, which is turned into a vector position through
            // indexes.
            return indexes[CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(nonZeroCount, new ArraySlice<double>(data))];
        }

        public override int MinIndex()
        {
            if (this.Length == 0)
                return -1;

            if (NonzeroCount == 0)
                return 0;

            int minIndex = -1;
            // Same scheme as MaxIndex: an implicit zero competes unless every position is stored.
            double minValue = nonZeroCount < this.Length ? 0.0 : Double.NaN;

            for (int j = 0; j < nonZeroCount; j++)
            {
                double value = data[j];
                if (!(value >= minValue) && !Elementary.IsNaN(value))
                {
                    minValue = data[j];
                    minIndex = indexes[j];
                }
            }

            // No stored value is below zero, so the first zero position is the minimum.
            if (minIndex == -1)
            {
                // Return position of first 0 entry
                for (int i = 0; i < nonZeroCount; i++)
                    if (indexes[i] > i || data[i] == 0)
                        return i;

                return (nonZeroCount < length) ? nonZeroCount : -1;
            }

            return minIndex;
        }

        public override int AbsoluteMinIndex()
        {
            if (this.Length == 0)
                return -1;

            if (NonzeroCount == 0)
                return 0;

            int absoluteMinIndex = indexes[0];

            // Position 0 has no stored entry, so it is an implicit zero, the smallest absolute
            // value possible.
            if (indexes[0] > 0)
                return 0;

            // If not completely filled, we have to load the zeroes as well
            if (nonZeroCount < length)
            {
                // Zeroes are the absolute min index, see if there is
                // a 0 in the array
                for (int i = 0; i < nonZeroCount; i++)
                    if (indexes[i] > i || data[i] == 0)
                        return i;

                return nonZeroCount;
            }

            // Otherwise take the minimum absolute value:
            double minimum = Math.Abs(data[0]);
            // Every position is stored here, so a storage slot j equals its vector position.
            for (int j = 1; j < nonZeroCount; j++)
                if (Math.Abs(data[j]) < minimum)
                {
                    minimum = Math.Abs(data[j]);
                    absoluteMinIndex = j;
                }

            return absoluteMinIndex;
        }

        public override Vector GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            // Argument check
            if (startIndex < 0 || startIndex > this.length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex > this.length || endIndex < 0)
                throw new ArgumentOutOfRangeException("endIndex");

            // Find the first position that contains and index larger than start index and
            // the last position that has an index smaller or equal than the end index:
            int firstIndex;
            // Both lookups give storage slots. lastIndex is moved one past a matching end entry,
            // so firstIndex to lastIndex is a half-open range of stored entries between startIndex
            // and endIndex.
            bool found = LookupIndex(startIndex, out firstIndex);
            int lastIndex;
            found = LookupIndex(endIndex, out lastIndex);
            if (found)
                lastIndex++;

            switch (intent)
            {
                case Intent.ReadOnly:
                case Intent.Writable:
                    if (stride == 1)
                    {
                        return base.GetSubvector(startIndex, endIndex, stride, intent);
                    }
                    else
                    {
                        // Quick exit if there are no elements at all
                        if (firstIndex == lastIndex)
                            return Vector.CreateSparse(
                                1 + (Math.Abs(endIndex - startIndex)) / stride);
                        // Count how many indexes there are:
                        int count = 0;
                        // First pass only counts stored entries that fall exactly on a stride
                        // step, so the result arrays can be allocated at their exact size.
                        int destIndex = startIndex;
                        for (int sourceIndex = firstIndex; sourceIndex < lastIndex; sourceIndex++)
                        {
                            int index = indexes[sourceIndex];
                            // destIndex moves forward by stride until it reaches or passes the
                            // stored index; an entry counts only on an exact hit.
                            while (destIndex < index)
                                destIndex += stride;

                            if (destIndex == index)
                                count++;
                        }

                        double[] destData = new double[count];
                        int[] destIndexes = new int[count];
                        count = 0;
                        destIndex = startIndex;
                        for (int sourceIndex = firstIndex; sourceIndex < lastIndex; sourceIndex++)
                        {
                            int index = indexes[sourceIndex];
                            while (destIndex < index)
                                destIndex += stride;

                            if (destIndex == index)
                            {
                                destData[count] = this.data[sourceIndex];
                                // Maps a source position to its place in the subvector. For
                                // example, index 8 with start 2 and stride 3 becomes (8 - 2) / 3 =
                                // 2.
                                destIndexes[count] = (index - startIndex) / stride;
                                count++;
                            }
                        }

                        return Vector.CreateSparse(
                            1 + (Math.Abs(endIndex - startIndex)) / stride,
                            destIndexes, destData);
                    }

                case Intent.Copy:
                    if (stride == 1)
                    {
                        // The stored entries in range are copied out, then moved so that
                        // startIndex becomes position 0.
                        int newCount = Math.Max(0, lastIndex - firstIndex);
                        double[] newValues = new double[newCount];
                        int[] newIndexes = new int[newCount];
                        Array.Copy(data, firstIndex, newValues, 0, newCount);
                        Array.Copy(indexes, firstIndex, newIndexes, 0, newCount);
                        for (int i = 0; i < newCount; i++)
                            newIndexes[i] -= startIndex;

                        return Vector.CreateSparse(
                            1 + (Math.Abs(endIndex - startIndex)),
                            newIndexes, newValues);
                    }
                    else
                    {
                        // Quick exit if there are no elements at all
                        if (firstIndex == lastIndex)
                            return Vector.CreateSparse(
                                1 + (Math.Abs(endIndex - startIndex)) / stride);
                        // Count how many indexes there are:
                        int count = 0;
                        int destIndex = startIndex;
                        for (int sourceIndex = firstIndex; sourceIndex < lastIndex; sourceIndex++)
                        {
                            int index = indexes[sourceIndex];
                            while (destIndex < index)
                                destIndex += stride;

                            if (destIndex == index)
                                count++;
                        }

                        double[] destData = new double[count];
                        int[] destIndexes = new int[count];
                        count = 0;
                        destIndex = startIndex;
                        for (int sourceIndex = firstIndex; sourceIndex < lastIndex; sourceIndex++)
                        {
                            int index = indexes[sourceIndex];
                            while (destIndex < index)
                                destIndex += stride;

                            if (destIndex == index)
                            {
                                destData[count] = this.data[sourceIndex];
                                destIndexes[count] = (index - startIndex) / stride;
                                count++;
                            }
                        }

                        return Vector.CreateSparse(
                            1 + (Math.Abs(endIndex - startIndex)) / stride,
                            destIndexes, destData);
                    }
                default:
                    throw new ArgumentOutOfRangeException("intent");
            }
        }

        public override Vector Clone(CloningMethod method)
        {
            int[] newIndexes = new int[NonzeroCount];
            Array.Copy(indexes, newIndexes, this.NonzeroCount);

            double[] newValues = new double[NonzeroCount];
            Array.Copy(data, newValues, NonzeroCount);

            return Vector.CreateSparse(length, newIndexes, newValues);
        }

        public override void CloneData()
        {
            double[] newValues = new double[nonZeroCount];
            Array.Copy(data, newValues, nonZeroCount);
            this.data = newValues;

            int[] newIndexes = new int[nonZeroCount];
            Array.Copy(indexes, newIndexes, nonZeroCount);
            this.indexes = newIndexes;
        }

        /// <summary>
        /// Expands to full storage with one entry per position, indexes 0 to length - 1, so dense
        /// kernels can use data with the same positions as a dense array.
        /// </summary>
        void EnsureWritable()
        {
            double[] newData = new double[length];
            int[] newIndexes = new int[length];
            for (int j = 0; j < length; j++)
                newIndexes[j] = j;

            for (int i = 0; i < nonZeroCount; i++)
                newData[indexes[i]] = data[i];

            this.data = newData;
            indexes = newIndexes;
            nonZeroCount = length;
        }

        /// <summary>
        /// indexMap must keep the relative order of the stored indexes, since the entries are not
        /// sorted again afterwards.
        /// </summary>
        internal void Remap(int[] indexMap, int newLength)
        {
            // Just update the indexes, nothing else to be done:
            this.length = newLength;
            for (int i = 0; i < nonZeroCount; i++)
                indexes[i] = indexMap[indexes[i]];
        }

        #region IEnumerable<IndexValuePair<double>> Members

        /// <summary>
        /// Returns an enumeration of the nonzero elements of the vector.
        /// </summary>
        /// <returns>An enumeration of the nonzero elements of the vector.</returns>
        /// <remarks>
        /// <para>This method returns an explicit enumeration of the nonzero
        /// elements of the vector. There is not guarantee that any zero
        /// element is present in the enumeration.</para>
        /// <para>If the vector contains elements that are not represented
        /// in the internal data structure (for example because this vector
        /// is a subvector of a general vector), then the corresponding
        /// elements are skipped by this enumeration.</para>
        /// </remarks>
        public override IEnumerable<IndexValuePair> NonzeroComponents
        {
            get
            {
                for (int j = 0; j < nonZeroCount; j++)
                    yield return new IndexValuePair(indexes[j], data[j]);
            }
        }

        #endregion

        #region IHasSparseStorage <double> Members

        /// <summary>
        /// Exposes the live arrays without copying; the returned storage shares them with this
        /// vector.
        /// </summary>
        SparseArray<double> ISparseVector<double>.GetStoredEntries()
        {
            return new SparseArray<double>(nonZeroCount, indexes, data);
        }

        #endregion

        /// <summary>
        /// Adds an index with no value; the matching data slot is filled later, for example by
        /// GetNonzeroData.
        /// </summary>
        internal void Append(int index)
        {
            int newCount = nonZeroCount;
            if (newCount == indexes.Length)
                Resize(GetDefaultInitialCapacity());

            indexes[newCount] = index;
            nonZeroCount++;
        }
        /// <summary>
        /// Gathers values from a dense array at the stored positions and clears those positions in
        /// it, so the array can be reused as an all-zero workspace.
        /// </summary>
        internal void GetNonzeroData(double[] values)
        {
            int count = nonZeroCount;
            double[] vectorData = this.data;
            int[] vectorIndexes = this.indexes;
            for (int j = 0; j < count; j++)
            {
                int k = vectorIndexes[j];
                vectorData[j] = values[k];
                values[k] = 0;
            }
        }

        #region Debuggger display

        class SparseVectorDebugView
        {
            SparseVector vector;

            public SparseVectorDebugView(SparseVector vector)
            {
                this.vector = vector;
            }

            public int Length
            {
                get { return vector.Length; }
            }

            public int NonzeroCount
            {
                get { return vector.nonZeroCount; }
            }

            public List <IndexValuePair> Data
            {
                get { return new List <IndexValuePair>(vector.NonzeroComponents); }
            }
        }

        #endregion
    }
}
