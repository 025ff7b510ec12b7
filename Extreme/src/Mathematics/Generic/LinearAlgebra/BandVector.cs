using System;
using Extreme.Mathematics;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    /// <summary>
    /// Represents a band vector.
    /// </summary>
    /// <typeparam name="T">The type of the vector components.</typeparam>
    /// <remarks>
    /// <para>
    /// Band vectors store their components between <see cref="StartIndex"/>
    /// and <see cref="EndIndex"/> inclusive. All components outside this
    /// range are considered zero. Since they are stored in dense fashion,
    /// band vectors are most efficient when the length of the band is
    /// a significant fraction of the total length.
    /// </para>
    /// <para>
    /// The band storage scheme is used as storage for band matrices, for
    /// example.
    /// </para>
    /// </remarks>
    [Serializable]
    public sealed class BandVector<T>
        : Vector<T>, ICloneable, System.Runtime.Serialization.ISerializable
    {
        #region Private fields

        /// <summary>
        /// The band lives in this slice; slice position k holds vector component startIndex + k,
        /// stepping by the slice stride through the backing array.
        /// </summary>
        ArraySlice<T> storage;
        /// <summary>
        /// Inclusive first index of the band; components below it read as zero.
        /// </summary>
        internal int startIndex;

        // In contrast to the structure in LAPACK, we index
        // elements relative to index 0 of the vector. Therefore,
        // we do not need a separate row index. The band is
        // stored in a dense part of this.values starting with
        // "offset" between "startIndex" and 'endIndex' inclusive,
        // while elements with small indices (outside the band)
        // have implicit values of zero.

        internal int endIndex;

        #endregion

        #region Construction

        /// <summary>
        /// Here endIndex is inclusive and is stored as endIndex + 1. When cloned is true the
        /// caller's array is shared, so writes through this vector show up in it.
        /// </summary>
        internal BandVector(int length, int startIndex, int endIndex, T[] values, int offset, int stride, bool cloned)
            : base(length)
        {
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            if (startIndex < 0 || startIndex >= length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < 0 || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            if (endIndex < startIndex)
                throw new ArgumentOutOfRangeException("endIndex");

            // This increment has no effect, because the assignment below overwrites endIndex.
            this.endIndex++;
            this.storage = new ArraySlice<T>(values, offset, stride);
            this.startIndex = startIndex;
            this.endIndex = endIndex + 1;
            // Checks that the last band element, at offset + stride * (bandLength - 1), lies
            // inside the array. For example, offset 2, stride 3 and a band of 4 elements touch
            // index 11, so the array needs at least 12 elements.
            if (stride > 0 && offset + stride * (this.endIndex - this.startIndex - 1) >= values.Length)
                throw new ArgumentOutOfRangeException("length");
            // With a negative stride the band runs backward through the array, so the last element
            // must not fall below index 0.
            if (stride < 0 && offset + stride * (this.endIndex - this.startIndex - 1) < 0)
                throw new ArgumentOutOfRangeException("length");

            // Copying compacts the band into a fresh array with stride 1, so the caller's array no
            // longer aliases this vector.
            if (!cloned)
                CloneData();
        }

        BandVector(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            this.startIndex = info.GetInt32("startIndex");
            this.endIndex = info.GetInt32("endIndex");
            // Serialized values are always written compactly from startIndex, so offset 0 with the
            // default stride reads them back.
            this.storage = new ArraySlice<T>((T[])info.GetValue("values", typeof(T[])), 0);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BandVector&lt;T>"/> class.
        /// </summary>
        /// <param name="length">The vector length.</param>
        /// <param name="startIndex">The start index.</param>
        /// <param name="endIndex">The end index.</param>
        public BandVector(int length, int startIndex, int endIndex)
            : base(length)
        {
            // Unlike the internal constructor, this one does not reject endIndex < startIndex. A
            // smaller endIndex gives a band length of zero or less.
            if (length < 0)
                throw new ArgumentOutOfRangeException("length");
            if (startIndex < 0 || startIndex >= length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex < 0 || endIndex >= length)
                throw new ArgumentOutOfRangeException("endIndex");
            this.startIndex = startIndex;
            // The field is exclusive; the public EndIndex property undoes this + 1.
            this.endIndex = 1 + endIndex;
            this.storage = new ArraySlice<T>(this.endIndex - startIndex);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BandVector&lt;T>"/> class.
        /// </summary>
        /// <param name="length">The vector length.</param>
        /// <param name="startIndex">The start index.</param>
        /// <param name="endIndex">The end index.</param>
        /// <param name="components">An array of components.</param>
        public BandVector(int length, int startIndex, int endIndex, T[] components)
            : this(length, startIndex, endIndex, components, 0, 1, false)
        { }

        /// <summary>
        /// Initializes a new instance of the <see cref="BandVector&lt;T>"/> class.
        /// </summary>
        /// <param name="length">The vector length.</param>
        /// <param name="startIndex">The start index.</param>
        /// <param name="endIndex">The end index.</param>
        /// <param name="components">An array of components.</param>
        /// <param name="reuseComponentArray"><b>true</b> to reuse the argument array; <b>false</b> to create a copy.</param>
        public BandVector(int length, int startIndex, int endIndex, T[] components, bool reuseComponentArray)
            : this(length, startIndex, endIndex, components, 0, 1, reuseComponentArray)
        { }

        internal ArraySlice<T> Storage
        {
            get { return this.storage; }
        }

        #endregion

        #region Aggregate methods

        public override T Sum()
        {
            T sum = Operations<T>.Zero;
            int ix = storage.Offset;
            // Only band components are summed, since everything outside the band is zero.
            for (int i = startIndex; i < endIndex; i++)
            {
                sum = Operations<T>.Add(sum, storage.Values[ix]);
                ix += storage.Stride;
            }
            return sum;
        }

        #endregion

        #region Conversion methods

        /// <summary>
        /// Converts the vector to an array.
        /// </summary>
        /// <returns>
        /// An array containing all the components of the vector.
        /// </returns>
        public override T[] ToArray()
        {
            // The new array starts out zero-filled, so only the band needs to be written.
            T[] result = new T[Length];
            if (storage.Stride == 1)
                Array.Copy(storage.Values, storage.Offset, result, startIndex, endIndex - startIndex);
            else
            {
                int ix = storage.Offset;
                for (int i = startIndex; i < endIndex; i++)
                {
                    result[i] = storage.Values[ix];
                    ix += storage.Stride;
                }
            }
            return result;
        }

        public override bool IsElementWritable(int index)
        {
            // Components outside the band are implicit zeros and have no storage, so they cannot
            // be written.
            return index >= startIndex && index < endIndex;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the start index of the band in the represenatation
        /// of the vector.
        /// </summary>
        /// <value>The start index.</value>
        public int StartIndex
        {
            get { return startIndex; }
        }

        /// <summary>
        /// Gets the end index of the band in the represenatation
        /// of the vector.
        /// </summary>
        /// <value>The end index.</value>
        public int EndIndex
        {
            // The field is exclusive, so this returns the inclusive last index.
            get { return endIndex - 1; }
        }

        public override bool TryEnsureWritable(int startIndex, int endIndex)
        {
            if (Attributes.IsReadOnly)
                return false;
            // Here endIndex is inclusive, while this.endIndex is exclusive, hence the >=
            // comparison and the + 1 below.
            if (startIndex < this.startIndex || endIndex >= this.endIndex)
            {
                // Sparse vectors keep their band fixed, so a write outside it is refused rather
                // than widening the band.
                if (Attributes.HasReadOnlyElements)
                    return false;
                // EnlargeBand always allocates owned storage, so the clone that follows only
                // matters when the band did not grow.
                EnlargeBand(Math.Min(startIndex, this.startIndex), Math.Max(endIndex + 1, this.endIndex));
            }
            if (!Attributes.OwnsStorage)
                CloneData();
            return true;
        }

        public override bool TryEnsureWritable(int index)
        {
            if (Attributes.IsReadOnly)
                return false;
            if (index < startIndex || index >= endIndex)
            {
                if (Attributes.HasReadOnlyElements)
                    return false;
                // The band widens only as far as needed to include index. For example, band [3,6)
                // with index 8 becomes [3,9).
                EnlargeBand(Math.Min(index, startIndex), Math.Max(index + 1, endIndex));
            }
            if (!Attributes.OwnsStorage)
                CloneData();
            return true;
        }

        #endregion

        #region Inherited methods

        /// <summary>
        /// Gets the value of a specific component of the vector.
        /// </summary>
        /// <param name="index">The index of the component to get.</param>
        /// <returns>The value of the specified vector component.</returns>
        public override T GetValue(int index)
        {
            if (index > endIndex)
                return Operations<T>.Zero;

            // This check covers every out-of-band index, including the case the check above
            // handles.
            if (index < startIndex || index >= endIndex)
                return Operations<T>.Zero;
            // The position is taken relative to startIndex, not to the vector start.
            return storage[index - startIndex];
        }

        public override void SetValue(T value, int index)
        {
            // Writing zero outside the band is accepted as a no-op because the value there is
            // already zero. Any other value would need storage that does not exist.
            if (index < startIndex)
            {
                if (Operations<T>.IsZero(value))
                    return;
                throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            }
            if (index >= endIndex)
            {
                if (Operations<T>.IsZero(value))
                    return;
                throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            }
            storage.Values[storage.Offset + storage.Stride * (index - startIndex)] = value;
        }

        /// <summary>
        /// Copies only the band into a new stride-1 array at offset 0. The band position
        /// (startIndex/endIndex) stays the same.
        /// </summary>
        public override void CloneData()
        {
            T[] newValues = new T[endIndex - startIndex];
            int ix = storage.Offset;
            for (int i = 0; i < newValues.Length; i++)
            {
                newValues[i] = storage.Values[ix];
                ix += storage.Stride;
            }
            storage = new ArraySlice<T>(newValues);
        }

        /// <summary>
        /// Enlarges the band.
        /// </summary>
        /// <param name="newStartIndex">The new start index.</param>
        /// <param name="newEndIndex">The new end index.</param>
        /// <remarks>
        /// This method always clones the data storage.
        /// </remarks>
        void EnlargeBand(int newStartIndex, int newEndIndex)
        {
            T[] newValues = new T[newEndIndex - newStartIndex];
            int startIndex0 = storage.Offset;
            // The old band starts this many slots into the new array. For example, going from
            // [5,8) to [2,8) puts the old values at positions 3..5.
            int offset = this.startIndex - newStartIndex;
            for (int i = 0; i < endIndex - startIndex; i++)
            {
                newValues[offset + i] = storage.Values[startIndex0];
                startIndex0 += storage.Stride;
            }
            storage = new ArraySlice<T>(newValues);
            startIndex = newStartIndex;
            // Both bounds must be updated together with storage, because every accessor combines
            // them.
            endIndex = newEndIndex;
        }

        public override DenseVector<T> ToDenseVector()
        {
            DenseVector<T> result = Create(Length);
            int ix = storage.Offset;
            for (int i = startIndex; i < endIndex; i++)
            {
                result.Storage.Values[i] = storage.Values[ix];
                ix += storage.Stride;
            }
            return result;
        }

        public override Vector<T> CopyTo(Vector<T> vector, int index)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");
            if (index < 0)
                throw new ArgumentOutOfRangeException("index");
            if (index + Length > vector.Length)
                throw CreateTooShortException("vector");

            // If vector is dense, do the following to speed things up:
            DenseVector<T> denseVector = vector as DenseVector<T>;
            // The overloads below are private and are chosen by the static type. Casting first
            // avoids recursing into this public method.
            if (denseVector != null)
            {
                return CopyTo(denseVector, index);
            }

            // If vector is band, do the following to speed things up:
            BandVector<T> bandVector = vector as BandVector<T>;
            if (bandVector != null)
            {
                return CopyTo(bandVector, index);
            }

            return base.CopyTo(vector, index);
        }

        /// <summary>
        /// Overwrites the whole target range index..index+Length: zeros before the band, the band
        /// itself, then zeros after it.
        /// </summary>
        Vector<T> CopyTo(DenseVector<T> vector, int index)
        {
            ArraySlice<T> vectorStorage = vector.Storage.From(index);
            // Zero the vector up to the band.
            CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(startIndex, Operations<T>.Zero, vectorStorage);
            // Copy the band.
            CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex, Storage, vectorStorage.From(startIndex));
            // Zero till the end of the vector.
            CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(Length - endIndex, Operations<T>.Zero, vectorStorage.From(endIndex));
            return vector;
        }

        Vector<T> CopyTo(BandVector<T> vector, int index)
        {
            // The target's band, shifted by index, must cover this vector's band. Otherwise some
            // nonzero values would land on read-only zeros.
            if (startIndex < vector.startIndex - index)
                throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            if (endIndex > vector.endIndex - index)
                throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            // Zero the vector up to the band.
            int beforeBandIndex = Math.Max(0, startIndex + index - vector.StartIndex);
            int zeroStart = Math.Max(0, index - vector.startIndex);
            // For example, target band starting at 2, this band at 5, index 0: the first 3 target
            // slots are cleared before the copy.
            if (beforeBandIndex > zeroStart)
                CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(beforeBandIndex - zeroStart, Operations<T>.Zero, vector.storage.From(zeroStart));
            // Copy the band.
            CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex, storage, vector.storage.From(beforeBandIndex));
            // Zero till the end of the vector.
            int afterBandIndex = Math.Max(0, Math.Min(vector.endIndex, index + Length) - (index + endIndex));
            if (afterBandIndex > 0)
                CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(afterBandIndex, Operations<T>.Zero,
                    vector.storage.From(beforeBandIndex + endIndex - startIndex));
            return vector;
        }

        public override void CopyTo(T[] array, int index)
        {
            if (array == null)
                throw new ArgumentNullException("array");
            // The bound ignores index, so a nonzero index with array.Length close to Length can
            // write past the end of the array.
            if (Length > array.Length)
                throw CreateTooShortException("array");

            // Zero the vector up to the band.
            for (int i = 0; i < startIndex; i++)
            {
                array[index + i] = Operations<T>.Zero;
            }
            // Copy the band.
            CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex, storage, new ArraySlice<T>(array, index + startIndex));
            // Zero the rest.
            for (int i = endIndex; i < Length; i++)
            {
                array[index + i] = Operations<T>.Zero;
            }
        }

        public override Vector<T> SetValue(T value)
        {
            // Assigns only the band; components outside it stay zero whatever value is given.
            if (storage.Stride == 1)
            {
                for (int i = storage.Offset; i < storage.Offset + endIndex - startIndex; i++)
                {
                    storage.Values[i] = value;
                }
            }
            else
            {
                int i = storage.Offset;
                for (int j = 0; j < endIndex - startIndex; j++)
                {
                    storage.Values[i] = value;
                    i += storage.Stride;
                }
            }
            return this;
        }

         /// <summary>
        /// Adds the scaled vector into the current vector.
        /// </summary>
        /// <param name="factor">The scaling factor.</param>
        /// <param name="vector">The vector to add.</param>
        public override Vector<T> AddScaledInPlace(T factor, Vector<T> vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");

            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            BandVector<T> bv = vector as BandVector<T>;
            if (bv != null)
            {
                // The other vector's band must lie within this one, because only band slots can
                // receive the added values.
                if (startIndex > bv.startIndex || endIndex < bv.endIndex)
                    throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
                // A zero factor would add nothing, so the band kernel is skipped.
                if (!Operations<T>.IsZero(factor))
                {
                    // bv's band starts bv.startIndex - startIndex slots into this storage.
                    CoreImplementations<T>.LinearAlgebra.MultiplyAndAddInPlace(bv.endIndex - bv.startIndex, factor, bv.Storage, storage.From(bv.startIndex - startIndex));
                }
                return this;
            }

            return base.AddScaledInPlace(factor, vector);
        }

        /// <summary>
        /// Multiplies this vector with a scalar in place.
        /// </summary>
        /// <param name="factor">The scaling factor.</param>
        /// <returns>This vector.</returns>
        public override Vector<T> MultiplyInPlace(T factor)
        {
            if (Operations<T>.IsOne(factor))
                return this;

            // Scaling touches only the band; the zeros outside it stay zero for any factor.
            if (Length > 0)
                CoreImplementations<T>.LinearAlgebra.MultiplyInPlace(endIndex - startIndex, factor, storage);
            return this;
        }

        public override Vector<T> ElementwiseMultiplyInPlace(Vector<T> vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");

            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            // Only band components are updated. Outside the band 0 * x stays 0, although 0 / x is
            // not computed there.
            for (int i = startIndex; i < endIndex; i++)
            {
                SetValue(Operations<T>.Multiply(GetValue(i), vector.GetValue(i)), i);
            }
            return this;
        }

        public override Vector<T> ElementwiseDivideInPlace(Vector<T> vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");

            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            for (int i = startIndex; i < endIndex; i++)
            {
                SetValue(Operations<T>.Divide(GetValue(i), vector.GetValue(i)), i);
            }
            return this;
        }

        /// <summary>
        /// Calculates the dot product (scalar product, inner product) of
        /// the current vector and a specified vector.
        /// </summary>
        /// <param name="vector">The vector with which to get the dot product.</param>
        /// <returns>The dot product of the two vectors.</returns>
        public override T DotProduct(Vector<T> vector)
        {
            if (vector == null)
                throw new ArgumentNullException("vector");

            if (Length != vector.Length)
                ThrowHelper.ThrowDimensionMismatch("vector");

            BandVector<T> bv = vector as BandVector<T>;
            if (bv != null)
            {
                // The product is nonzero only on the overlap of the two bands. For example, [2,7)
                // and [5,10) overlap on [5,7), which is 2 terms.
                int newStartIndex = Math.Max(this.startIndex, bv.startIndex);
                int newEndIndex = Math.Min(endIndex, bv.endIndex);
                if (newStartIndex >= newEndIndex)
                    return Operations<T>.Zero;
                return CoreImplementations<T>.LinearAlgebra.DotProduct(newEndIndex - newStartIndex,
                    bv.Storage.From(newStartIndex - bv.startIndex), storage.From(newStartIndex - startIndex));
            }

            // For a general vector only the band terms can contribute.
            T sum = Operations<T>.Zero;
            int ix = storage.Offset;
            for (int i = startIndex; i < endIndex; i++)
            {
                sum = Operations<T>.Add(sum, Operations<T>.Multiply(storage.Values[ix], vector[i]));
                ix += storage.Stride;
            }
            return sum;
        }

        /// <summary>
        /// Calculates the norm of the specified order of the vector.
        /// </summary>
        /// <param name="order">Order of the norm.</param>
        /// <returns>The norm of the vector.</returns>
        protected override T NormInternal(int order)
        {
            T result = Operations<T>.Zero;
            int ix = storage.Offset;
            switch (order)
            {
                case 1:
                    // The zeros outside the band add nothing to the 1-norm.
                    for (int i = 0; i < endIndex - startIndex; i++)
                    {
                        result = Operations<T>.Add(result, Operations<T>.Abs(storage.Values[ix]));
                        ix += storage.Stride;
                    }
                    return result;
                case 2:
                    return CoreImplementations<T>.LinearAlgebra.TwoNorm(endIndex - startIndex, storage);
                default:
                    // General p-norm: the p-th root of the sum of |x|^p over the band. Out-of-band
                    // zeros contribute 0^p = 0.
                    for (int i = 0; i < endIndex - startIndex; i++)
                    {
                        result = Operations<T>.Add(result, Operations<T>.Pow(Operations<T>.Abs(storage.Values[ix]), order));
                        ix += storage.Stride;
                    }
                    return Operations<T>.Pow(result, Operations<T>.Reciprocal(Operations<T>.FromInt32(order)));
            }
        }

        /// <summary>
        /// Calculates the norm of the specified order of the vector.
        /// </summary>
        /// <param name="order">Order of the norm.</param>
        /// <returns>The norm of the vector.</returns>
        protected override T NormInternal(T order)
        {
            T result = Operations<T>.Zero;
            int ix = storage.Offset;
            for (int i = 0; i < endIndex - startIndex; i++)
            {
                result = Operations<T>.Add(result, Operations<T>.Pow(Operations<T>.Abs(storage.Values[ix]), order));
                ix += storage.Stride;
            }
            return Operations<T>.Pow(result, Operations<T>.Reciprocal(order));
        }

        public override int MaxIndex()
        {
            // An empty band means every component is zero, so index 0 is returned.
            if (endIndex == startIndex)
                return 0;

            int result = 0;
            int ix = storage.Offset;
            T max;
            int start;
            // When the band does not start at 0, component 0 is an implicit zero and serves as the
            // initial candidate, with result 0.
            if (startIndex > 0)
            {
                max = Operations<T>.Zero;
                start = 0;
            }
            else
            {
                max = storage.Values[storage.Offset];
                start = 1;
                ix += storage.Stride;
            }
            for (int i = start; i < endIndex - startIndex; i++)
            {
                if (Operations<T>.GreaterThan(storage.Values[ix], max))
                {
                    max = storage.Values[ix];
                    result = startIndex + i;
                }
                ix += storage.Stride;
            }
            // If every compared value is negative, an implicit zero after the band is larger, so
            // the first index past the band is returned. A zero before the band is not considered
            // here.
            if (Operations<T>.Sign(max) < 0 && endIndex < Length)
                return endIndex;
            return result;
        }

        public override int AbsoluteMaxIndex()
        {
            if (endIndex == startIndex)
                return 0;

            // The kernel returns a position within the band, so startIndex is added to convert it
            // to a vector index.
            int i = CoreImplementations<T>.LinearAlgebra.AbsoluteMaxIndex(endIndex - startIndex, storage);
            return i + startIndex;
        }

        public override int MinIndex()
        {
            if (endIndex == startIndex)
                return 0;

            int result = 0;
            int ix = storage.Offset;
            T max;
            int start;
            // Same scheme as MaxIndex: an implicit leading zero serves as the initial candidate at
            // index 0.
            if (startIndex > 0)
            {
                max = Operations<T>.Zero;
                start = 0;
            }
            else
            {
                max = storage.Values[storage.Offset];
                start = 1;
                ix += storage.Stride;
            }
            for (int i = start; i < endIndex - startIndex; i++)
            {
                if (Operations<T>.LessThan(storage.Values[ix], max))
                {
                    max = storage.Values[ix];
                    result = startIndex + i;
                }
                ix += storage.Stride;
            }
            // If every compared value is positive, a trailing implicit zero is smaller.
            if (Operations<T>.Sign(max) > 0 && endIndex < Length)
                return endIndex;

            return result;
        }

        public override int AbsoluteMinIndex()
        {
            if (endIndex == startIndex)
                return 0;

            int result = 0;
            int ix = storage.Offset;
            T max;
            int start;
            // A leading implicit zero has absolute value 0, which nothing can beat, so index 0 is
            // returned.
            if (startIndex > 0)
            {
                return 0;
            }
            else
            {
                max = Operations<T>.Abs(storage.Values[storage.Offset]);
                start = 1;
                ix += storage.Stride;
            }
            for (int i = start; i < endIndex - startIndex; i++)
            {
                if (Operations<T>.LessThan(Operations<T>.Abs(storage.Values[ix]), max))
                {
                    max = Operations<T>.Abs(storage.Values[ix]);
                    result = startIndex + i;
                }
                ix += storage.Stride;
            }
            // A trailing implicit zero beats any positive minimum among the band values.
            if (Operations<T>.Sign(max) > 0 && endIndex < Length)
                return endIndex;
            return result;
        }

        /// <summary>
        /// Gets a subvector of the current vector.
        /// </summary>
        /// <param name="startIndex">The start index for the subvector.</param>
        /// <param name="endIndex">The end index for the subvector.</param>
        /// <param name="stride">The distance between successive components of the subvector.</param>
        /// <param name="intent">A member of the <see cref="Intent"/> enumeration specifying how the subvector is to be used.</param>
        /// <returns>A newly-created subvector.</returns>
        public override Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
        {
            if (startIndex < 0 || startIndex > Length)
                throw new ArgumentOutOfRangeException("startIndex");
            if (endIndex > Length || endIndex < 0)
                throw new ArgumentOutOfRangeException("endIndex");

            // Here endIndex is inclusive, so the subvector holds endIndex - startIndex + 1
            // components.
            int length = 1 + endIndex - startIndex;
            Vector<T> result;
            if (stride == 1)
            {
                if (startIndex < this.startIndex)
                {
                    // The requested range ends before the band, so the result is all zeros.
                    if (startIndex + length <= this.startIndex)
                        result = new ConstantVector<T>(length, Operations<T>.Zero);
                    else
                        result = new BandVector<T>(length, this.startIndex - startIndex,
                            Math.Min(length, this.endIndex - startIndex) - 1, storage.Values, storage.Offset, storage.Stride, true);
                }
                else if (startIndex < this.endIndex)
                {
                    // Position in the backing array of the component at startIndex.
                    int offset1 = storage.Offset + (startIndex - this.startIndex) * storage.Stride;
                    // The range lies inside the band, so a plain dense view over the same array is
                    // enough.
                    if (startIndex + length < this.endIndex)
                        result = Vector<T>.Create(length, storage.Values, offset1, storage.Stride);
                    else
                        result = new BandVector<T>(length, 0, this.endIndex - startIndex - 1,
                            storage.Values, offset1, storage.Stride, true);
                }
                else
                    result = new ConstantVector<T>(length, Operations<T>.Zero);
            }
            else
                result = base.GetSubvector(startIndex, endIndex, stride, intent);
            switch (intent)
            {
                case Intent.ReadOnly:
                case Intent.Writable:
                    break;
                case Intent.Copy:
                    // Only Copy detaches the result; the other intents return views that share
                    // this vector's storage.
                    result.CloneData();
                    break;
                default:
                    throw new ArgumentOutOfRangeException("intent");
            }
            return result;
        }

        /// <summary>
        /// Modifies all vector components using a delegate.
        /// </summary>
        /// <param name="function">The delegate used to transform each component.</param>
        /// <returns>This vector.</returns>
        public override Vector<T> MapInPlace(Func<T, T> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            // If the band does not cover the whole vector, function(0) must be 0, because the
            // implicit zeros cannot take another value.
            if (startIndex > 0 || endIndex < Length)
            {
                // If any zero components are left out, this results in write errors.
                T zeroValue = function(Operations<T>.Zero);
                if (!Operations<T>.IsZero(zeroValue))
                    throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            }
            // With a negative stride loopEnd lies below Offset, and the != test still stops the
            // loop there.
            int loopEnd = storage.Offset + storage.Stride * (endIndex - startIndex);
            for (int i = storage.Offset; i != loopEnd; i += storage.Stride)
                storage.Values[i] = function(storage.Values[i]);
            return this;
        }

        /// <summary>
        /// Swaps components of two vectors.
        /// </summary>
        /// <param name="left">The first vector.</param>
        /// <param name="right">The second vector.</param>
        new public static void Swap(BandVector<T> left, BandVector<T> right)
        {
            if (left == null)
                throw new ArgumentNullException("left");
            if (right == null)
                throw new ArgumentNullException("right");
            if (right.Length != left.Length)
                ThrowHelper.ThrowDimensionMismatch("left", "right");
            // Swapping band storage directly needs identical bands. Otherwise some values would
            // move onto read-only zeros.
            if (left.startIndex != right.startIndex || left.endIndex != right.endIndex)
                throw new Extreme.Mathematics.LinearAlgebra.ComponentReadOnlyException();
            CoreImplementations<T>.LinearAlgebra.Swap(left.endIndex - left.startIndex, left.storage, right.storage);
        }

        public override bool Equals(object obj)
        {
            return base.Equals(obj);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        #endregion

        #region ICloneable implementation

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// Clones this instance using the specified cloning method.
        /// </summary>
        /// <param name="method">A member of the <see cref="Mathematics.LinearAlgebra.CloningMethod"/> enumeration
        /// specifying how the clone should be created.</param>
        /// <returns>A copy of this instance.</returns>
        public override Vector<T> Clone(Mathematics.LinearAlgebra.CloningMethod method)
        {
            BandVector<T> result;
            switch (method)
            {
                case Mathematics.LinearAlgebra.CloningMethod.Exact:
                    // The constructor takes an inclusive end, so the exclusive field minus 1 is
                    // passed.
                    result = new BandVector<T>(Length, startIndex, endIndex - 1);
                    CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex, this.storage, result.storage);
                    return result;

                case Mathematics.LinearAlgebra.CloningMethod.NonzeroElementsWritable:
                    int newStartIndex = startIndex;
                    int newEndIndex = endIndex;
                    result = new BandVector<T>(Length, newStartIndex, newEndIndex - 1);
                    // The new band equals the old band, so the target offset is 0.
                    CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex, storage, result.storage.From(startIndex - newStartIndex));
                    return result;

                case Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable:
                    // Every component must be writable, so the result has to be dense.
                    return ToDenseVector();

                default:
                    throw new ArgumentOutOfRangeException("method");
            }
        }

        #endregion

        #region Enumeration

        public override System.Collections.Generic.IEnumerator<T> GetEnumerator()
        {
            // Yields all Length components, giving explicit zeros outside the band.
            for (int i = 0; i < startIndex; i++)
                yield return Operations<T>.Zero;
            int ix = storage.Offset;
            for (int i = startIndex; i < endIndex; i++)
            {
                yield return storage.Values[ix];
                ix += storage.Stride;
            }
            for (int i = endIndex; i < Length; i++)
                yield return Operations<T>.Zero;
        }

        #endregion

        #region ISerializable

        [System.Security.Permissions.SecurityPermission(
            System.Security.Permissions.SecurityAction.LinkDemand,
            SerializationFormatter = true)]
        public override void GetObjectData(
            System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
            if (info == null)
                throw new ArgumentNullException("info");

            base.GetObjectData(info, context);
            info.AddValue("startIndex", startIndex);
            info.AddValue("endIndex", endIndex);
            // The band is saved compactly, with stride 1, so the deserializing constructor can
            // read it back at offset 0.
            T[] values = new T[endIndex - startIndex];

            for (int i = startIndex; i < endIndex; i++)
            {
                // Uses the indexer, so the values are read regardless of the storage stride or
                // offset.
                values[i - startIndex] = this[i];
            }
            info.AddValue("values", values, values.GetType());
        }

        #endregion
    }
}
