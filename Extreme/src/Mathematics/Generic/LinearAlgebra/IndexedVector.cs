using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Generic.LinearAlgebra
{
  /// <summary>
  /// Provides an indexed vector.
  /// </summary>
  /// <typeparam name="T">The type of the numeric values.</typeparam>
  public sealed class IndexedVector<T> : Vector<T>
  {
    /// <summary>
    /// Element i is stored at data[indexes[offset + i * stride]]. For offset 2 and stride 3,
    /// element 1 is data[indexes[5]].
    /// </summary>
    private T[] data;
    private int[] indexes;
    private int offset;
    private int stride;

    /// <summary>
    /// Initializes a new instance of the <see cref="IndexedVector&lt;T&gt;"/> class.
    /// </summary>
    /// <param name="length">The number of vector elements.</param>
    /// <param name="data">An array containing the actual data.</param>
    /// <param name="indexes">The base indexes.</param>
    /// <param name="offset">The offset.</param>
    /// <param name="stride">The stride.</param>
    public IndexedVector(int length, T[] data, int[] indexes, int offset, int stride)
      : base(length)
    {
      this.data = data;
      this.indexes = indexes;
      this.offset = offset;
      this.stride = stride;
    }

    /// <summary>
    /// Ensures that this instance is writable, or replaces it by an writable copy.
    /// </summary>
    /// <returns>
    /// Returns true if the object is now writable; false if the object is read-only
    /// and cannot be made writable.
    /// </returns>
    public override bool TryEnsureWritable()
    {
      // Read-only is checked first, so a read-only view is never copied.
      if (this.Attributes.IsReadOnly) return false;
      // Storage shared with other vectors is copied, so later writes do not reach those vectors.
      if (!this.Attributes.OwnsStorage) this.CloneData();
      return true;
    }

    /// <summary>
    /// Ensures that the specified parts of this instance are writable, or replaces it by an writable copy.
    /// </summary>
    /// <param name="startIndex">The start index.</param>
    /// <param name="endIndex">The end index.</param>
    /// <returns>
    /// Returns true if the object is now writable; false if the object is read-only
    /// and cannot be made writable.
    /// </returns>
    public override bool TryEnsureWritable(int startIndex, int endIndex)
    {
      // The range is ignored and the whole vector is made writable.
      return this.TryEnsureWritable();
    }

    /// <summary>
    /// Ensures that the element at the specified index is writable, or replaces it by a writable copy.
    /// </summary>
    /// <param name="index">The index.</param>
    /// <returns>
    /// Returns true if the object is now writable; false if the object is read-only
    /// and cannot be made writable.
    /// </returns>
    public override bool TryEnsureWritable(int index)
    {
      // The index is ignored and the whole vector is made writable.
      return this.TryEnsureWritable();
    }

    /// <summary>
    /// Gets the value of the element at the specified index.
    /// </summary>
    /// <param name="index">The index.</param>
    /// <returns>The value.</returns>
    public override T GetValue(int index)
    {
      return data[indexes[offset + index * stride]];
    }

    /// <summary>
    /// Sets the value of the element at the specified index.
    /// </summary>
    /// <param name="value">The value.</param>
    /// <param name="index">The index.</param>
    public override void SetValue(T value, int index)
    {
      data[indexes[offset + index * stride]] = value;
    }

    /// <summary>
    /// Makes its own copy of the underlying data.
    /// </summary>
    public override void CloneData()
    {
      // Packs the elements into fresh arrays with identity indexes, offset 0 and stride 1.
      // Afterward element i is data[i], and no storage is shared.
      T[] newData = new T[Length];
      int[] newIndexes = new int[Length];
      // Values are read through the old mapping, so the fields may be replaced only after the
      // loop.
      for (int i = 0; i < Length; i++)
      {
        newData[i] = GetValue(i);
        newIndexes[i] = i;
      }
      data = newData;
      indexes = newIndexes;
      offset = 0;
      stride = 1;
    }

    /// <summary>
    /// Determines whether the specified vector element is writable.
    /// </summary>
    /// <param name="index">The index.</param>
    /// <returns>
    /// 	<c>true</c> if the vector element is writable; <c>false</c> otherwise.
    /// </returns>
    public override bool IsElementWritable(int index)
    {
      return true;
    }

    /// <summary>
    /// Gets a subvector of this vector.
    /// </summary>
    /// <param name="startIndex">The start index.</param>
    /// <param name="endIndex">The end index.</param>
    /// <param name="stride">The stride.</param>
    /// <param name="intent">The intent.</param>
    /// <returns>The subvector.</returns>
    public override Vector<T> GetSubvector(int startIndex, int endIndex, int stride, Intent intent)
    {
      // Counts the elements from startIndex to endIndex. For start 2, end 10 and stride 3, this
      // gives 8 / 3 + 1 = 3 elements: 2, 5 and 8.
      int n;
      if (stride == 1)
        n = System.Math.Abs(endIndex - startIndex) + 1;
      else
        n = System.Math.Abs(endIndex - startIndex) / stride + 1;
      // The subvector shares data and indexes with this vector. Offsets and strides combine, so
      // subvector element j is this vector's element startIndex + j * stride.
      IndexedVector<T> result = new IndexedVector<T>(n, data, indexes, offset + startIndex * this.stride, this.stride * stride);
      switch (intent)
      {
        // Both of these intents keep shared storage. Only Copy detaches the result.
        case Intent.ReadOnly:
        case Intent.Writable:
          break;

        case Intent.Copy:
          result.CloneData();
          break;

        default:
          throw new ArgumentOutOfRangeException("intent");
      }
      // The index labels are sliced over the same range, so they stay aligned with the elements.
      if (Index != null)
        result.Index = Index.GetSlice(startIndex, endIndex, stride);
      return result;
    }

    /// <summary>
    /// Creates a clone of this vector.
    /// </summary>
    /// <param name="method">The cloning method.</param>
    /// <returns>The clone.</returns>
    public override Vector<T> Clone(CloningMethod method)
    {
      // Copies both arrays in full and keeps offset and stride, whatever method is passed.
      return new IndexedVector<T>(
        Length, (T[])data.Clone(), (int[])indexes.Clone(), offset, stride
      );
    }

    /// <summary>
    /// Copies the elements of this instance to a 
    /// one-dimensional array, starting at the specified index
    /// into the array.
    /// </summary>
    /// <param name="array">The destination array.</param>
    /// <param name="index">The index.</param>
    public override void CopyTo(T[] array, int index)
    {
      if (object.ReferenceEquals(array, null))
        throw new ArgumentNullException("array");

      // The target must have room for Length elements starting at index.
      if (index + Length > array.Length)
        throw CreateTooShortException("array");

      for (int i = 0; i < Length; i++)
      {
        array[index + i] = GetValue(i);
      }
    }

    /// <summary>
    /// Copies the elements of this vector via a specified 
    /// vector into the specified vector, starting 
    /// at the specified index.
    /// </summary>
    /// <param name="vector">The destination vector.</param>
    /// <param name="index">The index.</param>
    /// <returns>
    /// The destination vector.
    /// </returns>
    public override Vector<T> CopyTo(Vector<T> vector, int index)
    {
      if (object.ReferenceEquals(vector, null))
        throw new ArgumentNullException("vector");
      if (index < 0)
        throw new ArgumentOutOfRangeException("index");
      // The destination is written through SetValue, so its own layout is respected.
      if (index + Length > vector.Length)
        throw CreateTooShortException("vector");
      for (int i = 0; i < Length; i++)
      {
        vector.SetValue(GetValue(i), i + index);
      }
      return vector;
    }
  }

  /// <summary>
  /// Represents an index-value pair.
  /// </summary>
  /// <typeparam name="T">The type of the values.</typeparam>
  [System.Diagnostics.DebuggerDisplay("[{Index}]: {Value}")]
  public struct IndexValuePair<T>
  {
    /// <summary>
    /// The index.
    /// </summary>
    public readonly int Index;

    /// <summary>
    /// The value.
    /// </summary>
    public readonly T Value;

    internal IndexValuePair(int index, T value)
    {
      this.Index = index;
      this.Value = value;
    }
  }
}
