namespace Extreme
{
    /// <summary>
    /// A vector that keeps only some of its entries: gives its stored indexes and values.
    /// </summary>
    internal interface ISparseVector<A>
    {
        /// <summary>
        /// The stored entries, sharing the vector's arrays.
        /// </summary>
        SparseArray<A> GetStoredEntries();
    }
}
