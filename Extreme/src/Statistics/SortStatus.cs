namespace Extreme.Statistics
{
    /// <summary>
    /// Tells whether a variable's sort permutation is up to date.
    /// </summary>
    internal enum SortStatus
    {
        /// <summary>The permutation is missing or stale.</summary>
        Unsorted,
        /// <summary>The permutation holds the current sort order.</summary>
        Sorted,
        /// <summary>The permutation holds the opposite of the current sort order.</summary>
        ReverseSorted
    }
}
