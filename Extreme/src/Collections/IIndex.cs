namespace Extreme.Collections
{
    using Extreme.Mathematics;
    using Extreme.Statistics;

    /// <summary>
    /// The keys of the rows or columns of a vector, matrix or data frame, whatever their type.
    /// </summary>
    public interface IIndex
    {
        /// <summary>
        /// Returns the keys from <paramref name="startIndex"/> to <paramref name="endIndex"/>
        /// (both included), taking every <paramref name="stride"/>-th key.
        /// </summary>
        IIndex GetSlice(int startIndex, int endIndex, int stride);

        /// <summary>
        /// Returns the permutation that puts the keys in the specified order: element i of the
        /// permutation is the position of the key that comes i-th.
        /// </summary>
        Permutation Sort(SortOrder sortOrder);
    }
}
