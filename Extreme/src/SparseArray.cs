namespace Extreme;

using Mathematics;
using Collections;

/// <summary>
/// Sparse unit array.
/// </summary>
/// <typeparam name="A">The type of elements of the array.</typeparam>
internal struct SparseArray<A>
{
  private readonly int size;
  private readonly Array1D<int> indexes;
  private readonly A[] values;

  /// <summary>
  /// Initializes a new instance of the <see cref="SU{A}" /> struct.
  /// </summary>
  /// <param name="size">The number of non-zero items.</param>
  /// <param name="indexes">The item indexes.</param>
  /// <param name="values">The item values.</param>
  public SparseArray(int size, Array1D<int> indexes, A[] values)
  {
    this.size = size;
    this.indexes = indexes;
    this.values = values;
  }

  /// <summary>
  /// Gets the number of non-zero items.
  /// </summary>
  public int Size => size;

  /// <summary>
  /// Gets the index of the first non-zero item.
  /// </summary>
  public int Beg => indexes.Offset;

  /// <summary>
  /// Gets the index of the item following the last non-zero item.
  /// </summary>
  public int End => indexes.Offset + size;

  /// <summary>
  /// Gets the item indexes.
  /// </summary>
  public int[] Indexes => indexes.Values;

  /// <summary>
  /// Gets the item values.
  /// </summary>
  public A[] Values => values;

  /// <summary>
  /// Copies this array to the given dense array.
  /// </summary>
  /// <param name="a">The dense array.</param>
  public void CopyTo(A[] a)
  {
    // The dense array must be long enough for every stored index; if an index repeats, the later
    // value overwrites the earlier one.
    for (int i = 0; i < size; i++)
    {
      a[indexes[i]] = values[i];
    }
  }

  /// <summary>
  /// Copies this array to the given dense array, applying a permutation.
  /// </summary>
  /// <param name="permutation">The permutation.</param>
  /// <param name="a">The dense array.</param>
  public void CopyTo(Permutation permutation, A[] a)
  {
    if (permutation.IsIdentity)
    {
      // An identity permutation maps each index to itself, so the plain copy gives the same result
      // without the lookup.
      CopyTo(a);
    }
    else
    {
      for (int i = 0; i < size; i++)
      {
        // Each stored index is sent through the permutation, so the dense array must cover the
        // permuted indexes.
        a[permutation[indexes[i]]] = values[i];
      }
    }
  }

  /// <summary>
  /// Copies this array from the given dense array.
  /// </summary>
  /// <param name="a">The dense array.</param>
  public void CopyFrom(A[] a)
  {
    // Only the stored positions are read, so values written to other slots of the dense array are
    // left in place.
    for (int i = 0; i < size; i++)
    {
      values[i] = a[indexes[i]];
      // Resetting each slot after reading leaves the dense array at default values for the next
      // scatter-gather pass.
      a[indexes[i]] = default;
    }
  }
}
