using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Extreme.Collections;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
  /// <summary>
  /// Represents complex vectors that have few non-zero components.
  /// </summary>
  /// <remarks>
  /// <para>The vector is initialized with the first non-zero component index (<see cref="ComplexBandVector.StartIndex"/>), 
  /// the last non-zero  component index (<see cref="ComplexBandVector.EndIndex"/>) and a contiguous array of elements/
  /// components (stride 1). The size of the array must be at least as large as the index range they represent.</para>
  /// <para>Garbage in garbage out - if you don't make sure that the vector contains only zeros beyond the bounds, the
  /// result is unpredictable.</para>
  /// </remarks>
  [Serializable]
  public sealed class ComplexBandVector : ComplexVector, IEnumerable, IComplexStorage, ICloneable, ISerializable
  {
    /// <summary>
    /// Elements of the band only, in order: storage[0] is the element at startIndex. Everything
    /// outside [startIndex, endIndex) is treated as zero and is never stored.
    /// </summary>
    ArraySlice<DoubleComplex> storage;
    /// <summary>
    /// Inclusive index of the first stored element.
    /// </summary>
    internal int startIndex;
    /// <summary>
    /// Exclusive bound: one past the last stored element. The public EndIndex property subtracts 1
    /// to report the inclusive index. Example: a band covering elements 3..5 has startIndex = 3 and
    /// endIndex = 6, so it stores 3 elements.
    /// </summary>
    internal int endIndex;

    /// <summary>
    /// When usedOnlyWithRespectTo is true, the caller's array is shared as it is, with its offset
    /// and stride. When it is false, the band is copied into a new stride-1 array owned by this
    /// vector. The endIndex argument is inclusive here.
    /// </summary>
    internal ComplexBandVector(int length, int startIndex, int endIndex, DoubleComplex[] data, int offset,
      int increment, bool usedOnlyWithRespectTo)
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

      // Converts the inclusive argument into the exclusive bound kept in the field. The range
      // checks above must run before this increment, because they compare against the inclusive
      // value.
      endIndex++;

      storage = new ArraySlice<DoubleComplex>(data, offset, increment);
      this.startIndex = startIndex;
      this.endIndex = endIndex;

      // Checks that the last band element, at offset + increment * (count - 1), lies inside the
      // array. Example: offset 2, increment 1, band 3..5 (count 3) needs data.Length > 4.
      if (increment > 0 && offset + increment * (this.endIndex - this.startIndex - 1) >= data.Length)
        throw new ArgumentOutOfRangeException("length");
      // With a negative increment the band runs backwards through the array, so the last element
      // must not fall below index 0.
      if (increment < 0 && offset + increment * (this.endIndex - this.startIndex - 1) < 0)
        throw new ArgumentOutOfRangeException("length");

      // This copy runs only after the bounds checks, so it never reads outside the source array.
      if (!usedOnlyWithRespectTo)
        CloneData();
    }

    /// <summary>
    /// The stored "endIndex" is the exclusive field value, written as it is by GetObjectData, so it
    /// is read back without adjustment. The values array is always compact with stride 1.
    /// </summary>
    ComplexBandVector(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      bool enabled = License.EnsureLicensed();

      startIndex = info.GetInt32("startIndex");
      endIndex = info.GetInt32("endIndex");
      storage = new ArraySlice<DoubleComplex>((DoubleComplex[])info.GetValue("values", typeof(DoubleComplex[])));
    }

    /// <summary>
    /// Initializes a new instance with uninitialized elements.
    /// </summary>
    /// <param name="length">The length of the vector <see cref="Vector.Length"/>.</param>
    /// <param name="startIndex">The first nonzero component.</param>
    /// <param name="endIndex">The index of the last nonzero element.</param>
    /// <remarks>
    /// Use the <see cref="ComplexBandVector.SetValue"/> method to initialize the vector elements one at a time
    /// after instantiation.
    /// </remarks>
    /// <exception cref="ArgumentOutOfRangeException">The <paramref name="length"/> is less than
    /// zero, <paramref name="startIndex"/> is not between zero and <paramref name="length"/>, or
    /// <paramref name="endIndex"/> is not between zero and <paramref name="length"/>.</exception>
    public ComplexBandVector(int length, int startIndex, int endIndex)
      : base(length)
    {
      // The result is not used afterwards; only the property read remains.
      bool enabled = License.EnsureLicensed();

      // Check arguments
      if (length < 0)
        throw new ArgumentOutOfRangeException("length");
      if (startIndex < 0 || startIndex >= length)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex < 0 || endIndex >= length)
        throw new ArgumentOutOfRangeException("endIndex");

      // Unlike the internal constructor, this one does not reject endIndex < startIndex. In that
      // case the computed count becomes negative.
      this.startIndex = startIndex;
      // The argument is inclusive; the field keeps the exclusive bound.
      this.endIndex = 1 + endIndex;
      // Storage gets exactly one slot per band element. The remarks on SetValue state that these
      // start out zero.
      storage = new ArraySlice<DoubleComplex>(this.endIndex - startIndex);
    }

    /// <summary>
    /// Initializes a new instance using the specified array of components.
    /// </summary>
    /// <param name="length">The vectors length. See <see cref="Vector.Length"/>.</param>
    /// <param name="startIndex">The index of the first nozero component.</param>
    /// <param name="endIndex">The index of the last nozero component.</param>
    /// <param name="components">The array containing the components.</param>
    /// <remarks>
    /// After the initialization, the given array will be cloned and shares no memory with the created vector.
    /// <para>The length of the array may not be smaller than the number of components in the index range.</para>
    /// </remarks>
    /// <exception cref="ArgumentOutOfRangeException">The <paramref name="components"/> 
    /// array is too small for the specified index range.</exception>
    public ComplexBandVector(int length, int startIndex, int endIndex, DoubleComplex[] components)
      : this(length, startIndex, endIndex, components, 0, 1, false)
    {
    }

    /// <summary>
    /// Initializes a new instance using the specified array of components and state array reuse.
    /// </summary>
    /// <param name="length">The vectors length. See <see cref="Vector.Length"/>.</param>
    /// <param name="startIndex">The index of the first nozero component.</param>
    /// <param name="endIndex">The index of the last nozero component.</param>
    /// <param name="components">The array containing the components.</param>
    /// <param name="reuseComponentArray">True if the component array can be reused and used afterwards
    /// to read or modify the vector.</param>
    /// <remarks>
    /// <para>The length of the array may not be smaller than the number of components in the index range.</para>
    /// <para>Garbage in - garbage out. If the reuseComponentArray flag is true, and you make any modifications to
    /// the array after the vector is initialized, the result is undefined. Never use this functionality
    /// on public libraries where the user doesn't know the rules.</para>
    /// </remarks>
    /// <exception cref="ArgumentOutOfRangeException">The <paramref name="components"/> 
    /// array is too small for the specified index range.</exception>
    public ComplexBandVector(int length, int startIndex, int endIndex, DoubleComplex[] components, bool reuseComponentArray)
      : this(length, startIndex, endIndex, components, 0, 1, reuseComponentArray)
    {
    }

    /// <summary>
    /// Exposes the live slice, including its offset and stride. Callers must honor Stride rather
    /// than assume contiguous data.
    /// </summary>
    internal ArraySlice<DoubleComplex> Storage
    {
      get { return storage; }
    }

    /// <summary>
    /// Returns a copy of the vector data in an array inclusive all elements that are known to be zero.
    /// </summary>
    /// <returns>An array containing the vector data.</returns>
    public override DoubleComplex[] ToArray()
    {
      // A new .NET array is zero-initialized, so only the band needs to be written.
      DoubleComplex[] array = new DoubleComplex[Length];
      // With a contiguous stride, a single block copy places the band at its vector position
      // startIndex.
      if (storage.Stride == 1)
        Array.Copy(storage.Values, storage.Offset, array, startIndex, endIndex - startIndex);
      else
      {
        int offset = storage.Offset;
        // Strided storage is walked element by element. The offset advances by Stride while i
        // advances by 1.
        for (int i = startIndex; i < endIndex; i++)
        {
          array[i] = storage.Values[offset];
          offset += storage.Stride;
        }
      }

      return array;
    }

    /// <summary>
    /// Returns a value that indicates whether the element with the specified index can have a non-zero value.
    /// </summary>
    /// <param name="index">The 0-based element index.</param>
    /// <returns><b>true</b> if the <paramref name="index"/> lies within the non-zero range of the vector;
    /// <b>false</b> otherwise</returns>
    /// <remarks>
    /// To create a new band vector, use the <see cref="ComplexBandVector(int, int, int)"/>
    /// constructor and specify the vector with the index range. All operations will treat the elements with
    /// indices outside the range as constant and equal to zero.
    /// </remarks>
    public override bool IsElementWritable(int index)
    {
      // endIndex is exclusive, so the comparison is strict.
      return (index >= startIndex && index < endIndex);
    }
    /// <summary>
    /// Gets the index of the first non-zero element.
    /// </summary>
    /// <value>The index of the first non-zero element.</value>
    public int StartIndex
    {
      get { return startIndex; }
    }
    /// <summary>
    /// Gets the index of the last non-zero element.
    /// </summary>
    /// <value>The index of the last non-zero element.</value>
    public int EndIndex
    {
      get { return endIndex - 1; }
    }

    /// <summary>
    /// Returns the value of an element.
    /// </summary>
    /// <param name="index">The 0-based element index.</param>
    /// <returns>The element as specified by the <paramref name="index"/> parameter.</returns>
    /// <remarks>
    /// The <b>GetValue</b> method allows us to inspect arbitrary vector elements in arbitrary order. You can
    /// use the <see cref="ComplexBandVector.StartIndex"/> and <see cref="ComplexBandVector.EndIndex"/> properties
    /// to inspect the vectors non-zero range.
    /// </remarks>
    public override DoubleComplex GetValue(int index)
    {
      // Any index from endIndex upward, or below startIndex, is outside the band and reads as
      // zero. Indices outside [0, Length) are not rejected here; they also return zero.
      if (index > endIndex)
        return DoubleComplex.Zero;
      if (index < startIndex || index >= endIndex)
        return DoubleComplex.Zero;

      // Translates the vector index into a storage position relative to the band start.
      return storage[index - startIndex];
    }

    /// <summary>
    /// Sets the indexed element of the vector to the specified value.
    /// </summary>
    /// <param name="index">The 0-based element index of the element to modify.</param>
    /// <param name="value">The new value.</param>
    /// <remarks>
    /// <para>Only components within the non-zero range can be modified.</para>
    /// <para>The initial components are guaranteed to be zero when the vector is created with the
    /// <see cref="ComplexBandVector(int, int, int)"/> constructor.</para>
    /// </remarks>
    /// <exception cref="ComponentReadOnlyException">The vector doesn't allow changing the specified
    /// element</exception>
    public override void SetValue(DoubleComplex value, int index)
    {
      // Writes outside the band are refused, which keeps the rule that every element outside the
      // band is zero.
      if (index < startIndex)
        throw new ComponentReadOnlyException();
      if (index >= endIndex)
        throw new ComponentReadOnlyException();

      // Computes the array position directly from offset and stride instead of going through the
      // slice indexer.
      storage.Values[storage.Offset + storage.Stride * (index - startIndex)] = value;
    }

    /// <summary>
    /// Ensures that the array containing the component values cannot be accessed elsewhere.
    /// </summary>
    /// <remarks>
    /// <para>The component values are copied into a new array that is owned by this vector only.</para>
    /// </remarks>
    public override void CloneData()
    {
      // Takes only the band; the result always has stride 1 and offset 0.
      var newStorage = new ArraySlice<DoubleComplex>(endIndex - startIndex);

      // Copying before swapping the field means a shared or strided source is read exactly once,
      // through its own stride.
      CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, storage, newStorage);

      storage = newStorage;
    }

    /// <summary>
    /// Returns a dense vector made up of the same elements.
    /// </summary>
    /// <returns>A dense vector made up of the same elements.</returns>
    /// <remarks>
    /// <para>The <b>ToDenseVector</b> method creates a <see cref="ComplexDenseVector"/> that contains
    /// copies of all elements, including those whose values are zero.</para>
    /// <para>The method is mainly useful for situations where you need to test a solution algorithm with
    /// different vector types.</para>
    /// </remarks>
    public override ComplexDenseVector ToDenseVector()
    {
      // The dense result starts as all zeros, so only band positions are filled. This assumes the
      // dense storage writes from array index 0 with stride 1.
      ComplexDenseVector result = new ComplexDenseVector(Length);

      int k = storage.Offset;
      for (int i = startIndex; i < endIndex; i++)
      {
        result.Storage.Values[i] = storage.Values[k];
        k += storage.Stride;
      }

      return result;
    }

    /// <summary>
    /// Copies the elements of the instance to another vector.
    /// </summary>
    /// <param name="vector">The vector to receive the copy of the elements.</param>
    /// <param name="index">The destination start index in the <paramref name="vector" /> parameter.</param>
    /// <returns>The <paramref name="vector" /> parameter.</returns>
    /// <remarks>
    /// The <b>CopyTo</b> methods allow for similar operations as the Clone method but doesn't create a new vector.
    /// <para>The destination vector must have sufficient room for the copy to fit at the specified destination
    /// index.</para>
    /// </remarks>
    public override ComplexVector CopyTo(ComplexVector vector, int index)
    {
      // Argument checks run before dispatch, so the overloads below rely on a non-null destination
      // that is large enough.
      if (ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (index < 0)
        throw new ArgumentOutOfRangeException("index");
      // The whole vector, not only the band, must fit starting at index in the destination.
      if (index + Length > vector.Length)
        throw Vector.CreateTooShortException("vector");

      // Picks a type-specific path when the destination's concrete type is known. Any other vector
      // type falls back to the element-wise base implementation.
      ComplexDenseVector denseVector = vector as ComplexDenseVector;
      if (!ReferenceEquals(denseVector, null))
        return CopyTo(denseVector, index);
      ComplexBandVector bandVector = vector as ComplexBandVector;
      if (!ReferenceEquals(bandVector, null))
        return CopyTo(bandVector, index);

      return base.CopyTo(vector, index);
    }

    /// <summary>
    /// Writes all Length positions in three parts: zeros before the band, the band itself, and
    /// zeros after it. This overwrites any old contents in the destination range.
    /// </summary>
    private ComplexVector CopyTo(ComplexDenseVector vector, int index)
    {
      int vectorStartIndex = vector.Storage.GetIndex(index);

      // Set elements before band to zero
      Vector.ZeroNoCheck(startIndex, vector.Storage.From(index));

      // Copy band elements
      CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, storage, vector.Storage.From(index + startIndex));

      // Set elements after band to zero
      Vector.ZeroNoCheck(Length - endIndex, vector.Storage.From(index + endIndex));

      return vector;
    }

    /// <summary>
    /// The destination's band must enclose this band once shifted by index. Otherwise the copy
    /// would need to write fixed zeros in the destination, which throws.
    /// </summary>
    private ComplexVector CopyTo(ComplexBandVector vector, int index)
    {
      // Both conditions compare in the destination's coordinates: the band [startIndex, endIndex)
      // lands at [startIndex + index, endIndex + index).
      if (startIndex < vector.startIndex - index)
        throw new ComponentReadOnlyException();
      if (endIndex > vector.endIndex - index)
        throw new ComponentReadOnlyException();

      // Set elements before band to zero
      int count1 = Math.Max(0, startIndex + index - vector.StartIndex);
      // Clears the destination band slots that come before where the source band lands. Note that
      // count1 compares against the public, inclusive StartIndex.
      if (count1 > 0)
        Vector.ZeroNoCheck(count1, vector.storage);

      // Copy band elements
      CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, storage, vector.storage.From(count1));

      // Set elements after band to zero
      int count2 = Math.Max(0, vector.endIndex - (index + endIndex));
      // Clears the destination band slots after the copied block. count2 is measured with the
      // exclusive endIndex fields.
      if (count2 > 0)
        Vector.ZeroNoCheck(count2, vector.storage.From(count1 + endIndex - startIndex));
      return vector;
    }

    /// <summary>
    /// Copies the elements of the instance to an <see cref="System.Array"/>.
    /// </summary>
    /// <remarks>
    /// <para>The array element at index <b>i</b> will contain the value of the component with the
    /// vector index <b>i</b>.</para>
    /// </remarks>
    /// <param name="array">The one-dimensional <see cref="System.Array"/> that is the destination of the elements 
    /// copied from instance.</param>
    /// <exception cref="System.ArgumentNullException"><paramref name="array"/> is null.</exception>
    /// <exception cref="DimensionMismatchException">The number of elements in the 
    /// vector is greater than the length of the <paramref name="array"/> parameter.</exception>
    public override void CopyTo(DoubleComplex[] array)
    {
      // Unlike the vector overload, the array must hold at least Length elements, and the elements
      // are placed starting at array index 0.
      if (ReferenceEquals(array, null))
        throw new ArgumentNullException("array");
      if (Length > array.Length)
        throw new DimensionMismatchException(DimensionType.Row, "array", StringResources.GetString("dimensionMismatchNotEnoughElements"));

      // Zeros the prefix, copies the band to its own position, then zeros everything after the
      // band up to the array's length, including any positions past Length.
      for (int i = 0; i < startIndex; i++)
        array[i] = DoubleComplex.Zero;
      CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, this.Storage, new ArraySlice<DoubleComplex>(array, startIndex));
      for (int i = endIndex; i < array.Length; i++)
        array[i] = DoubleComplex.Zero;
    }

    /// <summary>
    /// Sets all the vector's components to the specified value.
    /// </summary>
    /// <param name="value">The value to assign to all the components of the vector.</param>
    /// <returns>A reference to the modified vector.</returns>
    /// <remarks>
    /// The <b>SetValue</b> method is particularly useful for setting zero values to clear a vector.
    /// </remarks>
    /// <exception cref="ComponentReadOnlyException">The vector type doesn't support writable components.</exception>
    public override ComplexVector SetValue(DoubleComplex value)
    {
      // Assigns only the band. Elements outside it stay zero whatever the value is, so setting a
      // nonzero value does not fill the whole vector.
      if (storage.Stride == 1)
      {
        for (int i = storage.Offset; i < storage.Offset + endIndex - startIndex; i++)
          storage.Values[i] = value;
      }
      else
      {
        int k = storage.Offset;
        for (int i = 0; i < endIndex - startIndex; i++)
        {
          storage.Values[k] = value;
          k += storage.Stride;
        }
      }

      return this;
    }

    /// <summary>
    /// Adds a multiple of a vector to this vector in-place.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the vector.</param>
    /// <param name="vector">The vector to multiply with the factor.</param>
    /// <returns>The updated left hand side vector.</returns>
    public override ComplexVector Add(DoubleComplex factor, ComplexVector vector)
    {
      // A length mismatch throws, as in CopyTo.
      if (ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (Length != vector.Length)
        ThrowHelper.ThrowDimensionMismatch("vector");

      ComplexBandVector bandVector = vector as ComplexBandVector;
      if (!ReferenceEquals(bandVector, null))
      {
        // The other band must lie inside this band, because its nonzero entries can only be added
        // to writable elements.
        if (startIndex > bandVector.startIndex || endIndex < bandVector.endIndex)
          throw new ComponentReadOnlyException();
        // A zero factor changes nothing, so the call returns before any work is done.
        if (factor == 0)
          return this;
        // Adds only over the other vector's band, aligned to the matching position in this
        // storage.
        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
          bandVector.endIndex - bandVector.startIndex, factor,
          bandVector.storage, storage.From(bandVector.startIndex - startIndex));
        return this;
      }
      return base.Add(factor, vector);
    }

    /// <summary>
    /// Multiplies this vector in-place by a factor.
    /// </summary>
    /// <param name="factor">The factor by which to multiply the vector.</param>
    /// <returns>The updated vector.</returns>
    public override ComplexVector Multiply(DoubleComplex factor)
    {
      // Scaling by 1 is skipped. Only the band is scaled, because the implicit zeros stay zero for
      // any factor.
      if (factor == 1)
        return this;
      else if (Length > 0)
        CoreImplementations.LinearAlgebra.MultiplyInPlace(endIndex - startIndex, factor, storage);

      return this;
    }

    /// <summary>
    /// Returns the scalar or dot product of this vector with another.
    /// </summary>
    /// <param name="vector">The vector with which to calculate the scalar product.</param>
    /// <returns>The value of the scalar product.</returns>
    public override DoubleComplex DotProduct(ComplexVector vector)
    {
      if (ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (Length != vector.Length)
        ThrowHelper.ThrowDimensionMismatch("vector");

      // For two band vectors, only the overlap of the two bands can contribute. Example: bands
      // [2,6) and [4,9) overlap on [4,6), which gives 2 terms.
      ComplexBandVector bandVector = vector as ComplexBandVector;
      if (!ReferenceEquals(bandVector, null))
      {
        int startIndex = Math.Max(this.startIndex, bandVector.startIndex);
        int endIndex = Math.Min(this.endIndex, bandVector.endIndex);

        // Bands that do not overlap give a zero product without calling the kernel.
        if (startIndex >= endIndex)
          return DoubleComplex.Zero;
        return CoreImplementations.LinearAlgebra.ConjugateDotProduct(endIndex - startIndex,
          storage.From(startIndex - this.startIndex),
          bandVector.storage.From(startIndex - bandVector.startIndex));
      }

      DoubleComplex result = DoubleComplex.Zero;

      // For other vector types, only this vector's band is summed; zeros outside it contribute
      // nothing. This vector's elements are the ones conjugated in each term.
      for (int i = startIndex; i < endIndex; i++)
      {
        result += DoubleComplex.ConjugateMultiply(storage[i - startIndex], vector[i]);
      }

      return result;
    }

    /// <summary>
    /// Returns the p-norm of the vector.
    /// </summary>
    /// <param name="order">The norm order parameter.</param>
    /// <returns>The p-norm of the vector.</returns>
    /// <remarks>
    /// <para>Only positive <see cref="System.Int32"/> values for <b>order</b> are supported.</para>
    /// </remarks>
    protected override double NormInternal(int order)
    {
      // Only band elements are summed; implicit zeros add nothing to any p-norm.
      double result = 0d;
      int k = storage.Offset;

      switch (order)
      {
        case 1:
          // The 1-norm is the sum of magnitudes, walking storage with its stride.
          for (int i = 0; i < endIndex - startIndex; i++)
          {
            result += storage.Values[k].Magnitude;
            k += storage.Stride;
          }
          return result;
        case 2:
          // Delegates the 2-norm to the core kernel. result is still 0 at this point, so the max
          // value is what is returned.
          double max = CoreImplementations.LinearAlgebra.TwoNorm(endIndex - startIndex, storage);
          if (result > 0.0)
            return Math.Sqrt(1.0 + max * max);
          return max;
      }

      // Any other integer order falls through to the general sum of |x|^order, followed by the
      // order-th root.
      for (int i = 0; i < endIndex - startIndex; i++)
      {
        result += Elementary.Pow(storage.Values[k].Magnitude, order);
        k += storage.Stride;
      }

      return Math.Pow(result, 1d / order);
    }

    /// <summary>
    /// Returns the p-norm of the vector.
    /// </summary>
    /// <param name="order">The norm order parameter.</param>
    /// <returns>The p-norm of the vector.</returns>
    /// <remarks>
    /// <para>In contrast to <see cref="ComplexBandVector.NormInternal(int)"/>, the order in this variant can be a
    /// general fractional number (<see cref="System.Double"/>).</para>
    /// </remarks>
    protected override double NormInternal(double order)
    {
      double result = 0d;
      int k = storage.Offset;

      // Fractional orders use Math.Pow on each magnitude. An order of 0 would give a root exponent
      // of 1/0.
      for (int i = 0; i < endIndex - startIndex; i++)
      {
        result += Math.Pow(storage.Values[k].Magnitude, order);
        k += storage.Stride;
      }

      return Math.Pow(result, 1d / order);
    }

    /// <summary>
    /// Returns the absolute maximum value of the components in the vector.
    /// </summary>
    /// <returns>The absolute maximum value among the components in the vector</returns>
    public override double AbsoluteMax()
    {
      // An empty band means every element is zero.
      if (endIndex == startIndex)
      {
        return 0;
      }

      double result;
      int i;

      int k = storage.Offset;

      // When the band does not start at 0, an implicit zero element exists, so the scan can start
      // from 0 and include the first stored element. When the band starts at 0, the first stored
      // magnitude seeds the maximum instead.
      if (startIndex > 0)
      {
        result = 0;
        i = 0;
      }
      else
      {
        result = storage.Values[storage.Offset].Magnitude;
        i = 1;
        k += storage.Stride;
      }

      for (; i < endIndex - startIndex; i++)
      {
        if (storage.Values[k].Magnitude > result)
          result = storage.Values[k].Magnitude;

        k += storage.Stride;
      }

      // Magnitudes are never negative, so this condition does not change the result.
      if (result < 0 && endIndex < Length)
        return 0;

      return result;
    }

    /// <summary>
    /// Returns the absolute minimum value of the components in the vector.
    /// </summary>
    /// <returns>The absolute minimum value amount the components in the vector.</returns>
    public override double AbsoluteMin()
    {
      // An empty band means every element is zero, so the minimum magnitude is 0.
      if (endIndex == startIndex)
      {
        return 0;
      }

      // Any implicit zero, before or after the band, makes the minimum magnitude 0 without
      // scanning.
      if (startIndex > 0)
        return 0;
      if (endIndex < Length)
        return 0;

      double result;
      int i;

      int k = storage.Offset;

      i = 0;
      // Reached only when the band covers the whole vector, so the first stored element is element
      // 0.
      result = storage.Values[storage.Offset].Magnitude;
      i = 1;
      k += storage.Stride;

      for (; i < endIndex - startIndex; i++)
      {
        if (storage.Values[k].Magnitude < result)
          result = storage.Values[k].Magnitude;

        k += storage.Stride;
      }

      // endIndex equals Length here because of the early returns above, so this branch never runs.
      if (result > 0 && endIndex < Length)
        return 0;

      return result;
    }

    /// <summary>
    /// Returns the vector element absolute maximum index.
    /// </summary>
    /// <returns>The vector element absolute maximum index.</returns>
    public override int AbsoluteMaxIndex()
    {
      // Scans the band through the slice indexer. The index returned is translated back to vector
      // coordinates by adding startIndex.
      int count = endIndex - startIndex;
      // An empty band returns 0. Every element is zero in that case, so any index qualifies.
      if (count == 0)
        return 0;

      int maxIndex = 0;
      // Ties keep the earliest index because only a strictly greater value replaces the current
      // maximum.
      double max = Storage[0].Magnitude;

      int k = 1;
      for (int i = 1; i < count; i++)
      {
        double x = storage[k].Magnitude;
        if (x > max)
        {
          max = x;
          maxIndex = k;
        }
        k++;
      }
      return maxIndex + startIndex;
    }

    /// <summary>
    /// Returns the vector element absolute minimum index.
    /// </summary>
    /// <returns>The vector element absolute minimum index.</returns>
    public override int AbsoluteMinIndex()
    {
      // Element 0 is then an implicit zero, the smallest possible magnitude, so its index is
      // returned.
      if (startIndex > 0)
        return 0;

      int minIndex = 0;
      // This reads the first stored slot even when the band is empty.
      double min = storage.Values[storage.Offset].Magnitude;

      int j = 1;
      int k = storage.Offset + storage.Stride;
      for (int i = 1; i < endIndex - startIndex; i++)
      {
        double x = storage.Values[k].Magnitude;
        if (x < min)
        {
          min = x;
          minIndex = startIndex + j;
        }
        k += storage.Stride;
        j++;
      }

      // A zero after the band beats any positive band minimum; endIndex is the first such implicit
      // zero.
      if (min > 0 && endIndex < Length)
        return endIndex;

      return minIndex;
    }

    /// <summary>
    /// Gets a reference to a vector built from a subset of component values.
    /// </summary>
    /// <param name="startIndex">The start index of the specified subvector.</param>
    /// <param name="endIndex">The end index of the specified subvector.</param>
    /// <param name="stride">The stride between the elements of the subvector.</param>
    /// <returns>The specified subvector of this instance.</returns>
    /// <remarks>
    /// <para>This instance and the returned vector are hooked up so that changes in one will immediately
    /// appear also in the other.</para> 
    /// </remarks>
    /// <exception cref="System.ArgumentOutOfRangeException"><paramref name="startIndex"/> or
    /// <paramref name="endIndex"/> is larger than the length of the vector or less than zero.</exception>
    public override ComplexVector GetSubvector(int startIndex, int endIndex, int stride)
    {
      // Here endIndex is inclusive and may equal Length in these checks. The length is therefore
      // endIndex - startIndex + 1; example: 2..5 gives 4 elements.
      if (startIndex < 0 || startIndex > Length)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex > Length || endIndex < 0)
        throw new ArgumentOutOfRangeException("endIndex");

      int length = 1 + (endIndex - startIndex);

      if (stride == 1)
      {
        // The requested range starts before the band, so the result is a band vector over shared
        // storage whose band is shifted left by startIndex.
        if (startIndex < this.startIndex)
        {
          // The range ends before the band starts, so the result is an all-zero constant vector.
          if (startIndex + length <= this.startIndex)
            return new ComplexConstantVector(length, DoubleComplex.Zero);
          else
            return new ComplexBandVector(length, this.startIndex - startIndex,
              Math.Min(length, this.endIndex - startIndex) - 1,
              storage.Values, storage.Offset, storage.Stride, true);
        }
        else if (startIndex < this.endIndex)
        {
          // The requested range starts inside the band, so the sub-offset skips the band elements
          // before startIndex.
          int subOffset = storage.Offset + (startIndex - this.startIndex) * storage.Stride;
          // When the range ends inside the band, every element is stored, so a dense view over the
          // shared array is enough.
          if (startIndex + length < this.endIndex)
            return new ComplexDenseVector(length, storage.Values, subOffset, storage.Stride);
          else
            return new ComplexBandVector(length, 0, this.endIndex - startIndex - 1,
              storage.Values, subOffset, storage.Stride, true);
        }
        else
          return new ComplexConstantVector(length, DoubleComplex.Zero);
      }
      else
        return base.GetSubvector(startIndex, endIndex, stride);
    }

    /// <summary>
    /// Applies a function to each element of the vector in-place.
    /// </summary>
    /// <param name="function">The function to apply.</param>
    /// <returns>The modified vector.</returns>
    /// <remarks>
    /// <para>The function is applied to the elements in the non-zero range only.</para>
    /// </remarks>
    /// <exception cref="ArgumentNullException"><paramref name="function"/> is null.</exception>
    public override ComplexVector ApplyInPlace(Func<DoubleComplex, DoubleComplex> function)
    {
      if (ReferenceEquals(function, null))
        throw new ArgumentNullException("function");

      // j is the exclusive stop position. The loop compares with != so it also works with a
      // negative stride.
      int j = storage.Offset + storage.Stride * (endIndex - startIndex);
      for (int i = storage.Offset; i != j; i += storage.Stride)
        storage.Values[i] = function(storage.Values[i]);
      return this;
    }

    /// <summary>
    /// Returns a vector containing the real parts of the elements of a complex vector.
    /// </summary>
    /// <returns>A <see cref="BandVector"/> object whose elements contains the real parts of the
    /// elements of the original <see cref="ComplexBandVector"/>.</returns>
    public override Vector GetRealPart()
    {
      // The result is compact, with stride 1, and the new BandVector takes it over without
      // copying. Its end argument is inclusive, hence endIndex - 1.
      double[] realPart = new double[endIndex - startIndex];

      int k = storage.Offset;
      for (int i = 0; i < realPart.Length; i++)
      {
        realPart[i] = storage.Values[k].Re;
        k += storage.Stride;
      }
      return new BandVector(Length, startIndex, endIndex - 1, realPart, 0, 1, true);
    }
    /// <summary>
    /// Returns a vector containing the imaginary parts of the elements of a complex vector.
    /// </summary>
    /// <returns>A vector whose elements contains the imaginary parts of the
    /// elements of the original <see cref="ComplexBandVector"/>.</returns>
    public override Vector GetImaginaryPart()
    {
      double[] imaginaryPart = new double[endIndex - startIndex];

      int k = storage.Offset;
      for (int i = 0; i < imaginaryPart.Length; i++)
      {
        imaginaryPart[i] = storage.Values[k].Im;
        k += storage.Stride;
      }
      // An empty band at either end gives a constant zero vector instead of a BandVector with an
      // invalid range.
      if (startIndex == Length || endIndex == 0)
        return Vector.CreateConstant(Length, 0d);
      return new BandVector(Length, startIndex, endIndex - 1, imaginaryPart, 0, 1, true);
    }

    /// <summary>
    /// Exchange the values of two vectors.
    /// </summary>
    /// <param name="vector1">The first vector.</param>
    /// <param name="vector2">The second vector.</param>
    /// <exception cref="ArgumentNullException"><paramref name="vector1"/> or <paramref name="vector2"/> is
    ///  null.</exception>
    /// <exception cref="ComponentReadOnlyException">The vectors don't have the same non-zero range.</exception>
    public static void Swap(ComplexBandVector vector1, ComplexBandVector vector2)
    {
      if (ReferenceEquals(vector1, null))
        throw new ArgumentNullException("vector1");
      if (ReferenceEquals(vector2, null))
        throw new ArgumentNullException("vector2");
      if (vector2.Length != vector1.Length)
        ThrowHelper.ThrowDimensionMismatch("vector1", "vector2");
      // Swapping only the stored bands is valid only when both bands cover identical ranges.
      if (vector1.startIndex != vector2.startIndex || vector1.endIndex != vector2.endIndex)
        throw new ComponentReadOnlyException();

      CoreImplementations.LinearAlgebra.Swap(vector1.endIndex - vector1.startIndex, vector1.storage, vector2.storage);
    }

    #region object overrides

    /// <summary>
    /// Determines whether the specified <see cref="System.Object"/> is equal to this instance.
    /// </summary>
    /// <param name="obj">The <see cref="System.Object"/> to compare with this instance.</param>
    /// <returns>
    /// 	<c>true</c> if the specified <see cref="System.Object"/> is equal to this instance; otherwise, <c>false</c>.
    /// </returns>
    public override bool Equals(object obj)
    {
      // Equality and hashing come from the base class, so they can be compared against vectors of
      // other storage types.
      return base.Equals(obj);
    }

    /// <summary>
    /// Returns a hash code for this instance.
    /// </summary>
    /// <returns>
    /// A hash code for this instance, suitable for use in hashing algorithms and data structures like a hash table. 
    /// </returns>
    public override int GetHashCode()
    {
      return base.GetHashCode();
    }
    #endregion

    #region ICloneable Members

    /// <summary>
    /// Returns a copy of this instance.
    /// </summary>
    /// <returns>The copy of this instance.</returns>
    object ICloneable.Clone()
    {
      return Clone();
    }

    /// <summary>
    /// Returns a copy of this instance.
    /// </summary>
    /// <param name="method">The method.</param>
    /// <returns>The copy of this instance.</returns>
    public override ComplexVector Clone(CloningMethod method)
    {
      // Exact and NonzeroElementsWritable both produce a new band vector over the same range with
      // owned, contiguous storage. AllElementsWritable produces a dense copy instead.
      switch (method)
      {
        case CloningMethod.Exact:
          // The public constructor takes an inclusive end index, hence the - 1.
          ComplexBandVector result = new ComplexBandVector(Length, startIndex, endIndex - 1);
          CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, storage, result.Storage);
          return result;
        case CloningMethod.NonzeroElementsWritable:
          int resultStartIndex = startIndex;
          int resultEndIndex = endIndex;
          result = new ComplexBandVector(Length, resultStartIndex, resultEndIndex - 1);
          CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex, storage, result.storage);
          return result;
        case CloningMethod.AllElementsWritable:
          return ToDenseVector();
        default:
          throw new ArgumentOutOfRangeException("method");
      }
    }

    #endregion

    /// <summary>
    /// Returns a System.Collections.Generic.IEnumerator that iterates through the collection.
    /// </summary>
    /// <returns>A System.Collections.Generic.IEnumerator that can be used to iterate through the collection.</returns>
    public override IEnumerator<DoubleComplex> GetEnumerator()
    {
      // Yields all Length elements in order, producing zeros outside the band without touching
      // storage.
      for (int i = 0; i < startIndex; i++)
        yield return DoubleComplex.Zero;
      for (int i = startIndex; i < endIndex; i++)
        yield return storage[i - startIndex];
      for (int i = endIndex; i < Length; i++)
        yield return DoubleComplex.Zero;
    }

    #region IComplexStorage Members


    /// <summary>
    /// Returns the raw shared array. Callers must apply StorageOffset and StorageIncrement and must
    /// stay within the band length.
    /// </summary>
    DoubleComplex[] IComplexStorage.StorageArray
    {
      get { return storage.Values; }
    }

    int IComplexStorage.StorageOffset
    {
      get { return storage.Offset; }
    }

    int IComplexStorage.StorageIncrement
    {
      get { return storage.Stride; }
    }

    #endregion

    #region ISerializable Members

    /// <summary>
    /// Serializes the instance using the specified <see cref="System.Runtime.Serialization.SerializationInfo"/>.
    /// </summary>
    /// <param name="info">The serialization info.</param>
    /// <param name="context">The serialization context.</param>
    [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      if (ReferenceEquals(info, null))
        throw new ArgumentNullException("info");

      base.GetObjectData(info, context);

      // Writes the exclusive endIndex field as it is; the deserializing constructor reads it back
      // unchanged.
      info.AddValue("startIndex", startIndex);
      info.AddValue("endIndex", endIndex);

      // Serializes a compact copy of the band, so offset and stride are not persisted and the
      // restored vector always uses stride 1.
      DoubleComplex[] values = new DoubleComplex[endIndex - startIndex];
      for (int i = startIndex; i < endIndex; i++)
        values[i - startIndex] = this[i];
      info.AddValue("values", values, values.GetType());
    }
    #endregion
  }
}
