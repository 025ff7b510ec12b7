using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;
using System.Security.Permissions;

using Extreme.Collections;
using Extreme.Statistics;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Provides methods for creating and working with dense vectors that use a T[] array for storage.
    /// </summary>
    /// <typeparam name="T">The numeric type of the vector components.</typeparam>
    [Serializable]
    public partial class DenseVector<T> : Vector<T>, IEnumerable<T>, System.Collections.IEnumerable, ICloneable, ISerializable
    {
        /// <summary>
        /// The components live in storage.Values at storage.Offset + i * storage.Stride for i in
        /// 0..Length-1; other arrays or vectors may share this array, so writes through it are
        /// visible to them.
        /// </summary>
        private ArraySlice<T> storage;

        /// <summary>
        /// Initializes a new vector, using the given array as its components.
        /// </summary>
        /// <remarks>Any changes to the <paramref name="components"/> array will be
        /// reflected in the vector.</remarks>
        /// <param name="length">The length of the new vector.</param>
        /// <param name="values">The array that contains the vector components.</param>
        /// <param name="offset">The index in the array of the first component.</param>
        /// <param name="stride">The number of places to skip in the array to get to the next element.</param>
        public DenseVector(int length, T[] values, int offset, int stride) : base(length)
        {
            // Check items before length, so we get the right error message.
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException(nameof(values));
            if (length < 0)
                throw new ArgumentOutOfRangeException(nameof(length));
            // The offset and last-index checks only run when length is greater than zero.
            if (length > 0)
            {
                // Only checked when there is at least one component, so an empty vector may use
                // any offset, including one past the end of the array.
                if (offset < 0 || offset >= values.Length)
                    throw new ArgumentOutOfRangeException(nameof(offset));
                // Index of the last component; with length 4, offset 2 and stride 3 it is 2 + 3 *
                // 3 = 11, so values must have at least 12 elements. A negative stride can make
                // this negative, which is rejected here.
                int i = (offset + (length - 1) * stride);
                if (i < 0 || i >= values.Length)
                    throw new ArgumentOutOfRangeException(nameof(length));
            }
            storage = new ArraySlice<T>(values, offset, stride);
        }

        /// <summary>
        /// Delegates to the public constructor so a slice passed in internally goes through the
        /// same bounds checks.
        /// </summary>
        internal DenseVector(int length, ArraySlice<T> items) : this(length, items.Values, items.Offset, items.Stride)
        { }

        /// <summary>
        /// Initializes a new vector from the serialized data.
        /// </summary>
        /// <param name="info">The <see cref="SerializationInfo"/> that holds the serialized data.</param>
        /// <param name="context">The <see cref="StreamingContext"/> of the serialization.</param>
        private DenseVector(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            // The serialized array is always written contiguously from index 0 by GetObjectData,
            // so it is read back with offset 0 and stride 1.
            T[] arrayComponents = (T[])info.GetValue("values", typeof(T[]));
            // A shorter array could not hold Length components; a longer one is accepted and the
            // extra elements are ignored.
            if (arrayComponents.Length < this.Length)
                throw new SerializationException();
            this.storage = new ArraySlice<T>(arrayComponents);
        }

        /// <summary>
        /// Initializes a new vector with zero components.
        /// </summary>
        /// <param name="length">The length of the vector</param>
        [Obsolete("Use the corresponding Vector<T>.Create() method instead.")]
        public DenseVector(int length) : base(length)
        {
            if (length < 0) throw new ArgumentOutOfRangeException(nameof(length));
            // A new slice of the given length has offset 0 and stride 1 and starts with default
            // values, which are zero for numeric types.
            storage = new ArraySlice<T>(length);
        }

        /// <summary>
        /// Creates a vector from the given values.
        /// </summary>
        /// <param name="components">The vector values.</param>
        /// <remarks>The dimension of the vector will be the same as the number of values.</remarks>
        [Obsolete("Use the corresponding Vector<T>.Create() method instead.")]
        public DenseVector(params T[] components)
            : this(components == null ? 0 : components.Length, components, false)
        {
        }

        /// <summary>
        /// Initializes a new vector.
        /// </summary>
        /// <remarks>Any changes to the <paramref name="components"/> array will be
        /// reflected in the vector.</remarks>
        /// <param name="length">The length of the new vector.</param>
        /// <param name="values">The array that contains the vector components.</param>
        /// <param name="reuseComponentArray"><c>true</c> if <paramref name="values"/>
        /// should be reused as the vector storage; otherwise <c>false</c>.</param>
        [Obsolete("Use the corresponding Vector<T>.Create() method instead.")]
        public DenseVector(int length, T[] values, bool reuseComponentArray) : base(length)
        {
            // The parameter name reported is "components", not "values".
            if (object.ReferenceEquals(values, null))
                throw new ArgumentNullException("components");
            if (length < 0)
                throw new ArgumentOutOfRangeException(nameof(length));
            // The array may be longer than length; only the first length elements are used.
            if (values.Length < length)
                throw new ArgumentOutOfRangeException(nameof(length));
            // When reusing, the whole array becomes storage with offset 0 and stride 1, so later
            // changes to values show up in the vector.
            if (reuseComponentArray)
                storage = new ArraySlice<T>(values);
            else
            {
                // Otherwise only the first length elements are copied into a private array.
                storage = new ArraySlice<T>(length);
                Array.Copy(values, storage.Values, length);
            }
        }

        /// <summary>
        /// Initializes a new vector.
        /// </summary>
        /// <remarks>Any changes to the <paramref name="components"/> array will be
        /// reflected in the vector.</remarks>
        /// <param name="length">The length of the new vector.</param>
        /// <param name="components">The array that contains the vector components.</param>
        [Obsolete("Use the corresponding Vector<T>.Create() method instead.")]
        public DenseVector(int length, T[] components) : this(length, components, false)
        {
        }

        /// <summary>
        /// Initializes a new vector, using the method <paramref name="filler"/>
        /// to initialize the vector elements.
        /// </summary>
        /// <param name="length">The length of the vector.</param>
        /// <param name="filler">A method for filling in the initial values based on
        /// the matrix element index.</param>
        [Obsolete("Use the corresponding Vector<T>.Create() method instead.")]
        public DenseVector(int length, Func<int, T> filler) : this(length)
        {
            if (object.ReferenceEquals(filler, null))
                throw new ArgumentNullException(nameof(filler));

            // Fills by array position; this matches the component index only because the storage
            // was just created with offset 0 and stride 1.
            for (int i = 0; i < storage.Values.Length; i++)
                storage.Values[i] = filler(i);
        }

        /// <summary>
        /// Returns a vector whose elements are taken from the given array.
        /// </summary>
        /// <param name="values">The values used as vector elements.</param>
        /// <returns></returns>
        /// <remarks>
        /// 	<para>The array is used directly as vector storage. To create a vector
        /// that does not change when the array is changed, use
        /// <see cref="Vector.Create{T}(T[])"/>.</para>
        /// 	<para>This conversion method allows a string array to be treated
        /// as a vector in a 'natural' way.</para>
        /// </remarks>
        public static implicit operator DenseVector<T>(T[] values)
        {
            // A null array converts to a null vector rather than throwing.
            if (object.ReferenceEquals(values, null)) return null;
            // The array is reused as storage, so the vector and the array stay linked.
            return Create(values, true);
        }

        /// <summary>
        /// Indicates whether the vector can change its shape to a matrix with
        /// the given number of rows and columns.
        /// </summary>
        /// <remarks><para>If the vector does not support reshaping, it will always
        /// return <c>false</c>.</para>
        /// <para>If the vector supports reshaping, it will check if there is the same
        /// number of elements in the vector as in the target matrix.</para></remarks>
        public override bool CanReshape => storage.Stride == 1;

        /// <summary>
        /// Return a matrix with the given number of rows and columns that shares
        /// elements with the vector.
        /// </summary>
        /// <param name="rowCount">The number of rows in the returned matrix.</param>
        /// <param name="columnCount">The number of columns in the returned matrix.</param>
        /// <returns></returns>
        /// <exception cref="System.InvalidOperationException">Thrown
        /// when changing the shape is not possible.</exception>
        /// <remarks>This method returns a matrix that uses the same storage as
        /// the vector, so changing values in the original vector causes the
        /// values in the returned matrix to change as well, and vice versa.
        /// </remarks>
        public override Matrix<T> Reshape(int rowCount, int columnCount)
        {
            // The stride must be 1 before the element count is compared.
            if (!CanReshape)
                throw new InvalidOperationException();
            // For a 6-element vector, 2 x 3 and 3 x 2 are accepted while 2 x 4 throws.
            if (Length != rowCount * columnCount)
                throw new DimensionMismatchException();
            // The matrix shares the vector's array, so writes to either are seen by the other.
            return Matrix<T>.Create(rowCount, columnCount, this.Storage.AsArray2D(rowCount), MatrixElementOrder.ColumnMajor);
        }

        ///<summary>
        ///Creates an array from the vector.
        ///</summary>
        ///<returns>
        ///An array containing the vector elements.
        ///</returns>
        public override T[] ToArray()
        {
            // Cloning produces a fresh contiguous array of exactly Length elements, so the caller
            // can own the returned array without affecting this vector.
            return ((DenseVector<T>)this.Clone()).storage.Values;
        }

        /// <summary>
        /// Returns the vector cast as a <see cref="DenseVector{T}"/>.
        /// </summary>
        public sealed override DenseVector<T> AsDenseVector()
        {
            return this;
        }

        /// <summary>
        /// Determines if the values for the component at the given index
        /// can be modified.
        /// </summary>
        /// <param name="index">The component index to investigate.</param>
        /// <returns><c>true</c> if the value can be modified; otherwise, <c>false</c>.</returns>
        public override bool IsElementWritable(int index)
        {
            // A dense vector never restricts writes to single elements; read-only status is
            // checked through Attributes instead.
            return true;
        }


        /// <summary>
        /// Tries to ensure that the values can be modified, without changing
        /// other users of the storage that the vector might use.
        /// </summary>
        /// <returns></returns>
        /// <remarks>
        /// <para>
        /// If the attributes indicate that the vector is read-only, or if 
        /// writing values for some components is otherwise prohibited, this
        /// method will return <c>null</c>, indicating that the attempt to make the
        /// vector writable failed. Calling this method informs the vector that
        /// it may not share storage, however. This will not affect any other vector or matrix
        /// that may use the same storage.
        /// </para>
        /// <para>It is not guaranteed that after a successful call to this method,
        /// <see cref="Attributes.Access.ElementWritable"/> for
        /// <see cref="Vector{T}.Attributes"/> will return <c>true</c>, since
        /// this is not possible to ensure for all vector implementations.</para>
        /// </remarks>
        public override bool TryEnsureWritable()
        {
            // A read-only vector cannot be made writable.
            if (Attributes.IsReadOnly)
                return false;
            // A vector that shares its storage gets a private copy first, so writes do not change
            // other users of the array.
            if (!Attributes.OwnsStorage)
                CloneData();
            return true;
        }

        /// <summary>
        /// Tries to ensure that the values in the given range can be modified.
        /// </summary>
        /// <param name="startIndex">The first index of the range to modify.</param>
        /// <param name="endIndex">The last index of the range to modify.</param>
        /// <returns></returns>
        public override bool TryEnsureWritable(int startIndex, int endIndex)
        {
            // Ensuring the whole vector is writable covers any range.
            return TryEnsureWritable();
        }

        /// <summary>
        /// Tries to ensure that the entry for the given index can be modified.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public override bool TryEnsureWritable(int index)
        {
            // Ensuring the whole vector is writable covers any single index.
            return TryEnsureWritable();
        }

        /// <summary>
        /// Retrieves the component at the given index.
        /// </summary>
        /// <param name="index">The index of the element to retrieve.</param>
        /// <returns>The value of the component with the given zero-based index.</returns>
        /// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is out of bounds.</exception>
        /// <remarks>
        /// <p>The values of the index are specified relative to the whole vector, so a vector
        /// references through the index property (such as a row or a column of a matrix) also use the
        /// indices assigned to the entire vector, rather than starting from 0.</p>
        /// 	<para>Normally, an exception will be thrown for a bad index value. In cases
        /// where the vector is a partial reference to a parent vector or matrix (for instance,
        /// a row or a column in a matrix is treated as a vector), index values
        /// outside the valid range may be allowed and delegated to the parent object.
        /// If the vector or the parent object does not allow this, the designer of
        /// the vector has a choice of throwing an exception or returning a default value for
        /// the entry, depending on the purpose of the vector class.</para>
        /// 	<para>Code that uses this method should be prepared to handle
        /// all these cases.</para>
        /// </remarks>
        public sealed override T GetValue(int index)
        {
            // Bounds and stride handling are left to the slice indexer.
            return this.storage[index];
        }

        /// <summary>
        /// Sets the component at the given index to the specified value.
        /// </summary>
        /// <param name="value">The new value of the element.</param>
        /// <param name="index">The index of the element to be set.</param>
        /// <remarks>
        /// 	<para>The values of the index are specified relative to the whole vector,
        /// so a matrix references through the index property (such as a row or a column of a matrix)
        /// also use the indices assigned to the parent matrix, rather than starting at 0.</para>
        /// 	<para>Normally, an exception will be thrown for a bad index value. In cases
        /// where the matrix is a partial reference to a parent matrix (for instance,
        /// a row or a column in a matrix is treated as a vector), index values
        /// outside the valid range may be allowed and delegated to the parent matrix.
        /// If the parent matrix does not allow this, the designer of
        /// the matrix has a choice of throwing an exception or silently ignoring the assignment
        /// depending on the purpose of the vector class.</para>
        /// 	<para>Code that uses this method should be prepared to handle
        /// all these cases.</para>
        /// </remarks>
        public override void SetValue(T value, int index)
        {
            // The index is not checked against Length; an index past the end writes into whatever
            // array element that position maps to, and only leaving the array throws.
            storage.Values[storage.Offset + storage.Stride * index] = value;
        }

        /// <summary>
        /// Replaces the storage of the vector with a private copy of its elements.
        /// </summary>
        public override void CloneData()
        {
            // Collects the strided components into a new contiguous array, so afterwards offset is
            // 0, stride is 1 and no other vector shares the storage.
            T[] values = new T[this.Length];
            int index = storage.Offset;
            for (int i = 0; i < this.Length; i++)
            {
                values[i] = storage.Values[index];
                index += storage.Stride;
            }
            storage = new ArraySlice<T>(values);
        }

        /// <summary>
        /// Copies the vector elements to another vector.
        /// </summary>
        /// <param name="vector">The destination vector.</param>
        /// <param name="index">The index in the destination vector where copying begins.</param>
        /// <returns>The destination vector.</returns>
        public override Vector<T> CopyTo(Vector<T> vector, int index)
        {
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            if (index < 0)
                throw new ArgumentOutOfRangeException(nameof(index));
            // The destination must have room for Length elements starting at index; for example a
            // 5-element vector at index 3 needs a destination of length at least 8.
            if ((index + this.Length) > vector.Length)
                throw Vector<T>.CreateTooShortException(nameof(vector));

            // A dense destination goes through the overlap-aware path.
            DenseVector<T> dense = vector as DenseVector<T>;
            if (!object.ReferenceEquals(dense, null))
            {
                this.CopyToDense(dense, index);
                return vector;
            }

            SparseVector<T> sparse = vector as SparseVector<T>;
            // Destinations that are neither dense nor sparse use the general element-by-element
            // copy.
            if (object.ReferenceEquals(sparse, null))
                return base.CopyTo(vector, index);

            // The sparse destination is cleared first, so only the nonzero components of this
            // vector are set in it.
            sparse.SetToZero();
            if (storage.Stride == 1)
            {
                // Shifting index by the offset lets the array position i map directly to the
                // destination index i + index.
                index -= storage.Offset;
                var values = storage.Values;
                int end = storage.Offset + this.Length;
                for (int i = storage.Offset; i < end; i++)
                {
                    T value = values[i];
                    // Zero components are skipped so the sparse vector stores only nonzeros.
                    if (!Operations<T>.IsZero(value))
                        sparse.AppendEntry(value, i + index);
                }
            }
            else
            {
                for (int i = 0; i < this.Length; i++)
                {
                    T value = storage[i];
                    if (!Operations<T>.IsZero(value))
                        sparse.AppendEntry(value, i + index);
                }
            }
            return vector;
        }

        /// <summary>
        /// Copies this vector into the dense vector passed as source, starting at destinationOffset
        /// in it; the parameter named source is the destination.
        /// </summary>
        private Vector<T> CopyToDense(DenseVector<T> source, int destinationOffset)
        {
            // The copy is direct unless the two views may share elements, which takes a temporary
            // buffer.
            bool useTemp = false;

            // Overlap matters only when both vectors use the same array.
            if (source.storage.Values == this.storage.Values)
            {
                // Different strides on a shared array always take the buffer.
                if (source.storage.Stride == this.storage.Stride)
                {
                    if (storage.Stride == 1)
                    {
                        // Contiguous case: the buffer is used when the destination start lies
                        // after this vector's start and no later than its end.
                        if ((storage.Offset < source.storage.Offset + destinationOffset) && (storage.Offset + Length >= source.storage.Offset + destinationOffset))
                            useTemp = true;
                    }
                    else
                    {
                        // Strided case: when the offsets differ by a non-multiple of the stride,
                        // the two views never touch the same element, so the direct copy is used.
                        if (((source.storage.Offset - storage.Offset) % storage.Stride) == 0)
                        {
                            if ((storage.Offset < source.storage.Offset + storage.Stride * destinationOffset) && (storage.Offset + storage.Stride * (Length - 1) >= source.storage.Offset + storage.Stride * destinationOffset))
                                useTemp = true;
                        }
                    }
                }
                else
                    useTemp = true;
            }
            if (!useTemp)
            {
                CoreImplementations<T>.LinearAlgebra.Copy(Length, this.Storage, source.Storage.From(destinationOffset));
            }
            else
            {
                // Reading everything into a fresh array before writing means overlapping reads see
                // only the original values.
                var temp = new T[Length];
                this.CopyTo(temp);
                for(int i = 0; i < Length; i++)
                {
                    source.SetValue(temp[i], i + destinationOffset);
                }
            }
            return source;
        }

        /// <summary>
        /// Copies the vector elements to the given destination array in canonical order.
        /// </summary>
        /// <param name="array">The destination array.</param>
        /// <param name="index">The zero-based index in the destination array where copying begins.</param>
        /// <remarks>
        /// This method allows the vector to optimize the way elements are copied.
        /// </remarks>
        public override void CopyTo(T[] array, int index)
        {
            if (object.ReferenceEquals(array, null))
                throw new ArgumentNullException(nameof(array));
            // Room is checked for Length elements from index; a negative index is not checked
            // here.
            if ((index + this.Length) > array.Length)
                throw Vector<T>.CreateTooShortException(nameof(array));
            if (storage.Stride == 1)
            {
                // Contiguous storage can be copied in one block.
                Array.Copy(storage.Values, storage.Offset, array, index, this.Length);
            }
            else
            {
                // Below 10 elements the strided copy is done element by element.
                if (this.Length < 10)
                {
                    // Element-by-element copying seems to work better when
                    // there is a small number of elements.
                    for (int i = 0; i < this.Length; i++)
                        array[index + i] = this.storage[i];
                }
                else
                {
                    CoreImplementations<T>.LinearAlgebra.Copy(this.Length, this.Storage, new ArraySlice<T>(array, index));
                }
            }
        }

        /// <summary>
        /// Adds factor times a vector to this one by visiting only the nonzero components of
        /// vector.
        /// </summary>
        private Vector<T> AddScaledSparseInPlace(T factor, Vector<T> vector)
        {
            // With offset 0 and stride 1 the component index is the array index, so the array is
            // written directly; other layouts go through GetValue and SetValue.
            if (storage.Offset == 0 && storage.Stride == 1)
            {
                var values = storage.Values;
                // With a zero factor only non-finite components matter, since 0 times infinity or
                // NaN is NaN; finite ones add zero and are skipped.
                if (Operations<T>.IsZero(factor))
                {
                    foreach (var component in vector.NonzeroComponents)
                    {
                        T r = Operations<T>.IsFinite(component.Value) ? Operations<T>.Zero : Operations<T>.NaN;
                        if (!Operations<T>.IsZero(r))
                            values[component.Index] = Operations<T>.Add.Invoke(values[component.Index], r);
                    }
                    
                    return this;
                }
                // Factors of 1 and -1 avoid the multiplication and use a plain add or subtract.
                if (Operations<T>.IsOne(Operations<T>.Abs(factor)))
                {
                    if (Operations<T>.IsOne(factor))
                    {
                        foreach (var component in vector.NonzeroComponents)
                        {
                            values[component.Index] = Operations<T>.Add.Invoke(values[component.Index], component.Value);
                        }
                    }
                    else
                    {
                        foreach (var component in vector.NonzeroComponents)
                        {
                            values[component.Index] = Operations<T>.Subtract.Invoke(values[component.Index], component.Value);
                        }
                    }
                    
                    return this;
                }
                foreach (var component in vector.NonzeroComponents)
                {
                    values[component.Index] = Operations<T>.Add.Invoke(values[component.Index],
                        Operations<T>.Multiply.Invoke(factor, component.Value));
                }
            }
            else
            {
                // Same zero-factor rule as above: only non-finite components change the result,
                // setting it to NaN.
                if (Operations<T>.IsZero(factor))
                {
                    foreach (var component in vector.NonzeroComponents)
                    {
                        T r = Operations<T>.IsFinite(component.Value) ? Operations<T>.Zero : Operations<T>.NaN;
                        if (!Operations<T>.IsZero(r))
                            SetValue(Operations<T>.Add.Invoke(GetValue(component.Index), r), component.Index);
                    }
                    return this;
                }

                // Same shortcut for factors of 1 and -1 as in the contiguous branch.
                if (Operations<T>.IsOne(Operations<T>.Abs(factor)))
                {
                    if (Operations<T>.IsOne(factor))
                    {
                        foreach (var component in vector.NonzeroComponents)
                        {
                            SetValue(Operations<T>.Add.Invoke(GetValue(component.Index), component.Value), component.Index);
                        }
                    }
                    else
                    {
                        foreach (var component in vector.NonzeroComponents)
                        {
                            SetValue(Operations<T>.Subtract.Invoke(GetValue(component.Index), component.Value), component.Index);
                        }
                    }
                    return this;
                }
                foreach (var component in vector.NonzeroComponents)
                {
                    SetValue(Operations<T>.Add.Invoke(GetValue(component.Index),
                        Operations<T>.Multiply.Invoke(factor, component.Value)), component.Index);

                }
            }
            return this;
        }

        /// <summary>
        /// Sets all vector components to the given value.
        /// </summary>
        /// <param name="value">The new value of all vector components.</param>
        /// <returns><paramref name="this"/> with the values set.</returns>
        public sealed override Vector<T> SetValue(T value)
        {
            // Writes value to each of the Length strided components.
            CoreImplementations<T>.VectorFunctions.SetValue(this.Length, value, this.storage);
            return this;
        }

        /// <summary>
        /// Sorts the vector components such that the smallest element is first and
        /// the largest is last.
        /// </summary>
        /// <param name="sortOrder">The sort order.</param>
        /// <remarks>
        /// Most matrices will not implement this method. Check the
        /// <see cref="Attributes.Algorithms.MultipleValues">MultipleValues</see> attribute.
        /// </remarks>
        public override Vector<T> SortInPlace(SortOrder sortOrder)
        {
            // Sorts ascending in place; the strided overload sorts only the Length elements at
            // this vector's positions.
            if (storage.Stride == 1)
                Quicksort<T>.Sort(storage.Values, storage.Offset, this.Length);
            else
                Quicksort<T>.Sort(storage.Values, storage.Offset, this.Length, storage.Stride);

            // Descending order is produced by reversing the ascending result.
            if (sortOrder == SortOrder.Descending)
                Algorithms.Reverse<T>(this);
            return this;
        }

        /// <summary>
        /// Adds a scaled vector to this one, changing this vector in the process.
        /// </summary>
        /// <param name="factor"></param>
        /// <param name="vector"></param>
        /// <returns><paramref name="this"/> with the values set.</returns>
        public override Vector<T> AddScaledInPlace(T factor, Vector<T> vector)
        {
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            // The lengths must match before any element is changed.
            if (this.Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch(nameof(vector));

            // Dense vectors use the combined scale-and-add routine on both storages; others visit
            // only nonzero components.
            DenseVector<T> dense = vector as DenseVector<T>;
            if (!object.ReferenceEquals(dense, null))
            {
                CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(this.Length, factor, dense.Storage, this.Storage);
                return this;
            }
            else
            {
                return this.AddScaledSparseInPlace(factor, vector);
            }
        }

        /// <summary>
        /// Adds a scaled vector to this one.
        /// </summary>
        /// <param name="factor">The factor the right vector should be scaled by.</param>
        /// <param name="right">The vector that is added.</param>
        /// <param name="result">A vector that should be that result.</param>
        /// <returns>A matrix with the value set.</returns>
        protected override Vector<T> AddScaledAsLeftCore(T factor, Vector<T> right, Vector<T> result)
        {
            // Only a dense right operand takes the fast path; other types use the general
            // implementation.
            DenseVector<T> rightDense = right as DenseVector<T>;
            if (object.ReferenceEquals(rightDense, null))
                return base.AddScaledAsLeftCore(factor, right, result);
            if (this.Length != right.Length)
                ThrowHelper.ThrowDimensionMismatch(nameof(right));
            // With a zero factor the result is a writable copy of this vector.
            if (Operations<T>.IsZero(factor))
                return this.CopyToOrClone(result, Extreme.Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable);

            DenseVector<T> resultDense = result as DenseVector<T>;
            // With no result supplied, a copy of this vector is made and converted to dense to
            // receive the sum.
            if (object.ReferenceEquals(result, null))
                resultDense = this.CopyTo(result).AsDenseVector();
            else
            {
                // A non-dense result uses the general implementation.
                if (object.ReferenceEquals(resultDense, null))
                    return base.AddScaledAsLeftCore(factor, right, result);
                // This vector is copied into the result first, then factor times right is added in
                // place.
                this.CopyTo(resultDense);
            }

            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(this.Length, factor, rightDense.Storage, resultDense.Storage);

            return resultDense;
        }

        /// <summary>
        /// Adds the result of a matrix product to this one.
        /// </summary>
        /// <param name="factor">The factor of the new vector to be scaled by.</param>
        /// <param name="matrix">The matrix that is multiplied by.</param>
        /// <param name="vector">The vector that is multiplied.</param>
        /// <returns>A vector with the computed value.</returns>
        /// <exception cref="DimensionMismatchException">Given dimensions of 
        /// the vector and matrix parameters do not allow the operation.</exception>
        public override Vector<T> AddScaledProductInPlace(T factor, LinearOperator<T> matrix, Vector<T> vector)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException(nameof(matrix));
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            // The matrix must have as many rows as this vector has components.
            if (matrix.RowCount != this.Length)
                throw new DimensionMismatchException(DimensionType.Row, nameof(matrix), DimensionType.Length);
            // The matrix must have as many columns as the vector has components.
            if (matrix.ColumnCount != vector.Length)
                throw new DimensionMismatchException(DimensionType.Row, nameof(matrix), DimensionType.Length, nameof(vector));
            DenseVector<T> vectorDense = vector as DenseVector<T>;
            // A non-dense vector uses the general implementation.
            if (object.ReferenceEquals(vectorDense, null))
                return base.AddScaledProductInPlace(factor, matrix, vector);

            
            // Computes this = 1 * this + factor * matrix * vector, with this vector both as input
            // and output; the returned value is not used.
            Vector<T> result = matrix.MultiplyAndAddAsLeftFactorCore(Operations<T>.One, this, factor, TransposeOperation.None,
                    vector, this);
            return this;
        }
      
        /// <summary>
        /// Multiplies all components with the specified value.
        /// </summary>
        /// <param name="factor">The value with which to scale all elements.</param>
        /// <returns><paramref name="this"/> with the values set.</returns>
        public override Vector<T> MultiplyInPlace(T factor)
        {
            // An empty vector is left unchanged without calling the core routine.
            if (this.Length > 0)
                CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(this.Length, factor, this.Storage);
            return this;
        }

        /// <summary>
        /// Multiply two matrices elementwise.
        /// </summary>
        /// <param name="other">The matrix to multiply elementwise.</param>
        /// <returns>A <paramref name="this"/> matrix that contains the result of the elementwise multiply operation between two matrices.</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="other"/> is <c>null</c>.</exception>
        /// <exception cref="DimensionMismatchException">Dimensions must agree for elementwise operations.</exception>
        protected override Vector<T> ElementwiseMultiplyCore(Vector<T> other, Vector<T> result)
        {
            // Only dense operands and results use the core routine; any other combination falls
            // back to the base class.
            DenseVector<T> rightDense = other as DenseVector<T>;
            if (object.ReferenceEquals(rightDense, null))
                return base.ElementwiseMultiplyCore(other, result);
            DenseVector<T> resultDense;
            if (object.ReferenceEquals(result, null))
            {
                // With no result given, a new dense vector of this length receives the products.
                resultDense = Vector<T>.Create(this.Length);
            }
            else
            {
                resultDense = result as DenseVector<T>;
                if (object.ReferenceEquals(resultDense, null))
                    return base.ElementwiseMultiplyCore(other, result);
            }
            // The lengths of this, other and result are not compared here.
            CoreImplementations<T>.VectorFunctions.Multiply(this.Length, this.Storage, rightDense.Storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Divides two matrices elementwise.
        /// </summary>
        /// <param name="right">The other vector in the division operation.</param>
        /// <param name="result">A vector that the result should be put into.</param>
        /// <returns>A vector that contains the result of the elementwise divide operation between two vectors.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="right"/> is <c>null</c>.</exception>
        /// <exception cref="DimensionMismatchException">Dimensions must agree for elementwise operations.</exception>
        protected override Vector<T> ElementwiseDivideAsLeftCore(Vector<T> right, Vector<T> result)
        {
            // Only a dense right operand and a dense or absent result use the core routine.
            DenseVector<T> rightDense = right as DenseVector<T>;
            if (object.ReferenceEquals(rightDense, null))
                return base.ElementwiseDivideAsLeftCore(right, result);
            DenseVector<T> resultDense;
            if (object.ReferenceEquals(result, null))
            {
                // With no result given, a new dense vector receives the quotients.
                resultDense = Vector<T>.Create(this.Length);
            }
            else
            {
                resultDense = result as DenseVector<T>;
                if (object.ReferenceEquals(resultDense, null))
                    return base.ElementwiseDivideAsLeftCore(right, result);
            }
            ((Extreme.Mathematics.Implementation.IArrayFunctions<T, int, ArraySlice<T>>)CoreImplementations<T>.VectorFunctions).Divide(this.Length, this.Storage, rightDense.Storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Divides two matrices elementwise.
        /// </summary>
        /// <param name="left">The other vector in the division operation.</param>
        /// <param name="result">A vector that the result should be put into.</param>
        /// <returns>A vector that contains the result of the elementwise divide operation between two vectors.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="left"/> is <c>null</c>.</exception>
        /// <exception cref="DimensionMismatchException">Dimensions must agree for elementwise operations.</exception>
        protected override Vector<T> ElementwiseDivideAsRightCore(Vector<T> left, Vector<T> result)
        {
            // This vector is the divisor here; only a dense left operand and a dense or absent
            // result use the core routine.
            DenseVector<T> leftDense = left as DenseVector<T>;
            if (object.ReferenceEquals(leftDense, null))
                return base.ElementwiseDivideAsRightCore(left, result);
            DenseVector<T> resultDense;
            if (object.ReferenceEquals(result, null))
            {
                // With no result given, a new dense vector receives the quotients.
                resultDense = Vector<T>.Create(this.Length);
            }
            else
            {
                resultDense = result as DenseVector<T>;
                if (object.ReferenceEquals(resultDense, null))
                    return base.ElementwiseDivideAsRightCore(left, result);
            }
            ((Extreme.Mathematics.Implementation.IArrayFunctions<T, int, ArraySlice<T>>)CoreImplementations<T>.VectorFunctions).Divide(this.Length, leftDense.Storage, this.Storage, resultDense.Storage);
            return resultDense;
        }
     

        /// <summary>
        /// Calculates the complex conjugate of the dot product of the vector with another vector.
        /// </summary>
        /// <param name="vector">The other vector used in the dot product.</param>
        /// <remarks>This method can be more efficient than calculating the dot product directly,
        /// since a temporary vector is not needed.</remarks>
        public override T ConjugateDotProduct(Vector<T> vector)
        {
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            // Lengths must match before the conjugate dot product is computed.
            if (this.Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch(nameof(vector));
            // Dense operands use the core routine; others use the base implementation.
            DenseVector<T> temp = vector as DenseVector<T>;
            if (!object.ReferenceEquals(temp, null))
                return CoreImplementations<T>.LinearAlgebra.ConjugateDotProduct(this.Length, this.Storage, temp.Storage);
            else
                return base.ConjugateDotProduct(vector);
        }

        /// <summary>
        /// Calculates the dot product of the vector with another vector.
        /// </summary>
        /// <param name="vector">The other vector used in the dot product.</param>
        /// <remarks>This method is equivalent to matrix multiplication, where
        /// the left vector is treated as a row vector and the right as a column vector.
        /// The vectors must be equal in the number of elements.
        /// </remarks>
        public override T DotProduct(Vector<T> vector)
        {
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            // Lengths must match before the dot product is computed.
            if (this.Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch(nameof(vector));
            // Dense operands use the core routine; others use the base implementation.
            DenseVector<T> temp = vector as DenseVector<T>;
            if (!object.ReferenceEquals(temp, null))
                return CoreImplementations<T>.LinearAlgebra.DotProduct(this.Length, this.Storage, temp.Storage);
            else
                return base.DotProduct(vector);
        }

        /// <summary>
        /// Subtracts the value from all components in the vector.
        /// </summary>
        /// <param name="value">A value.</param>
        /// <returns>A new vector where all components have been reduced by the given value.</returns>
        /// <seealso cref="AddScalarOperation"/>
        /// <seealso cref="SubtractScalarOperation"/>
        protected override Vector<T> SubtractAsLeftCore(T value, Vector<T> result)
        {
            // Subtracting a value is adding its negation; for example subtracting 3 adds -3 to
            // every component.
            return this.AddCore(Operations<T>.Negate.Invoke(value), result);
        }

        /// <summary>
        /// Subtracts the vector components from the specified value.
        /// </summary>
        /// <param name="left">The value from which the components are subtracted.</param>
        /// <returns>A vector where all components have been subtracted from a value.</returns>
        /// <seealso cref="DotDivideScalarOperator"/>
        protected override Vector<T> SubtractAsRightCore(T left, Vector<T> result)
        {
            // Computes left - x for each component x; for left = 10 and x = 4 the entry is 6.
            var resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                // A non-dense result uses the general implementation.
                if(!object.ReferenceEquals(result, null))
                    return base.SubtractAsRightCore(left, result);

                // With no result given, a new dense vector receives the differences.
                resultDense = Vector<T>.Create(this.Length);
            }
            else
            {
                // A dense result must have the same length as this vector.
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }

            CoreImplementations<T>.VectorFunctions.SubtractFrom(this.Length, left, storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the vector norm given by the order.
        /// </summary>
        /// <param name="order">A positive integer that specifies which norm to calculate.</param>
        /// <returns>The vector norm.</returns>
        /// <example> <code source="..\Samples\CS\Vectors.cs" region="Norm int order" language="C#" />
        /// <code source="..\Samples\VB\Vectors.vb" region="Norm int order" language="VB.Net" />
        /// </example>
        protected override T NormInternal(int order)
        {
            // Orders 1 and 2 use core routines; any other order uses the general p-norm sum.
            switch (order)
            {
                case 1:
                    return CoreImplementations<T>.LinearAlgebra.OneNorm(this.Length, this.Storage);
                case 2:
                    return CoreImplementations<T>.LinearAlgebra.TwoNorm(this.Length, this.Storage);
                default:
                    {
                        // General p-norm: (sum |x|^p)^(1/p); for components 1 and 2 with p = 3
                        // this is 9^(1/3), about 2.08.
                        T result = Operations<T>.Zero;
                        int index = this.storage.Offset;
                        for (int i = 0; i < this.Length; i++)
                        {
                            result = Operations<T>.Add.Invoke(result, Operations<T>.Pow(Operations<T>.Abs(this.storage.Values[index]), order));
                            index += this.storage.Stride;
                        }
                        // Raises the sum to 1/order to finish the norm.
                        return Operations<T>.Pow(result, Operations<T>.Reciprocal(Operations<T>.FromInt32.Invoke(order)));
                    }
            }
        }

        /// <summary>
        /// Calculates the vector norm given by the order.
        /// </summary>
        /// <param name="order">A positive real number that specifies which norm to calculate.</param>
        /// <returns>The vector norm.</returns>
        protected override T NormInternal(T order)
        {
            // Real-order p-norm: (sum |x|^order)^(1/order); an empty vector gives 0 raised to
            // 1/order.
            T result = Operations<T>.Zero;
            int index = this.storage.Offset;
            for (int i = 0; i < this.Length; i++)
            {
                result = Operations<T>.Add.Invoke(result, Operations<T>.Pow(Operations<T>.Abs(this.storage.Values[index]), order));
                index += this.storage.Stride;
            }
            return Operations<T>.Pow(result, Operations<T>.Reciprocal(order));
        }

        /// <summary>
        /// Calculates the sum of all components in the matrix.
        /// </summary>
        /// <returns>The sum of all vector components.</returns>
        public override T Sum()
        {
            // Without missing-value checks the core routine sums everything; otherwise missing
            // entries are skipped one by one.
            if (!this.Attributes.CheckForMissingValues)
                return CoreImplementations<T>.VectorFunctions.Sum(this.Length, this.storage);
            else
            {
                var result = Operations<T>.Zero;
                for (int i = 0; i < this.Length; i++)
                {
                    if (!IsMissing(i))
                        result = Operations<T>.Add.Invoke(result, GetValue(i));
                }
                return result;
            }
        }

        /// <summary>
        /// Returns a vector slice that is a reference to the elements
        /// between the given indices.
        /// </summary>
        /// <param name="startIndex">The start index of the slice.</param>
        /// <param name="endIndex">The end index of the slice.</param>
        /// <param name="stride">The number of elements to skip
        /// for each recorded element.</param>
        /// <param name="intent">The intent of the slice.</param>
        /// <returns>A vector slice that references the specified
        /// subvector.</returns>
        public override Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            // startIndex may equal Length.
            if (startIndex < 0 || startIndex > this.Length)
                throw new ArgumentOutOfRangeException(nameof(startIndex));
            // endIndex is inclusive; 0..2 gives 3 elements.
            if (endIndex > this.Length || endIndex < 0)
                throw new ArgumentOutOfRangeException(nameof(endIndex));

            DenseVector<T> slice;
            // Stride 1 gives endIndex - startIndex + 1 elements; otherwise (endIndex - startIndex)
            // / stride + 1, e.g. 0..9 with stride 3 gives indices 0, 3, 6, 9.
            if (stride == 1)
                slice = Vector<T>.Create(1 + (endIndex - startIndex), this.storage.Values, this.storage.Offset + startIndex * this.storage.Stride, this.storage.Stride);
            else
                slice = Vector<T>.Create(1 + (endIndex - startIndex)/stride, this.storage.Values, this.storage.Offset + startIndex * this.storage.Stride, this.storage.Stride * stride);

            // ReadOnly and Writable slices share storage with this vector; Copy gives the slice
            // its own array.
            switch (intent)
            {
                case Intent.ReadOnly:
                case Intent.Writable:
                    break;
                case Intent.Copy:
                    slice.CloneData();
                    break;
                default:
                    throw new ArgumentOutOfRangeException(nameof(intent));
            }

            // The index is sliced with the same start, end and stride so labels stay with their
            // values.
            if (this.Index != null)
                slice.Index = this.Index.GetSlice(startIndex, endIndex, stride);

            return slice;
        }

        /// <summary>
        /// Calculates the exponential values of the components of the vector.
        /// </summary>
        /// <param name="result"></param>
        protected override Vector<T> ExpCore(Vector<T> result)
        {
            // Each math function below follows the same pattern: a dense result is written
            // directly after a length check, a non-dense result falls back to the base class, and
            // no result gets a new dense vector of the same shape.
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.ExpCore(result);
                // ShapeOnly gives a new vector of the same length without copying values, since
                // every entry is overwritten.
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                // A dense result must have the same length as this vector.
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Exp(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the natural logarithm of the components of the vector.
        /// </summary>
        protected override Vector<T> LogCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.LogCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Log(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the square roots of the components of the vector.
        /// </summary>
        protected override Vector<T> SqrtCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.SqrtCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Sqrt(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the absolute value of the components of the vector.
        /// </summary>
        protected override Vector<T> AbsCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AbsCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Abs(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the ceiling of the elements of the vector.
        /// </summary>
        protected override Vector<T> CeilingCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.CeilingCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Ceiling(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the floor of the elements of the vector.
        /// </summary>
        protected override Vector<T> FloorCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.FloorCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Floor(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the sine values of the components of the vector.
        /// </summary>
        protected override Vector<T> SinCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.SinCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Sin(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the cosine values of the components of the vector.
        /// </summary>
        protected override Vector<T> CosCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.CosCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Cos(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the tangent values of the components of the vector.
        /// </summary>
        protected override Vector<T> TanCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.TanCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Tan(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the arc sines of the components of the vector.
        /// </summary>
        protected override Vector<T> AsinCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AsinCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Asin(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the arc cosines of the components of the vector.
        /// </summary>
        protected override Vector<T> AcosCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AcosCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Acos(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the arc tangents of the components of the vector.
        /// </summary>
        protected override Vector<T> AtanCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AtanCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Atan(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic sines of the components of the vector.
        /// </summary>
        protected override Vector<T> SinhCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.SinhCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Sinh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic cosines of the components of the vector.
        /// </summary>
        protected override Vector<T> CoshCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.CoshCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Cosh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic tangents of the components of the vector.
        /// </summary>
        protected override Vector<T> TanhCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.TanhCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Tanh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic arc sines of the components of the vector.
        /// </summary>
        protected override Vector<T> AsinhCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AsinhCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Asinh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic arc cosines of the components of the vector.
        /// </summary>
        protected override Vector<T> AcoshCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AcoshCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Acosh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Calculates the hyperbolic arc tangents of the components of the vector.
        /// </summary>
        protected override Vector<T> AtanhCore(Vector<T> result)
        {
            DenseVector<T> resultDense = result as DenseVector<T>;
            if (object.ReferenceEquals(resultDense, null))
            {
                if (!object.ReferenceEquals(result, null))
                    return base.AtanhCore(result);
                resultDense = (DenseVector<T>)this.Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly);
            }
            else
            {
                if(this.Length != result.Length)
                    ThrowHelper.ThrowDimensionMismatch(nameof(result));
            }
            CoreImplementations<T>.VectorFunctions.Atanh(this.Length, this.storage, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Applies a function to all elements in the vector.
        /// </summary>
        /// <param name="function"></param>
        public override Vector<T> MapInPlace(Func<T, T> function)
        {
            if (object.ReferenceEquals(function, null))
                throw new ArgumentNullException(nameof(function));

            // Speed up things a little by not checking for bounds.
            var values = this.storage.Values;
            // Positions are walked directly so the loop does not check each index against Length.
            var stride = this.storage.Stride;
            // One past the last position; with offset 1, stride 2 and length 3 the positions are
            // 1, 3, 5 and end is 7.
            var end = this.storage.Offset + this.storage.Stride * this.Length;
            for (int i = this.storage.Offset; i < end; i += stride)
                values[i] = function(values[i]);

            return this;
        }



        /// <summary>
        /// Gets the index of largest element of the vector.
        /// </summary>
        /// <remarks>The return value is an index in which the
        /// element has the largest value (in canonical
        /// ordering).</remarks>
        public override int MaxIndex()
        {
            // An empty vector has no largest element and returns -1.
            if (this.Length == 0)
                return -1;
            int j = 0;
            var smallest = storage[0];
            for (int i = 1; i < this.Length; i++)
            {
                var value = storage[i];
                // Only a strictly larger value moves the index, so among equal maxima the first
                // one is kept.
                if (Operations<T>.LessThanOrEqual(value, smallest))
                    continue;
                smallest = value;
                j = i;
            }
            return j;
        }

        /// <summary>
        /// Swaps the contents of two vectors.
        /// </summary>
        /// <param name="left">A vector.</param>
        /// <param name="right">Another vector of the same length as <paramref name="left"/>.</param>
        public static void Swap(DenseVector<T> left, DenseVector<T> right)
        {
            if (object.ReferenceEquals(left, null))
                throw new ArgumentNullException(nameof(left));
            if (object.ReferenceEquals(right, null))
                throw new ArgumentNullException(nameof(right));
            // Both vectors must have the same length before their contents are exchanged.
            if (right.Length != left.Length)
                throw new DimensionMismatchException();
            CoreImplementations<T>.LinearAlgebra.Swap(left.Length, left.Storage, right.Storage);
        }

        /// <summary>
        ///  Permutes the components of the vector.
        /// </summary>
        /// <param name="permutation">A permutation of the correct size, or <c>null</c> for
        /// the identity permutation, which doesn't have to be constructed.</param>
        public override void Permute(Permutation permutation, bool inverse)
        {
            // The permutation is applied directly to the array only when the array holds exactly
            // this vector's layout from position 0 with stride 1 and a permutation is given;
            // otherwise the base class handles it.
            if (storage.Offset == 0 && storage.Stride == 1 && null != permutation)
            {
                if (inverse)
                    permutation.ApplyInverse(storage.Values);
                else
                    permutation.Apply(storage.Values);
            }
            else
                base.Permute(permutation, inverse);
        }

        /// <summary>
        /// Determines whether the specified object is equal to the current object.
        /// </summary>
        /// <param name="obj">The object to compare with the current object.</param>
        /// <returns>
        /// 	<c>true</c> if the specified object is equal to the current object; otherwise, <c>false</c>.
        /// </returns>
        /// <remarks>The method checks if <paramref name="obj"/> is a <see cref="Vector{T}"/>
        /// object. If it is, the lengths of the vector are compared, and then each component pair
        /// is tested for equality. If the two vectors have the same value but a different number of
        /// elements, or if a pair of vector elements are different, the method returns <c>false</c>.
        /// If <paramref name="obj"/> is not a vector, the method returns the result from
        /// the base class implementation of the <see cref="O:System.Object.Equals"/> method.
        /// </remarks>
        public override bool Equals(object obj)
        {
            if (null == obj)
                return false;
            DenseVector<T> vector = obj as DenseVector<T>;
            // Non-dense objects are compared by the base implementation.
            if (object.ReferenceEquals(vector, null))
                return base.Equals(obj);
            // The same instance is always equal to itself.
            if (object.ReferenceEquals(this, obj))
                return true;
            // Vectors of different lengths are never equal.
            if (this.Length != vector.Length)
                return false;
            // The loop walks each vector's strided positions independently, so equal values in
            // different layouts compare equal.
            int i1 = this.storage.Offset;
            int i2 = vector.storage.Offset;
            for (int i = 0; i < this.Length; i++)
            {
                if (Operations<T>.NotEqualTo(this.storage.Values[i1], vector.storage.Values[i2]))
                    return false;
                i1 += this.storage.Stride;
                i2 += vector.storage.Stride;
            }
            return true;
        }

        /// <summary>
        /// Creates a hash code for the dense vector.
        /// </summary>
        /// <returns>32-bit integer suitable for use as a hash index.</returns>
        public override int GetHashCode()
        {
            // Equals is overridden here but the hash code comes from the base class.
            return base.GetHashCode();
        }

        /// <summary>
        /// Creates a copy of this vector.
        /// </summary>
        /// <returns>A copy of this vector.</returns>
        /// <remarks>
        /// <para>This method implements the <see cref="ICloneable"/> interface.</para>
        /// </remarks>
        object ICloneable.Clone()
        {
            return this.Clone();
        }

        /// <summary>
        /// Creates a copy of the vector with the specified cloning method.
        /// </summary>
        /// <param name="method">The method that will be used to copy vector elements.</param>
        /// <returns>A copy of the vector.</returns>
        public override Vector<T> Clone(Extreme.Mathematics.LinearAlgebra.CloningMethod method)
        {
            // The clone always gets its own contiguous storage, even when this vector is strided.
            DenseVector<T> result = Vector<T>.Create(this.Length);
            // ShapeOnly leaves the values at their defaults; an empty vector has nothing to copy.
            if(this.Length > 0 && method != Extreme.Mathematics.LinearAlgebra.CloningMethod.ShapeOnly)
                CoreImplementations<T>.LinearAlgebra.Copy(this.Length, this.Storage, result.Storage);
            // The index is shared with the clone, not copied.
            result.vectorIndex = this.vectorIndex;
            // Marks the clone as a copy so it owns its storage.
            result.Attributes = this.Attributes.WithIntent(Intent.Copy);
            return result;
        }

        /// <summary>
        /// Returns an enumerator that iterates through the vector elements in
        /// canonical order.
        /// </summary>
        /// <returns></returns>
        /// <remarks>
        /// Implements the <see cref="IEnumerable{T}"/> interface.
        /// </remarks>
        public override IEnumerator<T> GetEnumerator()
        {
            // Each component is read through the slice on every step, so changes made during
            // enumeration are seen.
            for (int i = 0; i < this.Length; i++)
            {
                yield return this.storage[i];
            }
        }

        /// <summary>
        /// Provides access to the storage standard for vectors based on dense storage.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public ArraySlice<T> Storage
        {
            get
            {
                return storage;
            }
            // Replacing the storage does not check it against Length.
            set
            {
                storage = value;
            }
        }

        /// <summary>
        /// Populates a <see cref="SerializationInfo"/> with the data needed to
        /// serialize the target object.
        /// </summary>
        /// <param name="info"><see cref="SerializationInfo"/>.</param>
        /// <param name="context"><see cref="StreamingContext"/>.</param>
        [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (object.ReferenceEquals(info, null))
                throw new ArgumentNullException(nameof(info));
            base.GetObjectData(info, context);
            // ToArray writes a contiguous array of exactly Length elements, which the
            // deserializing constructor reads back with offset 0 and stride 1.
            T[] arrayComponents = this.ToArray();
            info.AddValue("values", arrayComponents, arrayComponents.GetType());
        }

        /// <summary>
        /// Adds the specified value to all vector components.
        /// </summary>
        /// <param name="value">The value that is added to all vector components.</param>
        /// <returns><paramref name="this"/> with the values set.</returns>
        public override Vector<T> AddInPlace(T value)
        {
            // Nothing to do if we are adding zero, or we have no elements.
            if (Operations<T>.IsZero(value))
                return this;

            var values = this.storage.Values;
            var offset = this.storage.Offset;
            var stride = this.storage.Stride;
            // One past the last strided position; with offset 0, stride 2 and length 3 the
            // positions are 0, 2, 4 and end is 6.
            var end = offset + this.Length * stride;
            // The contiguous case uses a plain increment; both loops add value once to each
            // component.
            if (stride == 1)
            {
                for (int i = offset; i < end; i++)
                    values[i] = Operations<T>.Add.Invoke(values[i], value);
            }
            else
            {
                for (int i = offset; i < end; i += stride)
                    values[i] = Operations<T>.Add.Invoke(values[i], value);
            }
            return this;
        }

        /// <summary>
        /// Adds the specified value to all vector components.
        /// </summary>
        /// <param name="value">The value that is added to all vector components.</param>
        /// <returns>A vector with the value set.</returns>
        protected override Vector<T> AddCore(T value, Vector<T> result)
        {
            DenseVector<T> resultDense;
            if (object.ReferenceEquals(result, null))
                resultDense = Vector<T>.Create(this.Length);
            else
            {
                // A non-dense result uses the general implementation.
                resultDense = result as DenseVector<T>;
                if (object.ReferenceEquals(resultDense, null))
                    return base.AddCore(value, result);
            }

            // Lengths of result and this vector are not compared here.
            CoreImplementations<T>.VectorFunctions.Add(this.Length, this.Storage, value, resultDense.Storage);
            return resultDense;
        }

        /// <summary>
        /// Multiplies a dense vector and a dense matrix.
        /// </summary>
        /// <param name="vector">The vector.</param>
        /// <param name="matrix">The matrix.</param>
        /// <returns>The product of the dense vector and dense matrix.</returns>
        public static DenseVector<T> operator *(DenseVector<T> vector, DenseMatrix<T> matrix)
        {
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException(nameof(matrix));

            // Row vector times matrix has one entry per matrix column.
            var result = Vector<T>.Create(matrix.ColumnCount);

            // vector * matrix is computed as the transposed matrix times the vector.
            LinearOperator<T>.MultiplyInto(matrix, TransposeOperation.Transpose, vector, result);

            return result;
        }

        /// <summary>
        /// Multiplies a vector by a matrix.
        /// </summary>
        /// <param name="matrix">A dense matrix.</param>
        /// <param name="vector">A dense vector.</param>
        /// <returns>A new vector that represents the matrix-vector product.</returns>
        /// <exception cref="ArgumentNullException"><paramref name="matrix"/>, or <paramref name="vector"/> is <c>null</c>.</exception>
        /// <exception cref="DimensionMismatchException">The column count of <paramref name="matrix"/> and number of elements in <paramref name="vector"/> are not equal.</exception>
        public static DenseVector<T> operator *(DenseMatrix<T> matrix, DenseVector<T> vector)
        {
            return Multiply(matrix, vector);
        }

        /// <summary>
        /// Multiplies a vector by a matrix.
        /// </summary>
        /// <param name="matrix">A dense matrix.</param>
        /// <param name="vector">A dense vector.</param>
        /// <returns>A new vector that represents the matrix-vector product.</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="matrix"/> is <c>null</c>.</exception>
        /// <exception cref="DimensionMismatchException">The column count of <paramref name="matrix"/> and number of
        /// elements in <paramref name="vector"/> are not equal.</exception>
        public static DenseVector<T> Multiply(DenseMatrix<T> matrix, DenseVector<T> vector)
        {
            if (object.ReferenceEquals(matrix, null))
                throw new ArgumentNullException(nameof(matrix));
            if (object.ReferenceEquals(vector, null))
                throw new ArgumentNullException(nameof(vector));
            if (matrix.ColumnCount != vector.Length)
                throw new DimensionMismatchException(DimensionType.Column, nameof(matrix), DimensionType.Length, nameof(vector));

            // Create a destination array.
            var destination = new T[matrix.RowCount];

            // These describe the stored array layout, not the logical matrix shape.
            int m_rows;
            int m_columns;
            TransposeOperation op;
            // Row-major storage read as column-major is the transpose, so the dimensions are
            // swapped and the transpose is requested to get the same product.
            if (matrix.ElementOrder == MatrixElementOrder.RowMajor)
            {
                m_rows = matrix.ColumnCount;
                m_columns = matrix.RowCount;
                op = TransposeOperation.Transpose;
            }
            else
            {
                m_rows = matrix.RowCount;
                m_columns = matrix.ColumnCount;
                op = TransposeOperation.None;
            }

            // The core implementation of a matrix-vector multiplication puts the result
            // in a destination. Therefore, the destination has to be initialized to contain
            // zeros (but no other values).
            CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(
                op, m_rows, m_columns, Operations<T>.One, matrix.Storage, vector.Storage, Operations<T>.Zero,
                new ArraySlice<T>(destination));

            // destination is used directly as the new vector's storage without another copy.
            return Vector<T>.Create(destination, true);
        }

    }
}
