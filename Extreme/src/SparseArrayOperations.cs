/*
 * Computes the dot product of two sparse vectors from their stored entries, which must be sorted
 * by index. Vectors of comparable size use a linear merge walk. When one side has more than twelve
 * times as many entries, each entry of the smaller side is binary-searched in the larger.
 */
namespace Extreme;

using Extreme.Collections;

/// <summary>
/// Operations on sparse unit arrays.
/// </summary>
internal static class SparseArrayOperations
{
  /// <summary>
  /// Returns the dot product of two vectors.
  /// </summary>
  /// <param name="a">The first vector.</param>
  /// <param name="b">The second vector.</param>
  /// <returns>The dot product.</returns>
  public static double DotProduct(ISparseVector<double> a, ISparseVector<double> b)
  {
    var aa = a.GetStoredEntries();
    var bb = b.GetStoredEntries();

    int ai = aa.Beg;
    int ae = aa.End;
    int bi = bb.Beg;
    int be = bb.End;
    var count = ae - ai;
    var count2 = be - bi;

    // For example, 2 entries against 30 gives 24 < 30, so the 2 entries are searched in the larger
    // vector.
    if (12 * count < count2)
      return DotProductInner(a, b);
    if (12 * count2 < count)
      return DotProductInner(b, a);

    if (ai == ae || bi == be)
      return 0;

    int[] aindex = aa.Indexes;
    double[] avalue = aa.Values;
    int[] bindex = bb.Indexes;
    double[] bvalue = bb.Values;

    int ai0 = aindex[ai];
    int bi0 = bindex[bi];

    double dotProduct = 0;

    // Each pass advances whichever cursor has the smaller index until the two meet. Reaching
    // either end returns, since no shared indexes remain.
    while (true)
    {
      while (ai0 < bi0)
      {
        ai++;
        if (ai == ae)
          return dotProduct;
        ai0 = aindex[ai];
      }

      while (bi0 < ai0)
      {
        bi++;
        if (bi == be)
          return dotProduct;
        bi0 = bindex[bi];
      }

      if (ai0 == bi0)
      {
        dotProduct += avalue[ai++] * bvalue[bi++];
        if (ai == ae)
          return dotProduct;
        if (bi == be)
          return dotProduct;
        ai0 = aindex[ai];
        bi0 = bindex[bi];
      }
    }
  }

  private static double DotProductInner(ISparseVector<double> a, ISparseVector<double> b)
  {
    var aa = a.GetStoredEntries();
    var bb = b.GetStoredEntries();

    double dotProduct = 0;

    int ai = aa.Beg;
    int ae = aa.End;
    int bi = bb.Beg;
    int be = bb.End;

    int[] index = aa.Indexes;
    double[] value = aa.Values;
    int[] index2 = bb.Indexes;
    double[] value2 = bb.Values;

    for (int i = ai; i < ae && bi < be; i++)
    {
      // The search starts at bi, which after a match lies past it, so later, larger indexes skip
      // earlier entries.
      if (!ArrayHelpers.BinarySearch(index2, bi, be - bi, index[i], out bi))
        continue;

      dotProduct += value[i] * value2[bi++];
    }

    return dotProduct;
  }
}
