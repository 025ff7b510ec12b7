namespace Extreme.Mathematics.Generic.LinearAlgebra
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.Security.Permissions;
  using System.Runtime.Serialization;
  using Extreme.Collections;
  using Extreme.Mathematics;
  using Extreme.Mathematics.LinearAlgebra;

  /// <summary>
  /// A vector whose stored entries occupy the half-open band [startIndex, endIndex), optionally
  /// with an implicit, read-only unit entry just before or just after the band. Every other element
  /// is zero.
  /// </summary>
  [Serializable]
  sealed class UnitBandVector<T> : Vector<T>, IEnumerable, ICloneable, ISerializable
  {
    ArraySlice<T> storage;
    /// <summary>
    /// Index of the first stored element. When the unit sits at the start, the unit is at
    /// startIndex - 1.
    /// </summary>
    internal int startIndex;
    /// <summary>
    /// Exclusive end of the stored band. When the unit sits at the end, the unit is at endIndex
    /// itself.
    /// </summary>
    internal int endIndex;
    internal UnitPosition unit = UnitPosition.None;

    internal UnitBandVector(int length, int startIndex, int endIndex, UnitPosition unit,
      T[] values, int offset, int stride, bool clone)
      : base(length)
    {
      this.storage = new ArraySlice<T>(values, offset, stride);
      this.startIndex = startIndex;
      // The caller passes an inclusive end. Storing it as exclusive makes endIndex - startIndex
      // the stored count: for an inclusive band 2..5 this is 6 - 2 = 4.
      this.endIndex = endIndex + 1;
      this.unit = unit;
      // The caller's range includes the unit position, so the stored band is shrunk by one on that
      // side. For an inclusive range 2..5 with the unit at the start, 3..5 is stored and the unit
      // is at 2.
      if (unit == UnitPosition.Start)
        ++this.startIndex;
      else if (unit == UnitPosition.End)
        --this.endIndex;

      // These are invariant requirements for the constructor
      if (!(stride <= 0 || offset + stride * (this.endIndex - this.startIndex - 1) < values.Length))
        throw new ArgumentOutOfRangeException("length");
      if (!(stride >= 0 || offset + stride * (this.endIndex - this.startIndex - 1) >= 0))
        throw new ArgumentOutOfRangeException("length");

      // The flag is inverted relative to its name: CloneData runs when clone is false. Internal
      // callers that pass true share the given array.
      if (!clone)
        CloneData();
    }

    /// <summary>
    /// The serialized values are packed with stride 1, so storage is rebuilt as a plain slice.
    /// endIndex is already exclusive here, so it is not adjusted again.
    /// </summary>
    UnitBandVector(SerializationInfo info, StreamingContext context)
      : base(info, context)
    {
      this.startIndex = info.GetInt32("startIndex");
      this.endIndex = info.GetInt32("endIndex");
      this.unit = (UnitPosition)info.GetInt32("unitPosition");
      T[] values = (T[])info.GetValue("values", typeof(T[]));
      this.storage = new ArraySlice<T>(values);
    }

    /// <summary>
    /// Creates a new band vector of a given length, start and end indices.
    /// </summary>
    /// <param name="length">Length of the vector.</param>
    /// <param name="startIndex">Start index of the band.</param>
    /// <param name="endIndex">End index of the band.</param>
    /// <remarks>
    /// <para>This constructor does not set any data. Use the
    /// <see cref="UnitBandVector{T}.Storage"/> property to assign data directly.</para>
    /// </remarks>
    public UnitBandVector(int length, int startIndex, int endIndex)
      : base(length)
    {
      // Only the element count is allocated here; no unit is set and no values are copied in.
      if (length < 0)
        throw new ArgumentOutOfRangeException("length");
      if (startIndex < 0 || startIndex >= length)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex < 0 || endIndex >= length)
        throw new ArgumentOutOfRangeException("endIndex");

      this.startIndex = startIndex;
      // Same inclusive-to-exclusive conversion as in the internal constructor.
      this.endIndex = 1 + endIndex;
      this.storage = new ArraySlice<T>(this.endIndex - startIndex);
    }

    public UnitBandVector(int length, int startIndex, int endIndex, T[] values)
      : this(length, startIndex, endIndex, UnitPosition.None, values, 0, 1, false)
    {
    }

    public UnitBandVector(int length, int startIndex, int endIndex, T[] values, bool clone)
      : this(length, startIndex, endIndex, UnitPosition.None, values, 0, 1, clone)
    {
    }

    #region Public methods

    /// <summary>
    /// Returns the sum of the vector components.
    /// </summary>
    public override T Sum()
    {
      T result = Operations<T>.Zero;
      // The implicit unit adds exactly one to the sum, and it does so without a bounds check on
      // its position.
      if (unit == UnitPosition.Start || unit == UnitPosition.End)
        result = Operations<T>.One;

      int ptr = storage.Offset;
      for (int i = startIndex; i < endIndex; i++)
      {
        result = Operations<T>.Add(result, storage.Values[ptr]);
        ptr += storage.Stride;
      }
      return result;
    }

    /// <summary>
    /// Returns a copy of the data in the vector in a one-dimensional array.
    /// </summary>
    /// <value>An array containing a copy of the vector data.</value>
    public override T[] ToArray()
    {
      T[] result = new T[Length];
      // With stride 1 the band is one contiguous block, so a single Array.Copy replaces the loop.
      if (storage.Stride == 1)
        Array.Copy(storage.Values, storage.Offset, result, startIndex, endIndex - startIndex);
      else
      {
        int ptr = storage.Offset;
        for (int i = startIndex; i < endIndex; i++)
        {
          result[i] = storage.Values[ptr];
          ptr += storage.Stride;
        }
      }

      // This relies on the unit position lying inside the vector. The array write throws if
      // startIndex is 0 or endIndex equals Length.
      if (unit == UnitPosition.Start)
        result[startIndex - 1] = Operations<T>.One;
      else if (unit == UnitPosition.End)
        result[endIndex] = Operations<T>.One;

      return result;
    }

    /// <summary>
    /// Indicates whether the element at the given index can be written to.
    /// </summary>
    /// <param name="index">The element index.</param>
    /// <returns><c>true</c> if the element at the given index can be written to,
    /// otherwise <c>false</c>.</returns>
    public override bool IsElementWritable(int index)
    {
      // Only stored band elements are writable; the unit and the zeros are not.
      return (index >= startIndex && index < endIndex);
    }

    public int StartIndex
    {
      get { return startIndex; }
    }

    public int EndIndex
    {
      // Converts back to the inclusive end that callers passed in.
      get { return endIndex - 1; }
    }

    /// <summary>
    /// Ensures that the vector is ready for assignment of new data.
    /// </summary>
    /// <returns><c>true</c> if all elements are writable, otherwise <c>false</c>.</returns>
    /// <remarks>
    /// <para>
    /// A return value of <c>false</c> indicates that the vector is read only. In this case,
    /// the vector cannot be modified in any way.
    /// </para>
    /// <para>
    /// A return value of <c>true</c> means that the vector may be modified.
    /// It is not guaranteed, however, that all elements are actually writable.
    /// If not all elements are writable, writing to the read only elements raises
    /// an exception.
    /// </para>
    /// <para>
    /// The performance of this method is O(1), so it does <em>not</em> detect whether elements are
    /// in fact writable.
    /// </para>
    /// </remarks>
    /// <example>
    /// The following example illustrates how this method may be used to improve performance
    /// for code that assigns more than one element in an array:
    /// <code lang="cs">
    /// using Extreme.Mathematics;
    /// using Extreme.Mathematics.LinearAlgebra;
    /// 
    /// Vector&lt;double&gt; vector;
    /// 
    /// if (vector.IsWritable(2) &amp;&amp; vector.IsWritable(3))
    /// {
    ///   if (vector.TryEnsureWritable())
    ///   {
    ///     vector[2] = 1.2;
    ///     vector[3] = 4.3;
    ///   }
    /// }
    /// </code>
    /// </example>
    public override bool TryEnsureWritable(int index)
    {
      if (Attributes.IsReadOnly)
        return false;

      // An index outside the band touches a fixed zero or the unit. The answer then depends on
      // whether the attributes allow read-only elements.
      if (index < startIndex || index >= endIndex)
        return Attributes.HasReadOnlyElements;
      else
        return true;
    }

    /// <summary>
    /// Ensures that the specified range of the vector is ready for writing.
    /// </summary>
    /// <param name="startIndex">The start index of the range.</param>
    /// <param name="endIndex">The end index of the range.</param>
    /// <returns><c>true</c> if all specified elements are writable, otherwise <c>false</c>.</returns>
    /// <remarks>
    /// See remarks to the <see cref="UnitBandVector{T}.TryEnsureWritable()"/>
    /// method for a description of this method.
    /// </remarks>
    public override bool TryEnsureWritable(int startIndex, int endIndex)
    {
      if (Attributes.IsReadOnly)
        return false;

      if (this.startIndex > startIndex || this.endIndex < endIndex)
        return Attributes.HasReadOnlyElements;
      else
        return true;
    }

    public override T GetValue(int index)
    {
      // The unit checks must come before the band check below. The unit index lies outside the
      // band and would otherwise read as zero.
      if (index > endIndex)
        return Operations<T>.Zero;
      else if (unit == UnitPosition.Start && index == startIndex - 1)
        return Operations<T>.One;
      else if (unit == UnitPosition.End && index == endIndex)
        return Operations<T>.One;

      if ((index < startIndex) || (index >= endIndex))
        return Operations<T>.Zero;
      else
        return storage[index - startIndex];
    }

    public override void SetValue(T value, int index)
    {
      // Indices outside the band hold the fixed zeros or the unit, so writing to them is refused.
      if (index < startIndex)
        throw new ComponentReadOnlyException();
      if (index >= endIndex)
        throw new ComponentReadOnlyException();

      storage[index - startIndex] = value;
    }

    /// <summary>
    /// Ensures that the internal array is exactly the size needed to store
    /// the contents of the vector.
    /// </summary>
    /// <remarks>
    /// The internal array of an array slice may be larger than the array slice
    /// itself. In that case, the <see cref="DenseVector{T}.ToArray">ToArray</see> method may be
    /// more efficient than using the internal array.
    /// </remarks>
    public override void CloneData()
    {
      // The result is packed with stride 1, so it is exactly endIndex - startIndex long and later
      // code can treat it as contiguous.
      T[] values = new T[endIndex - startIndex];
      int ptr = storage.Offset;
      for (int i = 0; i < values.Length; i++)
      {
        values[i] = storage.Values[ptr];
        ptr += storage.Stride;
      }
      storage = new ArraySlice<T>(values);
    }

    /// <summary>
    /// Returns a dense vector based copy of the band vector.
    /// </summary>
    public override DenseVector<T> ToDenseVector()
    {
      DenseVector<T> result = Vector<T>.Create(Length);
      int ptr = storage.Offset;
      for (int i = startIndex; i < endIndex; i++)
      {
        result.Storage.Values[i] = storage.Values[ptr];
        ptr += storage.Stride;
      }

      // Unlike ToArray, the unit is written only when its position falls inside the vector.
      if ((unit == UnitPosition.Start) && (startIndex > 0))
        result.Storage.Values[startIndex - 1] = Operations<T>.One;
      else if ((unit == UnitPosition.End) && (endIndex < Length))
        result.Storage.Values[endIndex] = Operations<T>.One;

      return result;
    }

    /// <summary>
    /// Copies this vector into a given vector, storing it starting at a
    /// given index.
    /// </summary>
    /// <param name="vector">The vector in which to store this instance.</param>
    /// <param name="index">The index of vector from which to start storing the values.</param>
    /// <remarks>
    /// <para>
    /// The method replaces the components of the given vector in the index range
    /// [<c>index</c>, <c>index + Length - 1</c>].
    /// </para>
    /// </remarks>
    /// <returns>The given vector object, with the components replaced.</returns>
    /// <exception cref="ArgumentNullException"><c>vector</c> is a <c>null</c> reference.</exception>
    /// <exception cref="ArgumentOutOfRangeException"><c>index</c> is negative.</exception>
    /// <exception cref="DimensionMismatchException"><c>index</c> is too large for the
    /// source and target vectors.</exception>
    public override Vector<T> CopyTo(Vector<T> vector, int index)
    {
      if (object.ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (index < 0)
        throw new ArgumentOutOfRangeException("index");
      if (index + Length > vector.Length)
        throw CreateTooShortException("vector");
      DenseVector<T> dense = vector as DenseVector<T>;
      if (!object.ReferenceEquals(dense, null))
        return CopyTo(dense, index);
      else
        return base.CopyTo(vector, index);
    }

    /// <summary>
    /// Goes element by element through GetValue, so the unit and the zeros are written into the
    /// target as well.
    /// </summary>
    Vector<T> CopyTo(DenseVector<T> dense, int index)
    {
      for (int i = 0; i < this.Length; i++)
        dense.SetValue(GetValue(i), i + index);
      return dense;
    }

    /// <summary>
    /// Copies this instance into a band vector.
    /// </summary>
    /// <returns>The given vector object.</returns>
    Vector<T> CopyTo(BandVector<T> vector, int index)
    {
      // The band must fit inside the target's stored band after shifting by index. Otherwise a
      // nonzero would land in a read-only zero of the target.
      if (startIndex < vector.startIndex - index)
        throw new ComponentReadOnlyException();
      if (endIndex > vector.endIndex - index)
        throw new ComponentReadOnlyException();

      int ptr = vector.Storage.Offset;
      // Zeroes the target's stored elements that come before this band.
      for (int i = vector.startIndex; i < startIndex + index; i++)
      {
        vector.Storage.Values[ptr] = Operations<T>.Zero;
        ptr += vector.Storage.Stride;
      }
      CoreImplementations<T>.LinearAlgebra.Copy(endIndex - startIndex,
        storage, 
        new ArraySlice<T>(vector.Storage.Values, ptr, vector.Storage.Stride));
      // Moves past the copied band so the trailing loop starts at the next target element.
      ptr += vector.Storage.Stride * (endIndex - startIndex);
      for (int i = index + endIndex; i < vector.endIndex; i++)
      {
        vector.Storage.Values[ptr] = Operations<T>.Zero;
        ptr += vector.Storage.Stride;
      }
      return vector;
    }

    #region Assignment

    public override Vector<T> SetValue(T value)
    {
      // Assigns only the stored band; the unit and the zeros stay as they are.
      if (storage.Stride == 1)
      {
        for (int i = storage.Offset; i < storage.Offset + endIndex - startIndex; i++)
          storage.Values[i] = value;
      }
      else
      {
        int ptr = storage.Offset;
        for (int i = 0; i < endIndex - startIndex; i++)
        {
          storage.Values[ptr] = value;
          ptr += storage.Stride;
        }
      }
      return this;
    }

    #endregion Assignment

    #region Calculations

    public override Vector<T> MultiplyInPlace(T factor)
    {
      // Scaling by one changes nothing. Any other factor would have to change the fixed unit, so
      // it is refused.
      if (Operations<T>.IsOne(factor))
        return this;
      throw new ComponentReadOnlyException();
    }

    /// <summary>
    /// Returns the dot product of this vector and another vector.
    /// </summary>
    public override T DotProduct(Vector<T> vector)
    {
      if (object.ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (Length != vector.Length)
        ThrowHelper.ThrowDimensionMismatch("vector");

      BandVector<T> bv = vector as BandVector<T>;
      UnitBandVector<T> ubv = vector as UnitBandVector<T>;

      if (!object.ReferenceEquals(bv, null))
      {
        // The overlap of the two stored bands contributes through a single dot product; start >=
        // end means the bands do not overlap.
        int start = Math.Max(startIndex, bv.startIndex);
        int end = Math.Min(endIndex, bv.endIndex);
        T result;
        if (start >= end)
          result = Operations<T>.Zero;
        else
          result = CoreImplementations<T>.LinearAlgebra.
            DotProduct(end - start,
            bv.Storage.From(start - bv.startIndex), storage.From(start - startIndex));
        // Adds the other vector's stored value at this unit's position.
        if (unit == UnitPosition.Start)
        {
          if (bv.startIndex < startIndex && bv.endIndex >= startIndex)
            result = Operations<T>.Add(result, bv.Storage[startIndex - bv.startIndex - 1]);
        }
        else if (unit == UnitPosition.End)
        {
          if (bv.endIndex > endIndex && bv.startIndex <= endIndex)
            result = Operations<T>.Add(result, bv.Storage[endIndex - bv.startIndex]);
        }
        return result;
      }
      else if (!object.ReferenceEquals(ubv, null))
      {
        int start = Math.Max(startIndex, ubv.startIndex);
        int end = Math.Min(endIndex, ubv.endIndex);
        T result;
        if (start >= end)
          result = Operations<T>.Zero;
        else
          result = CoreImplementations<T>.LinearAlgebra.
            DotProduct(end - start, ubv.storage.From(start - ubv.startIndex), storage.From(start - startIndex));
        // Besides the stored overlap, adds each unit times the other vector's value at that
        // position. When both units fall on the same index, that product is 1.
        if (unit == UnitPosition.Start)
        {
          if (ubv.startIndex < startIndex && ubv.endIndex >= startIndex)
            result = Operations<T>.Add(result, ubv.storage[startIndex - ubv.startIndex - 1]);
          if (ubv.unit == UnitPosition.End)
          {
            if (endIndex > ubv.endIndex && startIndex <= ubv.endIndex)
              result = Operations<T>.Add(result, storage[ubv.endIndex - startIndex]);
            else if (startIndex - 1 == ubv.endIndex)
              result = Operations<T>.Add(result, Operations<T>.One);
          }
          else if (ubv.unit == UnitPosition.Start)
          {
            if (ubv.startIndex == startIndex)
              result = Operations<T>.Add(result, Operations<T>.One);
            else if (startIndex < ubv.startIndex && endIndex >= ubv.startIndex)
              result = Operations<T>.Add(result, storage[ubv.startIndex - startIndex - 1]);
          }
        }
        else
        {
          if (unit == UnitPosition.End && ubv.endIndex > endIndex && ubv.startIndex <= endIndex)
            result = Operations<T>.Add(result, ubv.storage[endIndex - ubv.startIndex]);
          if (ubv.unit == UnitPosition.Start)
          {
            if (startIndex < ubv.startIndex && endIndex >= ubv.startIndex)
              result = Operations<T>.Add(result, storage[ubv.startIndex - startIndex - 1]);
            else if (unit == UnitPosition.End && ubv.startIndex - 1 == endIndex)
              result = Operations<T>.Add(result, Operations<T>.One);
          }
          else if (ubv.unit == UnitPosition.End)
          {
            if (unit == UnitPosition.End && ubv.endIndex == endIndex)
              result = Operations<T>.Add(result, Operations<T>.One);
            else if (endIndex > ubv.endIndex && startIndex <= ubv.endIndex)
              result = Operations<T>.Add(result, storage[ubv.endIndex - startIndex]);
          }
        }
        return result;
      }
      else
      {
        // General case: loops over the band with indexed access, then adds the other vector's
        // element at the unit position.
        T result = Operations<T>.Zero;
        int ptr = storage.Offset;
        for (int i = startIndex; i < endIndex; i++)
        {
          result = Operations<T>.Add(result, Operations<T>.Multiply(storage.Values[ptr], vector[i]));
          ptr += storage.Stride;
        }
        switch (unit)
        {
          case UnitPosition.Start:
            result = Operations<T>.Add(result, vector[startIndex - 1]);
            break;
          case UnitPosition.End:
            result = Operations<T>.Add(result, vector[endIndex]);
            break;
          default:
            break;
        }
        return result;
      }
    }

    protected override T NormInternal(int order)
    {
      int ptr = storage.Offset;
      T result = Operations<T>.Zero;
      // The unit counts toward the norm only if its position lies inside the vector. Since |1|^p =
      // 1, it contributes 1 to the sum for any order.
      if ((unit == UnitPosition.Start && startIndex > 0) || (unit == UnitPosition.End && endIndex < Length))
        result = Operations<T>.One;

      T p;
      switch (order)
      {
        case 1:
          for (int i = 0; i < (endIndex - startIndex); i++)
          {
            result = Operations<T>.Add(result,
              Operations<T>.Abs(storage.Values[ptr]));
            ptr += storage.Stride;
          }
          return result;
        case 2:
          // sqrt(1 + p^2) combines the unit with the band's two-norm. For a band norm of 2 this
          // gives sqrt(5).
          p = CoreImplementations<T>.LinearAlgebra.TwoNorm(endIndex - startIndex, Storage);
          if (Operations<T>.Sign(result) > 0)
            return Operations<T>.Sqrt(Operations<T>.Add(result, Operations<T>.Pow(p, 2)));
          else
            return p;
        default:
          for (int i = 0; i < (endIndex - startIndex); i++)
          {
            result = Operations<T>.Add(result,
              Operations<T>.Pow(Operations<T>.Abs(storage.Values[ptr]), order));
            ptr += storage.Stride;
          }
          // The p-norm is (sum |x|^p)^(1/p). For order 3 and entries 1 and 2 this is 9^(1/3).
          return Operations<T>.Pow(result, Operations<T>.Reciprocal(Operations<T>.FromInt32(order)));
      }
    }

    protected override T NormInternal(T order)
    {
      T result = Operations<T>.Zero;
      if ((unit == UnitPosition.Start && startIndex > 0) || (unit == UnitPosition.End && endIndex < Length))
        result = Operations<T>.One;
      int ptr = storage.Offset;
      for (int i = 0; i < (endIndex - startIndex); i++)
      {
        result = Operations<T>.Add(result,
            Operations<T>.Pow(Operations<T>.Abs(storage.Values[ptr]), order));
        ptr += storage.Stride;
      }
      return Operations<T>.Pow(result, Operations<T>.Reciprocal(order));
    }

    /// <summary>
    /// Returns the index of the element of the vector with the largest value.
    /// </summary>
    /// <returns>The index of the largest element of the vector.</returns>
    public override int MaxIndex()
    {
      int result = 0;
      // With an empty band, the only possible nonzero element is the unit.
      if (endIndex == startIndex)
      {
        if (unit == UnitPosition.Start && startIndex > 0)
          return startIndex - 1;
        if (unit == UnitPosition.End && endIndex < Length)
          return endIndex;
      }
      T max;

      int ptr = storage.Offset;
      int i;
      // When the band does not start at 0, there are zeros before it, so zero is the starting
      // maximum and index 0 is the starting result.
      if (startIndex > 0)
      {
        max = Operations<T>.Zero;
        i = 0;
      }
      else
      {
        max = storage.Values[storage.Offset];
        i = 1;
        ptr += storage.Stride;
      }

      for (; i < (endIndex - startIndex); i++)
      {
        if (Operations<T>.Compare(storage.Values[ptr], max) > 0)
        {
          max = storage.Values[ptr];
          result = startIndex + i;
        }
        ptr += storage.Stride;
      }

      // The maximum is compared against the implicit unit's value of 1.
      if (Operations<T>.Compare(max, Operations<T>.One) < 0)
      {
        if (unit == UnitPosition.Start)
        {
          if (startIndex > 0)
            return startIndex - 1;
        }
        else
        {
          if (endIndex < Length)
            return endIndex;
        }
      }
      else
      {
        if (Operations<T>.Sign(max) < 0 && endIndex < Length)
          return endIndex;
      }
      return result;
    }

    public override int AbsoluteMaxIndex()
    {
      if (endIndex == startIndex)
      {
        if (unit == UnitPosition.Start && startIndex > 0)
          return startIndex - 1;
        if (unit == UnitPosition.End && endIndex < Length)
          return endIndex;
      }

      // The returned index is relative to the band; startIndex is added back on return.
      int result = CoreImplementations<T>.LinearAlgebra.AbsoluteMaxIndex(endIndex - startIndex, Storage);
      T max = Operations<T>.Abs(storage[result]);

      if (Operations<T>.Compare(max, Operations<T>.One) < 0)
      {
        if (unit == UnitPosition.Start && startIndex > 0)
          return startIndex - 1;
        if (unit == UnitPosition.End && endIndex < Length)
          return endIndex;
      }

      return result + startIndex;
    }

    /// <summary>
    /// Returns the index of the element with the smallest value.
    /// </summary>
    /// <remarks>
    /// If multiple elements have the same, smallest value,
    /// the method returns the first such element, meaning the element that has the
    /// lowest index.
    /// </remarks>
    public override int MinIndex()
    {
      int result = 0;

      // With an empty band, the result depends only on where the unit sits relative to index 0.
      if (endIndex == startIndex)
      {
        if (Length > 1)
        {
          if (unit == UnitPosition.Start && startIndex == 1)
            return 1;
          if (unit == UnitPosition.End && endIndex == 0)
            return 1;
        }
        return 0;
      }

      T min;

      int ptr = storage.Offset;
      int i;
      if (startIndex > 0)
      {
        // A unit at index 0 means index 0 holds 1 rather than 0, which sets the starting minimum.
        if (startIndex == 1 && unit == UnitPosition.Start)
          min = Operations<T>.One;
        else
          min = Operations<T>.Zero;
        i = 0;
      }
      else
      {
        min = storage.Values[storage.Offset];
        i = 1;
        ptr += storage.Stride;
      }

      for (; i < (endIndex - startIndex); i++)
      {
        if (Operations<T>.Compare(storage.Values[ptr], min) < 0)
        {
          min = storage.Values[ptr];
          result = startIndex + i;
        }
        ptr += storage.Stride;
      }

      // Zeros after the band lower the minimum when every stored value is positive.
      if (unit == UnitPosition.End)
      {
        if (Operations<T>.Sign(min) > 0 && endIndex < Length - 1)
          return endIndex + 1;

        if (Operations<T>.Compare(min, Operations<T>.One) > 0)
          return endIndex;
      }
      else
      {
        if (Operations<T>.Sign(min) > 0 && endIndex < Length)
          return endIndex;
      }

      return result;
    }

    /// <summary>
    /// Returns the index of the element of smallest absolute value.
    /// </summary>
    public override int AbsoluteMinIndex()
    {
      int result = 0;

      if (endIndex == startIndex)
      {
        if (Length > 1)
        {
          if (unit == UnitPosition.Start && startIndex == 1)
            return 1;
          if (unit == UnitPosition.End && endIndex == 0)
            return 1;
        }
        return 0;
      }

      T min;

      int ptr = storage.Offset;
      int i;
      if (startIndex > 0)
      {
        if (startIndex == 1 && unit == UnitPosition.Start)
        {
          min = Operations<T>.One;
          i = 0;
        }
        else
          return 0;
      }
      else
      {
        min = Operations<T>.Abs(storage.Values[storage.Offset]);
        i = 1;
        ptr += storage.Stride;
      }

      for (; i < (endIndex - startIndex); i++)
      {
        T temp = Operations<T>.Abs(storage.Values[ptr]);
        if (Operations<T>.Compare(temp, min) < 0)
        {
          min = temp;
          result = startIndex + i;
        }
        ptr += storage.Stride;
      }

      if (unit == UnitPosition.End)
      {
        if (Operations<T>.Compare(min, Operations<T>.One) > 0 && endIndex == Length - 1)
          return endIndex;
        if (endIndex < Length - 1)
          return endIndex + 1;
      }
      else
      {
        if (endIndex < Length)
          return endIndex;
      }

      return result;
    }

    #endregion Calculations

    /// <summary>
    /// Return a view on the vector or, if necessary, a copy.
    /// </summary>
    /// <param name="startIndex">The start index of the view.</param>
    /// <param name="endIndex">The end index of the view.</param>
    /// <param name="stride">The stride of the view.</param>
    /// <param name="intent">Indicates whether the returned vector instance is
    /// intended to be a read-only view on this instance, a writable view, or a copy.</param>
    public override Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
    {
      if (startIndex < 0 || startIndex > Length)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex > Length || endIndex < 0)
        throw new ArgumentOutOfRangeException("endIndex");

      Vector<T> result;
      // The end index is inclusive here, so indices 2..5 give length 4.
      int length = 1 + (endIndex - startIndex);
      if (stride == 1)
      {
        if (startIndex < this.startIndex)
        {
          if (startIndex + length < this.startIndex)
            result = new ConstantVector<T>(length, Operations<T>.Zero);
          else
          {
            // The inclusive range passed to the constructor reaches one element before the band so
            // that the unit is covered. The constructor then shrinks the range back by one.
            if (unit == UnitPosition.Start)
              result = new UnitBandVector<T>(length, this.startIndex - 1 - startIndex,
                Math.Min(length, this.endIndex - startIndex) - 1, unit,
                storage.Values, storage.Offset, storage.Stride, true);
            else
              result = new UnitBandVector<T>(length, this.startIndex - startIndex,
                Math.Min(length, this.endIndex - startIndex) - (unit == UnitPosition.End ? 0 : 1), unit,
                storage.Values, storage.Offset, storage.Stride, true);
          }
        }
        else if (startIndex < this.endIndex)
        {
          // Starting inside the band, the view begins at the matching stored element.
          int offset = storage.Offset + (startIndex - this.startIndex) * storage.Stride;
          // When the view ends before the band does, it holds only stored values and can be a
          // plain dense view.
          if (startIndex + length < this.endIndex)
            result = Vector<T>.Create(length, storage.Values, offset, storage.Stride);
          else
            result = new UnitBandVector<T>(length, 0, this.endIndex - startIndex - (unit == UnitPosition.End ? 0 : 1),
              unit == UnitPosition.Start ? UnitPosition.None : unit, storage.Values, offset, storage.Stride, true);
        }
        else if (unit == UnitPosition.End && startIndex == this.endIndex)
          result = new UnitBandVector<T>(length, 0, 0, unit, storage.Values, storage.Offset, storage.Stride, true);
        else
          result = new ConstantVector<T>(length, Operations<T>.Zero);
      }
      else
        result = base.GetSubvector(startIndex, endIndex, stride, intent);

      // Copy detaches the result from this vector's array; the view intents share it.
      switch (intent)
      {
        case Intent.ReadOnly:
        case Intent.Writable:
          break;
        case Intent.Copy:
          result.CloneData();
          break;
        default:
          throw new ArgumentOutOfRangeException("intent");
      }
      return result;
    }

    #endregion Public methods

    #region Utility methods

    public static void InterchangeElements(UnitBandVector<T> left, UnitBandVector<T> right)
    {
      if (object.ReferenceEquals(left, null))
        throw new ArgumentNullException("left");
      if (object.ReferenceEquals(right, null))
        throw new ArgumentNullException("right");
      if (right.Length != left.Length)
        ThrowHelper.ThrowDimensionMismatch("left", "right");
      // The swap covers only stored elements, so both vectors must have the same band and unit
      // layout.
      if (left.startIndex != right.startIndex || left.endIndex != right.endIndex)
        throw new ComponentReadOnlyException();
      if (left.unit != right.unit)
        throw new ComponentReadOnlyException();

      CoreImplementations<T>.LinearAlgebra.Swap(left.endIndex - left.startIndex, 
        left.Storage, right.Storage);
    }

    #endregion Utility methods

    #region Standard formatting and comparison methods

    public override bool Equals(object obj)
    {
      return base.Equals(obj);
    }

    public override int GetHashCode()
    {
      return base.GetHashCode();
    }

    #endregion Standard formatting and comparison methods

    #region ICloneable Members

    object ICloneable.Clone()
    {
      return Clone();
    }

    #endregion ICloneable Members

    #region IEnumerable<T> Members

    public override IEnumerator<T> GetEnumerator()
    {
      for (int i = startIndex; i < endIndex; i++)
        yield return this[i];
    }

    #endregion IEnumerable<T> Members

    #region BLAS and LAPACK related members

    internal ArraySlice<T> Storage
    {
      get { return storage; }
      set { storage = value; }
    }

    internal ArraySlice<T> BlasStorage
    {
      get { return storage.AsBlasStorage(Length); }
    }

    #endregion BLAS and LAPACK related members

    #region ISerializable Members

    [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      if (object.ReferenceEquals(info, null))
        throw new ArgumentNullException("info");

      base.GetObjectData(info, context);
      info.AddValue("startIndex", this.startIndex);
      info.AddValue("endIndex", this.endIndex);
      info.AddValue("unitPosition", this.unit);
      T[] values = new T[endIndex - startIndex];
      for (int i = startIndex; i < endIndex; i++)
        values[i - startIndex] = this[i];
      info.AddValue("values", values, values.GetType());
    }

    #endregion ISerializable Members
  }
}
