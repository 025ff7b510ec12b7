/*
 * Presents every stride-th element of another vector, starting at offset, as a vector of its own;
 * reads and writes go to offset + index * stride. If the underlying vector cannot be made
 * writable, or CloneData runs, the view swaps in a copy, so later writes no longer reach the
 * original.
 */
namespace Extreme
{
  using System;
  using Extreme.Mathematics;
  using Extreme.Mathematics.LinearAlgebra;

  sealed class StridedVectorView<A> : Extreme.Mathematics.Generic.Vector<A>
  {
    Extreme.Mathematics.Generic.Vector<A> vector;
    int offset, stride;

    /// <summary>
    /// Integer division counts the steps: offset 2, end 8, stride 3 gives 1 + 6 / 3 = 3 elements
    /// (2, 5, 8); offset 8, end 2, stride -3 gives 3 as well.
    /// </summary>
    internal StridedVectorView(Extreme.Mathematics.Generic.Vector<A> vector, int offset, int end, int stride,
      Intent intent)
      : base(1 + Math.Abs((end - offset) / stride))
    {
      this.vector = vector;
      this.offset = offset;
      this.stride = stride;
    }

    #region Overrides of Vector<A>

    public override bool IsElementWritable(int index)
    {
      if (index < 0 || index >= Length)
        ThrowHelper.ThrowArgumentOutOfRange("index");
      return vector.IsElementWritable(offset + index * stride);
    }

    public override bool TryEnsureWritable()
    {
      if (Attributes.IsReadOnly)
        return false;

      if (!vector.TryEnsureWritable())
        vector = vector.Clone(Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable);
      return true;
    }

    public override bool TryEnsureWritable(int startIndex, int endIndex)
    {
      ArrayAttributes attributes = Attributes;
      if (attributes.IsReadOnly)
        return false;

      // A negative stride makes first exceed last, so Min and Max order the range and + 1 makes it
      // end-exclusive.
      int first = offset + startIndex * stride, last = offset + (endIndex - 1) * stride;
      if (!vector.TryEnsureWritable(Math.Min(first, last), Math.Max(first, last) + 1))
        vector = vector.Clone(Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable);
      return true;
    }

    public override bool TryEnsureWritable(int index)
    {
      ArrayAttributes attributes = Attributes;
      if (attributes.IsReadOnly)
        return false;

      if (!vector.TryEnsureWritable(offset + index * stride))
        vector = vector.Clone(Mathematics.LinearAlgebra.CloningMethod.AllElementsWritable);
      return true;
    }

    #endregion

    public override A GetValue(int index)
    {
      return vector[offset + index * stride];
    }

    public override void SetValue(A value, int index)
    {
      vector[offset + index * stride] = value;
    }

    public override void CloneData()
    {
      // The copy holds only this view's elements in order, so offset 0 and stride 1 map each index
      // to itself.
      vector = Extreme.Mathematics.Generic.Vector<A>.Create(ToArray(), true);
      offset = 0;
      stride = 1;
    }
  }

}
