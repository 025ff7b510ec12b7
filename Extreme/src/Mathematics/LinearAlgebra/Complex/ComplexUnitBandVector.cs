using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using Extreme.Collections;
using Extreme.Mathematics;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Extreme.Mathematics.LinearAlgebra.Complex
{
  #region Class ComplexUnitBandVector

  /// <summary>
  ///   Represents a complex vector with a range of consecutive non-zero elements
  ///   (an interval), one of which is forced to 1.
  /// </summary>
  [Serializable()]
  internal sealed class ComplexUnitBandVector : ComplexVector, IEnumerable,
    IComplexStorage, ICloneable, ISerializable
  {
    #region Private fields

    /// <summary>
    /// Holds only the band elements. The implicit unit element and the zeros are not stored.
    /// Element k of the band sits at Offset + k * Stride in Values.
    /// </summary>
    private ArraySlice<DoubleComplex> storage;
    /// <summary>
    /// First stored band index. When the unit is at the start, the unit element sits at startIndex
    /// - 1, outside the storage.
    /// </summary>
    internal int startIndex;
    /// <summary>
    /// Exclusive end of the stored band, one past its last element. When the unit is at the end,
    /// the unit element sits at position endIndex itself. The band always holds endIndex -
    /// startIndex stored values.
    /// </summary>
    internal int endIndex;
    /// <summary>
    /// Says where the implicit element equal to one lies: just before the band, just after it, or
    /// nowhere.
    /// </summary>
    internal UnitPosition unit = UnitPosition.None;

    #endregion
    #region Constructors

    /// <summary>
    /// Takes startIndex and endIndex as an inclusive range that still contains the unit position.
    /// The fields are then narrowed so that the unit is excluded from storage. The clone flag works
    /// in reverse to its name: false copies the data, true keeps a reference to the caller's array.
    /// </summary>
    internal ComplexUnitBandVector(
      int dimension, int startIndex, int endIndex, UnitPosition unitPosition,
      DoubleComplex[] storage, int offset, int stride, bool clone)
      : base(dimension)
    {
      this.storage = new ArraySlice<DoubleComplex>(storage, offset, stride);
      this.startIndex = startIndex;
      // Turns the inclusive endIndex into an exclusive bound. For example, with startIndex 2 and
      // endIndex 5, the field becomes 6 and the band length is 4.
      this.endIndex = endIndex + 1;
      this.unit = unitPosition;
      // Moves the unit position out of the stored band. With UnitPosition.Start and the range
      // 2..5, the stored band becomes 3..5 (fields 3 and 6), and the unit sits at index 2.
      if (unitPosition == UnitPosition.Start)
        this.startIndex++;
      else if (unitPosition == UnitPosition.End)
        this.endIndex--;

      // The last stored element is at offset + stride * (length - 1), and it must lie inside the
      // array. For example, with offset 2, stride 3 and length 4, the last index is 11, so the
      // array needs at least 12 elements.
      if (stride > 0 &&
          offset + stride * (this.endIndex - this.startIndex - 1) >= storage.Length)
        throw new ArgumentOutOfRangeException("length");
      // With a negative stride the band runs toward the array start, so the last element's index
      // must not drop below zero.
      if (stride < 0 &&
          offset + stride * (this.endIndex - this.startIndex - 1) < 0)
        throw new ArgumentOutOfRangeException("length");

      // Copying compacts the band into a new stride-1 array. After that, later writes never reach
      // the caller's array.
      if (!clone)
        this.CloneData();
    }

    /// <summary>
    /// Reads the fields back in their internal form. endIndex is already exclusive and the unit is
    /// already excluded, so no adjustment is applied, unlike the internal constructor.
    /// </summary>
    private ComplexUnitBandVector(SerializationInfo info,
      StreamingContext context)
      : base(info, context)
    {
      this.startIndex = info.GetInt32("startIndex");
      this.endIndex = info.GetInt32("endIndex");
      this.unit = (UnitPosition)info.GetInt32("unitPosition");

      // GetObjectData writes the band compactly, so here it is wrapped as a slice with offset 0
      // and stride 1.
      var values = (DoubleComplex[])info.GetValue("values", typeof(DoubleComplex[]));
      this.storage = new ArraySlice<DoubleComplex>(values);
    }

    /// <summary>
    ///   Initializes a new instance of the
    ///   <see cref="ComplexUnitBandVector"/> class with a specified
    ///   dimension and position of the interval of elements, filling the
    ///   vector with zeros.
    /// </summary>
    /// <param name="dimension">
    ///   Dimension, <i>n</i>, of the vector, such that 
    ///   <c><i>n</i> &gt; 0</c>.
    /// </param>
    /// <param name="startIndex">
    ///   Index, <i>i</i>, of the first non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>startIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <param name="endIndex">
    ///   Index, <i>j</i>, of the last non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>endIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <remarks>
    ///   <para>
    ///     The elements with indices <i>startIndex + 1</i>, &hellip; ,
    ///     <i>endIndex - 1</i> are zero by default, so the density
    ///     of a new <see cref="ComplexUnitBandVector"/> instance is
    ///     <c>(j - i - 1)/n</c>. Thus, it is more efficient to create a
    ///     <see cref="ComplexUnitBandVector"/> than a
    ///     <see cref="ComplexDenseVector"/>, for sparse vectors.
    ///   </para>
    /// </remarks>
    public ComplexUnitBandVector(int dimension, int startIndex, int endIndex)
      : base(dimension)
    {
      // Only a negative dimension is rejected here. A dimension of 0 fails in the next check
      // instead, because no startIndex satisfies 0 <= startIndex < 0.
      if (dimension < 0)
        throw new ArgumentOutOfRangeException("length");
      if (startIndex < 0 || startIndex >= dimension)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex < 0 || endIndex >= dimension)
        throw new ArgumentOutOfRangeException("endIndex");

      this.startIndex = startIndex;
      // Stored as an exclusive bound. For example, dimension 10, startIndex 2 and endIndex 5 give
      // a field of 6 and a zero-filled storage of 4 elements.
      this.endIndex = 1 + endIndex;
      // This overload has no unit, so every index in startIndex..endIndex is stored and writable.
      storage = new ArraySlice<DoubleComplex>(this.endIndex - startIndex);
    }

    /// <summary>
    ///   Initializes a new instance of the
    ///   <see cref="ComplexUnitBandVector"/> class with a specified
    ///   dimension, position of the interval of elements, unit position, and
    ///   array of values.
    /// </summary>
    /// <param name="dimension">
    ///   Dimension, <i>n</i>, of the vector, such that 
    ///   <c><i>n</i> &gt; 0</c>.
    /// </param>
    /// <param name="startIndex">
    ///   Index, <i>i</i>, of the first non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>startIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <param name="endIndex">
    ///   Index, <i>j</i>, of the last non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>endIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <param name="values">
    ///   Array of <see cref="DoubleComplex"/> values assigned to the vector.
    /// </param>
    public ComplexUnitBandVector(int dimension, int startIndex,
      int endIndex, DoubleComplex[] values)
      : this(dimension, startIndex, endIndex, UnitPosition.None, values, 0, 1, false)
    {
    }
    /// <summary>
    ///   Initializes a new instance of the
    ///   <see cref="ComplexUnitBandVector"/> class with a specified
    ///   dimension, position of the interval of elements, unit position, array
    ///   of values, and flag that determines whether the array is copied or
    ///   referenced.
    /// </summary>
    /// <param name="dimension">
    ///   Dimension, <i>n</i>, of the vector, such that 
    ///   <c><i>n</i> &gt; 0</c>.
    /// </param>
    /// <param name="startIndex">
    ///   Index, <i>i</i>, of the first non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>startIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <param name="endIndex">
    ///   Index, <i>j</i>, of the last non-zero element, such that
    ///   <c><i>0</i> &lt;= <i>endIndex</i> &lt; <i>dimension</i></c>.
    /// </param>
    /// <param name="values">
    ///   Array of <see cref="DoubleComplex"/> values assigned to the vector.
    /// </param>
    /// <param name="clone">
    ///   If <see langword="true"/>, a reference to the array is stored;
    ///   otherwise, the array is copied.
    /// </param>
    public ComplexUnitBandVector(int dimension, int startIndex,
      int endIndex, DoubleComplex[] values, bool clone)
      : this(dimension, startIndex, endIndex, UnitPosition.None, values, 0, 1, clone)
    {
    }
    #endregion
    #region Public methods

    #region ToStringInternal
    /// <summary>
    ///   Appends a string that represents the current
    ///   <see cref="ComplexVector"/> to a <see cref="StringBuilder"/>.
    /// </summary>
    protected internal override void ToStringInternal(StringBuilder sb, string format, IFormatProvider provider)
    {
      if (provider == null)
        provider = System.Globalization.NumberFormatInfo.CurrentInfo;

      sb.Append('[');
      // Formats the zero text once and reuses it for every leading and trailing zero.
      var valueString = ((DoubleComplex)0).ToString(format, provider);
      int n = 0;
      // Counts the leading zeros. With a start unit, one fewer zero is written because the unit
      // takes position startIndex - 1.
      int max = this.startIndex;
      if (this.unit == UnitPosition.Start)
        max--;
      for (n = 0; n < max; n++)
      {
        if (n > 0)
          sb.Append(',');
        sb.Append(valueString);
      }
      if (this.unit == UnitPosition.Start)
      {
        // n is the running output position. It advances past the unit here so that the band loop
        // below starts at startIndex.
        if (n++ > 0)
          sb.Append(',');
        sb.Append(1.0.ToString(format, provider));
      }
      // The band is read by walking the slice directly with its offset and stride, rather than
      // through the indexer.
      int index = this.storage.Offset;
      int endIndex = this.endIndex;
      for (; n < endIndex; n++)
      {
        if (n > 0)
          sb.Append(',');
        sb.Append(this.storage.Values[index].ToString(format, provider));
        index += this.storage.Stride;
      }
      if (this.unit == UnitPosition.End)
      {
        // The end unit occupies position endIndex. Advancing n past it keeps the trailing zeros
        // from covering that position.
        if (n++ > 0)
          sb.Append(',');
        sb.Append(1.0.ToString(format, provider));
      }
      for (; n < this.Dimension; n++)
      {
        if (n > 0)
          sb.Append(',');
        sb.Append(valueString);
      }
      sb.Append(']');
    }
    #endregion
    #region GetSum

    /// <summary>
    /// Returns the sum of the elements of the vector.
    /// </summary>
    /// <returns>The sum of the elements of the vector.</returns>
    /// <remarks>
    ///   <para>
    ///     This method serves to calculate the mean and related quantities.
    ///   </para>
    ///   <para>
    ///     Methods of derived classes may override this method if a more
    ///     efficient sum algorithm than simple summation is available.
    ///   </para>
    /// </remarks>
    public override DoubleComplex GetSum()
    {
      DoubleComplex result = DoubleComplex.Zero;

      // The implicit unit element adds exactly one to the sum. The zeros add nothing.
      if (this.unit == UnitPosition.Start || this.unit == UnitPosition.End)
        result = DoubleComplex.One;
      int index = this.storage.Offset;
      for (int n = this.startIndex; n < this.endIndex; n++)
      {
        result += this.storage.Values[index];
        index += this.storage.Stride;
      }

      return result;
    }
    #endregion
    #region ToArray
    /// <summary>
    ///   Converts the vector to an array of <see cref="DoubleComplex"/>
    ///   values.
    /// </summary>
    /// <returns>
    ///   An array of <see cref="DoubleComplex"/> objects, where the
    ///   elements of the vector are copied.
    /// </returns>
    public override DoubleComplex[] ToArray()
    {
      var result = new DoubleComplex[Dimension];
      // With stride 1 the band is contiguous, so a single Array.Copy puts it in place. Otherwise
      // it is copied element by element.
      if (this.storage.Stride == 1)
        Array.Copy(this.storage.Values, this.storage.Offset,
          result, this.startIndex, this.endIndex - this.startIndex);
      else
      {
        int index = this.storage.Offset;
        for (int n = this.startIndex; n < this.endIndex; n++)
        {
          result[n] = this.storage.Values[index];
          index += this.storage.Stride;
        }
      }

      // The unit is written after the band because it lies just outside the band range: at
      // startIndex - 1 for a start unit, and at endIndex for an end unit.
      if (this.unit == UnitPosition.Start)
        result[this.startIndex - 1] = 1.0;
      else if (this.unit == UnitPosition.End)
        result[this.endIndex] = 1.0;
      return result;
    }
    #endregion

    #region IsElementWritable

    /// <summary>
    /// Determines whether an element at a given position is writable.
    /// </summary>
    /// <param name="index">Index of an element whose writability to
    /// determine.</param>
    /// <returns>A <see cref="Boolean"/> that is <see langword="true"/> if the
    /// value of the element can be modified, and <see langword="false"/>
    /// otherwise.</returns>
    public override bool IsElementWritable(int index)
    {
      // Only stored band elements are writable. The unit element and the zeros are reported as
      // read-only, matching SetValue.
      if (index >= this.startIndex && index < this.endIndex)
        return true;
      else
        return false;
    }
    #endregion
    #region StartIndex

    /// <summary>
    /// Gets the index of the first non-constant element of the vector.
    /// </summary>
    /// <value>
    /// <para>
    /// An Int32 with the index of the first non-constant element of the
    /// vector.
    /// </para>
    /// <para>
    /// This property provides information about the structure of 
    /// the vector that may help deriving more efficient vector algorithms
    /// in classes that are derived from <b>ComplexVector</b>.
    /// </para>
    /// </value>
    /// <remarks>
    /// This value is always non-negative.
    /// </remarks>
    public int StartIndex
    {
      // Returns the internal start, which already excludes a start unit.
      get { return startIndex; }
    }
    #endregion
    #region EndIndex

    /// <summary>
    /// Gets the index of the last non-constant element of the vector.
    /// </summary>
    /// <value>
    /// <para>
    /// An Int32 with the index of the last non-constant element of the
    /// vector.
    /// </para>
    /// <para>
    /// This property provides information about the structure of 
    /// the vector that may help deriving more efficient vector algorithms
    /// in classes that are derived from <b>ComplexVector</b>.
    /// </para>
    /// </value>
    /// <remarks>
    /// This value is always lower than the dimension of the vector.
    /// </remarks>
    public int EndIndex
    {
      // Converts the exclusive internal bound back to an inclusive index.
      get { return endIndex - 1; }
    }
    #endregion

    #region GetValue 
    /// <summary>
    ///   Retrieves the value of an element at a given position.
    /// </summary>
    /// <param name="index">
    ///   A zero-based integer that indicates the position of the element whose
    ///   value is retrieved.
    /// </param>
    /// <returns><para>
    ///   The value of the element at the position specified by
    ///   <i>index</i>.
    /// </para></returns>
    /// <remarks>
    ///   <seealso cref="SetValue"/> sets the element value at the given index.
    /// </remarks>
    public override DoubleComplex GetValue(int index)
    {
      // The unit checks must come before the band range test, because both unit positions lie
      // outside [startIndex, endIndex). Index endIndex is handled here only when the unit is at
      // the end.
      if (index > this.endIndex)
        return 0.0;
      else if (this.unit == UnitPosition.Start && index == this.startIndex - 1)
        return 1;
      else if (this.unit == UnitPosition.End && index == this.endIndex)
        return 1;

      // Maps a vector index to a band index. For example, with startIndex 3, vector index 5 reads
      // storage element 2.
      if (index < this.startIndex || index >= this.endIndex)
        return 0.0;
      else
        return this.storage[index - this.startIndex];
    }
    #endregion
    #region SetValue

    /// <summary>
    ///   Sets the value of an element at a given position of the
    ///   <see cref="ComplexUnitBandVector"/>.
    /// </summary>
    /// <param name="value">
    ///   The value to be assigned to the element.
    /// </param>
    /// <param name="index">
    ///   A zero-based integer that indicates the position where the element is
    ///   set.
    /// </param>
    /// <remarks>
    ///   <seealso cref="GetValue"/> gets the element value at the given index.
    /// </remarks>
    public override void SetValue(DoubleComplex value, int index)
    {
      // Positions outside the stored band, including the unit element, cannot be changed and throw
      // instead of being ignored.
      if (index < this.startIndex)
        throw new ComponentReadOnlyException();
      if (index >= this.endIndex)
        throw new ComponentReadOnlyException();
      this.storage[index - this.startIndex] = value;
    }
    #endregion
    #region CloneData

    /// <summary>
    ///   Clones the internal data of the <see cref="ComplexVector"/>.
    /// </summary>
    /// <remarks>
    ///   <seealso cref="CloningMethod"/>
    /// </remarks>
    public override void CloneData()
    {
      // Gathers the strided band into a new contiguous array. The new slice then has offset 0 and
      // stride 1 and shares nothing with the previous array.
      var values = new DoubleComplex[this.endIndex - this.startIndex];
      int index = this.storage.Offset;
      for (int n = 0; n < values.Length; n++)
      {
        values[n] = this.storage.Values[index];
        index += this.storage.Stride;
      }

      this.storage = new ArraySlice<DoubleComplex>(values);
    }
    #endregion

    #region ToDenseVector
    /// <summary>
    ///   Returns a <see cref="ComplexDenseVector"/> that contains all elements
    ///   of the current instance.
    /// </summary>
    /// <returns>
    ///   A <see cref="ComplexDenseVector"/> that contains all elements of the
    ///   current instance.
    /// </returns>
    public override ComplexDenseVector ToDenseVector()
    {
      // Starts from a zero-filled dense vector, so only the band and the unit need to be written.
      var result = ComplexVector.Create(Dimension);
      int index = this.storage.Offset;
      for (int n = this.startIndex; n < this.endIndex; n++)
      {
        result.StorageArray[n] = this.storage.Values[index];
        index += this.storage.Stride;
      }
      // These guards keep the unit write inside the array when the unit would fall at index -1 or
      // at Dimension.
      if (this.unit == UnitPosition.Start && this.startIndex > 0)
        result.StorageArray[this.startIndex - 1] = 1;
      else if (this.unit == UnitPosition.End && this.endIndex < Dimension)
        result.StorageArray[this.endIndex] = 1;

      return result;
    }
    #endregion
    #region CopyTo

    /// <summary>
    /// Copies the elements of the vector into another vector.
    /// </summary>
    /// <param name="vector">A <see cref="ComplexVector"/> that stores the result of
    /// the operation.</param>
    /// <param name="index">The starting index of the copying operation.</param>
    /// <returns>
    /// The <see cref="ComplexVector"/> that stores the result of the
    /// operation.</returns>
    /// <remarks>
    ///   <para>
    ///     The result vector must have sufficient space to receive all
    ///     elements of the argument vector.
    ///   </para>
    /// </remarks>
    public override ComplexVector CopyTo(ComplexVector vector, int index)
    {
      // The destination is validated before dispatching, so the private overloads assume a
      // non-null target that is large enough.
      if (vector == null)
        throw new ArgumentNullException("vector");
      if (index < 0)
        throw new ArgumentOutOfRangeException("index");
      // The whole vector, including zeros and the unit, must fit from index onward. For example, a
      // vector of dimension 5 copied at index 3 needs a target of dimension 8 or more.
      if (index + this.Dimension > vector.Dimension)
        throw Vector.CreateTooShortException("vector");

      // A dense target takes the fast path that works directly on its storage. Any other target
      // falls back to the base implementation.
      var dense = vector as ComplexDenseVector;
      if (dense != null)
        return CopyTo(dense, index);
      else
        return base.CopyTo(vector, index);
    }
    /// <summary>
    ///   Copies the elements of the vector into an array.
    /// </summary>
    /// <param name="a">An array that stores the result of the
    ///   operation.</param>
    /// <param name="index">The starting index of the copying operation.</param>
    /// <returns>The array that stores the result of the operation.</returns>
    private ComplexVector CopyTo(ComplexDenseVector a, int index)
    {
      // The target slice is rebased at index, so all later positions are relative to the start of
      // the copy.
      var target = a.Storage.From(index);
      // Scaling by zero clears the positions before the band, then the band is copied, then the
      // positions after it are cleared. Together these three steps cover all Dimension positions
      // of the target range.
      CoreImplementations.LinearAlgebra.MultiplyInPlace(this.startIndex,
        0, target);
      CoreImplementations.LinearAlgebra.Copy(this.endIndex - this.startIndex,
        this.Storage, target.From(this.startIndex));
      CoreImplementations.LinearAlgebra.MultiplyInPlace(this.Dimension - this.endIndex,
        0, target.From(this.endIndex));
      if (this.unit == UnitPosition.Start && this.startIndex > 0)
        target[this.startIndex - 1] = 1;
      else if (this.unit == UnitPosition.End && this.endIndex < this.Dimension)
        target[this.endIndex] = 1;
      return a;
    }
    /// <summary>
    /// Copies the elements of the vector into another <see cref="ComplexBandVector"/>.
    /// </summary>
    /// <param name="vector">A <see cref="ComplexBandVector"/> that stores the result of
    /// the operation.</param>
    /// <param name="index">The starting index of the copying operation.</param>
    /// <returns>
    /// The <see cref="ComplexBandVector"/> that stores the result of the
    /// operation.</returns>
    /// <exception cref="ComponentReadOnlyException">
    /// The starting or ending index of the <paramref name="vector"/>
    /// is located within this vector but outside that vector's interval
    /// of non-zero elements.
    /// </exception>
    /// <remarks>
    ///   <para>
    ///     <b>CopyTo</b> can be used to efficiently distribute the
    ///     elements of the vector into a <b>ComplexBandVector</b>. The 
    ///     tridiagonal vector <paramref name="vector"/> must have
    ///     sufficient space to receive all elements of this vector.
    ///     The starting or ending index of <paramref name="vector"/>
    ///     may not be located within this vector's non-zero interval.
    ///     If the intervals of non-zero elements don't overlap, the
    ///     starting or ending index of <paramref name="vector"/> may
    ///     not be located within this vector.
    ///   </para>
    ///   <para>
    ///     The starting index parameter <paramref name="index"/> and
    ///     the non-zero interval of this vector are used to compute the
    ///     index of the targeted diagonal element for each element of
    ///     this vector. The indices of the intervals are then ignored.
    ///   </para>
    /// </remarks>
    private ComplexVector CopyTo(ComplexBandVector vector, int index)
    {
      // The band must fit inside the target's stored interval after shifting by index. Otherwise a
      // value would land on a read-only position of the target.
      if (this.startIndex < vector.startIndex - index)
        throw new ComponentReadOnlyException();
      if (this.endIndex > vector.endIndex - index)
        throw new ComponentReadOnlyException();
      // n is the number of target storage slots before the shifted band. They are cleared before
      // the band is written behind them.
      var n = Math.Max(0, this.startIndex + index - vector.StartIndex);
      if (n > 0)
        Vector.ZeroNoCheck(n, vector.Storage);
      CoreImplementations.LinearAlgebra.Copy(
        this.endIndex - this.startIndex, this.storage,
        vector.Storage.From(n));
      // m is the number of target storage slots after the shifted band. They are cleared so that
      // no old values remain there.
      var m = Math.Max(0, vector.endIndex - (index + this.endIndex));
      if (m > 0)
        Vector.ZeroNoCheck(m, vector.Storage.From(
          n + this.endIndex - this.startIndex));
      return vector;
    }
    #endregion
    #region Assign

    /// <summary>
    /// Assigns a value to each element of the vector.
    /// </summary>
    /// <param name="value">A real number that is assigned to all elements of
    /// the vector.</param>
    /// <returns>The modified vector.</returns>
    public override ComplexVector SetValue(DoubleComplex value)
    {
      // Only stored band elements are assigned. The unit stays one and the zeros stay zero
      // whatever the value.
      if (this.storage.Stride == 1)
        for (int index = this.storage.Offset;
          index < this.storage.Offset +
          this.endIndex - this.startIndex; index++)
          this.storage.Values[index] = value;
      else
      {
        int index = this.storage.Offset;
        for (int k = 0; k < this.endIndex - this.startIndex; k++)
        {
          this.storage.Values[index] = value;
          index += this.storage.Stride;
        }
      }

      return this;
    }
    #endregion
    #region Add

    /// <summary>
    /// Writes the sum of this vector and the product of factor and another
    /// vector to another vector.
    /// </summary>
    /// <param name="factor">A <see cref="DoubleComplex"/> by which the argument
    /// vector is multiplied.</param>
    /// <param name="vector">A <see cref="ComplexVector"/> to be added to the current
    /// one.</param>
    /// <returns>A <see cref="ComplexVector"/> that stores the result of the
    /// operation.</returns>
    public override ComplexVector Add(DoubleComplex factor, ComplexVector vector)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");

      return base.Add(factor, vector);
    }
    #endregion
    #region Multiply

    /// <summary>
    /// Multiplies the vector by a number.
    /// </summary>
    /// <param name="factor">The factor by which the vector is multiplied.
    /// </param>
    /// <returns>The <see cref="ComplexVector"/> that stores the result of the
    /// operation.</returns>
    public override ComplexVector Multiply(DoubleComplex factor)
    {
      // Scaling by 1 is the only factor that leaves the fixed unit and zero elements valid, so
      // every other factor throws.
      if (factor == 1.0)
        return this;
      else
        throw new ComponentReadOnlyException();
    }
    #endregion
    #region DotProduct

    /// <summary>
    /// Returns the dot product of the vector with another vector.
    /// </summary>
    /// <param name="vector">The <see cref="ComplexVector"/> the vector 
    /// is multiplied with.</param>
    /// <returns>A <strong>Double</strong> that is the dot product of the
    /// two vectors.</returns>
    public override DoubleComplex DotProduct(ComplexVector vector)
    {
      if (vector == null)
        throw new ArgumentNullException("vector");
      // Both operands must have the same dimension, because elements are matched by position.
      if (Dimension != vector.Dimension)
        ThrowHelper.ThrowDimensionMismatch("vector");

      var v = vector as ComplexBandVector;
      var uv = vector as ComplexUnitBandVector;
      if (v != null)
      {
        // Stored bands overlap on [left, right). When left >= right they are disjoint and only the
        // unit terms below can contribute.
        var left = Math.Max(startIndex, v.startIndex);
        var right = Math.Min(endIndex, v.endIndex);
        var sum = left < right
          ? CoreImplementations.LinearAlgebra.ConjugateDotProduct(right - left,
          this.storage.From(left - startIndex), v.Storage.From(left - v.startIndex))
          : (DoubleComplex)0;
        // The unit is one, and its conjugate is one, so the unit term is just the other vector's
        // element at the unit position, when that position lies in the other band.
        if (this.unit == UnitPosition.Start)
        {
          if (v.startIndex < this.startIndex
            && v.endIndex >= this.startIndex)
            sum += v.Storage[this.startIndex - v.startIndex - 1];
        }
        else if (this.unit == UnitPosition.End)
        {
          if (v.endIndex > this.endIndex 
            && v.startIndex <= this.endIndex)
            sum += v.Storage[this.endIndex - v.startIndex];
        }
        return sum;
      }
      else if (uv != null)
      {
        // When both operands are unit band vectors, four kinds of term can add to the sum. These
        // are the overlap of the two stored bands, each vector's unit against the other's stored
        // element, and unit against unit when both units fall on the same index.
        var left = Math.Max(startIndex, uv.startIndex);
        var right = Math.Min(endIndex, uv.endIndex);
        var sum = left < right
          ? CoreImplementations.LinearAlgebra.ConjugateDotProduct(right - left,
          this.storage.From(left - startIndex),
          uv.storage.From(left - uv.startIndex))
          : (DoubleComplex)0;
        if (this.unit == UnitPosition.Start)
        {
          if (uv.startIndex < this.startIndex
            && uv.endIndex >= this.startIndex)
            sum += uv.storage[this.startIndex - uv.startIndex - 1];
          // The other vector's end unit lies at uv.endIndex. It meets either a stored element of
          // this band, which is conjugated because it comes from this operand, or this vector's
          // start unit at the same index, giving 1.
          if (uv.unit == UnitPosition.End)
          {
            if (this.endIndex > uv.endIndex
              && this.startIndex <= uv.endIndex)
              sum += this.storage[uv.endIndex - this.startIndex].Conjugate();
            else if (this.startIndex - 1 == uv.endIndex)
              sum += 1.0;
          }
          else if (uv.unit == UnitPosition.Start)
          {
            // Equal startIndex values put both start units on the same index, so their product is
            // 1.
            if (uv.startIndex == this.startIndex)
              sum += 1.0;
            else if (this.startIndex < uv.startIndex &&
              this.endIndex >= uv.startIndex)
              sum +=
                this.storage[uv.startIndex - this.startIndex - 1].Conjugate();
          }
        }
        else
        {
          if (this.unit == UnitPosition.End && uv.endIndex > this.endIndex
            && uv.startIndex <= this.endIndex)
            sum += uv.storage[this.endIndex - uv.startIndex];
          if (uv.unit == UnitPosition.Start)
          {
            if (this.startIndex < uv.startIndex
              && this.endIndex >= uv.startIndex)
              sum +=
                this.storage[uv.startIndex - this.startIndex - 1].Conjugate();
            else if (this.unit == UnitPosition.End && uv.startIndex - 1 == this.endIndex)
              sum += 1.0;
          }
          else if (uv.unit == UnitPosition.End)
          {
            // Equal endIndex values put both end units on the same index, so their product is 1.
            if (this.unit == UnitPosition.End && uv.endIndex == this.endIndex)
              sum += 1.0;
            else if (this.endIndex > uv.endIndex &&
              this.startIndex <= uv.endIndex)
              sum +=
                this.storage[uv.endIndex - this.startIndex].Conjugate();
          }
        }
        return sum;
      }
      else
      {
        // For a general vector, each stored element is conjugated and multiplied by the matching
        // element. The unit then adds the other vector's element at the unit position unchanged.
        var result = (DoubleComplex)0.0;
        int offset = this.storage.Offset;
        for (int n = this.startIndex; n < endIndex; n++)
        {
          result += DoubleComplex.ConjugateMultiply(this.storage.Values[offset], vector[n]);
          offset += this.storage.Stride;
        }
        switch (this.unit)
        {
          case UnitPosition.Start:
            result += vector[this.startIndex - 1];
            break;
          case UnitPosition.End:
            result += vector[this.endIndex];
            break;  
        }
        return result;
      }
    }
    #endregion

    #region Norm

    /// <summary>
    /// Returns a norm of the vector.
    /// </summary>
    /// <param name="order">An <see cref="Int32"/> that specifies the norm
    /// type.</param>
    /// <returns>A <see cref="Double"/> that is a norm of the
    /// <paramref name="order"/>th order, or <see langword="null"/> if the
    /// particular norm type is not available.</returns>
    /// <remarks>
    ///   <para>
    ///     Values for <paramref name="order"/> bigger than 2 are allowed, and
    ///     designate the p-norm.
    ///   </para>
    /// </remarks>
    protected override double NormInternal(int order)
    {
      var bsum = 0.0;
      // The unit element contributes a magnitude of exactly 1, and 1 raised to any power is 1. It
      // counts only when its position lies inside the vector.
      if ((this.unit == UnitPosition.Start && this.startIndex > 0) || 
        (this.unit == UnitPosition.End && this.endIndex < Dimension))
          bsum = 1;
      if (order == 2)
      {
        var norm = CoreImplementations.LinearAlgebra.TwoNorm(
          this.endIndex - this.startIndex, Storage);
        // Adds the unit's square to the band's squared two-norm. For example, a band norm of 3
        // with a unit gives sqrt(10).
        if (bsum > 0)
          return Math.Sqrt(1.0 + norm * norm);
        else 
          return norm;
      }
      else
      {
        var offset = this.storage.Offset;
        // Accumulates |a_i|^order for the band on top of the unit's 1, then takes the order-th
        // root.
        for (int n = 0; n < endIndex - startIndex; n++)
        {
          bsum += Elementary.Pow(DoubleComplex.Abs(this.storage.Values[offset]), order);
          offset += this.storage.Stride;
        }
        return Math.Pow(bsum, 1.0 / order);
      }
    }
    /// <summary>
    /// Returns a norm of the vector.
    /// </summary>
    /// <param name="order">A <see cref="Double"/> that specifies the norm
    /// type.</param>
    /// <returns>A <see cref="Double"/> that is a norm of the
    /// <paramref name="order"/>th order, or <see langword="null"/> if the
    /// particular norm type is not available.</returns>
    /// <remarks>
    ///   <para>
    ///     Values for <paramref name="order"/> bigger than 2 are allowed, and
    ///     designate the p-norm.
    ///   </para>
    /// </remarks>
    protected override double NormInternal(double order)
    {
      var bsum = 0.0;
      // Same unit rule as the integer overload. Its magnitude of 1 to any power adds 1.
      if ((this.unit == UnitPosition.Start && this.startIndex > 0) || 
        (this.unit == UnitPosition.End && this.endIndex < Dimension))
          bsum = 1;
      // The two-norm branch uses the scaled routine instead of summing powers.
      if (order == 2.0)
      {
        var norm = CoreImplementations.LinearAlgebra.TwoNorm(
          this.endIndex - this.startIndex, Storage);
        if (bsum > 0)
          return Math.Sqrt(1.0 + norm * norm);
        else 
          return norm;
      }
      else
      {
        var offset = this.storage.Offset;
        for (int n = 0; n < endIndex - startIndex; n++)
        {
          bsum += Math.Pow(DoubleComplex.Abs(this.storage.Values[offset]), order);
          offset += this.storage.Stride;
        }
        return Math.Pow(bsum, 1.0 / order);
      }
    }
    #endregion
    #region OneNorm
    /// <summary>
    ///   Returns the sum of the magnitudes of all non-zero elements of the
    ///   vector.
    /// </summary>
    /// <returns>
    ///   A <see cref="double"/> that is the sum of the magnitudes of all
    ///   non-zero elements of the vector.
    /// </returns>
    /// <remarks>
    ///   <para>
    ///     The one-norm is equal to the value returned by
    ///     <see cref="ComplexVector.Norm()"/> for
    ///     <see cref="ComplexUnitBandVector"/> instances.
    ///   </para>
    ///   <para>
    ///     The one-norm of a vector <i>a</i> is defined as follows:
    ///     <math>
    ///       <mtext>OneNorm</mtext>
    ///       <mfenced open="(" close=")">
    ///         <mi>a</mi>
    ///       </mfenced>
    ///       <mo>=</mo>
    ///       <munderover>
    ///         <mo>&#x2211;</mo>
    ///         <mrow>
    ///           <mi>i</mi>
    ///           <mo>=</mo>
    ///           <mn>0</mn>
    ///         </mrow>
    ///         <mrow>
    ///           <mi>n</mi>
    ///           <mo>-</mo>
    ///           <mn>1</mn>
    ///         </mrow>
    ///       </munderover>
    ///       <mrow>
    ///         <mo stretchy="true">|</mo>
    ///         <msub>
    ///           <mi>a</mi>
    ///           <mi>i</mi>
    ///         </msub>
    ///         <mo stretchy="true">|</mo>
    ///       </mrow>
    ///     </math>
    ///   </para>
    /// </remarks>
    public override double OneNorm()
    {
      var offset = this.storage.Offset;
      var result = 0.0;
      // The unit adds 1 to the sum of magnitudes when its position is inside the vector.
      if ((this.unit == UnitPosition.Start && this.startIndex > 0) || 
        (this.unit == UnitPosition.End && this.endIndex < Dimension))
          result = 1;
      for (int n = 0; n < endIndex - startIndex; n++)
      {
        result += DoubleComplex.Abs(this.storage.Values[offset]);
        offset += this.storage.Stride;
      }
      return result;
    }
    #endregion

    #region GetSubvector

    /// <summary>
    /// Creates, depending on the value of the <paramref name="intent"/>
    /// parameter, a <see cref="ComplexVector"/> that references a consecutive
    /// section of the values of this <see cref="ComplexVector"/>, or that
    /// references all values, which may be allocated at a separate storage
    /// location or shared with this <see cref="ComplexVector"/>.
    /// </summary>
    /// <param name="startIndex">The starting index.</param>
    /// <param name="endIndex">The ending index.</param>
    /// <param name="stride">The stride.</param>
    /// <returns>
    /// <para>
    /// The subvector.
    /// </para>
    /// </returns>
    /// <remarks>
    /// 	<para>
    /// <seealso cref="ComplexDenseVector"/> provides an efficient
    /// implementation for this function.
    /// </para>
    /// </remarks>
    public override ComplexVector GetSubvector(int startIndex, int endIndex, int stride)
    {
      // Here endIndex is inclusive, so the subvector holds 1 + endIndex - startIndex elements. For
      // example, 2..5 gives 4 elements.
      if (startIndex < 0 || startIndex > Dimension)
        throw new ArgumentOutOfRangeException("startIndex");
      if (endIndex > Dimension || endIndex < 0)
        throw new ArgumentOutOfRangeException("endIndex");

      ComplexVector vec;
      int length = 1 + endIndex - startIndex;
      // intent is fixed at Writable, so the subvectors below share this vector's storage.
      var intent = Intent.Writable;

      if (stride == 1)
      {
        // Requests that begin before the band start with zeros. If they stop before the band, they
        // are all zeros.
        if (startIndex < this.startIndex)
        {
          if (startIndex + length < this.startIndex)
            vec = new ComplexConstantVector(length, (DoubleComplex)0);
          else
          {
            // With a start unit, the unit index startIndex - 1 is passed as the range start, so
            // the internal constructor can exclude it again. The end is clipped to the subvector
            // length.
            if (this.unit == UnitPosition.Start)
              vec = new ComplexUnitBandVector(length, (this.startIndex - 1) - startIndex,
                (Math.Min(length, this.endIndex - startIndex)) - 1,
                this.unit, this.storage.Values, 
                this.storage.Offset, this.storage.Stride, true);
            else
              vec = new ComplexUnitBandVector(length, this.startIndex - startIndex,
                (Math.Min(length, this.endIndex - startIndex)) - (this.unit == UnitPosition.End ? 0 : 1),
                this.unit, this.storage.Values, 
                this.storage.Offset, this.storage.Stride, true);
          }
        }
        else if (startIndex < this.endIndex)
        {
          // Finds the storage slot of the requested first index. For example, a band starting at 3
          // with stride 2 maps index 5 to Offset + 4.
          int offset2 = this.storage.Offset + (startIndex - this.startIndex) * this.storage.Stride;
          // A request that ends inside the band is plain stored data, so a dense view over the
          // same array is returned.
          if (startIndex + length < this.endIndex)
            vec = ComplexVector.Create(length, this.storage.Values, 
              offset2, this.storage.Stride);
          else
            vec = new ComplexUnitBandVector(length, 0,
              this.endIndex - startIndex - (this.unit == UnitPosition.End ? 0 : 1),
              this.unit == UnitPosition.Start ? UnitPosition.None : this.unit, this.storage.Values, 
              offset2, this.storage.Stride, true);
        }
        else if (this.unit == UnitPosition.End && startIndex == this.endIndex)
          vec = new ComplexUnitBandVector(length, 0, 0,
            this.unit, this.storage.Values,
            this.storage.Offset, this.storage.Stride, true);
        else
          vec = new ComplexConstantVector(length, (DoubleComplex)0);
      }
      else
        vec = base.GetSubvector(startIndex, endIndex, stride);
      // Copy intent would detach the result by cloning its data. The other intents return the
      // shared view as it is.
      switch (intent)
      {
        case Intent.ReadOnly:
        case Intent.Writable:
          break;
        case Intent.Copy:
          vec.CloneData();
          break;
        default:
          throw new ArgumentOutOfRangeException("intent");
      }
      return vec;
    }
    #endregion

    #region ApplyInPlace
    /// <summary>
    ///   Applies the given <see cref="DoubleComplexFunction"/> delegate in
    ///   place, to all components of the vector.
    /// </summary>
    /// <param name="function">
    ///   The <see cref="DoubleComplexFunction"/> to be applied to the
    ///   elements of the vector.
    /// </param>
    /// <returns>
    ///   The <see cref="ComplexVector"/> that stores the result of the
    ///   operation.
    /// </returns>
    public override ComplexVector ApplyInPlace(Func<DoubleComplex, DoubleComplex> function)
    {
      if (function == null)
        throw new ArgumentNullException("function");

      // n is one stride past the last band element. The loop tests with != so that it also ends
      // correctly for negative strides.
      var n = this.storage.Offset + this.storage.Stride *
        (this.endIndex - this.startIndex);
      for (var index = this.storage.Offset; index != n;
        index += this.storage.Stride)
        this.storage.Values[index] =
          function(this.storage.Values[index]);

      return this;
    }
    #endregion

    #region Swap
    /// <summary>
    ///   Exchanges the elements of two vectors.
    /// </summary>
    /// <param name="vector1">A <see cref="ComplexUnitBandVector"/>.</param>
    /// <param name="vector2">
    ///   Another <see cref="ComplexUnitBandVector"/>.
    /// </param>
    public static void Swap(ComplexUnitBandVector vector1, ComplexUnitBandVector vector2)
    {
      if (vector1 == null)
        throw new ArgumentNullException("vector1");
      if (vector2 == null)
        throw new ArgumentNullException("vector2");
      if (vector2.Dimension != vector1.Dimension)
        ThrowHelper.ThrowDimensionMismatch("vector1", "vector2");

      // Only the stored bands are exchanged. The intervals and the unit position must therefore
      // match exactly, or the swapped values would land at other positions.
      if (vector1.startIndex != vector2.startIndex
        || vector1.endIndex != vector2.endIndex)
        throw new ComponentReadOnlyException();
      if (vector1.unit != vector2.unit)
        throw new ComponentReadOnlyException();

      CoreImplementations.LinearAlgebra.Swap(
        vector1.endIndex - vector1.startIndex, 
        vector1.Storage, vector2.Storage);
    }
    #endregion

    #region Equals

    /// <summary>
    /// Determines whether the current vector is equal to another vector.
    /// </summary>
    /// <param name="obj">
    /// The vector to be compared to this instance.</param>
    /// <returns>
    /// Value true if the current vector is equal to another vector; otherwise,
    /// false.
    /// </returns>
    public override bool Equals(object obj)
    {
      return base.Equals(obj);
    }
    #endregion
    #region GetHashCode
    /// <summary>
    /// Returns the hash code for this instance.
    /// </summary>
    /// <returns>
    /// A 32-bit signed integer hash code.
    /// </returns>
    public override int GetHashCode()
    {
      return base.GetHashCode();
    }
    #endregion
    #region Clone

    /// <summary>
    /// Creates a new object that is a copy of the current instance.
    /// </summary>
    /// <returns>
    /// A new object that is a copy of this instance.
    /// </returns>
    object ICloneable.Clone()
    {
      return Clone();
    }

    /// <summary>
    ///   Creates a new object that is a copy of the current instance, using a
    ///   specified <see cref="Mathematics.CloningMethod"/>.
    /// </summary>
    /// <param name="method">
    ///   A <see cref="Mathematics.CloningMethod"/> that specifies how the
    ///   object is cloned.
    /// </param>
    /// <returns>
    ///   A new <see cref="ComplexVector"/> that is a copy of the current
    ///   instance.
    /// </returns>
    /// <remarks>
    ///   <par>
    ///     If <paramref name="method"/> is <see
    ///     cref="Mathematics.CloningMethod.Exact"/>, then <b>Clone</b>
    ///     returns a new <see cref="ComplexUnitBandVector"/> that references the 
    ///     same location of this instance in memory. If <paramref
    ///     name="method"/> is <see cref="Mathematics.CloningMethod.AllElementsWritable"/>, 
    ///     then <b>ClonedData</b> returns a <see cref="ComplexDenseVector"/> that
    ///     has its own location in memory, and copies the non-zero elements from the 
    ///     interval to this instance. If <paramref name="copyingOption"/> is 
    ///     <see cref="Mathematics.CloningMethod.NonzeroElementsWritable"/>, then 
    ///     a <see cref="ComplexBandVector"/> 
    ///     is returned, which references a storage location that is distinct
    ///     from the original instance.
    ///   </par>
    /// </remarks>
    public override ComplexVector Clone(CloningMethod method)
    {
      switch (method)
      {
        case CloningMethod.Exact:
          // The public constructor takes an inclusive end, hence endIndex - 1. It allocates new
          // storage, so the clone shares no data with this instance.
          var resultExact = new ComplexUnitBandVector(Dimension, 
            this.startIndex, this.endIndex - 1);
          CoreImplementations.LinearAlgebra.Copy(this.endIndex - this.startIndex,
            this.Storage, resultExact.storage);
          // The unit is set after construction because the public constructor has no unit
          // parameter. The fields already exclude the unit, so they need no adjustment.
          resultExact.unit = this.unit;
          return resultExact;
        // This widens the band by one slot so that the unit becomes an ordinary stored, writable
        // element of a band vector. A unit at index -1 or at Dimension is not added.
        case CloningMethod.NonzeroElementsWritable:
          var index3 = startIndex;
          var endIndex3 = endIndex;
          if (unit == UnitPosition.Start && index3 > 0)
            index3--;
          else if (unit == UnitPosition.End && endIndex3 < Dimension)
            endIndex3++;
          var resultBand = new ComplexBandVector(Dimension,
            index3, endIndex3 - 1);
          // The band is placed after the slot reserved for a start unit. For example, startIndex 3
          // with a start unit gives index3 = 2, so the band starts at slot 1.
          CoreImplementations.LinearAlgebra.Copy(endIndex - startIndex,
            this.Storage, resultBand.Storage.From(startIndex - index3));
          if (unit == UnitPosition.Start)
            resultBand.Storage.Values[0] =
              1;
          else if (unit == UnitPosition.End)
            resultBand.Storage.Values[endIndex - index3] =
              1;
          return resultBand;
        case CloningMethod.AllElementsWritable:
          return ToDenseVector();
        default:
          throw new ArgumentOutOfRangeException("method");
      }
    }
    #endregion
    #region GetEnumerator

    /// <summary>
    /// Returns an enumerator that can iterate through the collection.
    /// </summary>
    /// <returns>
    /// An <see cref="IEnumerator"/> for this instance.
    /// </returns>
    public override IEnumerator<DoubleComplex> GetEnumerator()
    {
      // Yields exactly Dimension values in index order: leading zeros, an optional start unit, the
      // band, an optional end unit, and trailing zeros.
      int count = startIndex;
      if (unit == UnitPosition.Start)
        count--;
      for (int index = 0; index < count; index++)
        yield return (DoubleComplex)0;
      if (unit == UnitPosition.Start)
        yield return 1;
      for (int index = startIndex; index < endIndex; index++)
        yield return storage[index - startIndex];
      // The trailing zeros start after the band, and after the end unit if there is one.
      count = endIndex;
      if (unit == UnitPosition.End)
      {
        count++;
        yield return 1;
      }
      for (int index = count; index < Dimension; index++)
        yield return (DoubleComplex)0;
    }
    #endregion
    #endregion
    #region Internal and Private Methods

    #region Storage

    /// <summary>
    /// Exposes the slice itself, not a copy. Writes through it change this vector's band, and
    /// assigning a new one must keep endIndex - startIndex elements reachable.
    /// </summary>
    internal ArraySlice<DoubleComplex> Storage
    {
      get { return storage; }
      set { storage = value; }
    }

    internal ArraySlice<DoubleComplex> BlasStorage
    {
      get { return storage.AsBlasStorage(Dimension); }
    }

    /// <summary>
    /// Gets the array that stores the values of the vector.
    /// </summary>
    /// <value>A <strong>DoubleComplex</strong> array that consitutes the vector's
    /// storage array.</value>
    public DoubleComplex[] StorageArray
    {
      get { return storage.Values; }
    }

    /// <summary>
    /// Gets the offset of the values of the vector in its storage array.
    /// </summary>
    /// <value>An integer that constitutes the offset of the vector's values
    /// in its storage array.
    /// </value>
    public int StorageOffset
    {
      get { return storage.Offset; }
    }

    /// <summary>
    /// Gets the storage increment, that is, the index difference of the values of the vector in its storage
    /// array.
    /// </summary>
    /// <value>An integer that constitutes the storage increment of the
    /// vector's values in its storage array.
    /// </value>
    public int StorageIncrement
    {
      get { return storage.Stride; }
    }
    #endregion

    #region GetObjectData

    /// <summary>
    /// Sets the <see cref="SerializationInfo"/> with information about the vector.
    /// </summary>
    /// <param name="info">The object to be populated.</param>
    /// <param name="context">The recipient of a serialization stream.</param>
    /// <exception cref="ArgumentNullException">
    /// <para><paramref name="info"/> is <see langword="null"/>.</para>
    /// </exception>
    [SecurityPermissionAttribute(SecurityAction.LinkDemand, 
      Flags = SecurityPermissionFlag.SerializationFormatter)]
    public override void GetObjectData(SerializationInfo info, 
      StreamingContext context)
    {
      if (info == null)
        throw new ArgumentNullException("info");

      base.GetObjectData(info, context);

      // Fields are written in their internal form: endIndex exclusive and the unit excluded from
      // the band. The deserializing constructor reads them back without adjustment.
      info.AddValue("startIndex", this.startIndex);
      info.AddValue("endIndex", this.endIndex);
      info.AddValue("unitPosition", this.unit);

      // The band is written compactly, whatever the stride, so the reader can wrap it as a
      // stride-1 slice.
      var values = new DoubleComplex[this.endIndex - this.startIndex];
      for (int n = startIndex; n < endIndex; n++)
        values[n - startIndex] = this[n];
      info.AddValue("values", values, values.GetType());
    }
    #endregion
    #endregion
  }
  #endregion
}
