using Extreme.Collections;
using Extreme.Mathematics.Optimization;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Extreme.Mathematics.LinearAlgebra;
using System.Linq;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
	/// <summary>
	/// Represents a sparse vector.
	/// </summary>
	/// <typeparam name="T">Type of the components of the vector.</typeparam>
	[DebuggerTypeProxy(typeof(SparseVector<>.DebugView))]
	public sealed class SparseVector<T> : Vector<T>, ISparseVector<T>, IDenseArrayOperations<T>
	{
		#region Private fields

		private T[] storedValues;
		private int[] storedIndexes;
		private int storedCount;

		private bool keepZeros;
		#endregion

		#region Constructors

		#region Internal constructors

		internal SparseVector(int length, T[] values, int[] indexes)
			: base(length)
		{
			storedValues = values;
			storedIndexes = indexes;
			storedCount = values.Length;
		}

		#endregion

		/// <summary>
		/// Creates a new sparse vector with the specified length.
		/// </summary>
		public SparseVector(int length)
            : this(length, Math.Min(4, length))
		{
		}

		/// <summary>
		/// Creates a new sparse vector with the specified length and capacity.
		/// </summary>
		public SparseVector(int length, int capacity)
			: base(length)
		{
			if (capacity < 0 || capacity > length)
			    throw new ArgumentOutOfRangeException("capacity");

			storedValues = new T[capacity];
			storedIndexes = new int[capacity];
		}

		/// <summary>
		/// Creates a new sparse vector with the specified length and number of expected nonzero entries.
		/// </summary>
		public SparseVector(int length, double fillFactor)
			: base(length)
		{
			if (fillFactor <= 0.0 || fillFactor > 1.0)
			    throw new ArgumentOutOfRangeException("fillFactor");

			var capacity = Math.Min(1, (int)(fillFactor * length));

			storedValues = new T[capacity];
			storedIndexes = new int[capacity];
		}

		/// <summary>
		/// Creates a new sparse vector from the given indexes and values.
		/// </summary>
		/// <param name="indexes">The array of indexes.</param>
		/// <param name="values">The array of values.</param>
		/// <remarks>The arrays are required to have the same length.
		/// Elements of <em>indexes</em> must lie in the half-open interval 
		/// [0, <em>length</em>).</remarks>
		public SparseVector(int length, int[] indexes, T[] values)
			: base(length)
		{
			if (indexes == null)
			    throw new ArgumentNullException("indexes");
			if (values == null)
			    throw new ArgumentNullException("values");
			if (indexes.Length != values.Length)
			    ThrowHelper.ThrowDimensionMismatch("indexes", "values");

			for (int i = 0; i < indexes.Length; i++)
			{
				if (indexes[i] < 0 || indexes[i] >= length)
				    throw new ArgumentException();
			}

			storedIndexes = (int[])indexes.Clone();
			storedValues = (T[])values.Clone();
			storedCount = storedIndexes.Length;

			if (storedCount <= 1)
			    // There's no sorting or aggregating to do
			    return;

			// Sort
			ArrayHelpers.SortByKeys<T>(storedIndexes, storedValues, 0, storedIndexes.Length);

			// Aggregate
			int numRemovals = 0;
			// Entries are now sorted by index, so equal indexes sit next to each other. The merge
			// below folds each run of duplicates into its first slot, so duplicate indexes are
			// summed rather than rejected.
			int index = storedIndexes[0];
			int ipos = 0;

            // ipos is the write slot for the last distinct index and i is the read slot. Since
            // ipos <= i, compaction in place never overwrites an entry that has not been read yet.
            for (int i = 1; i < storedIndexes.Length; i++)
			{
				if (storedIndexes[i] == index)
				{
					storedValues[ipos] = Operations<T>.Add(storedValues[ipos], storedValues[i]);
					numRemovals++;
				}
				else
				{
					ipos++;
					index = storedIndexes[i];
					storedIndexes[ipos] = index;
					storedValues[ipos] = storedValues[i];
				}
			}

			// Only the count shrinks. Slots past storedCount keep stale data and the arrays keep
			// their original length. Example: indexes {3,1,3} with values {a,b,c} becomes {1,3}
			// with {b,a+c}, and the count is 2.
			storedCount -= numRemovals;
		}

		#endregion

		#region Private and internal members

		internal bool KeepZeros
		{
			get { return keepZeros; }
			set
			{
				keepZeros = value;
				// Turning zero retention off also trims the storage arrays to the current count.
				if (!value)
				    Compact();
			}
		}

		bool TryFind(int index, out int position)
		{
			return ArrayHelpers.BinarySearch(storedIndexes, 0, storedCount, index, out position);
		}

		bool TryFind(int index, int startPosition, out int position)
		{
			return ArrayHelpers.BinarySearch(storedIndexes, startPosition, storedCount - startPosition, index, out position);
		}

		/// <summary>
		/// Grows both parallel arrays together so they always share one capacity. If the capacity
		/// is already at least minCapacity, nothing is reallocated. Otherwise growth starts from at
		/// least 4 and multiplies by 1.5. Example: capacity 4 with minCapacity 9 goes 4, 6, 9.
		/// </summary>
		internal void EnsureCapacity(int minCapacity)
		{
			var newCapacity = storedValues.Length;

			if (newCapacity < minCapacity)
			{
				newCapacity = Math.Max(4, newCapacity);
				while (newCapacity < minCapacity)
				{
					newCapacity += newCapacity / 2;
				}

				var newValues = new T[newCapacity];
				System.Array.Copy(storedValues, 0, newValues, 0, storedCount);
				storedValues = newValues;

				var newIndexes = new int[newCapacity];
				System.Array.Copy(storedIndexes, 0, newIndexes, 0, storedCount);
				storedIndexes = newIndexes;
			}
		}

		int GetGrowthCapacity()
		{
			// Doubles the count but never exceeds Length, since a vector cannot hold more stored
			// entries than components. Example: Length 10 with 6 entries gives 10, not 12.
			return Math.Min(Length, Math.Max(2, 2 * storedCount));
		}

		int GetIncrementalCapacity()
		{
			return Math.Max(2, 3 * storedCount / 2);
		}

		/// <summary>
		/// Appends without searching or sorting. The caller must add indexes in increasing order,
		/// or restore the order later, because every lookup assumes sorted indexes.
		/// </summary>
		internal void AppendEntry(T value, int index)
		{
			var position = storedCount;
			if (position == storedIndexes.Length)
			    this.EnsureCapacity(this.GetGrowthCapacity());

			storedIndexes[position] = index;
			storedValues[position] = value;

			storedCount++;
		}

		/// <summary>
		/// Appends another vector's stored entries as they are, with no merge of duplicate indexes.
		/// The result stays sorted only if all of the incoming indexes are greater than the
		/// existing ones.
		/// </summary>
		internal void AppendEntries(ISparseVector<T> vector)
		{
			var slice = vector.GetStoredEntries();

			var requiredCapacity = storedCount + slice.Size;
			if (requiredCapacity > storedIndexes.Length)
			    this.EnsureCapacity(Math.Max(2 * storedIndexes.Length, requiredCapacity));

			System.Array.Copy(slice.Indexes, slice.Beg, storedIndexes, storedCount, slice.Size);
			System.Array.Copy(slice.Values, slice.Beg, storedValues, storedCount, slice.Size);
			storedCount += slice.Size;
		}

		internal void dok()
		{
			ArrayHelpers.SortByKeys<T>(storedIndexes, storedValues, 0, storedCount);
		}

		/// <summary>
		/// position is where index belongs in sorted order, as reported by TryFind when no match is
		/// found. Zeros are never inserted here, so explicitly stored zeros only come from other
		/// paths.
		/// </summary>
		void InsertAt(T value, int index, int position)
		{
			if (Operations<T>.IsZero(value))
			    return;

			if (storedCount == storedValues.Length)
			    this.EnsureCapacity(this.GetGrowthCapacity());

			// Shift the tail up by one before writing, so the new entry can go at position without
			// losing the entry already there.
			System.Array.Copy(storedValues, position, storedValues, position + 1, storedCount - position);
			System.Array.Copy(storedIndexes, position, storedIndexes, position + 1, storedCount - position);

			storedValues[position] = value;
			storedIndexes[position] = index;

			storedCount++;
		}

		void RemoveAt(int position)
		{
			// Decrement first so the copy length storedCount - position counts exactly the entries
			// after the removed slot.
			storedCount--;
			System.Array.Copy(storedValues, position + 1, storedValues, position, storedCount - position);
			System.Array.Copy(storedIndexes, position + 1, storedIndexes, position, storedCount - position);
		}

		/// <summary>
		/// Reallocates the array of nonzero entries so that its capacity is equal to the
		/// number of currently stored nonzero entries.
		/// </summary>
		public void Compact()
		{
			// A fully dense vector is not reallocated. Otherwise capacity becomes exactly
			// storedCount, so the next insertion has to grow the arrays again.
			if (storedCount == Length) // Optimization
			    return;


			var newValues = new T[storedCount];
			System.Array.Copy(storedValues, 0, newValues, 0, storedCount);
			storedValues = newValues;

			var newIndexes = new int[storedCount];
			System.Array.Copy(storedIndexes, 0, newIndexes, 0, storedCount);
			storedIndexes = newIndexes;
		}
		#endregion


		/// <summary>
		/// Attempts to ensure that the given indexes are zero-based indexes of
		/// writable array locations.
		/// </summary>
		/// <param name="startIndex">The first index to check.</param>
		/// <param name="endIndex">The last index to check.</param>
		/// <returns>
		/// True if the indexes are already writable or can be made writable, otherwise false.
		/// </returns>
		public override bool TryEnsureWritable(int startIndex, int endIndex)
		{
			if (Attributes.IsReadOnly)
			    return false;

			// For storage restricted in the way OH.AB tests, only positions that already hold an
			// entry count as writable. A single missing index in the range makes the whole call
			// fail.
			if (Attributes.HasReadOnlyElements)
			{
				for (int i = startIndex; i < endIndex; i++)
				{
					int index;
					if (!TryFind(i, out index))
					    return false;
				}
			}

			// Copy shared storage before allowing writes, so writes through this vector do not
			// show up in the vector it shares with.
			if (!Attributes.OwnsStorage)
			    CloneData();

			return true;
		}

		/// <summary>
		/// Attempts to ensure that the given index is a zero-based index of a writable array
		/// location.
		/// </summary>
		/// <param name="index">The index to check.</param>
		/// <returns>True if the index is already be writable or can be made writable,
		/// otherwise false.</returns>
		public override bool TryEnsureWritable(int index)
		{
			if (Attributes.IsReadOnly)
			    return false;

			if (Attributes.HasReadOnlyElements)
			{
				int position;
				if (!TryFind(index, out position))
				    return false;
			}

			if (!Attributes.OwnsStorage)
			    CloneData();

			return true;
		}


		/// <summary>
		/// Returns the value of the component at the specified index.
		/// </summary>
		/// <param name="index">The index of the component
		/// to return.</param>
		/// <returns>The value of the component at the given index.</returns>
		public override T GetValue(int index)
		{
			int ipos;
			return this.TryFind(index, out ipos) ? storedValues[ipos] : Operations<T>.Zero;
		}

		/// <summary>
		/// position is a cursor for reading indexes in increasing order. When index is past the
		/// cursor entry, the search starts just after the cursor and moves the cursor to the match.
		/// Misses leave the cursor unchanged, or at the search result when the search runs.
		/// </summary>
		internal T doj(int index, ref int position)
		{
			if (position == storedCount)
			    return Operations<T>.Zero;

			var currentIndex = storedIndexes[position];
			if (index < currentIndex)
			    return Operations<T>.Zero;

			if (currentIndex == index)
			    return storedValues[position];

			if (this.TryFind(index, position + 1, out position))
			    return storedValues[position];

			return Operations<T>.Zero;
		}

		/// <summary>
		/// Sets the specified component in the collection.
		/// </summary>
		/// <param name="index">The index of the component
		/// to set.</param>
		/// <param name="value">The value to assign to the component.</param>
		public override void SetValue(T value, int index)
		{
			int ipos;
			if (this.TryFind(index, out ipos))
			{
				// Writing a zero to an existing entry removes it, unless zeros are being kept. A
				// missing entry stays missing, since writing zero there changes nothing.
				if (Operations<T>.IsZero(value) && !keepZeros)
				    this.RemoveAt(ipos);
				else
				    storedValues[ipos] = value;
				return;
			}

			if (!Operations<T>.IsZero(value))
			    this.InsertAt(value, index, ipos);
		}

		/// <summary>
		/// Like SetValue, but takes a cursor from the previous call so sequential writes avoid a
		/// full search. Unlike SetValue, it removes zeros even when keepZeros is set.
		/// </summary>
		internal void SetValueWithCursor(T value, int index, ref int position)
		{

			var isZero = Operations<T>.IsZero(value);

			if (position == 0)
			{
				// Position 0 handles a new first entry. It prepends directly when the index
				// precedes every stored index.
				if (storedCount == 0 || index < storedIndexes[0])
				{
					if (!isZero)
					    this.InsertAt(value, index, position);
					return;
				}
				position = 0;
			}
			else if (position < storedCount)
			{
				var current = storedIndexes[position];
				if (current == index)
				{
					if (isZero)
					    this.RemoveAt(position);
					else
					    storedValues[position] = value;
					return;
				}

				if (current < index)
				{
					position++;
				}
				else
				{
					// The index falls between the previous entry and the cursor entry, so it
					// belongs exactly at the cursor.
					if (storedIndexes[position - 1] < index)
					{
						if (!isZero)
						    this.InsertAt(value, index, position);
						return;
					}
					// The cursor is past the target, so a fallback search over the whole array is
					// needed.
					position = 0;
				}
			}
			else
			{

				if (storedIndexes[position - 1] < index)
				{
					if (!isZero)
					    this.InsertAt(value, index, position);
					return;
				}
				position = 0;
			}

			// The fallback search starts from the adjusted cursor. It also leaves position at the
			// insertion point for use by the next call.
			if (this.TryFind(index, position, out position))
			{
				if (isZero)
				    this.RemoveAt(position);
				else
				    storedValues[position] = value;
				return;
			}

			if (!isZero)
			    this.InsertAt(value, index, position);
		}

		/// <summary>Copies the vector into the specified vector.</summary>
		/// <param name="vector">The vector to copy to.</param>
		/// <param name="index">The zero-based index at which the copying begins
		/// in the destination vector.</param>
		/// <returns>The destination vector.</returns>
		public override Vector<T> CopyTo(Vector<T> vector, int index)
		{
			if (vector == null)
			    throw new ArgumentNullException("vector");

			if (index < 0)
			    throw new ArgumentOutOfRangeException("index");

			if ((index + Length) > vector.Length)
			    throw Vector<T>.CreateTooShortException("vector");

			// Zero-out the entries in vector where this is zero
			if (index == 0 && vector.Length == Length)
			    vector.SetToZero();
			else
				vector.GetSubvector(index, index + Length - 1).SetToZero();

			// Add in the nonzero elements
			for (int i = 0; i < storedCount; i++)
			    vector.SetValue(storedValues[i], storedIndexes[i] + index);

			return vector;
		}


		/// <summary>Divides this vector elementwise by a vector and stores the result in this vector.</summary>
		/// <param name="vector">The vector to divide this vector by.</param>
		/// <returns>This vector.</returns>
		public override Vector<T> ElementwiseDivideInPlace(Vector<T> vector)
		{
			if (vector == null)
			    throw new ArgumentNullException("vector");

			if (Length != vector.Length)
			    ThrowHelper.ThrowDimensionMismatch("vector");

			// Only stored entries are divided. Components that are zero here stay zero, without
			// computing 0 divided by the other vector's value.
			for (int i = 0; i < storedCount; i++)
			    storedValues[i] = Operations<T>.Divide(storedValues[i], vector.GetValue(storedIndexes[i]));

			return this;
		}

		/// <summary>Multiplies a vector with this vector and stores the result in this vector.</summary>
		/// <param name="vector">The vector to multiply with this vector.</param>
		/// <returns>This vector.</returns>
		public override Vector<T> ElementwiseMultiplyInPlace(Vector<T> vector)
		{
			if (vector == null)
			    throw new ArgumentNullException("vector");

			if (Length != vector.Length)
			    ThrowHelper.ThrowDimensionMismatch("vector");

			var removed = 0;

			// Move entries and drop entries that become zero
			for (var i = 0; i < storedCount; i++)
			{
				var factor = vector.GetValue(storedIndexes[i]);

				if (Operations<T>.IsZero(factor))
				    removed++;
				else
				{
					storedValues[i - removed] = Operations<T>.Multiply(storedValues[i], factor);
					storedIndexes[i - removed] = storedIndexes[i];
				}
			}

			// Adjust number of nonzero entries
			storedCount -= removed;

			return this;
		}

		/// <summary>
		/// Adds a value to this vector at the specified location.
		/// </summary>
		/// <param name="index">The zero-based index of the location to add the value to.</param>
		/// <param name="value">The value to add.</param>
		public void AddAt(int index, T value)
		{
			if (Operations<T>.IsZero(value))
			    return;

			int ipos;
			if (this.TryFind(index, out ipos))
			    storedValues[ipos] = Operations<T>.Add(storedValues[ipos], value);
			else
			    this.InsertAt(value, index, ipos);
		}

		/// <summary>
		/// Subtracts a specified value from this vector at the specified location.
		/// </summary>
		/// <param name="index">The zero-based index of the location to subtract the value from.</param>
		/// <param name="value">The value to subtract.</param>
		public void SubtractAt(int index, T value)
		{
			if (Operations<T>.IsZero(value))
			    return;

			int ipos;
			if (this.TryFind(index, out ipos))
			    storedValues[ipos] = Operations<T>.Subtract(storedValues[ipos], value);
			else
			    this.InsertAt(Operations<T>.Negate(value), index, ipos);
		}

		/// <summary>
		/// Multiplies this vector at the specified location with a specified value.
		/// </summary>
		/// <param name="index">The zero-based index of the location to multiply the value with.</param>
		/// <param name="value">The value to multiply with.</param>
		public void MultiplyAt(int index, T value)
		{
			int ipos;
			if (this.TryFind(index, out ipos))
			    storedValues[ipos] = Operations<T>.Multiply(storedValues[ipos], value);
			else if (!Operations<T>.IsFinite(value))
				    this.InsertAt(default(T), index, ipos);
		}

		/// <summary>
		/// Divides this vector at the specified location by a specified value.
		/// </summary>
		/// <param name="index">The zero-based index of the location to divide the value with.</param>
		/// <param name="value">The value to divide with.</param>
		public void DivideAt(int index, T value)
		{
			int ipos;
			if (this.TryFind(index, out ipos))
			    storedValues[ipos] = Operations<T>.Divide(storedValues[ipos], value);
			else if (Operations<T>.IsZero(value))
				    this.InsertAt(default(T), index, ipos);
		}

		/// <summary>
		/// Returns the sum of the components in the current vector. 
		/// </summary>
		/// <returns>The sum of the components in the current vector.</returns>
		public override T Sum()
		{
			T s = Operations<T>.Zero;
			for (int i = 0; i < storedCount; i++)
			    s = Operations<T>.Add(s, storedValues[i]);
			return s;
		}


		/// <summary>
		/// Converts this vector to an array.
		/// </summary>
		/// <returns>An array containing the components of this vector.</returns>
		public override T[] ToArray()
		{
			T[] array = new T[Length];
			for (int i = 0; i < storedCount; i++)
			    array[storedIndexes[i]] = storedValues[i];

			return array;
		}


		/// <summary>Gets whether this vector is sparse.</summary>
		/// <value>Always true.</value>
		public override bool IsSparse
		{
			get { return true; }
		}

		/// <summary>
		/// Returns the number of nonzero entries in this sparse vector.
		/// </summary>
		/// <value>The number of nonzero entries. For nonsparse vectors this will always equal the <see cref="Vector{T}.Length">Length</see>.</value>
		public override int NonzeroCount
		{
			get { return storedCount; }
		}

		/// <summary>
		/// Returns this vector as a sparse vector.
		/// </summary>
		/// <returns>This vector as a sparse vector.</returns>
		public override SparseVector<T> ToSparseVector()
		{
			// A sparse vector by definition is a SparseVecor<T>
			// so we return a copy of this
			int[] indexes = new int[NonzeroCount];
			Array.Copy(storedIndexes, indexes, indexes.Length);
			T[] values = new T[NonzeroCount];
			Array.Copy(storedValues, values, values.Length);
			return CreateSparse(Length, indexes, values);
		}

		/// <summary>
		/// Determines whether the value at the specified index in the collection can be set.
		/// </summary>
		/// <param name="index">The index to test.</param>
		/// <returns>True if the value at the specified index in the collection can be set,
		/// otherwise false.</returns>
		public override bool IsElementWritable(int index)
		{
			// A sparse vector can always assign a value at an arbitrary location
			return true;
		}


		/// <summary>
		/// Sets all of the components in this vector to a specified value.
		/// </summary>
		/// <param name="value">The value to set.</param>
		/// <returns>The modified vector.</returns>
		public override Vector<T> SetValue(T value)
		{
			if (Operations<T>.IsZero(value))
			{
				// Setting every component to zero just empties the count and keeps the capacity.
				storedCount = 0;
				return this;
			}

			// A nonzero fill makes every component stored, so capacity must reach Length.
			if (storedValues.Length < Length)
			{
				storedValues = new T[Length];
				storedIndexes = new int[Length];
			}

			for (int i = 0; i < Length; i++)
			{
				storedValues[i] = value;
				storedIndexes[i] = i;
			}
			storedCount = Length;

			return this;
		}


		/// <summary>Permutes the components of this vector.</summary>
		/// <param name="permutation">The permutation.</param>
		/// <param name="inverse">Set to true if the permutation is applied inversely.</param>
		public override void Permute(Permutation permutation, bool inverse)
		{
			if (permutation == null)
			    return;

			if (inverse)
			{
				for (int i = 0; i < storedCount; i++)
				    storedIndexes[i] = permutation.Inverse(storedIndexes[i]);
			}
			else
			{
				for (int i = 0; i < storedCount; i++)
				    storedIndexes[i] = permutation[storedIndexes[i]];
			}

			// Permuting indexes breaks the sort order, so the entries are sorted again afterwards.
			ArrayHelpers.SortByKeys<T>(storedIndexes, storedValues, 0, storedCount);

		}

		/// <summary>
		/// Drops every entry whose absolute value is below threshold, compacting in place in one
		/// pass. Entries exactly equal to threshold are kept.
		/// </summary>
		internal SparseVector<T> DropSmall(T threshold)
		{
			int numRemovals = 0;
			for (int i = 0; i < this.storedCount; ++i)
			{
				var value = storedValues[i];
				if (Operations<T>.Compare(Operations<T>.Abs(value), threshold) < 0)
				    ++numRemovals;
				else if (numRemovals > 0)
				{
					storedValues[i - numRemovals] = value;
					storedIndexes[i - numRemovals] = storedIndexes[i];
				}
			}
			storedCount -= numRemovals;
			return this;
		}

		/// <summary>
		/// Removes all entries that fulfil a specified condition.
		/// </summary>
		/// <param name="condition">A function that returns true for the values of entries to remove.</param>
		public void DropEntries(Func<T, bool> condition)
		{
			if (condition == null)
			    throw new ArgumentNullException("condition");

			int numRemovals = 0;
			for (int i = 0; i < this.storedCount; ++i)
			{
				var value = storedValues[i];
				if (condition(value))
				    ++numRemovals;
				else if (numRemovals > 0)
				{
					storedValues[i - numRemovals] = value;
					storedIndexes[i - numRemovals] = storedIndexes[i];
				}
			}
			storedCount -= numRemovals;
		}

        /// <summary>Adds the specified scaled vector in-place to this one.</summary>
        /// <param name="factor">The factor.</param>
        /// <param name="vector">The vector.</param>
        /// <returns>This vector.</returns>
        /// <remarks>
        ///   <para>
        ///     This call is a shortcut for the <c>MathOperations.MultiplyAndAdd()</c>
        ///   method, but without the extra allocation.
        ///   </para>
        /// </remarks>
        /// <seealso cref="M:Extreme.Mathematics.MathOperations`1.MultiplyAndAdd(`0,Extreme.Mathematics.LinearAlgebra.Vector{`0})"/>
        public override Vector<T> AddScaledInPlace(T factor, Vector<T> vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");

            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            if (Operations<T>.IsZero(factor))
                return this;

            var rvec = vector as DenseVector<T>;
            if (rvec != null)
            {
                // Adding a dense vector fills in every component, so this vector switches to fully
                // dense storage first. After that, storedValues lines up one to one with the dense
                // storage.
                this.MakeDense();

                CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(Length, factor,
                    rvec.Storage, new ArraySlice<T>(this.storedValues));

                return this;
            }

            var rvec2 = vector as SparseVector<T>;
            if (rvec2 != null)
            {
                // Each scaled entry goes through AddAt, which inserts or accumulates and skips
                // zero products.
                for (int i = 0; i < rvec2.storedCount; ++i)
                    this.AddAt(rvec2.storedIndexes[i], Operations<T>.Multiply(factor, rvec2.storedValues[i]));

                return this;
            }

            return base.AddScaledInPlace(factor, vector);
        }


		/// <summary>
		/// Adds factor times this vector into the dense array y, touching only the stored indexes.
		/// </summary>
		internal void AddScaledToArray(T[] y, T factor)
		{
			if (Operations<T>.IsZero(factor))
				// Optimization
			    return;

			CoreImplementations<T>.SparseBlas.ScaleAndAddInPlace(this.storedCount, factor, this.storedValues, this.storedIndexes, ArrayHelpers.AsSlice<T>(y));
		}

		void IDenseArrayOperations<T>.AddScaledToArray(T[] y, T factor)
		{
			this.AddScaledToArray(y, factor);
		}


		/// <summary>
		/// Dot product with a dense array. x must have at least Length elements, or at least cover
		/// every stored index.
		/// </summary>
		internal T DotWithArray(T[] x)
		{
			var indices = storedIndexes;
			var values = storedValues;

			var result = Operations<T>.Zero;
			var numNonzeros = storedCount;
			for (int i = 0; i < numNonzeros; i++)
			    result = Operations<T>.Add(result, Operations<T>.Multiply(
			        x[indices[i]], values[i]));
			return result;
		}

		T IDenseArrayOperations<T>.DotWithArray(T[] x)
		{
			return this.DotWithArray(x);
		}

		/// <summary>Multiplies this vector with a scalar and stores the result
		/// in this vector.</summary>
		/// <param name="factor">The scalar to multiply with.</param>
		/// <returns>The product of this vector with the specified scalar.</returns>
		public override Vector<T> MultiplyInPlace(T factor)
		{
			if (Length > 0)
			    CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(storedCount, factor, new ArraySlice<T>(storedValues));

			return this;
		}


		/// <summary>
		/// Returns the dot product of this vector and another vector.
		/// </summary>
		public override T DotProduct(Vector<T> vector)
		{
			if (vector == null)
			    throw new ArgumentNullException("vector");

			if (Length != vector.Length)
			    ThrowHelper.ThrowDimensionMismatch("vector");

			// With at most one stored entry, one lookup in the other vector is enough.
			switch (storedCount)
			{
				case 0: return Operations<T>.Zero;
				case 1: return Operations<T>.Multiply(storedValues[0], vector.GetValue(storedIndexes[0]));
			}

			var rvec = vector as ISparseVector<T>;
			if (rvec != null)
			{
				var rslice = rvec.GetStoredEntries();
				switch (rslice.Size)
				{
					case 0: return Operations<T>.Zero;
					case 1:
						int hpos = rslice.Beg;
						int ipos;
						if (TryFind(rslice.Indexes[hpos], out ipos))
						    return Operations<T>.Multiply(storedValues[ipos], rslice.Values[hpos]);
						return Operations<T>.Zero;
				}

				// If the second vector is sparse and contains a different amount
				// of entries, let the sparse dot product class deal with it.
				return SparseVectorDotProduct<T>.DotProduct(this, (ISparseVector<T>)vector);
			}

			// If the other vector is a dense vector, call out to optimized kernels
			var dvector = vector as DenseVector<T>;
			if (dvector != null)
			    return CoreImplementations<T>.SparseBlas.DotProduct(storedCount,
			        storedValues, storedIndexes, dvector.Storage);

			var values = storedValues;
			var indexes = storedIndexes;

			var result = Operations<T>.Zero;

			for (int i = 0; i < storedCount; i++)
			    result = Operations<T>.Add(result, Operations<T>.Multiply(values[i], vector.GetValue(indexes[i])));

			return result;
		}
		protected override T NormInternal(int order)
		{
			if (storedCount == 0)
			    return Operations<T>.Zero;

			switch (order)
			{
				case 1:
					return CoreImplementations<T>.LinearAlgebra.OneNorm(storedCount, new ArraySlice<T>(storedValues));
				case 2:
					return CoreImplementations<T>.LinearAlgebra.TwoNorm(storedCount, new ArraySlice<T>(storedValues));
			}

			var s = Operations<T>.Zero;
			var p = 0;
			var e = 0;
			while (e < storedCount)
			{
				s = Operations<T>.Add(s, Operations<T>.Pow(Operations<T>.Abs(storedValues[p]), order));
				p++;
				e++;
			}

			return Operations<T>.Pow(s, Operations<T>.Reciprocal(Operations<T>.FromInt32.Invoke(order)));
		}

		protected override T NormInternal(T order)
		{
			var num = Operations<T>.Zero;

			for (var i = 0; i < storedCount; ++i)
				num = Operations<T>.Add(num, Operations<T>.Pow(Operations<T>.Abs(storedValues[i]), order));

			return Operations<T>.Pow(num, Operations<T>.Reciprocal(order));
		}

		/// <summary>
		/// Returns the index of the component with the maximum value.
		/// </summary>
		/// <returns>The index of the component with the maximum value. If the vector has
		/// length zero, the return value is -1.</returns>
		public override int MaxIndex()
		{
			if (Length == 0)
			    return -1;

			if (storedCount == 0)
			    return 0;

			int r = (storedCount < Length) ? -1 : storedIndexes[0];
			T m = (storedCount < Length) ? Operations<T>.Zero : storedValues[0];
			int p = 0;
			while (p < storedCount)
			{
				T value = storedValues[p];
				if (Operations<T>.Compare(value, m) > 0)
				{
					m = value;
					r = storedIndexes[p];
				}
				p++;
			}

			// No stored value beat the starting value, so a zero is the maximum. Return the first
			// index that is unstored or holds an explicit zero.
			if (r < 0)
			{
				for (p = 0; p < storedCount; p++)
				{
					// Indexes are sorted and distinct, so the first slot whose index exceeds its
					// position marks a gap. Example: indexes {0,1,4} show the gap at 2.
					if (storedIndexes[p] > p || Operations<T>.IsZero(storedValues[p]))
					    return p;
				}
				// When every slot matches its position up to storedCount, the first unstored index
				// is storedCount.
				return storedCount < Length ? storedCount : -1;
			}
			return r;
		}
		/// <summary>
		/// Returns the index of the component with the largest absolute value.
		/// </summary>
		/// <returns>The index of the component with the largest absolute value.</returns>
		public override int AbsoluteMaxIndex()
		{
			if (storedCount == 0)
			    return 0;

			return storedIndexes[CoreImplementations<T>.LinearAlgebra.AbsoluteMaxIndex(storedCount, new ArraySlice<T>(storedValues))];
		}

		/// <summary>
		/// Returns the index of the component with the minimum value.
		/// </summary>
		/// <returns>The index of the component with the minimum value. If the vector has
		/// length zero, the return value is -1.</returns>
		public override int MinIndex()
		{
			if (Length == 0)
			    return -1;

			if (storedCount == 0)
			    return 0;

			var r = (storedCount < Length) ? -1 : storedIndexes[0];
			// Same approach as MaxIndex, looking for values strictly below zero when gaps exist.
			T m = (storedCount < Length) ? Operations<T>.Zero : storedValues[0];
			var p = 0;
			while (p < storedCount)
			{
				if (Operations<T>.Compare(storedValues[p], m) < 0)
				{
					m = storedValues[p];
					r = storedIndexes[p];
				}
				p++;
			}

			if (r == -1)
			{
				for (p = 0; p < storedCount; p++)
				{
					if (storedIndexes[p] > p || Operations<T>.IsZero(storedValues[p]))
					    return p;
				}

				// Last element must be non-zero at this spot
				return storedCount < Length ? storedCount : -1;
			}
			return r;
		}

		/// <summary>Returns the index of the element with the minimum absolute value.</summary>
		/// <returns>The index of the element with the minimum absolute value. If the collection is empty, -1 is returned.</returns>
		public override int AbsoluteMinIndex()
		{
			if (Length == 0)
			    return -1;

			if (storedCount == 0)
			    return 0;

			var index = storedIndexes[0];
			// Any index before the first stored one is zero, which is the smallest possible
			// absolute value.
			if (storedIndexes[0] > 0)
			    return 0;

			if (storedCount < Length)
			{
				for (var i = 0; i < storedCount; i++)
				{
					if (storedIndexes[i] > i || Operations<T>.IsZero(storedValues[i]))
					    return i;
				}
				return storedCount;
			}

			var λi = Operations<T>.Abs(storedValues[0]);

			for (var i = 1; i < storedCount; i++)
			{
				var absValue = Operations<T>.Abs(storedValues[i]);
				if (Operations<T>.Compare(absValue, λi) >= 0)
				    continue;
				λi = absValue;
				index = i;
			}
			return index;
		}

		/// <summary>Returns a view of a sublist of the vector.</summary>
		/// <param name="startIndex">The zero-based index of the first list element to include.</param>
		/// <param name="endIndex">The zero-based index of the last list element to include.</param>
		/// <param name="stride">The stride, that is the distance between successive elements.</param>
		/// <param name="intent">The purpose indicating what the subvector will be used for.</param>
		/// <returns>The specified subvector.</returns>
		public override Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
		{
			if (startIndex < 0 || startIndex > Length)
			    throw new ArgumentOutOfRangeException("startIndex");

			if (endIndex > Length || endIndex < 0)
			    throw new ArgumentOutOfRangeException("endIndex");

			int b, c;

			// b is the first slot with index at or after startIndex. c ends up one past the last
			// slot with index at or before endIndex, so slots b to c-1 cover the range.
			TryFind(startIndex, out b);
			bool n = this.TryFind(endIndex, out c);
			if (n)
			    c += 1;

			Vector<T> result;

			switch (intent)
			{
				case Intent.ReadOnly:
				case Intent.Writable:
					if (stride == 1)
					{
						result = base.GetSubvector(startIndex, endIndex, stride, intent);
					}
					else
					{
						// No stored entries fall in the range, so the result is an empty sparse
						// vector of the strided length.
						if (b == c)
						    result = Vector<T>.CreateSparse(1 + Math.Abs(endIndex - startIndex) / stride);
						else
						{
							// The first pass counts the stored indexes that land exactly on the
							// stride grid, so the arrays can be sized exactly. The second pass
							// fills them. Example: startIndex 2, stride 3 and stored index 8 maps
							// to (8-2)/3 = 2.
							var numElements = 0;
							var index = startIndex;
							var s = b;
							while (s < c)
							{
								var current = storedIndexes[s];
								while (index < current)
								    index += stride;
								if (index == current)
								    numElements++;
								s++;
							}

							var values = new T[numElements];
							var indexes = new int[numElements];
							numElements = 0;
							index = startIndex;
							s = b;
							while (s < c)
							{
								var current = storedIndexes[s];
								while (index < current)
								    index += stride;
								if (index == current)
								{
									values[numElements] = storedValues[s];
									indexes[numElements] = (current - startIndex) / stride;
									numElements++;
								}
								s++;
							}

							result = Vector<T>.CreateSparse(1 + Math.Abs(endIndex - startIndex) / stride,
							    indexes, values);
						}
					}
					break;
				case Intent.Copy:
					if (stride == 1)
					{
						var values = new T[c - b];
						var indexes = new int[c - b];

						// The new sparse vector
						System.Array.Copy(storedValues, b, values, 0, c - b);
						System.Array.Copy(storedIndexes, b, indexes, 0, c - b);
						// Rebase the indexes so the subvector starts at zero.
						for (var i = 0; i < indexes.Length; i++)
						    indexes[i] -= startIndex;

						result = Vector<T>.CreateSparse(1 + Math.Abs(endIndex - startIndex), indexes, values);
					}
					else
					{
						if (b == c)
						    result = Vector<T>.CreateSparse(1 + Math.Abs(endIndex - startIndex) / stride);
						else
						{
							var numElements = 0;
							var index = startIndex;
							var s = b;
							while (s < c)
							{
								var current = storedIndexes[s];
								while (index < current)
								    index += stride;
								if (index == current)
								    numElements++;
								s++;
							}

							var values = new T[numElements];
							var indexes = new int[numElements];
							numElements = 0;
							index = startIndex;
							s = b;
							while (s < c)
							{
								var current = storedIndexes[s];
								while (index < current)
								    index += stride;
								if (index == current)
								{
									values[numElements] = storedValues[s];
									indexes[numElements] = (current - startIndex) / stride;
									numElements++;
								}
								s++;
							}

							result = Vector<T>.CreateSparse(1 + Math.Abs(endIndex - startIndex) / stride,
							    indexes, values);
						}
					}
					break;
				default:
					throw new ArgumentOutOfRangeException("intent");
			}

			// Keep any attached index labels aligned with the selected components.
			if (Index != null)
			    result.Index = Index.GetSlice(startIndex, endIndex, stride);

			return result;
		}


		/// <summary>Returns a copy of this <c>Vector{T}</c> object.</summary>
		/// <returns>An object equal to this vector containing a shallow or deep copy, depending
		/// on the method used to create it.</returns>
		public override Vector<T> Clone(CloningMethod method)
		{
			var indexes = new int[NonzeroCount];
			System.Array.Copy(storedIndexes, indexes, NonzeroCount);
			var values = new T[NonzeroCount];
			System.Array.Copy(storedValues, values, NonzeroCount);
			return CreateSparse(Length, indexes, values);
		}

		/// <summary>Ensures that the object owns its data if it has any.</summary>
		/// <remarks>
		/// This method replaces the internal storage arrays with a copy.
		/// </remarks>
		public override void CloneData()
		{
			// Arrays are trimmed to storedCount, so capacity beyond the count is dropped along
			// with the sharing.
			var newValues = new T[storedCount];
			System.Array.Copy(storedValues, newValues, storedCount);
			storedValues = newValues;

			var newIndexes = new int[storedCount];
			System.Array.Copy(storedIndexes, newIndexes, storedCount);
			storedIndexes = newIndexes;
		}


		/// <summary>
		/// Every component becomes a stored entry, with index equal to position. Components that
		/// were missing become zero values.
		/// </summary>
		void MakeDense()
		{
			var newValues = new T[Length];
			var newIndexes = new int[Length];

			var i = 0;
			while (i < Length)
			{
				newIndexes[i] = i;
				i++;
			}

			i = 0;
			while (i < storedCount)
			{
				newValues[storedIndexes[i]] = storedValues[i];
				i++;
			}

			storedValues = newValues;
			storedIndexes = newIndexes;
			storedCount = Length;
		}

		/// <summary>
		/// Relabels the stored indexes through map without sorting them again. map must be
		/// order-preserving and send each index into [0, length) for lookups to stay valid.
		/// </summary>
		internal void Relabel(int[] map, int length)
		{
			Length = length;

			for (var i = 0; i < storedCount; ++i)
				storedIndexes[i] = map[storedIndexes[i]];
		}

		/// <summary>Gets an enumerator for the index-value pairs of the nonzero components of this vector.</summary>
		/// <returns>An enumerable collection of <see cref="IndexValuePair{T}"/>.</returns>
		public override IEnumerable<IndexValuePair<T>> NonzeroComponents
		{
			get
			{
				var numNonzeros = storedCount;
				for (var i = 0; i < numNonzeros; ++i)
					yield return new IndexValuePair<T>(storedIndexes[i], storedValues[i]);
			}
		}

		SparseArray<T> ISparseVector<T>.GetStoredEntries()
		{
			return new SparseArray<T>(storedCount, storedIndexes, storedValues);
		}

		/// <summary>
		/// Appends an index only. The value slot is left as whatever was there, to be filled later.
		/// </summary>
		internal void AppendIndex(int index)
		{
			var position = storedCount;
			if (position == storedIndexes.Length)
			    this.EnsureCapacity(this.GetIncrementalCapacity());

			storedIndexes[position] = index;
			storedCount++;
		}

		/// <summary>
		/// Gathers the values at the stored indexes from source and zeroes those slots in source.
		/// This leaves source all zero wherever this vector has structure.
		/// </summary>
		internal void GatherAndClear(T[] source)
		{
			var length = storedCount;
			var values = storedValues;
			var indices = storedIndexes;
			for (var i = 0; i < length; i++)
			{
				var j = indices[i];
				values[i] = source[j];
				source[j] = Operations<T>.Zero;
			}
		}


		class DebugView
		{
			SparseVector<T> vector;

			public DebugView(SparseVector<T> vector)
			{
				this.vector = vector;
			}

			public int Length
			{
				get { return vector.Length; }
			}

			public int NonzeroCount
			{
				get { return vector.storedCount; }
			}

			public List<IndexValuePair<T>> Components
			{
				get { return new List<IndexValuePair<T>>(vector.NonzeroComponents); }
			}
		}
	}
}
